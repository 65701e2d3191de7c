// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class CharacterStyle : ModelObject
	{
		public dynamic AppliedFont { get => Get<object>(); set => Set((object)value); }
		public dynamic AppliedLanguage => Get<object>();
		public CharacterStyle BasedOn { get => Get<CharacterStyle>(); set => Set(value); }
		public int BaselineShift { get => Get<int>(); set => Set(value); }
		public dynamic Capitalization => Get<object>();
		public dynamic CharacterAlignment => Get<object>();
		public dynamic CharacterDirection => Get<object>();
		public dynamic DigitsType => Get<object>();
		public CharacterStyle Duplicate() => Duplicated<CharacterStyle>();
		public idNothingEnum FillColor { get => Get<idNothingEnum>(); set => Set(value); }
		public dynamic FontStyle => Get<object>();
		public int HorizontalScale { get => Get<int>(); set => Set(value); }
		public dynamic Imported => Get<object>();
		public dynamic KerningMethod => Get<object>();
		public dynamic Leading => Get<object>();
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic NoBreak => Get<object>();
		public double PointSize { get => Get<double>(); set => Set(value); }
		public dynamic Position => Get<object>();
		public dynamic StrikeThru => Get<object>();
		public idNothingEnum StrokeColor { get => Get<idNothingEnum>(); set => Set(value); }
		public string ToString() => Call<string>(nameof(ToString));
		public dynamic Tracking => Get<object>();
		public dynamic Underline => Get<object>();
		public dynamic VerticalScale => Get<object>();
	}
}
