// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TransformAttributeOption : ModelObject
	{
		public double TransformAttrHeight { get => Get<double>(); set => Set(value); }
		public double TransformAttrWidth { get => Get<double>(); set => Set(value); }
	}
}
