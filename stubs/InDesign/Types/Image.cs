// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Image : Graphic
	{
		public double[] GeometricBounds { get => Get<double[]>(); set => Set(value); }
		public Link ItemLink => Get<Link>();
		public dynamic Profile => Get<object>();
		public dynamic Space => Get<object>();
	}
}
