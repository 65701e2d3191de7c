// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MojikumiUiPreference : ModelObject
	{
		public dynamic LineEndAllOneEm { get => Get<object>(); set => Set((object)value); }
		public dynamic LineEndAllOneHalfEm { get => Get<object>(); set => Set((object)value); }
		public dynamic LineEndPeriodOneEm { get => Get<object>(); set => Set((object)value); }
		public dynamic LineEndUkeNoFloat { get => Get<object>(); set => Set((object)value); }
		public dynamic OneEmIndentLineEndAllNoFloat { get => Get<object>(); set => Set((object)value); }
		public dynamic OneEmIndentLineEndAllOneEm { get => Get<object>(); set => Set((object)value); }
		public dynamic OneEmIndentLineEndAllOneHalfEm { get => Get<object>(); set => Set((object)value); }
		public dynamic OneEmIndentLineEndPeriodOneEm { get => Get<object>(); set => Set((object)value); }
		public dynamic OneEmIndentLineEndUkeNoFloat { get => Get<object>(); set => Set((object)value); }
		public dynamic OneEmIndentLineEndUkeOneHalfEm { get => Get<object>(); set => Set((object)value); }
		public dynamic OneOrOneHalfEmIndentLineEndAllOneEm { get => Get<object>(); set => Set((object)value); }
		public dynamic OneOrOneHalfEmIndentLineEndPeriodOneEm { get => Get<object>(); set => Set((object)value); }
		public dynamic OneOrOneHalfEmIndentLineEndUkeNoFloat { get => Get<object>(); set => Set((object)value); }
		public dynamic OneOrOneHalfEmIndentLineEndUkeOneHalfEm { get => Get<object>(); set => Set((object)value); }
		public bool ShowSimpChineseDefault { get => Get<bool>(); set => Set(value); }
		public bool ShowTradChineseDefault { get => Get<bool>(); set => Set(value); }
	}
}
