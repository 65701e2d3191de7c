namespace Paratext.InternalShared.ScriptureEditor
{
	/// <summary>
	/// Category values that affect how certain annotation categories are shown in Study Bible mode
	/// per Paratext.Data.ScrText.SecondTextOption
	/// </summary>
	public enum SecondaryViewCategories
	{
		/// <summary>
		/// Use normal settings for annotation handling
		/// </summary>
		Normal = 0,

		/// <summary>
		/// Allow notes to be displayed (usually they are not allowed at all)
		/// </summary>
		Notes = 1,

		/// <summary>
		/// Allow sidebars to be displayed (usually they are not allowed at all)
		/// </summary>
		Sidebars = 2,
	}
}
