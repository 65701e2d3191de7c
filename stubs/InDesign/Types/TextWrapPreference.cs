// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextWrapPreference : ModelObject
	{
		public object ApplyToMasterPageOnly { get => Get<object>(); set => Set(value); }
		public object ContourOptions { get => Get<object>(); set => Set(value); }
		public object Inverse { get => Get<object>(); set => Set(value); }
		public object Paths { get => Get<object>(); set => Set(value); }
		public Preferences Preferences { get => Get<Preferences>(); set => Set(value); }
		public idTextWrapModes TextWrapMode { get => Get<idTextWrapModes>(); set => Set(value); }
		public object TextWrapOffset { get => Get<object>(); set => Set(value); }
		public object TextWrapSide { get => Get<object>(); set => Set(value); }
	}
}
