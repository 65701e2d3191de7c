using System;
using System.Text;
using System.Text.RegularExpressions;
using Markdig.Helpers;
using quavitra;
using Paratext.Base.StudyBible;
using Paratext.Data;
using Paratext.FormattedEditor;
using SIL.Scripture;
namespace Paratext.Base.ScriptureEditor;

/// <summary>
/// A selection in USFM, held as the text before the selection, the selection and the text after it
/// </summary>
public class UsfmSelection
{
    public readonly string Before;
    public readonly string Selection;
    public readonly string After;

    public UsfmSelection(string before, string selection, string after)
    {
        Before = before ?? string.Empty;
        Selection = selection ?? string.Empty;
        After = after ?? string.Empty;
    }

    [System.Diagnostics.CodeAnalysis.SuppressMessage("Code Quality", "IDE0068:Use recommended dispose pattern", Justification = "txtRange is not disposable")]
    // ReSharper disable once SuggestBaseTypeForParameter
    public static UsfmSelection CreateFromTextRange(IHTMLTxtRange txtRange)
    {
        return CreateFromPointers(HtmlUtilities.GetStartPointer(txtRange), HtmlUtilities.GetEndPointer(txtRange));
    }

    [System.Diagnostics.CodeAnalysis.SuppressMessage("Code Quality", "IDE0068:Use recommended dispose pattern",
        Justification = "start and end are not IDisposable")]
    public static UsfmSelection CreateFromPointers(
        // ReSharper disable once SuggestBaseTypeForParameter
        IMarkupPointer start,
        // ReSharper disable once SuggestBaseTypeForParameter
        IMarkupPointer end)
    {
       start.CurrentScope(out var startRef);

        return new UsfmSelection(
            UsfmHtmlUtilitiesUI.GetUsfmAfter(HtmlUtilities.GetStartPointer(((IHTMLDocument2) startRef.document).GetBody()), start),
            UsfmHtmlUtilitiesUI.GetUsfmAfter(start, end),
            UsfmHtmlUtilitiesUI.GetUsfmAfter(end));
    }

    /// <summary>
    /// Returns true to include the node, false to exclude it, and null to include it and check its
    /// children. The hidden and replaced prefixes must be tested before the general "usfmModify_"
    /// prefix, or they would be excluded. The note and sidebar checks only see class strings that
    /// do not start with "usfmModify_".
    /// </summary>
    internal static bool? IncludeStudyBibleAdditionsUsfmClassNameFilter(string className)
    {
        if (className == null)
        {
            return null; // By Default, include the node and check its children
        }
        if (className.StartsWith("usfmModify_hidden", System.StringComparison.Ordinal))
        {
            return true; // Include Hidden study bible addition nodes
        }

        if (className.StartsWith("usfmModify_replaced", System.StringComparison.Ordinal))
        {
            return true; // Include Replaced study bible addition nodes
        }

        if (className.StartsWith("usfmModify_", System.StringComparison.Ordinal))
        {
            return false; // Other Study Bible nodes are not to be included
        }

        if (className.Contains("usfmModify_note"))
        {
            return false; // Ignore everything inside a study bible note, we don't want to incorporate the text into the verse text
        }

        if (className.Contains("usfmModify_sidebar"))
        {
            return false; // Ignore everything inside a study bible sidebar, we don't want to incorporate the text into the verse text
        }

        return null; // By Default, include the node and check its children
    }

