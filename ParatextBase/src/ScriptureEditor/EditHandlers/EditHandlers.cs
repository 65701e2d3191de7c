using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Adaptor;
using Paratext.Data;
using Paratext.FormattedEditor;
using Paratext.InternalShared.ScriptureEditor;
using quavitra;

// The edit handlers' base, their manager and the context-menu handler are the formatted editor's (their callers
// import Paratext.FormattedEditor).
namespace Paratext.FormattedEditor
{
	/// <summary>
	/// Something an editor does with the keys and mouse clicks of its page: it sees each event first
	/// (<see cref="PreHandleEvent"/>) and returns S_OK when it has handled it.
	/// </summary>
	public class BasicEditHandler
	{
		protected readonly Control editorControl;
		protected readonly IHtmlEditorAdaptor htmlEditor;

		public BasicEditHandler(Control editorControl, IHtmlEditorAdaptor htmlEditor)
		{
			this.editorControl = editorControl;
			this.htmlEditor = htmlEditor;
		}

		/// <summary>Starts listening to the editor.</summary>
		public virtual void Bind()
		{
		}

		public virtual void Unbind()
		{
		}

		public virtual int PreHandleEvent(int inEvtDispId, IHTMLEventObj e) => (int)HTMLEventObjConst.S_FALSE;
	}

	/// <summary>The edit handlers of an editor: each event of the page goes to them in turn until one handles it.</summary>
	public class EditHandlerManager
	{
		private readonly List<BasicEditHandler> handlers = new List<BasicEditHandler>();

		public EditHandlerManager(IHtmlEditorAdaptor htmlEditor)
		{
			htmlEditor.HtmlEvent += (s, e) =>
			{
				foreach (var handler in handlers.ToList())
				{
					if (handler.PreHandleEvent(0, e.Event) == (int)HTMLEventObjConst.S_OK)
					{
						e.Event.CancelBubble = true;
						return;
					}
				}
			};
		}

		public void Add(BasicEditHandler handler)
		{
			handlers.Add(handler);
			handler.Bind();
		}

		public void Clear()
		{
			foreach (var handler in handlers)
				handler.Unbind();
			handlers.Clear();
		}
	}

	/// <summary>Shows a context menu that its listeners fill when the page is right-clicked.</summary>
	public class ContextMenuEditHandler : BasicEditHandler
	{
		public ContextMenuEditHandler(IHtmlEditorAdaptor editor, bool editable) : base(editor as Control, editor)
		{
			Editable = editable;
		}

		/// <summary>Whether the text of the editor may be changed (the listeners offer cut and paste then).</summary>
		public bool Editable { get; }

		public event EventHandler<CreateContextMenuEventArgs> CreateContextMenu;

		public override int PreHandleEvent(int inEvtDispId, IHTMLEventObj e)
		{
			if (e.EventType != "contextmenu")
				return (int)HTMLEventObjConst.S_FALSE;
			var menu = new ContextMenuStrip();
			CreateContextMenu?.Invoke(this, new CreateContextMenuEventArgs(menu, e));
			if (menu.Items.Count > 0)
			{
				menu.Closed += (s, a) => editorControl.BeginInvoke((Action)menu.Dispose);
				menu.Show(Cursor.Position);
			}
			return (int)HTMLEventObjConst.S_OK;
		}
	}
}

namespace Paratext.Base.ScriptureEditor.EditHandlers
{
	/// <summary>Tab moves the focus to the next control instead of into the text.</summary>
	public class TabToNextControlEditHandler : BasicEditHandler
	{
		public TabToNextControlEditHandler(Control editorControl, IHtmlEditorAdaptor htmlEditor) : base(editorControl, htmlEditor)
		{
		}

		public override int PreHandleEvent(int inEvtDispId, IHTMLEventObj e)
		{
			if (e.EventType != "keydown" || e.keyCode != (int)Keys.Tab || e.CtrlKey || e.AltKey)
				return (int)HTMLEventObjConst.S_FALSE;
			editorControl.FindForm()?.SelectNextControl(editorControl, !e.ShiftKey, true, true, true);
			return (int)HTMLEventObjConst.S_OK;
		}
	}

	/// <summary>Changes what was just typed by the project's autocorrect rules.</summary>
	public class AutoCorrectEditHandler : BasicEditHandler
	{
		private const int contextLength = 20;
		private readonly ScrText scrText;

		public AutoCorrectEditHandler(Control editorControl, ScrText scrText) : base(editorControl, (IHtmlEditorAdaptor)editorControl)
		{
			this.scrText = scrText;
		}

		public override int PreHandleEvent(int inEvtDispId, IHTMLEventObj e)
		{
			if (e.EventType != "keyup" || e.CtrlKey || e.AltKey)
				return (int)HTMLEventObjConst.S_FALSE;
			var range = HtmlUtilities.GetSelection(htmlEditor.HtmlDocument2);
			if (range == null || range.Length() != 0)
				return (int)HTMLEventObjConst.S_FALSE;
			var before = range.duplicate();
			before.moveStart("character", -contextLength);
			string text = before.text ?? "";
			if (scrText.AutoCorrect.AutoCorrect(text, text.Length, out string newText, out int newSelStart) && newText != text)
			{
				before.text = newText;
				before.collapse(false);
				before.select();
			}
			return (int)HTMLEventObjConst.S_FALSE;
		}
	}

