// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class BookContent : ModelObject
	{
		public dynamic DocumentPageRange { get => Get<object>(); set => Set((object)value); }
		public string FullName { get => Get<string>(); set => Set(value); }
	}
}
