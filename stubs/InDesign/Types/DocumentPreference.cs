// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class DocumentPreference : ModelObject
	{
		public dynamic ColumnDirection { get => Get<object>(); set => Set((object)value); }
		public bool CreatePrimaryTextFrame { get => Get<bool>(); set => Set(value); }
		public double DocumentBleedTopOffset { get => Get<double>(); set => Set(value); }
		public bool DocumentBleedUniformSize { get => Get<bool>(); set => Set(value); }
		public bool FacingPages { get => Get<bool>(); set => Set(value); }
		public dynamic Intent { get => Get<object>(); set => Set((object)value); }
		public idPageBindingOptions PageBinding { get => Get<idPageBindingOptions>(); set => Set(value); }
		/// <summary>
		/// Typed as double in this stub, while the host also accepts a measurement string such as
		/// "210mm" for page height and width.
		/// </summary>
		public double PageHeight { get => Get<double>(); set => Set(value); }
		public idPageOrientation PageOrientation { get => Get<idPageOrientation>(); set => Set(value); }
		public dynamic PageSize { get => Get<object>(); set => Set((object)value); }
		public double PageWidth { get => Get<double>(); set => Set(value); }
		public dynamic StartPageNumber { get => Get<object>(); set => Set((object)value); }
	}
}