	/// <summary>Ctrl+B and Ctrl+I switch bold and italic.</summary>
	public class BoldItalicsEditHandler : BasicEditHandler
	{
		private readonly Action toggleBold;
		private readonly Action toggleItalic;

		public BoldItalicsEditHandler(Control editorControl, Action toggleBold, Action toggleItalic)
			: base(editorControl, (IHtmlEditorAdaptor)editorControl)
		{
			this.toggleBold = toggleBold;
			this.toggleItalic = toggleItalic;
		}

		public override int PreHandleEvent(int inEvtDispId, IHTMLEventObj e)
		{
			if (e.EventType != "keydown" || !e.CtrlKey || e.AltKey || e.ShiftKey)
				return (int)HTMLEventObjConst.S_FALSE;
			if (e.keyCode == (int)Keys.B)
				toggleBold();
			else if (e.keyCode == (int)Keys.I)
				toggleItalic();
			else
				return (int)HTMLEventObjConst.S_FALSE;
			return (int)HTMLEventObjConst.S_OK;
		}
	}

	/// <summary>
	/// A space typed at the end of a paragraph is put in as a no-break space, which the page does not drop
	/// (HTML drops a plain space at the end of a line).
	/// </summary>
	public class MakeLastSpaceANonBreakingSpaceHandler : BasicEditHandler
	{
		public MakeLastSpaceANonBreakingSpaceHandler(Control editorControl) : base(editorControl, (IHtmlEditorAdaptor)editorControl)
		{
		}

		public override int PreHandleEvent(int inEvtDispId, IHTMLEventObj e)
		{
			if (e.EventType != "keypress" || e.keyCode != ' ')
				return (int)HTMLEventObjConst.S_FALSE;
			var range = HtmlUtilities.GetSelection(htmlEditor.HtmlDocument2);
			var parent = range?.parentElement();
			if (range == null || parent == null)
				return (int)HTMLEventObjConst.S_FALSE;
			var rest = range.duplicate();
			rest.collapse(false);
			rest.moveEnd("character", 1);
			if (!string.IsNullOrEmpty(rest.text) && rest.parentElement() == parent)
				return (int)HTMLEventObjConst.S_FALSE;
			range.pasteHTML("&nbsp;");
			return (int)HTMLEventObjConst.S_OK;
		}
	}

	/// <summary>A backslash typed in a pane offers the styles (markers) that may be inserted there.</summary>
	public class MarkerDropdownEditHandler : BasicEditHandler
	{
		private readonly UsfmSinglePaneControl pane;

		public MarkerDropdownEditHandler(UsfmSinglePaneControl pane, IHtmlEditorAdaptor htmlEditor) : base(pane, htmlEditor)
		{
			this.pane = pane;
		}

		/// <summary>Whether a backslash offers the markers (the study-Bible handler switches it with the selection).</summary>
		public bool Enabled { get; set; } = true;

		public override int PreHandleEvent(int inEvtDispId, IHTMLEventObj e)
		{
			if (!Enabled || e.EventType != "keypress" || e.keyCode != '\\' || !pane.UserCanEdit || pane.ScrStylesheet == null)
				return (int)HTMLEventObjConst.S_FALSE;
			var menu = new ContextMenuStrip();
			var source = new MarkerItemSource(pane.ScrStylesheet, MarkerItemSource.Modes.InsertPositionAllowed) { IncludeNotes = false };
			foreach (ScrTag tag in source.GetTags(pane.SelectionStyleTags))
				menu.Items.Add(tag.Marker + " - " + tag.Name, null, (s, a) => pane.Insert("\\" + tag.Marker + " "));
			menu.Closed += (s, a) => pane.BeginInvoke((Action)menu.Dispose);
			menu.Show(Cursor.Position);
			return (int)HTMLEventObjConst.S_OK;
		}
	}

	/// <summary>Whether the selection of an editor is in a study-Bible sidebar or study note.</summary>
	public static class InsertStudyBibleCategoryEditHandler
	{
		private static readonly string[][] regions = { new[] { "\\esb ", "\\esbe" }, new[] { "\\ef ", "\\ef*" }, new[] { "\\ex ", "\\ex*" } };

		public static bool IsInSideBarOrStudyNote(ScriptureEditorControl editor, object usfm)
		{
			string before = editor.UsfmSelection?.Before ?? "";
			return regions.Any(r =>
			{
				int start = before.LastIndexOf(r[0], StringComparison.Ordinal);
				return start >= 0 && before.IndexOf(r[1], start + r[0].Length, StringComparison.Ordinal) < 0;
			});
		}
	}
}
