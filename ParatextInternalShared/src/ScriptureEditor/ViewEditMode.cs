namespace Paratext.InternalShared.ScriptureEditor
{
	/// <summary>
	/// Different edit mode options for ScriptureWebbrowser
	/// </summary>
	public enum ViewEditMode
	{
		/// <summary>
		/// Content is editable (including the chapter and verse numbers)
		/// </summary>
		Editable,

		/// <summary>
		/// Content is read-only
		/// </summary>
		ReadOnly,

		/// <summary>
		/// Content is editable, except for body verse texts (the chapter and verse numbers
		/// become read-only as well)
		/// </summary>
		BodyReadOnly,

		/// <summary>
		/// Parts of the file, like the beginning of a chapter and the headers are editable, but the main text is not
		/// </summary>
		PartiallyEditableText
	}
}
