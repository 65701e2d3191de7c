// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class BookContent : ModelObject
	{
		public dynamic Date => Get<object>();
		public dynamic DocumentPageRange => Get<object>();
		public string FullName => Get<string>();
		public void Move(idLocationOptions arg1, BookContent arg2) => Record(nameof(Move));
		public string Name => Get<string>();
		public string Size => Get<string>();
	}
}
