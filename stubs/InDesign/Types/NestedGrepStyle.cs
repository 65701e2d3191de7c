// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class NestedGrepStyle : ModelObject
	{
		public object AppliedCharacterStyle { get => Get<object>(); set => Set(value); }
		public object GrepExpression { get => Get<object>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
	}
}
