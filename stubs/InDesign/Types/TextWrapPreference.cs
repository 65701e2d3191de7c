// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextWrapPreference : ModelObject
	{
		public object ApplyToMasterPageOnly => Get<object>();
		public object ContourOptions => Get<object>();
		public object Inverse => Get<object>();
		public object Paths => Get<object>();
		public Preferences Preferences => Get<Preferences>();
		public idTextWrapModes TextWrapMode { get => Get<idTextWrapModes>(); set => Set(value); }
		public object TextWrapOffset { get => Get<object>(); set => Set(value); }
		public object TextWrapSide => Get<object>();
	}
}
