using System;
using System.Text.RegularExpressions;
using Adaptor;
using Paratext.FormattedEditor;
using PtxUtils;
using System.Diagnostics;
using System.Linq;
using quavitra;
using SIL.Scripture;

namespace Paratext.Base.ScriptureEditor
{
	/// <summary>
	/// Records the selection as USFM text plus up to 15 characters of context on each side. Restore
	/// then finds the same context in freshly generated USFM and reselects it.
	/// </summary>
	public class FirefoxUsfmSelectionRestorer : SelectionRestorer
	{
		private const int ContextCharCount = 15;

		private readonly string contextBefore;
		private readonly string contextAfter;
		private readonly string selection;
		private readonly ScrollPositionRestorer scrollPositionRestorer;
		/// <summary>
		/// Stays -1 when nothing was captured, and Restore then returns early. This is also what
		/// keeps Restore from touching scrollPositionRestorer when the document was not loaded.
		/// </summary>
		private readonly int selStart = -1;

		public FirefoxUsfmSelectionRestorer(IHtmlEditorAdaptor editor)
		{
			if (!editor.IsDocumentLoaded)
				return;
			scrollPositionRestorer = new ScrollPositionRestorer(editor);
			IHTMLTxtRange textRange = HtmlUtilities.GetSelection(editor.HtmlDocument2);
			if (textRange == null)
				return;
			// TE-3194: Lost place when turning into USFM after camcontent verse edit
			if (editor.HtmlDocument2?.GetBody() == null)
				return;
			UsfmSelection sel = UsfmSelection.CreateFromHtmlEditor(editor);
			if (sel == null)
				return;
			// With 40 characters before the selection, the context is characters 25 to 39. With 10
			// it is all 10.
			int startOfContextBefore = sel.Before.Length - ContextCharCount;
			if (startOfContextBefore < 0)
				startOfContextBefore = 0;
			selStart = sel.Before.Length;
			contextBefore = sel.Before.Substring(startOfContextBefore);
			contextAfter = sel.After.Substring(0, System.Math.Min(sel.After.Length, ContextCharCount));
			selection = sel.Selection;
		}

		public virtual void Restore(IHtmlEditorAdaptor editor)
		{
			const string regExKeepWhite = "\\s+";
			if (selStart == -1)
				return;
			try
			{
				string whiteSpaceCollapsedContextBefore = new Regex(regExKeepWhite).Replace(contextBefore, " ");
				// Characters dropped by collapsing whitespace runs ("a  \n b" becomes "a b", 3
				// fewer). The start estimate is pulled back by that amount.
				int initialOffsetToStart = contextBefore.Length - whiteSpaceCollapsedContextBefore.Length;
				int position = selStart - initialOffsetToStart;
				if (!contextBefore.Equals(String.Empty) || !contextAfter.Equals(String.Empty) || !selection.Equals(String.Empty))
				{
					string usfm = editor.ExecuteJavascript("getUsfmOfDocument();");
					int startOfSelection = 0;
					int endOfSelection = 0;
					// Up to 5 attempts, each moving the estimated start one character earlier but
					// never below 0. If none matches, the offsets from the last attempt are still
					// used.
					for (int retry = 0; retry <= 4; retry++)
					{
						if (retry > 0 && position > 0)
							position--;
						// The approximate position could have fallen beyond the end of the usfm text when there is a
						// paragraph at the end of the text (TE-2059).
						int approxPosition = System.Math.Min(usfm.Length, position);
						// Split the string into parts before and after the approximate position. In order to correctly
						// determine the matches at the end of those parts, if there is a white space on the splitting boundary,
						// we need to move one character so that both parts have the boundary character.
						string before1 = usfm.Substring(0, approxPosition);
						string after1 = usfm.Substring(approxPosition);
						if (char.IsWhiteSpace(before1.LastOrDefault()) && char.IsWhiteSpace(after1.FirstOrDefault()))
							after1 = after1.Substring(1);
						startOfSelection = before1.Length; // Default is to select at the nearest token.
						if (StringUtils.MatchContexts(before1 + after1, contextBefore, selection, contextAfter,
							null, ref startOfSelection, out endOfSelection))
						{
							break;
						}
					}
					editor.ExecuteJavascript($"selectUsfmOffset({startOfSelection}, {endOfSelection});");
				}
				// Runs even when all three context strings are empty.
				editor.ExecuteJavascript("moveToEditableRegion()");
				scrollPositionRestorer.Restore();
			}
			catch (Exception e)
			{
				// Any failure is only traced; the editor keeps whatever selection it had.
				Trace.TraceWarning("Select exception: " + e.Message + "\nStack trace: " + e.StackTrace);
			}
		}
	}
}
