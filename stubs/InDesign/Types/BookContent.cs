// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class BookContent : ModelObject
	{
		public object Date { get => Get<object>(); set => Set(value); }
		public void Delete() => Record(nameof(Delete));
		public object DocumentPageRange { get => Get<object>(); set => Set(value); }
		public string FullName { get => Get<string>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public void Move(idLocationOptions arg1, BookContent arg2) => Record(nameof(Move));
		public string Name { get => Get<string>(); set => Set(value); }
		public string Size { get => Get<string>(); set => Set(value); }
	}
}
