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

		/// <summary>Raised before a read-only editor refuses or follows something (a listener may block it).</summary>
		public delegate void ReadonlyEnforcedDelegate(object sender, ReadonlyEnforcedEventArgs e);

		/// <summary>
		/// True for an event that would change the text: a key press of a character, or a key down of
		/// Enter, Backspace or Delete, or of Ctrl+X / Ctrl+V.
		/// </summary>
		public static bool IsEditEvent(IHTMLEventObj e)
		{
			if (e == null)
				return false;
			if (e.EventType == "keypress")
				return !e.CtrlKey && !e.AltKey && e.keyCode >= 32 || e.keyCode == 13;
			if (e.EventType != "keydown")
				return false;
			return e.keyCode == 13 || e.keyCode == 8 || e.keyCode == 46 || (e.CtrlKey && !e.AltKey && (e.keyCode == 'X' || e.keyCode == 'V'));
		}
	}

	/// <summary>What a read-only editor is about to enforce; a listener sets EventBlocked to stop it.</summary>
	public class ReadonlyEnforcedEventArgs : EventArgs
	{
		public ReadonlyEnforcedEventArgs(bool followingLink)
		{
			FollowingLink = followingLink;
		}

		public bool FollowingLink { get; }

		public bool EventBlocked { get; set; }
	}

	/// <summary>An editor of formatted text: the HTML editor it hosts, and the events around a reformatting of its text.</summary>
	public class FormattedEditorControl : UserControl
	{
		/// <summary>How SetSource takes a new text.</summary>
		[Flags]
		public enum SetSourceProperties
		{
			None = 0,
			/// <summary>The change is the user's edit (it can be undone and makes the text modified).</summary>
			IsUserEdit = 1,
		}

		public FormattedEditorControl()
		{
			HtmlEditor = CreateHtmlEditor();
			HtmlEditor.Dock = DockStyle.Fill;
			Controls.Add(HtmlEditor);
		}

		public HtmlEditorAdaptor HtmlEditor { get; }

		/// <summary>Creates the HTML editor the control hosts (called by the constructor).</summary>
		protected virtual HtmlEditorAdaptor CreateHtmlEditor() => new HtmlEditorAdaptor();

		/// <summary>Whether the user may change the text shown.</summary>
		public virtual bool UserCanEdit => HtmlEditor.IsDesignMode;

		/// <summary>Whether the editor holds the write lock of the text it shows.</summary>
		public virtual bool LockHeld => true;

		/// <summary>Rebuilds the text shown from its source after the delay (milliseconds).</summary>
		public virtual void ReformatLater(int delay = 0)
		{
		}

		public virtual bool Paste() => HtmlEditor.Paste();

		/// <summary>Raised before and after the control rebuilds its text (which moves the focus).</summary>
		public event EventHandler BeforeReformat;
		public event EventHandler AfterReformat;

		protected void OnBeforeReformat() => BeforeReformat?.Invoke(this, EventArgs.Empty);

		protected void OnAfterReformat() => AfterReformat?.Invoke(this, EventArgs.Empty);
	}
}
