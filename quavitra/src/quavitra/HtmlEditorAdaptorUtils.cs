/*
 * Provides an extension on HtmlEditorAdaptor that tells whether a bare caret, with no range
 * selected, sits directly before whitespace. Under Firefox it checks for a newline and then uses
 * the selection's context after the caret; otherwise it reads one character ahead with a DOM text
 * range.
 */
using Adaptor;

namespace quavitra
{
    public static class HtmlEditorAdaptorUtils
    {
        /// <summary>
        /// Returns false when there is no caret or a range is selected. Under Firefox, a context of
        /// anything other than exactly one character is not rejected, so it yields true.
        /// </summary>
        public static bool IsIPBeforeWhiteSpace(this HtmlEditorAdaptor uiHtmlEditor)
        {
            var selectionDetails = uiHtmlEditor.GetSelectionDetails();

            if (!selectionDetails.DoesSelectionOrInsertionPointExist() || selectionDetails.DoesSelectionRangeExist())
                return false;

            if (uiHtmlEditor.IsFirefox)
            {
                if (selectionDetails.IsIPBeforeNewLine())
                    return true;

                var contextAfter = selectionDetails.GetContextAfterSelection(1,
                    fromWordBreakRulesWithin => fromWordBreakRulesWithin,
                    thisRoutineFailsForGecko => null);
                if (contextAfter.Length == 1 && !char.IsWhiteSpace(contextAfter[0]))
                    return false;
            }
            else
            {
                var domSelection = uiHtmlEditor.HtmlDocument2.GetSelection();
                if (domSelection.SelectionType != "None")
                    return false;	// text selected

                var range = uiHtmlEditor.HtmlDocument2.GetSelection().createRange() as IHTMLTxtRange;
                if (range == null)
                    return false;

                // Extends a copy of the range by one character to read the character just after
                // the caret.
                range = range.duplicate();
                range.moveEnd("character", 1);
                var s = range.text;
                if (s == null || s.Length != 1 || !char.IsWhiteSpace(s[0]))
                    return false;	// Next ch isn't whitespace.
            }
            return true;	// Precondition: isn't text selection, and new ch will be after whitespace.
        }
    }
}
