using PtxUtils;
using Paratext.Data;

namespace Paratext.InternalShared.ScriptureEditor
{
	/// <summary>
	/// Generic, cross-project presentation underlying modern Paratext Annotations.
	///
	/// This interface is used by ScriptureTextBox's annotation handling and hence include presentation derived
	/// from ScriptureSelection which may not be part of an Annotation per se
	/// </summary>
	public interface Annotation
	{
		/// <summary>
		/// One way to get the selection
		/// </summary>
		ScriptureSelection ScriptureSelection { get; }

		/// <summary>
		/// Holds a reference to a ScriptureSelection that has been recalculated to include changes the user
		/// may have made to the text. In the case of words added around a BT word-level note, for example.
		/// This is used by the EditorTextBox when comparing annotation intervals to the text.
		/// </summary>
		ScriptureSelection RecalculatedScriptureSelection { get; set; }

		/// <summary>
		/// Gets the style for the annotation, which may take into account the writing system and other properties of the
		/// annotation when it is found.
		/// </summary>
		string Style { get; }

		// Not all Annotations will have Icon
		string Icon { get; }

		/// <summary>
		/// Called when an annotation is clicked
		/// </summary>
		/// <param name="button">mouse button: The mouse button that was clicked. 1 is primary, 2 is secondary and 3 is middle or wheel.</param>
		/// <param name="onIcon">onIcon: true if the click occurred on an icon</param>
		/// <param name="control">the control the mouse is over when clicked</param>
		/// <param name="point">Point where click happened</param>
		/// <returns>true if handled by annotation</returns>
		bool Click(int button, bool onIcon, object control, Coordinates point);

		/// <summary>
		/// Gets the hover text if the annotation supports it (with localization and fallback if requested)
		/// </summary>
		string HoverText { get; }
	}
}
