// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextWrapPreference : ModelObject
	{
		public dynamic ApplyToMasterPageOnly { get => Get<object>(); set => Set((object)value); }
		public dynamic ContourOptions { get => Get<object>(); set => Set((object)value); }
		public dynamic Inverse { get => Get<object>(); set => Set((object)value); }
		public dynamic Paths { get => Get<object>(); set => Set((object)value); }
		public Preferences Preferences => Get<Preferences>();
		public idTextWrapModes TextWrapMode { get => Get<idTextWrapModes>(); set => Set(value); }
		public object TextWrapOffset { get => Get<object>(); set => Set(value); }
		public dynamic TextWrapSide { get => Get<object>(); set => Set((object)value); }
		public idTextWrapModes TextWrapType { get => TextWrapMode; set => TextWrapMode = value; }
	}
}
