// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class StoryPreference : ModelObject
	{
		public int FrameType { get => Get<int>(); set => Set(value); }
		public bool OpticalMarginAlignment { get => Get<bool>(); set => Set(value); }
		public dynamic OpticalMarginSize { get => Get<object>(); set => Set((object)value); }
		public idStoryDirectionOptions StoryDirection { get => Get<idStoryDirectionOptions>(); set => Set(value); }
		public idHorizontalOrVertical StoryOrientation { get => Get<idHorizontalOrVertical>(); set => Set(value); }
	}
}
