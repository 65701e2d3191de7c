// Replacement of outside code: the controls that show and edit formatted (HTML) text, written from their
// callers in this repo (011 JobSpecificationsForm: the template summary tab, which only places and sizes it;
// 005 KeyboardHelper: FormattedEditorControl.HtmlEditor, BeforeReformat, AfterReformat, ReadOnlyEditHandler).
// Plain stand-in: the formatted Scripture editor is not rebuilt; the control hosts the HTML editor.
using System;
using System.Windows.Forms;
using quavitra;

namespace Paratext.FormattedEditor
{
	/// <summary>A read-only view of formatted text.</summary>
	public class HtmlDisplayControl : Control
	{
	}

	/// <summary>How a read-only editor behaves.</summary>
	public static class ReadOnlyEditHandler
	{
		/// <summary>Switches from an input-method keyboard to the default one (set by the keyboard handling at start-up).</summary>
		public static Action DeactiveIMEKeyboard { get; set; }
	}

	/// <summary>An editor of formatted text: the HTML editor it hosts, and the events around a reformatting of its text.</summary>
	public class FormattedEditorControl : UserControl
	{
		public FormattedEditorControl()
		{
			HtmlEditor = new HtmlEditorAdaptor { Dock = DockStyle.Fill };
			Controls.Add(HtmlEditor);
		}

		public HtmlEditorAdaptor HtmlEditor { get; }

		/// <summary>Raised before and after the control rebuilds its text (which moves the focus).</summary>
		public event EventHandler BeforeReformat;
		public event EventHandler AfterReformat;
	}
}