    public static UsfmSelection StudyBibleCreateFromPointers(
        IMarkupPointer start,
        IMarkupPointer end,
        IMarkupPointer? documentStart = null,
        IMarkupPointer? documentEnd = null)
    {
        start.CurrentScope(out var scope);
        start.CurrentScope(out var scopeForAdditionCheck);
        if (StudyBibleUtilsUI.IsEditableElementStudyBibleAddition(scopeForAdditionCheck,
                out var studyBibleAdditionId,
                out var studyBibleAdditionType))
        {
            // For the case where selection is within a study bible addition node
            // We'll use the node boundaries as our document boundaries for getting
            // the USFM before and after the selection
           IHTMLElement selectableBibleAddition = StudyBibleUtilsUI.GetStudyBibleAdditionElement(scopeForAdditionCheck!, true);

            // Inside an addition, the element bounds act as the document bounds. No class filter
            // is applied and double spaces are kept here.
            var preSelectionUSFM = UsfmHtmlUtilitiesUI.GetUsfmAfter(
                HtmlUtilities.GetStartPointer(selectableBibleAddition), start);
            var selectedUSFM = UsfmHtmlUtilitiesUI.GetUsfmAfter(start, end);
            var postSelectionUSFM = UsfmHtmlUtilitiesUI.GetUsfmAfter(
                end, HtmlUtilities.GetEndPointer(selectableBibleAddition));

            return new StudyBibleUsfmSelection(
                new UsfmSelection(
                    preSelectionUSFM,
                    selectedUSFM,
                    postSelectionUSFM),
                studyBibleAdditionId,
                studyBibleAdditionType!,
                (uint)preSelectionUSFM.Length);
        }

        // All other sections of the verse will be relative to the document boundaries
        // as determined by the editor. After allowing for study bible additions.
        documentStart ??= HtmlUtilities.GetStartPointer(((IHTMLDocument2)scope.document).GetBody());

            // document start -> selection start
            var preSelection = UsfmHtmlUtilitiesUI.GetUsfmAfter(documentStart, start, IncludeStudyBibleAdditionsUsfmClassNameFilter);
            // A single pass halves runs of spaces: three spaces become two. Selection is not
            // collapsed.
            preSelection = preSelection.Replace("  ", " ");
            // selection start -> selection end
            var selection = UsfmHtmlUtilitiesUI.GetUsfmAfter(start, end, IncludeStudyBibleAdditionsUsfmClassNameFilter);
            // selection end -> document end
            var  postSelection = UsfmHtmlUtilitiesUI.GetUsfmAfter(end, documentEnd, IncludeStudyBibleAdditionsUsfmClassNameFilter);  // A null documentEnd sets the bounds of search to end of the document
            postSelection = postSelection.Replace("  ", " ");
        return new UsfmSelection(preSelection, selection, postSelection);
    }

    public static UsfmSelection? CreateFromHtmlEditor(Adaptor.IHtmlEditorAdaptor htmlEditor)
    {
        // When there is no range, the script gets a new empty range instead of failing.
        var result = htmlEditor.ExecuteJavascriptThatReturnsJSObject(
            "getUsfmSelection(((window.getSelection().rangeCount > 0 && window.getSelection().getRangeAt(0)) || document.createRange()), null);",
            new[] {
                new Tuple<String, Type>("before", typeof(String)),
                new Tuple<String, Type>("selection", typeof(String)),
                new Tuple<String, Type>("after", typeof(String))
            });

        // A null script result gives no selection, not an exception.
        if (result == null)
            return null;

        return new UsfmSelection((String)result["before"], (String)result["selection"], (String)result["after"]);
    }

    /// <summary>
    /// Creat a study bible usfm selection from the rich text editor
    /// </summary>
    /// <exception cref="ArgumentException">If there is a problem with the selection</exception>
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Code Quality", "IDE0068:Use recommended dispose pattern", Justification = "range is not disposable (interop)")]
    public static UsfmSelection StudyBibleCreateFromHtmlEditor(Adaptor.IHtmlEditorAdaptor htmlEditor)
    {
        var selection = HtmlUtilities.GetSelection(htmlEditor.HtmlDocument2);
        if (selection is null)
        {
            throw new ArgumentException("No range selected");
        }

        var start = HtmlUtilities.GetStartPointer(selection);
        var end = HtmlUtilities.GetEndPointer(selection);
        return StudyBibleCreateFromPointers(start, end);
    }

