// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class CharacterStyle : ModelObject
	{
		public object AppliedFont { get => Get<object>(); set => Set(value); }
		public object AppliedLanguage => Get<object>();
		public CharacterStyle BasedOn { get => Get<CharacterStyle>(); set => Set(value); }
		public int BaselineShift { get => Get<int>(); set => Set(value); }
		public object Capitalization => Get<object>();
		public object CharacterAlignment => Get<object>();
		public object CharacterDirection => Get<object>();
		public object DigitsType => Get<object>();
		public CharacterStyle Duplicate() => Duplicated<CharacterStyle>();
		public idNothingEnum FillColor { get => Get<idNothingEnum>(); set => Set(value); }
		public object FontStyle => Get<object>();
		public int HorizontalScale { get => Get<int>(); set => Set(value); }
		public object Imported => Get<object>();
		public object KerningMethod => Get<object>();
		public object Leading => Get<object>();
		public string Name { get => Get<string>(); set => Set(value); }
		public object NoBreak => Get<object>();
		public double PointSize { get => Get<double>(); set => Set(value); }
		public object Position => Get<object>();
		public object StrikeThru => Get<object>();
		public idNothingEnum StrokeColor { get => Get<idNothingEnum>(); set => Set(value); }
		public string ToString() => Call<string>(nameof(ToString));
		public object Tracking => Get<object>();
		public object Underline => Get<object>();
		public object VerticalScale => Get<object>();
	}
}
