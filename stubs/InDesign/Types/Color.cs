// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Color : ModelObject
	{
		public double[] ColorValue { get => Get<double[]>(); set => Set(value); }
		public dynamic Model { get => Get<object>(); set => Set((object)value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic ParentColorGroup { get => Get<object>(); set => Set((object)value); }
		public idColorSpace Space { get => Get<idColorSpace>(); set => Set(value); }
	}
}
