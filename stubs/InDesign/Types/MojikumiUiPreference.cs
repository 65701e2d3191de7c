// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MojikumiUiPreference : ModelObject
	{
		public object LineEndAllOneEm => Get<object>();
		public object LineEndAllOneHalfEm => Get<object>();
		public object LineEndPeriodOneEm => Get<object>();
		public object LineEndUkeNoFloat => Get<object>();
		public object OneEmIndentLineEndAllNoFloat => Get<object>();
		public object OneEmIndentLineEndAllOneEm => Get<object>();
		public object OneEmIndentLineEndAllOneHalfEm => Get<object>();
		public object OneEmIndentLineEndPeriodOneEm => Get<object>();
		public object OneEmIndentLineEndUkeNoFloat => Get<object>();
		public object OneEmIndentLineEndUkeOneHalfEm => Get<object>();
		public object OneOrOneHalfEmIndentLineEndAllOneEm => Get<object>();
		public object OneOrOneHalfEmIndentLineEndPeriodOneEm => Get<object>();
		public object OneOrOneHalfEmIndentLineEndUkeNoFloat => Get<object>();
		public object OneOrOneHalfEmIndentLineEndUkeOneHalfEm => Get<object>();
		public bool ShowSimpChineseDefault { get => Get<bool>(); set => Set(value); }
		public bool ShowTradChineseDefault { get => Get<bool>(); set => Set(value); }
	}
}
