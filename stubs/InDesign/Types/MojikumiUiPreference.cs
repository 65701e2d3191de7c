// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MojikumiUiPreference : ModelObject
	{
		public object LineEndAllOneEm { get => Get<object>(); set => Set(value); }
		public object LineEndAllOneHalfEm { get => Get<object>(); set => Set(value); }
		public object LineEndPeriodOneEm { get => Get<object>(); set => Set(value); }
		public object LineEndUkeNoFloat { get => Get<object>(); set => Set(value); }
		public object OneEmIndentLineEndAllNoFloat { get => Get<object>(); set => Set(value); }
		public object OneEmIndentLineEndAllOneEm { get => Get<object>(); set => Set(value); }
		public object OneEmIndentLineEndAllOneHalfEm { get => Get<object>(); set => Set(value); }
		public object OneEmIndentLineEndPeriodOneEm { get => Get<object>(); set => Set(value); }
		public object OneEmIndentLineEndUkeNoFloat { get => Get<object>(); set => Set(value); }
		public object OneEmIndentLineEndUkeOneHalfEm { get => Get<object>(); set => Set(value); }
		public object OneOrOneHalfEmIndentLineEndAllOneEm { get => Get<object>(); set => Set(value); }
		public object OneOrOneHalfEmIndentLineEndPeriodOneEm { get => Get<object>(); set => Set(value); }
		public object OneOrOneHalfEmIndentLineEndUkeNoFloat { get => Get<object>(); set => Set(value); }
		public object OneOrOneHalfEmIndentLineEndUkeOneHalfEm { get => Get<object>(); set => Set(value); }
		public bool ShowSimpChineseDefault { get => Get<bool>(); set => Set(value); }
		public bool ShowTradChineseDefault { get => Get<bool>(); set => Set(value); }
	}
}
