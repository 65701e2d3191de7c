using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using Adaptor;
using Paratext.Base.ScriptureEditor;
using Paratext.Data;
using Paratext.Data.StudyBible;
using quavitra;
using SIL.Scripture;

namespace Paratext.Base.StudyBible
{
	/// <summary>
	/// The study-Bible work of the editor that needs the page: finding the element that shows an addition,
	/// cutting and approving additions, new paragraph additions, and reporting additions that do not fit.
	/// An element shows an addition when it has an "attachmentId" attribute (the addition's id) and a
	/// "usfmModify_..." class; it can be edited unless its class says "readonly".
	/// </summary>
	public static class StudyBibleUtilsUI
	{
		private const int contextLength = 20;

		/// <summary>The element showing the addition that holds <paramref name="element"/>; null when it is outside every addition.</summary>
		public static IHTMLElement GetStudyBibleAdditionElement(IHTMLElement element, bool editableOnly = false)
		{
			for (var e = element; e != null; e = e.parentElement)
			{
				var id = e.GetAttribute("attachmentId", 0);
				if (id == DBNull.Value || (e.className ?? "").IndexOf("usfmModify_", StringComparison.Ordinal) < 0)
					continue;
				return editableOnly && (e.className ?? "").Contains("readonly") ? null : e;
			}
			return null;
		}

		/// <summary>True when the element is within an addition that can be edited: gives the addition's id and the id of the element showing it.</summary>
		public static bool IsEditableElementStudyBibleAddition(IHTMLElement element, out Guid additionId, out string elementId)
		{
			additionId = Guid.Empty;
			elementId = null;
			var additionElement = GetStudyBibleAdditionElement(element, true);
			if (additionElement == null || !Guid.TryParse(additionElement.GetAttribute("attachmentId", 0).ToString(), out additionId))
				return false;
			elementId = additionElement.id;
			return true;
		}

		/// <summary>
		/// Cuts the addition the selection is in (it is pasted at the next paste); false when the selection is
		/// not in an addition, so an ordinary cut is done.
		/// </summary>
		public static bool HandleCut(UsfmSinglePaneControl pane, IHtmlEditorAdaptor htmlEditor)
		{
			var range = HtmlUtilities.GetSelection(htmlEditor.HtmlDocument2);
			if (range == null || !(pane.Usfm is StudyBibleSourceObject source))
				return false;
			HtmlUtilities.GetStartPointer(range).CurrentScope(out IHTMLElement scope);
			if (!IsEditableElementStudyBibleAddition(scope, out Guid additionId, out _))
				return false;
			var addition = source.Additions.FirstOrDefault(a => a.Guid == additionId && !a.Deleted);
			if (addition == null)
				return false;
			pane.ScriptureText.StudyBibleOperations.AdditionBeingCut = addition;
			pane.ReformatNow();
			return true;
		}

		/// <summary>Accepts where a disconnected addition now stands: it is connected there from now on.</summary>
		public static void ApproveDisconnectedEntry(ScrText scrText, List<UsfmModify> additions, DisconnectEntry disconnectedEntry)
		{
			scrText.StudyBibleOperations.ApproveDisconnect(disconnectedEntry);
			int index = additions.FindIndex(a => a.Guid == disconnectedEntry.Addition.Guid);
			if (index >= 0)
				additions[index] = disconnectedEntry.Addition;
		}

		/// <summary>A new (empty) paragraph addition attached where the selection is; null when there is no selection.</summary>
		public static UsfmModify CreateNewParagraphAtSelection(ScrText scrText, UsfmSelection usfmSelection, ScriptureSelection selection)
		{
			if (usfmSelection == null || selection == null)
				return null;
			var attachment = new UsfmAttachment(AttachmentType.Paragraph, selection.VerseRef)
			{
				BeforeContext = Tail(usfmSelection.Before),
				AfterContext = Head(usfmSelection.Selection + usfmSelection.After)
			};
			return new UsfmModify(Guid.NewGuid(), ModificationType.AddParagraph, attachment, "");
		}

		/// <summary>Reports an addition that could not be laid over the text at its attachment point.</summary>
		public static void ReportStudyBibleException(ScrText scrText, bool singleChapter, VerseRef verseRef,
			List<UsfmModify> usfmModifys, UsfmModify modify, string errorString, VerseTokens verseTokens)
		{
			Trace.TraceError("Study Bible addition {0} ({1}) of {2} could not be attached at {3}{4}: {5} ({6} additions in the chapter, {7} tokens in the verse)",
				modify?.Guid, modify?.Type, scrText?.Name, verseRef, singleChapter ? " (chapter)" : "", errorString,
				usfmModifys?.Count ?? 0, verseTokens?.Tokens?.Count ?? 0);
		}

		private static string Tail(string text) => text.Length <= contextLength ? text : text.Substring(text.Length - contextLength);

		private static string Head(string text) => text.Length <= contextLength ? text : text.Substring(0, contextLength);
	}
}
