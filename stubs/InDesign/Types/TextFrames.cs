// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextFrames : ObjectCollection<TextFrame>
	{
		public TextFrame Add(object arg1, idLocationOptions arg2, object arg3 = null) => Call<TextFrame>(nameof(Add));
	}
}
