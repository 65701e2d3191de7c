using NetLoc;
using Paratext.Data;
using Paratext.InternalShared.ScriptureEditor;
using Paratext.SubsystemInterfaces;
using SIL.Windows.Forms.Scripture;
using Paratext.FormattedEditor;
using PtxUtils.Progress;
using SIL.Scripture;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;

namespace Paratext.Base.ScriptureEditor
{
	/// <summary>
	/// Wrapper around IScriptureEditorWithPanes that provides access to its 
	/// panes given a pane code.
	/// </summary>
	public interface UsfmPane
	{
		/// <summary>
		/// Gets the base reference passed to SetSource.
		/// </summary>
		VerseRef BaseReference { get; }
		/// <summary>
		/// Gets or sets the Reference, typically corresponding to the cursor.
		/// </summary>
		VerseRef Reference { get; set; }
		/// <summary>
		/// Occurs when the Reference at the current selection changes.
		/// </summary>
		event EventHandler ReferenceChanged;

		/// <summary>
		/// Gets a value indicating if a reformatting is taking place on this pane.
		/// </summary>
		bool ReformattingInProgress { get; }
		/// <summary>
		/// Gets or sets the Usfm in the pane. USFM as a string.
		/// Might be null if never set.
		/// </summary>
		object Usfm { get; set; }
		/// <summary>
		/// Gets or sets the Usx in the pane.  For a read/write pane, should match the Usfm.
		/// If this is a read/write pane, setting this without also setting the Usfm will probably have no effect.
		/// Should always returns an XmlDocument (which is the only result which will be accepted
		/// when setting the property).
		/// </summary>
		XmlDocument LoadedUsx { get; set; }
		/// <summary>
		/// Maps block GUIDs in the source XML to their annotations, so they can be reapplied after
		/// reformatting.
		/// </summary>
		Dictionary<string, Annotation> LastAnnotationsMap { get; set; }

		/// <summary>
		/// Switch from a read-only pane to a read/write pane or back.
		/// </summary>
		/// <param name="source">Usfm as a string or Usx as an XmlDocument</param>
		/// <param name="properties">Select what you want the resultant pane to look like
		/// (read/write) and how and when other properties get set. If there is a read/write version
		/// of this pane, then the following "non-pending" values must be set correctly
		/// basedOnText"BasedOnText" (and if not set because it is null, that will be
		/// an error) and Verse usfm (if null, will not give an error).</param>
		/// <param name="properties.readWrite">desired read/write status</param>
		/// <param name="properties.useStylesheets">true to ensure Annotations and stylesheet attributes
		///		are in the resultant pane, false to remove them</param>
		/// <param name="properties.updateNow">true to reformat now, false to format after the
		/// next return to the event loop (e.g. to wait until we know other values have been set)</param>
		/// <param name="annotationsMap">if not null, this corresponds to the Annotation for the block having
		/// the corresponding GUID in the source XML so annotations can be reapplied if required.</param>
		void SetSource(object source, FormattedEditorControl.SetSourceProperties properties, XmlDocument convertedUsx = null, Dictionary<string, Annotation> annotationsMap = null);

		/// <summary>
		/// Occurs when the pane changes its Usfm.
		/// </summary>
		event EventHandler UsfmChanged;
		
		/// <summary>
		/// Returns the collection of selected offsets without changing Selection.
		/// </summary>
		ScriptureSelection Selection { get; }

		/// <summary>
		/// Sets the Selection in this pane without altering focus.
		/// </summary>
		/// <param name="offset">zero based offset into the verse's text OR
		/// if negative, this will be interpreted as the start of a footnote; the pane will push
		/// a FootnoteSelectionContext, and if needed, open the footnote pane.</param>
		/// <param name="length">zero based length of the selection; zero results in a caret</param>
		/// <param name="verseRef">will SetReference, including moving to the appropriate verse if needed</param>
		/// <param name="allowPaneFocus"></param>
		/// <param name="scrollIntoView">Whether to scroll the selection into view. Note: If the selection is outside of
		/// the current pane, it won't be scrolled into view as the pane will scroll to the reference.</param>
		/// <returns>false if pane needed to scroll or the reference was invalid; true otherwise</returns>
		bool SetSelection(VerseRef verseRef, int offset, int length, bool allowPaneFocus,
			bool scrollIntoView);

		/// <summary>
		/// Scrolls the current selection into view
		/// </summary>
		void ScrollSelectionIntoView();

		/// <summary>
		/// Select the item with the given GUID and scrolls it into view. Note: Only works for search results currently.
		/// </summary>
		/// <returns>false if the item could not be selected.</returns>
		/// <param name="guid">identifies the item to be selected</param>
		bool SelectItemByGuid(Guid guid, bool atStart = true);

		/// <summary>
		/// Occurs when the selection changes in a pane.
		/// </summary>
		event EventHandler SelectionChanged;

		/// <summary>
		/// 	Sets the focus to this pane.
		/// </summary>
		void SetFocus();

		/// <summary>
		/// Raised when the Pane wants to notify ScriptureEditor that it's focus has changed, 
		/// causing it to change SiblingDispatchers.
		/// </summary>
		event EventHandler<FocusNotifyEventArgs> FocusNotify;
	}
}