    /// <summary>
    /// Create a UsfmSelection from a UsfmPane
    /// </summary>
    /// <param name="usfmPane">the UsfmPane</param>
    /// <param name="scrText">the scrtext</param>
    /// <returns>a UsfmSelection based on the UsfmPane, or null if there is no selection</returns>
    public static UsfmSelection? CreateFromUsfmPane(UsfmPane usfmPane, ScrText scrText)
    {
        if (( usfmPane == null ) || ( usfmPane.Usfm == null ))
            return null;

        // Line breaks become single spaces so that offsets match the selected text, which gets the
        // same replacement below.
        var usfmStr = usfmPane.Usfm.ToString().Replace("\r\n", " ");
        var selection = usfmPane.Selection;
        var usfmTokens = UsfmToken.Tokenize(scrText, usfmPane.BaseReference.BookNum, usfmStr);
        var before = new StringBuilder();
        var after = new StringBuilder();
        var state = new ScrParserState(scrText, usfmPane.BaseReference);
        var afterSelection = false;
        for (var i = 0; i < usfmTokens.Count; ++i)
        {
            state.UpdateState(usfmTokens, i);
            // Once a token's state reaches the selected verse, every later token goes to after,
            // even if the verse reference changes again.
            if (state.VerseRef.Equals(selection.VerseRef))
                afterSelection = true;
            if (!afterSelection)
                before.Append(usfmTokens[i].ToUsfm());
            else
                after.Append(usfmTokens[i].ToUsfm());
        }

        // UsfmPane.Selection stores selectionStart on a per-verse basis. But UsfmSelection requires selectionStart on a per-book basis.
        // Fortunately, we can calculate before - after during the UsfmPane -> UsfmSelection conversion using the abovementioned loop.
        // So we'll just apply the VerseOffset adjustment here. Assumes 'before' and 'after' both consist of USFM fragments on loop completion.
        var selectionStart = Math.Min(after.Length, selection.StartPosition); // Prevent index out of range errors (shouldn't really happen though)
        var userSelection = "";
        if (selection.SelectedText != "")
        {
            // The UsfmPane normally stores selected text with normalized USFM
            // and it writes the selected text into the overall normalized USFM for the pane.
            // We need to break out the normalized selected text into a separate string with
            // its own normalized version so that we can later identify it
            // within the overall normalized USFM.
            userSelection = UsfmToken.NormalizeUsfm(scrText.ScrStylesheet(state.VerseRef.BookNum), selection.SelectedText, scrText.Language.RightToLeft, scrText);

            // Since we're a GUI-agnostic method, the USFM is normalized with line breaks as "\r\n" instead
            // of the native encoding. For GUI purposes, this fine. But other clients (ex: USX analysis) of UsfmSelection
            // CreateFromUsfmPane do need the native line break encoding. So replace here.
            userSelection = userSelection.Replace("\r\n", " ");

            // Furthermore, since the FormattedEditor can't properly display some trailing spaces,
            // it filters some out, and the USFM will not contain them.
            if (!selection.SelectedText.EndsWith(" ") && userSelection.EndsWith(" "))
                userSelection = userSelection.Substring(0, userSelection.Length - 1);
        }
        var selectionLength = userSelection.Length;

        // Make sure that selectionLength does not make us go past the end of 'after,'
        // which could sometimes happen if the selected text contains section heading tags.
        if (selectionStart + selectionLength > after.Length)
            selectionLength = after.Length - selectionStart;

        // Worked example: with after "\v 3 In the beginning", StartPosition 5 and userSelection
        // "In", Before gains "\v 3 ", Selection is "In" and After is " the beginning".
        return new UsfmSelection(before + after.ToString(0, selectionStart), after.ToString(selectionStart, selectionLength), after.ToString().Substring(selectionStart + selectionLength));
    }

    public static void ApplyToUsfmPane(UsfmSelection usfmSelection, UsfmPane usfmPane, ScrText scrText)
    {
        // The pane content is replaced as a user edit before the selection is set, because the
        // offsets refer to the new content.
        string newContents;
        ScriptureSelection newSelection;
        usfmSelection.ConvertToScriptureSelection(scrText, usfmPane.BaseReference, out newContents, out newSelection);
        usfmPane.SetSource(newContents, FormattedEditorControl.SetSourceProperties.IsUserEdit);
        usfmPane.SetSelection(newSelection.VerseRef, newSelection.StartPosition, newSelection.SelectedText.Length, true, true);
    }

    public void ConvertToScriptureSelection(ScrText scrText, VerseRef baseVerseRef, out string usfm, out ScriptureSelection scriptureSelection)
    {
        // Need to call this function so that the Before, Selection, and After strings can be tokenized again.
        // Some usfm characters like '\n' need to be represented in their markup form for Tokenizing to work correctly.
        var before = UsfmToken.AddDirectionMarksAsNeeded(Before, scrText.RightToLeft, scrText);
        // After gets no direction marks. Only Before and Selection feed the offset and the
        // selected text.
        var selection = UsfmToken.AddDirectionMarksAsNeeded(Selection, scrText.RightToLeft, scrText);

        var usfmTokens = UsfmToken.Tokenize(scrText, baseVerseRef.BookNum, before);
        var state = new ScrParserState(scrText, baseVerseRef);
        for (var i = 0; i < usfmTokens.Count; i++)
            state.UpdateState(usfmTokens, i);
        // update the verseOffset to the end of the historical content
        if (usfmTokens.Count > 0)
            state.VerseOffset += usfmTokens[usfmTokens.Count - 1].ToUsfm().Length;

        usfm = UsfmToken.NormalizeUsfm(scrText, baseVerseRef.BookNum, before + selection + After);

        // The selected text includes any added direction marks, so its length is what
        // ApplyToUsfmPane selects.
        scriptureSelection = new ScriptureSelection(state.VerseRef, selection, state.VerseOffset);
    }

