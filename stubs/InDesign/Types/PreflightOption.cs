// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class PreflightOption : ModelObject
	{
		public bool PreflightOff { get => Get<bool>(); set => Set(value); }
	}
}
