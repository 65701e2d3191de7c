// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class NestedGrepStyle : ModelObject
	{
		public dynamic AppliedCharacterStyle { get => Get<object>(); set => Set((object)value); }
		public dynamic GrepExpression { get => Get<object>(); set => Set((object)value); }
	}
}