    #region Modify selection

    /// <summary>Removes white space at the start of Selection, adding it to the end of Before</summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1820:TestForEmptyStringsUsingStringLength", Justification = "Trim is much more readable")]
    public UsfmSelection TrimStart()
    {
        // Example: Selection "  word" with Before "a" gives Before "a  " and Selection "word".
        // With no leading white space, this same instance is returned.
        var trimmedSelection = Selection.TrimStart();
        return trimmedSelection.Length < Selection.Length
            ? new UsfmSelection(Before + Selection.Substring(0, Selection.Length - trimmedSelection.Length), trimmedSelection, After)
            : this;
    }

    /// <summary>Removes white space at the end of Selection, adding it to the beginning of After</summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1820:TestForEmptyStringsUsingStringLength", Justification = "Trim is much more readable")]
    public UsfmSelection TrimEnd()
    {
        var trimmedSelection = Selection.TrimEnd();
        return trimmedSelection.Length < Selection.Length
            ? new UsfmSelection(Before, trimmedSelection, Selection.Substring(trimmedSelection.Length) + After)
            : this;
    }

    /// <summary>Removes punctuation and white space at the end of Selection, adding it to the beginning of After.
    ///Contrasted from TrimEnd, which only removes the white space.</summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1820:TestForEmptyStringsUsingStringLength", Justification = "Trim is much more readable")]
    public UsfmSelection TrimEndWhiteSpaceAndPunctuation(CharacterCategorizer categorizer)
    {
        // Example: Selection "word, " keeps 4 characters and ", " is prepended to After. An empty
        // or all-punctuation Selection becomes empty.
        var lengthToKeep = Selection.Length;

        /* Stop moving if there isn't any white space or punctuation at the end of the selection or
        * if the selection is empty */
        while (lengthToKeep > 0 &&
            (categorizer.IsPunctuation(Selection[lengthToKeep - 1]) ||
            CharHelper.IsWhitespace(Selection[lengthToKeep - 1])))
        {
            lengthToKeep--;
        }
        return lengthToKeep < Selection.Length
            ? new UsfmSelection(Before, Selection.Substring(0, lengthToKeep), Selection.Substring(lengthToKeep) + After)
            : this;
    }

