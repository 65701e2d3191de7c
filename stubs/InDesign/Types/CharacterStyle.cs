// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class CharacterStyle : ModelObject
	{
		public object AppliedFont { get => Get<object>(); set => Set(value); }
		public object AppliedLanguage { get => Get<object>(); set => Set(value); }
		public CharacterStyle BasedOn { get => Get<CharacterStyle>(); set => Set(value); }
		public int BaselineShift { get => Get<int>(); set => Set(value); }
		public object Capitalization { get => Get<object>(); set => Set(value); }
		public object CharacterAlignment { get => Get<object>(); set => Set(value); }
		public object CharacterDirection { get => Get<object>(); set => Set(value); }
		public object DigitsType { get => Get<object>(); set => Set(value); }
		public CharacterStyle Duplicate() => Call<CharacterStyle>(nameof(Duplicate));
		public idNothingEnum FillColor { get => Get<idNothingEnum>(); set => Set(value); }
		public object FontStyle { get => Get<object>(); set => Set(value); }
		public int HorizontalScale { get => Get<int>(); set => Set(value); }
		public object Imported { get => Get<object>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public object KerningMethod { get => Get<object>(); set => Set(value); }
		public object Leading { get => Get<object>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public object NoBreak { get => Get<object>(); set => Set(value); }
		public double PointSize { get => Get<double>(); set => Set(value); }
		public object Position { get => Get<object>(); set => Set(value); }
		public object StrikeThru { get => Get<object>(); set => Set(value); }
		public idNothingEnum StrokeColor { get => Get<idNothingEnum>(); set => Set(value); }
		public string ToString() => Call<string>(nameof(ToString));
		public object Tracking { get => Get<object>(); set => Set(value); }
		public object Underline { get => Get<object>(); set => Set(value); }
		public object VerticalScale { get => Get<object>(); set => Set(value); }
	}
}
