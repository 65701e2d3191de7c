/*
 * Rebuilds USFM text from the HTML of a formatted scripture editor by walking an IMarkupPointer
 * rightwards through its markup. Element class names steer the output: elements marked usfmopen or
 * usfmclosed emit markers named by their usfm_ class, and include or exclude in a class name, or a
 * caller's filter, decide whose text counts. Comment nodes beginning "usfm:" carry encoded USFM,
 * and ruby elements are gathered into \rb base|gloss\rb* form. SeekUsfmPosition runs the same walk
 * with a character limit to move a pointer to a USFM offset. After the walk, the pointer is nudged
 * forward into the following text.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using quavitra;
using Paratext.Data;
using Paratext.FormattedEditor;
using Paratext.InternalShared.ScriptureEditor;

namespace Paratext.Base.ScriptureEditor
{
    public static class UsfmHtmlUtilitiesUI
    {
        /// <summary>
        /// A no-break space serves as hidden padding in editable text; the walk strips it instead
        /// of writing it out.
        /// </summary>
        private static readonly string noBreakSpace = '\u00A0'.ToString();

        public static string GetUsfmAfter(IMarkupPointer startAt, IMarkupPointer stopAt = null, Func<string, bool?> userClassNameFilter = null)
        {
            // The public form sets no length limit (-1) and discards the exactness flag, which
            // only matters for seeking.
            bool dummy;
            return GetUsfmAfter(startAt, stopAt, -1, out dummy, userClassNameFilter);
        }

        /// <summary>
        /// If the last step has just left an element in the walk direction (ExitScope when moving
        /// right), the pointer keeps moving right while each step still crosses an end tag. It
        /// therefore ends outside every element that was just closed. If the last step entered an
        /// element, the pointer steps left over start tags. The context of the final step is
        /// returned; any other context is returned unchanged without moving.
        /// </summary>
        private static MARKUP_CONTEXT_TYPE MovePointerToOuterScopeElement(IMarkupPointer pointer, MARKUP_CONTEXT_TYPE currentContextType, bool directionRight)
        {
            MARKUP_CONTEXT_TYPE contextType = MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_None;
            int charsLeft = 0;
            IHTMLElement dummiesparent = null;
            string dummypTextAfter = null;
            bool isMovedInsideAlready = (directionRight && currentContextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_EnterScope) ||
                (!directionRight && currentContextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_ExitScope);
            bool isMovedOutOfElementAlready = (directionRight && currentContextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_ExitScope) ||
                (!directionRight && currentContextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_EnterScope);
            if (!isMovedInsideAlready && !isMovedOutOfElementAlready)
                return currentContextType;

            if (isMovedOutOfElementAlready)
            {
                do
                {
                    HtmlUtilities.IMarkupPointer_Right(pointer, true, ref contextType, ref dummiesparent, ref charsLeft, ref dummypTextAfter);
                }
                while (contextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_ExitScope);
                return contextType;
            }
            else
            {
                do
                {
                    HtmlUtilities.IMarkupPointer_Left(pointer, true, ref contextType, ref dummiesparent, ref charsLeft, ref dummypTextAfter);
                }
                while (contextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_ExitScope);
                return contextType;
            }
        }

        /// <summary>
        /// Works on a copy, stepping left one unit at a time while each step reports zero
        /// characters. It stops at the document's end or at the body boundary. It returns true only
        /// when no text lies between the pointer and that boundary.
        /// </summary>
        private static bool IsAtStart(IMarkupPointer pointer)
        {
            if (pointer == null)
                return false;

            pointer = HtmlUtilities.DuplicatePointer(pointer);

            MARKUP_CONTEXT_TYPE contextType = MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_None;
            IHTMLElement dummiesparent = null;
            int charsLeft;
            string dummypTextAfter = null;
            do
            {
                charsLeft = 1;
                HtmlUtilities.IMarkupPointer_Left(pointer, true, ref contextType, ref dummiesparent, ref charsLeft, ref dummypTextAfter);
            }
            while (charsLeft == 0 && contextType != MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_None
                && (dummiesparent == null || dummiesparent.tagName.ToLowerInvariant() != "body"));

            if (charsLeft != 0)
                return false;

            return contextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_None
                || dummiesparent == null || dummiesparent.tagName.ToLowerInvariant() == "body";
        }

        /// <summary>
        /// Moves startAt right until it is no longer left of stopAt, until maxUsfmLength characters
        /// are built (-1 means no limit), or until the walk leaves body/html or can move no
        /// further. exact is true only if the limit was hit exactly and the pointer rests in text
        /// that is included.
        /// </summary>
        private static string GetUsfmAfter(IMarkupPointer startAt, IMarkupPointer stopAt, int maxUsfmLength, out bool exact,
            Func<string, bool?> userClassNameFilter)
        {
            MARKUP_CONTEXT_TYPE contextType = MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_None;
            int charsLeft = -1;
            IHTMLElement elem = null;
            IHTMLElement dummiesparent;
            string pTextAfter = null;
            // IsAtStart does its own walk, so it runs only when an empty output must decide
            // whether a div or tr adds a space.
            var isAtStart = new Lazy<bool>(() => IsAtStart(startAt));
            StringBuilder usfm = new StringBuilder();

            // Ruby bases and glosses collected while inside a ruby element; null when not inside one.
            List<string> rubyTextBases = null;
            List<string> rubyTextTexts = null;

            // True when the ruby gloss is left out and only the base text is written.
            bool rubyTextSeenNoStyles = true;

            string initialRbTagName = null;  // stores the start rb tag, like "span" or "a", so we know that the end tag matches

            // Text of the current ruby base and gloss parts.
            string rbpartBase = "";
            string rbpartGloss = "";

            while (true)
            {
                // The stop check runs before each step. With a stop pointer the step size is one
                // character, so the walk cannot overshoot it.
                if (stopAt != null)
                {
                    bool isLeftOfStop = false;
                    startAt.IsLeftOf(stopAt, ref isLeftOfStop);
                    if (!isLeftOfStop)
                        break;
                }
                if (maxUsfmLength != -1 && usfm.Length >= maxUsfmLength)
                    break;

                // With no limit, up to 1024 characters are read per step. With a limit, only the
                // remaining budget is read: a limit of 10 with 7 already built reads 3.
                if (stopAt != null)
                    charsLeft = 1;
                else if (maxUsfmLength == -1)
                    charsLeft = 1024;
                else
                    charsLeft = maxUsfmLength - usfm.Length;

                // This is taken before the move, because it describes the position the step starts
                // from.
                bool atStartOfUsfmText = IsStartOfEditableText(startAt);
                HtmlUtilities.IMarkupPointer_Right(startAt, true, ref contextType, ref elem,
                    ref charsLeft, ref pTextAfter);
                string elemTagName = elem?.tagName.ToLowerInvariant();

                if (contextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_Text)
                {
                    startAt.CurrentScope(out dummiesparent);
                    // The single no-break space is skipped. The next text is peeked without
                    // moving, and it is taken only when it ends in at least 5 spaces or no-break
                    // spaces. For example, "abc" plus 5 padding characters (length 8, trimmed
                    // length 3, 3 + 5 <= 8) appends "abc" and drops the padding.
                    if (atStartOfUsfmText && stopAt != null && pTextAfter == noBreakSpace)
                    {
                        // Hidden no-break space at the start of editable text: take the following text without its padding.
                        charsLeft = 1024;
                        HtmlUtilities.IMarkupPointer_Right(startAt, false, ref contextType, ref elem, ref charsLeft, ref pTextAfter);
                        if (contextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_Text)
                        {
                            if (pTextAfter.TrimEnd(new char[] {' ', noBreakSpace[0]}).Length + 5 <= pTextAfter.Length)
                            {
                                // Clipped means the remaining budget is shorter than the text
                                // without its padding. The pointer then moves only by the budget,
                                // and all of the text that was read is appended.
                                bool clipped = maxUsfmLength != -1 && maxUsfmLength - usfm.Length < pTextAfter.Length - 5;
                                if (!clipped)
                                    charsLeft = 1024;
                                else
                                    charsLeft = maxUsfmLength - usfm.Length;
                                HtmlUtilities.IMarkupPointer_Right(startAt, true, ref contextType, ref elem, ref charsLeft, ref pTextAfter);
                                usfm.Append(UsfmHtmlUtilities.PostprocessUsfm(clipped ? pTextAfter : pTextAfter.Substring(0, pTextAfter.Length - 5)));
                            }
                        }
                    }
                    else
                    {
                        string outerTag = dummiesparent.tagName.ToLowerInvariant();
                        // Text starting with a no-break space and ending in at least 5 padding
                        // characters loses both. For example, no-break space + "ab" + 5 spaces
                        // (length 8) gives Substring(1, 2) = "ab".
                        if (atStartOfUsfmText && pTextAfter.StartsWith(noBreakSpace, StringComparison.Ordinal) && pTextAfter.Length > 5 && pTextAfter.TrimEnd(
                                new char[] { ' ', noBreakSpace[0] }).Length + 5 <= pTextAfter.Length)
                        {
                            usfm.Append(UsfmHtmlUtilities.PostprocessUsfm(pTextAfter.Substring(1, pTextAfter.Length - 6)));
                        }
                        else if (atStartOfUsfmText && pTextAfter.StartsWith(noBreakSpace, StringComparison.Ordinal))
                        {
                            usfm.Append(UsfmHtmlUtilities.PostprocessUsfm(pTextAfter.Substring(1)));
                        }
                        // if we're in a ruby base or text... more of a bother
                        else if (rubyTextBases != null && (outerTag == "ruby" || outerTag == "rb"))
                        {
                            // add this piece, we'll pick it up at the end
                            rbpartBase += pTextAfter;
                        }
                        else if (rubyTextTexts != null && outerTag == "rt")
                        {
                            // similar above
                            if (!rubyTextSeenNoStyles)
                            {
                                // Gloss text is kept only when the gloss is not left out and the
                                // rt element has no placeholder value.
                                if (string.IsNullOrEmpty(dummiesparent.GetAttribute("placeholder", 0).ToString()))
                                    rbpartGloss += pTextAfter;
                            }
                        }
                        else if (IsElementTextIncluded(dummiesparent, userClassNameFilter))
                        {
                            // A lone space after output that already ends in a space is skipped,
                            // so runs of separate space chunks collapse to one.
                            if (usfm.Length > 0 && usfm[usfm.Length - 1] == ' ' && pTextAfter == " ")
                                continue;
                            usfm.Append(UsfmHtmlUtilities.PostprocessUsfm(pTextAfter));
                        }
                    }
                }
                else if (contextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_EnterScope)
                {
                    // Entering a div or tr acts as a line break and yields a space. This happens
                    // only if the element and its parent are included, the element's text does not
                    // start with a space, and the output does not already end in whitespace. When
                    // the output is still empty, the space is added only if the walk did not begin
                    // at the document start and no whitespace lies before it.
                    if (elemTagName == "div" || elemTagName == "tr")
                    {
                        if (elem.innerTextLegacy == null || !PtxUtils.StringUtils.StartsWith(elem.innerTextLegacy, ' '))
                        {
                            if (IsElementTextIncluded(elem, userClassNameFilter) && IsElementTextIncluded(elem.parentElement, userClassNameFilter) &&
                                ((usfm.Length == 0 && !isAtStart.Value && !IsSpaceBefore(startAt)) || (usfm.Length > 0 && !char.IsWhiteSpace(usfm[usfm.Length - 1]))))
                            {
                                usfm.Append(' ');
                            }
                        }
                    }
                    string className = elem.className ?? "";
                    if (className.Contains("usfmopen") || className.Contains("usfmclosed"))
                    {
                        // An opening marker is written as a backslash, "+" for nested markers, the
                        // tag name and a space. For example, "usfmopen nested usfm_it" gives "\+it
                        // ".
                        usfm.AppendFormat("\\{0}{1} ", className.Contains("nested") ? "+" : "", ElementToTagName(elem));
                    }
                    // start processing "ruby:" codes on embedded spans and <a> elements
                    else if (IsStartRubyText(elemTagName, elem, ref rubyTextSeenNoStyles))
                    {
                        // Non-null lists mark that the walk is inside a ruby element. The tag name
                        // is remembered so that only the matching end tag closes it.
                        rubyTextBases = new List<string>();
                        rubyTextTexts = new List<string>();
                        initialRbTagName = elemTagName;
                    }
                }
                else if (contextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_ExitScope)
                {
                    // On reaching the end of body or html, the pointer steps back inside it. The
                    // output is given a trailing space, and the walk ends.
                    if (elemTagName == "body" || elemTagName == "html")
                    {
                        HtmlUtilities.IMarkupPointer_Left(startAt, true, ref contextType,
                            ref elem, ref charsLeft, ref pTextAfter);
                        if (usfm.Length > 0 && usfm[usfm.Length - 1] != ' ')
                            usfm.Append(' ');
                        break;
                    }
                    else
                    {
                        string className = elem.className ?? "";
                        if (className.Contains("usfmclosed"))
                        {
                            // The closing marker mirrors the opening one. For example, "usfmclosed
                            // usfm_it" gives "\it*".
                            usfm.AppendFormat("\\{0}{1}*", className.Contains("nested") ? "+" : "", ElementToTagName(elem));
                        }
                        // just process ruby codes
                        else if (rubyTextBases != null)
                        {
                            // when you see the end of an <rb> or <rt>, add the base or gloss
                            if (elemTagName == "rb")
                            {
                                // A base part made of a single no-break space is padding and is
                                // dropped.
                                if (rbpartBase.Length > 0 && rbpartBase != noBreakSpace)
                                    rubyTextBases.Add(UsfmHtmlUtilities.PostprocessUsfm(rbpartBase));
                                rbpartBase = "";
                            } else if (elemTagName == "rt")
                            {
                                if (rbpartGloss.Length > 0)
                                    rubyTextTexts.Add(UsfmHtmlUtilities.PostprocessUsfm(rbpartGloss).Trim());
                                rbpartGloss = "";
                            }

                            else if (initialRbTagName == elemTagName) {
                                // if the gloss is left out, put it in as simple text, so it just writes out
                                if (rubyTextSeenNoStyles)
                                {
                                    // When the gloss is left out, the bases are written as plain
                                    // text with no ruby markup.
                                    rubyTextBases.ForEach(baseText => usfm.Append(baseText));
                                }
                                else //otherwise, put in usfm ruby glossing codes
                                {
                                    // Bases are joined with nothing and glosses with colons. For
                                    // example, bases "a","b" and glosses "x","y" give "\rb
                                    // ab|x:y\rb*".
                                    usfm.AppendFormat("\\rb {0}|{1}\\rb*",
                                        string.Join("", rubyTextBases),
                                        string.Join(":", rubyTextTexts));
                                }
                                // Clearing the lists ends ruby mode, so later text goes straight
                                // to the output.
                                rubyTextTexts = null;
                                rubyTextBases = null;
                                initialRbTagName = null;
                            }
                        }
                    }
                }
                else if (contextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_NoScope)
                {
                    // Node type 8 is a DOM comment node. A filter vote of false for its parent's
                    // class skips the comment. Otherwise, "usfm:" comments are decoded, and the
                    // decoder is told whether the output ends in non-whitespace.
                    if (((IHTMLDOMNode)elem).nodeType == 8)
                    {
                        if (userClassNameFilter != null)
                        {
                            var userFilterVote = userClassNameFilter(elem.parentElement.className);
                            if (userFilterVote == false)
                                continue;
                        }
                        var iNode = (IHTMLDOMNode)elem;
                        if (iNode.nodeValue != null)
                        {
                            if (iNode.nodeValue.ToString().StartsWith("usfm:",
                                    StringComparison.Ordinal))
                            {
                                string encodedUsfm = UsfmHtmlUtilities.ExtractEncodedUsfmComment(
                                    iNode.nodeValue.ToString(),
                                    usfm.Length > 0 && !char.IsWhiteSpace(usfm[usfm.Length - 1]));
                                usfm.Append(encodedUsfm);
                            }
                        }
                    }
                    else if (elemTagName == "br")
                    {
                        // A br becomes a space when it and its parent are included and the output
                        // is empty or does not already end in whitespace.
                        if (IsElementTextIncluded(elem, userClassNameFilter) &&
                            IsElementTextIncluded(elem.parentElement, userClassNameFilter) &&
                            (usfm.Length == 0 || !char.IsWhiteSpace(usfm[usfm.Length - 1])))
                        {
                            usfm.Append(' ');
                        }
                    }
                }
                else if (contextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_None)
                {
                    break; // can't move anymore
                }
            }
            // Exactness is first judged on the output length alone; the checks below can only
            // lower it to false.
            exact = maxUsfmLength != -1 && usfm.Length == maxUsfmLength;
            // At the end of the document, the context to the left is peeked without moving, so the
            // check below can tell whether text ends there.
            if (contextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_None)
            {
                // We are at the end of the scripture text. Look at what lies to the left.
                HtmlUtilities.IMarkupPointer_Left(startAt, false, ref contextType, ref elem, ref charsLeft, ref pTextAfter);
            }

            // Records whether text lay just before the pointer, for the final exactness check.
            bool wasAtusfmTextStart = contextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_Text;

            // Move the pointer into the following text, over the starts of included text elements
            while (true)
            {
                // Look right to see which element we're entering
                charsLeft = 100;
                // Peeks without moving. Only the start of an element leads the pointer further;
                // anything else ends the nudge.
                HtmlUtilities.IMarkupPointer_Right(startAt, false, ref contextType, ref elem, ref charsLeft, ref pTextAfter);
                // If we're not going into an element, we can stop
                if (contextType != MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_EnterScope)
                {
                    break;
                }
                // Ruby elements are left as they are
                var isElementEnd = false;
                // At a ruby start the pointer stays outside the ruby element. The flag it sets is
                // not used here.
                if (IsStartRubyText(elem?.tagName.ToLowerInvariant(), elem, ref isElementEnd))
                    break;

                // If we're entering a valid text element, move the pointer over its start tag. Otherwise we break.
                string className = elem.className ?? "";
                // Start tags of included elements that carry no marker are stepped over. A marker
                // element or an excluded element halts the nudge at its edge.
                if (!className.Contains("usfmopen") && !className.Contains("usfmclosed") && IsElementTextIncluded(elem, userClassNameFilter))
                {
                    charsLeft = 100;
                    HtmlUtilities.IMarkupPointer_Right(startAt, true, ref contextType, ref elem, ref charsLeft, ref pTextAfter);
                    // Inside editabletext, one more unit is stepped, which passes its first unit,
                    // such as the hidden no-break space, and the nudge ends there.
                    if (className == "editabletext")
                    {
                        // Move right by one more inside the editabletext element, then stop.
                        charsLeft = 1;
                        HtmlUtilities.IMarkupPointer_Right(startAt, true, ref contextType, ref elem, ref charsLeft, ref pTextAfter);
                        break;
                    }
                }
                else
                {
                    break;
                }
            }

            // A leading U+FEFF (byte order mark) character is stepped over, so the pointer lands
            // on real text.
            if (pTextAfter.Length > 0 && pTextAfter[0] == 0xFEFF)
            {
                // Move by another to remove BOM
                charsLeft = 1;
                HtmlUtilities.IMarkupPointer_Right(startAt, true, ref contextType, ref elem, ref charsLeft, ref pTextAfter);
            }
            startAt.CurrentScope(out dummiesparent);
            // An excluded scope may only be an element the pointer sits at the edge of. A copy
            // steps out past its closing tags, and exactness is kept only if the outer scope is
            // included.
            if (exact && !IsElementTextIncluded(dummiesparent, userClassNameFilter))
            {
                // This may be a false positive. We'll check the outer element too.
                IMarkupPointer checkMovedPointer = HtmlUtilities.DuplicatePointer(startAt);
                contextType = MovePointerToOuterScopeElement(checkMovedPointer, contextType, true);
                checkMovedPointer.CurrentScope(out dummiesparent);
                if (!IsElementTextIncluded(dummiesparent, userClassNameFilter))
                    exact = false;
            }
            // When the pointer does not end on text, exactness also requires that text was found
            // just before the nudge.
            if (contextType != MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_Text)
            {
                exact &= wasAtusfmTextStart;
            }
            return usfm.ToString();
        }

        /// <summary>
        /// Walks left on a copy until it finds a non-empty text chunk and reports whether that
        /// chunk ends in whitespace. It returns false if the document start is reached first.
        /// </summary>
        private static bool IsSpaceBefore(IMarkupPointer startAt)
        {
            var checkPos = HtmlUtilities.DuplicatePointer(startAt);
            MARKUP_CONTEXT_TYPE contextType = MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_None;
            do
            {
                int charsLeft = 1024;
                IHTMLElement dummiesparent = null;
                string prevText = null;
                HtmlUtilities.IMarkupPointer_Left(checkPos, true, ref contextType, ref dummiesparent, ref charsLeft, ref prevText);
                if (contextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_Text && prevText.Length > 0)
                    return char.IsWhiteSpace(prevText[prevText.Length - 1]);
            } while (contextType != MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_None);
            return false;
        }

        /// <summary>
        /// A ruby start is an &lt;a&gt; whose href begins "ruby:" or a span whose id begins
        /// "ruby:". For links, a ":True" ending sets excludeRubyGloss; spans always keep the gloss.
        /// The flag is left untouched when false is returned.
        /// </summary>
        private static bool IsStartRubyText(string tagName, IHTMLElement elem, ref bool excludeRubyGloss)
        {
            if (tagName == "a")
            {
                string href = elem.GetAttribute("href", 0)?.ToString();
                if (href != null && href.StartsWith("ruby:", StringComparison.Ordinal))
                {
                    excludeRubyGloss = href.EndsWith(":True", StringComparison.Ordinal);
                    return true;
                }
            }
            else if (tagName == "span")
            {
                string id = elem.GetAttribute("id", 0)?.ToString();
                if (id != null && id.StartsWith("ruby:", StringComparison.Ordinal))
                {
                    excludeRubyGloss = false;
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// The pointer itself is moved forward until pos USFM characters have been built or stopAt
        /// is reached. The return value says whether it landed exactly on that offset within
        /// included text.
        /// </summary>
        public static bool SeekUsfmPosition(IMarkupPointer pointer, int pos, IMarkupPointer stopAt,
            Func<string, bool?> userClassNameFilter = null)
        {
            bool exact;
            GetUsfmAfter(pointer, stopAt, pos, out exact, userClassNameFilter);
            return exact;
        }

        /// <summary>
        /// True when the pointer's scope has the class exactly "editabletext" and a leftward peek
        /// crosses out of that element. In that case only its start tag lies to the left.
        /// </summary>
        private static bool IsStartOfEditableText(IMarkupPointer pointer)
        {
            pointer.CurrentScope(out IHTMLElement scopeElem);
            if (scopeElem == null || scopeElem.className != "editabletext")
                return false;
            MARKUP_CONTEXT_TYPE contextType = MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_None;
            int charsLeft = -1;
            IHTMLElement dummiesparent = null;
            string dummtextBefore = null;
            HtmlUtilities.IMarkupPointer_Left(pointer, false, ref contextType, ref dummiesparent,
                ref charsLeft, ref dummtextBefore);
            return contextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_ExitScope;
        }

        /// <summary>
        /// For each element, run the userClassNameFilter on the element's className. If userClassNameFilter is null
        /// or returns null, call ClassNameFilter(). If that isn't conclusive either, move up to the parent element.
        /// If no element gives an answer, return true as a failsafe.
        /// </summary>
        /// <param name="userClassNameFilter">A filter that returns true to include or false to exclude an element's text
        /// contents in the returned USFM, or null to fall back to the built-in filter. Passed a single argument, a string,
        /// which is the class name of the element under consideration.</param>
        private static bool IsElementTextIncluded(IHTMLElement scope, Func<string, bool?> userClassNameFilter)
        {
            while (scope != null)
            {
                // A null vote from the caller's filter falls back to the built-in class-name
                // check.
                var resultIfDetermined = userClassNameFilter?.Invoke(scope.className) ??
                                         ClassNameFilter(scope.className);

                if (resultIfDetermined != null)
                    return resultIfDetermined.Value;

                scope = scope.parentElement;
            }
            return true;  // failsafe, if the filters give no answer for any element.
        }

        /// <summary>
        /// Matching is by substring, and exclude is tested first. So "include exclude" gives false,
        /// while a class with neither word gives null and leaves the answer to the parent.
        /// </summary>
        internal static bool? ClassNameFilter(string className)
        {
            if ((className ?? "").Contains("exclude"))
                return false;
            if ((className ?? "").Contains("include"))
                return true;
            return null;
        }

        /// <summary>
        /// Returns the element itself or its nearest ancestor whose space-separated classes contain
        /// the exact token "caller", or null if there is none.
        /// </summary>
        public static IHTMLElement GetCallerElement(IHTMLElement elem)
        {
            while (elem != null)
            {
                if ((elem.className ?? "").Split(' ').Any(cl => cl == "caller"))
                    return elem;
                elem = elem.parentElement;
            }
            return null;
        }

        /// <summary>
        /// The tag name is the first class beginning "usfm_" with that prefix removed. For example,
        /// "usfmopen usfm_nd" gives "nd". Elements with no class or no such class give null.
        /// </summary>
        public static string ElementToTagName(IHTMLElement elem)
        {
            if (elem.className == null)
                return null;
            var matchingClass = elem.className.Split(' ').FirstOrDefault(c => c.StartsWith("usfm_"));
            if (matchingClass == null)
                return null;

            // A colspan attribute on the element marks a range marker.
            var colspanStr = elem.GetAttribute("colspan", 0).ToString();
            // With a colspan value present, the name and that value are passed to
            // ScrStylesheet.RangeMarker, and its result is returned instead.
            if (!string.IsNullOrEmpty(colspanStr))
                return ScrStylesheet.RangeMarker(matchingClass.Substring("usfm_".Length), colspanStr);
            return matchingClass.Substring("usfm_".Length);
        }
    }
}