    /// <summary>Examines the end of Before and the beginning of Selection for USFM markup. Moves such markup into
    /// Selection and removes it from Before or After.</summary>
    public UsfmSelection MoveOffMarker(CharacterCategorizer cc)
    {
        bool changed = false;
        var before = Before;
        var selection = Selection;
        var after = After;

        string usfmString = Before + Selection + After;

        // The regex is anchored at the start of the whole text, so only a verse marker at the very
        // beginning counts. Example: Before "\v 1", Selection " In" gives match "\v 1 " (5 > 4),
        // so Before becomes "\v 1 " and Selection shrinks by 1 to "In".
        var match = verseMarkersRegex.Match(usfmString);
        var matchLength = match.Length;
        if (match.Success && matchLength > before.Length)
        {
            before = usfmString.Substring(0, matchLength);
            selection = usfmString.Substring(matchLength, Math.Max(selection.Length - (matchLength - Before.Length), 0));
            after = usfmString.Substring(matchLength + selection.Length);

            // This early return skips all later adjustments. A StudyBibleUsfmSelection keeps its
            // own type and addition data.
            return this is StudyBibleUsfmSelection studyBibleUsfmSelection
                ? new StudyBibleUsfmSelection(before, selection, after, studyBibleUsfmSelection.SelectedAddition, studyBibleUsfmSelection.ElementId)
                : new UsfmSelection(before, selection, after);
        }

        // Only with an empty selection. Whole leading footnotes or cross references, with any
        // spaces before them, are moved from After into Before.
        if (Selection == "")
        {
            // Check to see if a little bit of footnote markup can be removed form the start of After.
            // (This makes sense when the user just types into the middle of a footnote.)
            var footnoteMatch = footnoteRegex.Match(After);
            if (footnoteMatch.Success)
            {
                before += After.Substring(0, footnoteMatch.Length);
                after = after.Substring(footnoteMatch.Length);
                changed = true;
            }
        }

        // Check to see if some markup can be moved off of the Before string
        var lastMarkerStart = before.LastIndexOf('\\');
        if (lastMarkerStart != -1)
        {
            var lastMarkerEnd = before.LastIndexOfAny(new[] { ' ', '*' });
            // The last backslash in before comes after the last space or '*', so before ends
            // inside an unfinished marker. Text up to and including the next space is moved into
            // before.
            if (lastMarkerEnd < lastMarkerStart)
            {
                changed = true;
                bool copyWholeSelection = false;
                if (Selection.Length > 0)
                {
                    // Move the start of Selection if it starts a marker that should be ended
                    var spacePos = Selection.IndexOf(' ');
                    if (spacePos != -1)
                    {
                        // The space ends the marker, so it moves into before with the marker text.
                        before += Selection.Substring(0, spacePos + 1);
                        selection = Selection.Substring(spacePos + 1);
                    }
                    else
                    {
                        // Just take all of it - Selection doesn't contain a space.
                        before += selection;
                        selection = "";
                        copyWholeSelection = true;
                    }
                }
                else
                    copyWholeSelection = true;

                if (copyWholeSelection)
                {
                    var afterSpacePos = after.IndexOf(' ');
                    if (afterSpacePos != -1)
                    {
                        before += after.Substring(0, afterSpacePos + 1);
                        after = after.Substring(afterSpacePos + 1);
                    }
                    else
                        return this;
                }
            }
        }

        // Move markers as far as possible off the start of 'after'
        if (selection == "" && after.Length > 0 && after[0] == '\\' &&
            !after.StartsWith(@"\fig ", StringComparison.OrdinalIgnoreCase))
        {
            var beginningMarkersMatch = beginningMarkersRegex.Match(after);
            if (beginningMarkersMatch.Success)
            {
                changed = true;

                // The cursor is kept before a plain space rather than after the markers. Otherwise
                // a leading run such as "\p \v " (from "\p \v 2 text") moves into before, and "2
                // text" stays in after.
                if (EndsWithNonMarkerSpace(before))
                {
                    // Add the space back in.
                    after = " " + after;
                    before = before.Substring(0, before.Length-1);
                }
                else
                {
                    // Move the markers off the start of 'after.'
                    before += after.Substring(0, beginningMarkersMatch.Length);
                    after = after.Substring(beginningMarkersMatch.Length);
                }
            }
        }

        // Check to see if the end of the Before and the start of the after belongs in the selection.
        // Move over the match word-forming characters and any punctuation or space that sits between
        // the word-forming characters.
        // There's a potential problem: This would put the space at the end of "<verse 2> <verse 3>" into the
        // selection. This would happen primarily when the user is at the end of a verse moves the selection
        // forward over the following character. Allowing the space to remain would cause this method to
        // call itself repeatedly until it has brought forward all space and punctuation following the
        // cursor position. This is ok.
        if (selection == "" && before.Length != 0 && after.Length != 0 &&
            cc.IsWordFormingCharacter(before[before.Length - 1]) && before[before.Length - 1] != '*' &&
            cc.IsWordFormingCharacter(after[0]))
        {
            var moveLength = 0;
            for (var i = 0; i < after.Length; i++)
            {
                if (!cc.IsWordFormingCharacter(after[i]))
                {
                    moveLength = i;
                    break;
                }
            }

            changed = true;

            // after[0] is word-forming, so moveLength is 0 only when every character of after is
            // word-forming; in that case all of it moves.
            if (moveLength > 0)
            {
                before += after.Substring(0, moveLength);
                after = after.Substring(moveLength);
            }
            else
            {
                before += after;
                after = String.Empty;
            }
        }

        // Move the figure marker (\fig) if it got brought into the before string via being before a selection
        if (before.EndsWith(@"\fig ", StringComparison.OrdinalIgnoreCase))
        {
            // 5 is the length of "\fig ".
            before = before.Substring(0, before.Length - 5);
            after = @"\fig " + after;
            changed = true;
        }

        // Returns this when nothing moved, so callers can detect no change by reference.
        if (changed)
        {
            return this is StudyBibleUsfmSelection studyBibleUsfmSelection
                ? new StudyBibleUsfmSelection(before, selection, after, studyBibleUsfmSelection.SelectedAddition, studyBibleUsfmSelection.ElementId)
                : new UsfmSelection(before, selection, after);
        }

        return this;
    }

