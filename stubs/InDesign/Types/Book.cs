// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Book : ModelObject
	{
		public bool AutomaticPagination { get => Get<bool>(); set => Set(value); }
		public BookContents BookContents => Get<BookContents>();
		public void Close(idSaveOptions arg1, string arg2, string arg3, bool arg4) => Record(nameof(Close));
		public string FilePath { get => Get<string>(); set => Set(value); }
		public string FullName { get => Get<string>(); set => Set(value); }
		public bool Modified { get => Get<bool>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public void Save(object arg1 = null, object arg2 = null, bool arg3 = default) => Record(nameof(Save));
		public dynamic Saved { get => Get<object>(); set => Set((object)value); }
		public dynamic StyleSourceDocument { get => Get<object>(); set => Set((object)value); }
		public object UpdateAllNumbers() => Call<object>(nameof(UpdateAllNumbers));
	}
}
