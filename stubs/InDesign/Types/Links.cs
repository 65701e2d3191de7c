// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Links : ObjectCollection<Link>
	{
		public object Item(int arg1) => Call<object>(nameof(Item));
	}
}
