// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MetadataPreference : ModelObject
	{
		public void CreateContainerItem(string arg1, string arg2, int arg3, idContainerType arg4) => Record(nameof(CreateContainerItem));
		public string GetProperty(string arg1, string arg2) => Call<string>(nameof(GetProperty));
		public void SetProperty(string arg1, string arg2, string arg3) => Record(nameof(SetProperty));
	}
}