    public bool SelectionStartsParagraph(ScrStylesheet stylesheet)
    {
        if (After.Length == 0 || After[0] != '\\')
            return false;

        var match = beginningMarkersRegex.Match(After);
        if (!match.Success)
            return false;

        // For a single marker "\p " the tag is "p". With several leading markers only the first
        // one gives the tag.
        var tag = match.Groups[1].Captures[0].Value.Substring(1).Trim();
        var index = stylesheet.GetTagIndex(tag);

        // A tag missing from the stylesheet gives -1, which counts as not a paragraph.
        return index >= 0 && stylesheet[index].StyleType == ScrStyleType.Paragraph;
    }

    /// <summary>
    /// Expands the selection to the nearest word using word forming characters
    /// </summary>
    public UsfmSelection ExpandSelectionToNearestWord(CharacterCategorizer cc)
    {
        var beforeSelection = Before.Length;
        var beforeSelectionString = Before;
        var selectionString = Selection;
        var afterSelectionString = After;

        // Before a book or verse, returns Success (match start or match end) + Group + Value
        var endVerse = Regex.Match(beforeSelectionString, @"(\\v\s\d+)[^\\]*$");

        // Avoid expanding selection beyond the start of a verse so the numeral isn’t included
        var endVerseNumberLength = endVerse.Success ? endVerse.Groups[0].Value.Length : 0;

        ScriptureSelection.ExpandToNearestWord(cc, ref beforeSelection, ref beforeSelectionString, ref selectionString,
            ref afterSelectionString, endVerseNumberLength);

        return new UsfmSelection(beforeSelectionString, selectionString, afterSelectionString);
    }

    #endregion

    public override bool Equals(object? obj)
    {
        // The type test accepts subclasses, so a StudyBibleUsfmSelection with equal strings equals
        // a plain UsfmSelection. Comparison is ordinal.
        return (obj is UsfmSelection)
            && (((UsfmSelection)obj).Before == Before)
            && (((UsfmSelection)obj).Selection == Selection)
            && (((UsfmSelection)obj).After == After);
    }

    public override int GetHashCode()
    {
        // Equal selections have equal strings and so equal sums. Equals and GetHashCode must stay
        // in step.
        return (Before.GetHashCode() + Selection.GetHashCode() + After.GetHashCode());
    }

    public override string ToString()
    {
        return Before + "|" + Selection + "|" + After;
    }

    #region Private methods

    /// <summary>
    /// Each marker is a backslash, an optional '+', lower-case letters or digits, and one space.
    /// Closing markers ending in '*' never match.
    /// </summary>
    static readonly Regex beginningMarkersRegex = new Regex(@"^(\\\+?[a-z0-9]+ )+", RegexOptions.Compiled);

    /// <summary>
    /// Matches only "\v ", a word-character number, and a space.
    /// </summary>
    static readonly Regex verseMarkersRegex = new Regex(@"^(\\v \w+ )", RegexOptions.Compiled);

    // It's really an error if there is anything but spaces between footnotes, but just assume that
    // it is.
    static readonly Regex footnoteRegex = new Regex(@"^(\s*\\[xf] .*?\\[fx]\*)+", RegexOptions.Compiled);

    /// <summary>
    /// Determines if the string ends with a non-markup space. If it does, returns true.
    /// </summary>
    /// <param name="str">String to evaluate</param>
    /// <returns>True if last space in the string is not starting of marker, otherwise
    /// false</returns>
    private bool EndsWithNonMarkerSpace(string str)
    {
        // Examples: "\p " and "a \p " return false, because the space closes a marker. "word " and
        // "\v 3 " return true.
        if ((string.IsNullOrEmpty(str)) || (str[str.Length - 1] != ' '))
            return false;

        // search back through the rest of the string to see if the space is part of markup
        for (int i = str.Length - 2; i >= 0; --i)
        {
            if (str[i] == '\\')
                return false;
            // i is at most Length - 2, so str[i + 1] is always in range.
            if (str[i] == ' ' && !CharHelper.IsWhitespace(str[i + 1] ))
                return true;
        }

        return true;
    }

    #endregion
}
