// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextWrapPreference : ModelObject
	{
		public dynamic ApplyToMasterPageOnly => Get<object>();
		public dynamic ContourOptions => Get<object>();
		public dynamic Inverse => Get<object>();
		public dynamic Paths => Get<object>();
		public Preferences Preferences => Get<Preferences>();
		public idTextWrapModes TextWrapMode { get => Get<idTextWrapModes>(); set => Set(value); }
		public object TextWrapOffset { get => Get<object>(); set => Set(value); }
		public dynamic TextWrapSide => Get<object>();
	}
}
