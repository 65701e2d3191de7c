// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class CharacterStyle : ModelObject
	{
		/// <summary>
		/// Holds a character style's settings through inherited Get and Set.
		/// </summary>
		public dynamic AppliedFont { get => Get<object>(); set => Set((object)value); }
		public dynamic AppliedLanguage { get => Get<object>(); set => Set((object)value); }
		public int BaselineShift { get => Get<int>(); set => Set(value); }
		public dynamic Capitalization { get => Get<object>(); set => Set((object)value); }
		public dynamic CharacterAlignment { get => Get<object>(); set => Set((object)value); }
		public dynamic CharacterDirection { get => Get<object>(); set => Set((object)value); }
		public dynamic DigitsType { get => Get<object>(); set => Set((object)value); }
		public CharacterStyle Duplicate() => Duplicated<CharacterStyle>();
		public dynamic FillColor { get => Get<object>(); set => Set((object)value); }
		public dynamic FontStyle { get => Get<object>(); set => Set((object)value); }
		public int HorizontalScale { get => Get<int>(); set => Set(value); }
		public dynamic Imported { get => Get<object>(); set => Set((object)value); }
		public dynamic KerningMethod { get => Get<object>(); set => Set((object)value); }
		public dynamic Leading { get => Get<object>(); set => Set((object)value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic NoBreak { get => Get<object>(); set => Set((object)value); }
		public double PointSize { get => Get<double>(); set => Set(value); }
		public dynamic Position { get => Get<object>(); set => Set((object)value); }
		public dynamic StrikeThru { get => Get<object>(); set => Set((object)value); }
		/// <summary>
		/// Typed as an enum only, whereas the host also accepts a swatch or a swatch name here.
		/// </summary>
		public idNothingEnum StrokeColor { get => Get<idNothingEnum>(); set => Set(value); }
		public dynamic Tracking { get => Get<object>(); set => Set((object)value); }
		public dynamic Underline { get => Get<object>(); set => Set((object)value); }
		public dynamic VerticalScale { get => Get<object>(); set => Set((object)value); }
	}
}
