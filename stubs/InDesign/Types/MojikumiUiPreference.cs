// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MojikumiUiPreference : ModelObject
	{
		public dynamic LineEndAllOneEm => Get<object>();
		public dynamic LineEndAllOneHalfEm => Get<object>();
		public dynamic LineEndPeriodOneEm => Get<object>();
		public dynamic LineEndUkeNoFloat => Get<object>();
		public dynamic OneEmIndentLineEndAllNoFloat => Get<object>();
		public dynamic OneEmIndentLineEndAllOneEm => Get<object>();
		public dynamic OneEmIndentLineEndAllOneHalfEm => Get<object>();
		public dynamic OneEmIndentLineEndPeriodOneEm => Get<object>();
		public dynamic OneEmIndentLineEndUkeNoFloat => Get<object>();
		public dynamic OneEmIndentLineEndUkeOneHalfEm => Get<object>();
		public dynamic OneOrOneHalfEmIndentLineEndAllOneEm => Get<object>();
		public dynamic OneOrOneHalfEmIndentLineEndPeriodOneEm => Get<object>();
		public dynamic OneOrOneHalfEmIndentLineEndUkeNoFloat => Get<object>();
		public dynamic OneOrOneHalfEmIndentLineEndUkeOneHalfEm => Get<object>();
		public bool ShowSimpChineseDefault { get => Get<bool>(); set => Set(value); }
		public bool ShowTradChineseDefault { get => Get<bool>(); set => Set(value); }
	}
}
