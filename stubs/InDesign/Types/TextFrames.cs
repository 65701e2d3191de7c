// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextFrames : ObjectCollection<TextFrame>
	{
		public object Add(object arg1, object arg2, object arg3) => Call<object>(nameof(Add));
	}
}
