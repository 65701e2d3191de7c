/*
 * Puts verse numbers in the page margin of an InDesign document as small text frames anchored in
 * the body text. SetupAllAnchoredMarginalVersesStyles builds the paragraph and object styles those
 * frames use. HideVersesInDocument can make the inline verse character styles invisible.
 * AnchorMarginalVersesForPage removes frames left on a page by an earlier run, collects the page's
 * text columns and picks a Left or Right side for each. AnchorMarginalVersesInColumn then finds
 * verse-styled text, merges markers that share a baseline into one range string and inserts a
 * labelled frame at each. MyFitFrame sizes each frame and keeps a static size cache per document.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using InDesign;
using Paratext.Data.ProjectSettingsAccess;
using PublishingAssistant.Extensions;

namespace PublishingAssistant
{
    public class MarginAnchoredObjects
    {
        /// <summary>
        /// Every frame this class creates is labelled with this prefix followed by its verse text.
        /// AnchorMarginalVersesForPage deletes frames whose label starts with it, which is how
        /// frames from a previous run on the page are found.
        /// </summary>
        const string ANCHORED_VERSE_LABEL = "AnchoredVerse_";

        /// <summary>
        /// This static field is shared by all documents. It is overwritten at the start of each
        /// setup call, then read by SetupAnchoredMarginalVersesObjectStyles to choose how a missing
        /// object style is created.
        /// </summary>
        private static BreakingChanges breakingChanges;

        public static void SetupAllAnchoredMarginalVersesStyles(PADocPreferences docPrefs, Document doc)
        {
            breakingChanges = docPrefs.BreakingChanges;

            // Only necessary if MarginalAnchoredVerses is true, but is unlikely to have any
            // effect if that isn't the case so no need to test.
            MarginAnchoredObjects.SetupAnchoredMarginalVersesParagraphStyles("", doc, "v");
            // The call above creates the base paragraph style "AnchoredVerse" (empty pos), so it
            // exists before these two derive from it. The Left and Right styles get mirrored
            // justification.
            Utilities.IDUtilities.EnsureParagraphStyleExists("AnchoredVerseLeft", doc, "AnchoredVerse").Justification = idJustification.idRightAlign;
            Utilities.IDUtilities.EnsureParagraphStyleExists("AnchoredVerseRight", doc, "AnchoredVerse").Justification = idJustification.idLeftAlign;
            // The object styles are set up after the paragraph styles because each object style
            // applies the paragraph style of the same name, "AnchoredVerseLeft" or
            // "AnchoredVerseRight".
            MarginAnchoredObjects.SetupAnchoredMarginalVersesObjectStyles("Left", doc, docPrefs.MarginalVersesAnchoredInsetSpacing);
            MarginAnchoredObjects.SetupAnchoredMarginalVersesObjectStyles("Right", doc, docPrefs.MarginalVersesAnchoredInsetSpacing);
        }

        public static void HideVersesInDocument(PADocPreferences docPrefs, Document doc, PageTypeClass docType)
        {
            // Nothing is changed unless hiding is turned on in the preferences.
            if (!docPrefs.MarginalVersesHideInBody)
            {
                return;
            }
            CharacterStyle VStyle = Utilities.IDUtilities.GetCharStyle("v", doc);
            if (VStyle != null)
            {
                // The parent of v is looked up by name, from the string form of its BasedOn value,
                // so that v1 can be given the same parent.
                var VStyleBasedOn = Utilities.IDUtilities.GetCharStyle(VStyle.BasedOn.ToString(), doc);

                // If showing middle verse style (v1),
                // set it's hidden properties according to what is hidden in v
                if (docPrefs.MarginalVersesToShow == "middle")
                {
                    // This runs before v is shrunk below, so v1 copies v's original point size and
                    // baseline shift. The values are only copied where v1 leaves them unset
                    // (idNothing), and explicit v1 values are kept.
                    var Vstyle1 = Utilities.IDUtilities.GetCharStyle("v1", doc);
                    if (Vstyle1 != null)
                    {
                        Vstyle1.BasedOn = VStyleBasedOn;
                        if (Vstyle1.PointSize.Equals(idNothingEnum.idNothing))
                        { Vstyle1.PointSize = VStyle.PointSize; }

                        if (Vstyle1.BaselineShift.Equals(idNothingEnum.idNothing))
                        { Vstyle1.BaselineShift = VStyle.BaselineShift; }

                    }
                }

                ///////////////////////////////////////////////////
                // Hide v in the text so only superscript shows  //
                ///////////////////////////////////////////////////
                VStyle.PointSize = 0.1;            // Reduces indent width by 1/3
                VStyle.HorizontalScale = 1;       // Keep original width
                VStyle.BaselineShift = 0;         // Move it to the baseline, because the superscript compensates to the original size.
                VStyle.StrokeColor = idNothingEnum.idNothing;     // Don't build path around character
                VStyle.FillColor = idNothingEnum.idNothing;       // Don't paint it
            }

            // In a diglot, the same treatment is applied to the second text's v_Diglot and
            // v1_Diglot styles.
            if (docType == PageTypeClass.Diglot)
            {
                var VStyleDiglot = Utilities.IDUtilities.GetCharStyle("v_Diglot", doc);
                var VStyleBasedOnDiglot = Utilities.IDUtilities.GetCharStyle(VStyleDiglot.BasedOn.ToString(), doc);

                // If showing middle verse style (v1),
                // set it's hidden properties according to what is hidden in v
                if (docPrefs.MarginalVersesToShow == "middle")
                {
                    var Vstyle1Diglot = Utilities.IDUtilities.GetCharStyle("v1_Diglot", doc);
                    if (Vstyle1Diglot != null)
                    {
                        Vstyle1Diglot.BasedOn = VStyleBasedOnDiglot;
                        if (Vstyle1Diglot.PointSize.Equals(idNothingEnum.idNothing))
                        { Vstyle1Diglot.PointSize = VStyleDiglot.PointSize; }

                        if (Vstyle1Diglot.BaselineShift.Equals(idNothingEnum.idNothing))
                        { Vstyle1Diglot.BaselineShift = VStyleDiglot.BaselineShift; }

                    }
                }

                ///////////////////////////////////////////////////
                // Hide v_Diglot in the text so only superscript shows  //
                ///////////////////////////////////////////////////
                VStyleDiglot.PointSize = 0.1;            // Reduces indent width by 1/3
                VStyleDiglot.HorizontalScale = 1;       // Keep original width
                VStyleDiglot.BaselineShift = 0;         // Move it to the baseline, because the superscript compensates to the original size.
                VStyleDiglot.StrokeColor = idNothingEnum.idNothing;     // Don't build path around character
                VStyleDiglot.FillColor = idNothingEnum.idNothing;       // Don't paint it
            }
        }

        /// <summary>
        /// bodyFrames must not be empty, because the page id is taken from the first frame's parent
        /// page. Old anchored-verse frames are deleted first so that frames from an earlier run are
        /// not duplicated.
        /// </summary>
        public static void AnchorMarginalVersesForPage(List<IDTextFrame> bodyFrames, Document idDoc, PADocPreferences docPrefs, ProjectSettings scrRefSettings, PageTypeClass docType, Page page, StudyBible.SBPageDefinition sbPageDefs = null)
        {
            // Remove any instances of verse markers that may exist on the page. 
            // If we've done a clean stylesheet setup earlier, they'll all be missing anyway.

            var tfs = page.AllPageItems.IDToList();
            // Only text frames whose label starts with ANCHORED_VERSE_LABEL are deleted. Other
            // page items, and text frames with other labels, are left alone.
            foreach (var item in tfs)
            {
                // don't delete notes, but make sure it's a Textframe to cast as such
                TextFrame myItemTF = item as TextFrame;
                if (myItemTF != null && myItemTF.Label.StartsWith(ANCHORED_VERSE_LABEL, StringComparison.Ordinal))
                {
                    myItemTF.Delete();
                }
            }

            int myPageID = bodyFrames.First().ParentPage.Id;

            List<TextColumn> PAXColumns = new List<TextColumn>();

            // A column is kept only when its first parent text frame lies on the same page as the
            // first body frame. Columns of the same frames that belong to other pages are dropped.
            foreach (IDTextFrame frame in bodyFrames)
            {
                foreach (TextColumn column in frame.TextColumns.IDToEnumerable())
                {
                    var myColumnID = column.IDParentTextFrames().First().ParentPage.Id;
                    if (myColumnID == myPageID)
                    {
                        PAXColumns.Add(column);
                    }
                }
            }

            AnchorMarginalVersesForPage(PAXColumns, idDoc, docPrefs, scrRefSettings, docType, page, sbPageDefs);
        }

        /// <summary>
        /// Nothing happens unless anchored marginal verses are turned on, or when no columns were
        /// collected. Columns whose contents are empty or only whitespace are skipped. Each
        /// remaining column gets pos set to "Left" or "Right" according to the page type and
        /// MarginalVersesLocation, and is then passed to AnchorMarginalVersesInColumn. For any
        /// other page type, pos stays "".
        /// </summary>
        private static void AnchorMarginalVersesForPage(List<TextColumn> textColumns, Document idDoc, PADocPreferences docPrefs, ProjectSettings scrRefSettings, PageTypeClass docType, Page page, StudyBible.SBPageDefinition sbPageDefs = null)
        {
            if (textColumns.Count == 0) { return; }

            if (docPrefs.MarginalAnchoredVerses)
            {
                for (int column = 0; column < textColumns.Count; column++)
                {
                    string pos = "";
                    TextColumn col = textColumns[column];
                    if (!string.IsNullOrWhiteSpace(col.IDContents()))
                    {
                        var tf = Utilities.IDUtilities.MyParentTextFrame(col);
                        switch (docType)
                        {
                            case PageTypeClass.BasicBible:
                                // With one column, "outside" gives Left on a left-hand page and
                                // Right otherwise. With several columns, column indexes 0 and 2
                                // get Left and every other index gets Right; for example, two
                                // columns give Left then Right. Any location other than outside,
                                // inside or left falls through to Right.
                                if (docPrefs.MarginalVersesLocation == "outside")
                                {
                                    if (docPrefs.NumberOfColumns == 1)
                                    {
                                        pos = ((int)page.Side == (int)idPageSideOptions.idLeftHand) ? "Left" : "Right"; // page 1
                                    }
                                    else
                                    {
                                        // With several columns, columns 0 and 2 go left and all
                                        // others go right. "inside" below is the mirror of this.
                                        switch (column)
                                        {
                                            case 0:
                                            case 2:
                                                pos = "Left"; // page 1
                                                break;
                                            default:
                                                pos = "Right";
                                                break;
                                        }
                                    }
                                }
                                else if (docPrefs.MarginalVersesLocation == "inside")
                                {
                                    if (docPrefs.NumberOfColumns == 1)
                                    {
                                        pos = ((int)page.Side == (int)idPageSideOptions.idLeftHand) ? "Right" : "Left";
                                    }
                                    else
                                    {
                                        switch (column)
                                        {
                                            case 0:
                                            case 2:
                                                pos = "Right";
                                                break;
                                            default:
                                                pos = "Left";
                                                break;
                                        }
                                    }
                                }
                                else if (docPrefs.MarginalVersesLocation == "left")
                                {
                                    pos = "Left";
                                }
                                else
                                {
                                    pos = "Right";
                                }

                                break;
                            case PageTypeClass.Diglot:
                                if (docPrefs.MarginalVersesLocation == "outside")      // everything on outside edges outside
                                {
                                    // On a left-hand page column 0 goes Left, and on a right-hand
                                    // page column 1 goes Left. Every other combination goes Right;
                                    // for example, column 0 on a right-hand page goes Right.
                                    // "inside" below gives the opposite side for the same cases.
                                    pos = ((((int)page.Side == (int)idPageSideOptions.idLeftHand) && (column == 0)) || (((int)page.Side == (int)idPageSideOptions.idRightHand) && (column == 1))) ? "Left" : "Right";
                                }
                                else if (docPrefs.MarginalVersesLocation == "inside")
                                {
                                    pos = ((((int)page.Side == (int)idPageSideOptions.idLeftHand) && (column == 0)) || (((int)page.Side == (int)idPageSideOptions.idRightHand) && (column == 1))) ? "Right" : "Left";
                                }
                                else if (docPrefs.MarginalVersesLocation == "left")
                                {
                                    pos = "Left";
                                }
                                else
                                {
                                    pos = "Right";
                                }
                                break;
                            case PageTypeClass.StudyBible:
                                // Convert/determine from "outside" | "inside"/"left"|"right" to "left" | "right"
                                StudyBible.SBFrameProperties frameProps = sbPageDefs.FrameDefs["body"];
                                double[] geometricBounds = tf.IDGeometricBounds();
                                var frameHorizontalWidth = geometricBounds[3] - geometricBounds[1];

                                if (docPrefs.MarginalVersesLocation == "outside")
                                {
                                    if (frameProps.SbfCols == 1)
                                    {
                                        pos = ((int)page.Side == (int)idPageSideOptions.idLeftHand) ? "Left" : "Right";
                                    }
                                    else
                                    {
                                        if ((int)col.SpanColumnType == (int)idSpanColumnTypeOptions.idSpanColumns) continue;     // spanning column - move on... nothing to fit - they're at the top of the block... which means we need to sort these anchored frames
                                        // The column's side comes from where its first character
                                        // sits against half the frame width. For example, with a
                                        // width of 300, an offset of 40 is below 150, so the
                                        // column goes Left. Spanning columns are skipped by
                                        // continue and get no frames.
                                        pos = (System.Convert.ToDouble(col.Characters.IDFirst().HorizontalOffset) < frameHorizontalWidth / 2.0) ? "Left" : "Right";
                                    }
                                }
                                else if (docPrefs.MarginalVersesLocation == "inside")
                                {
                                    if (frameProps.SbfCols == 1)
                                    {
                                        pos = ((int)page.Side == (int)idPageSideOptions.idLeftHand) ? "Right" : "Left";
                                    }
                                    else
                                    {
                                        if ((int)col.SpanColumnType == (int)idSpanColumnTypeOptions.idSpanColumns) continue;     // spanning column - move on... nothing to fit - they're at the top of the block... which means we need to sort these anchored frames
                                        pos = (System.Convert.ToDouble(col.Characters.IDFirst().HorizontalOffset) < frameHorizontalWidth / 2.0) ? "Right" : "Left";
                                    }
                                }
                                else if (docPrefs.MarginalVersesLocation == "left")
                                {
                                    pos = "Left";
                                }
                                else
                                {
                                    pos = "Right";
                                }
                                break;

                        }

                        AnchorMarginalVersesInColumn(col, idDoc, pos, docPrefs,  scrRefSettings, docType, page);
                    }
                }
            }
        }

        /// <summary>
        /// NameToId is used only to test whether a style name exists before IDItem is called. Finds
        /// are gathered from v, then v_Diglot in a diglot. When verses are not hidden and "all" are
        /// shown, the v1 and v1_Diglot variants are added too. All finds are merged into one list
        /// before sorting.
        /// </summary>
        private static void AnchorMarginalVersesInColumn(TextColumn col, Document idDoc, string pos, PADocPreferences docPrefs, ProjectSettings scrRefSettings, PageTypeClass docType, Page page)
        {
            var nameToIdStyles = NameToId(idDoc.CharacterStyles);
            List<object> vFinds;

            if (nameToIdStyles.ContainsKey("v"))
            {
                vFinds = FindByStyle(col, idDoc, idDoc.CharacterStyles.IDItem("v"));
            }
            else
            {
                vFinds = new List<object>();
            }

            if (docType == PageTypeClass.Diglot)
            {
                List<object> vFindsDiglot = FindByStyle(col, idDoc, idDoc.CharacterStyles.IDItem("v_Diglot"));
                if (vFindsDiglot != null && vFindsDiglot.Count > 0)
                {
                    vFinds.AddRange(vFindsDiglot);
                }
            }

            if (!docPrefs.MarginalVersesHideInBody && docPrefs.MarginalVersesToShow == "all")
            {
                if (nameToIdStyles.ContainsKey("v1"))
                {
                    var v1Finds = FindByStyle(col, idDoc, idDoc.CharacterStyles.IDItem("v1"));
                    if (v1Finds != null && v1Finds.Count > 0)
                    {
                        vFinds.AddRange(v1Finds);
                    }
                }

                if (docType == PageTypeClass.Diglot && nameToIdStyles.ContainsKey("v1_Diglot"))
                {
                    var v1FindsDiglot = FindByStyle(col, idDoc, idDoc.CharacterStyles.IDItem("v1_Diglot"));
                    if (v1FindsDiglot != null && v1FindsDiglot.Count > 0)
                    {
                        vFinds.AddRange(v1FindsDiglot);
                    }
                }
            }

            if (vFinds == null || vFinds.Count == 0)
            {
                return;
            }

            // After an ascending sort by baseline, the loop starts from the last find and walks
            // back to the first, so markers on one baseline end up next to each other.
            vFinds.Sort(Comparison);
            var markerIndex = vFinds.Count - 1;

            // Half the body leading is the tolerance for "same baseline". For example, a leading
            // of 12 gives a tolerance of 6 passed to DoubleEquals.
            var min = docPrefs.BodyLeading / 2;
            while (markerIndex >= 0)
            {
                string verseText;
                var verse = vFinds[markerIndex];

                //  combine verses on the same baseline (verse range support).
                if (markerIndex > 0 && Utilities.MathUtilities.DoubleEquals(Utilities.IDUtilities.FirstLine(vFinds[markerIndex - 1]).IDBaseline(), Utilities.IDUtilities.FirstLine(verse).IDBaseline(), min))
                {
                    var baseline = Utilities.IDUtilities.FirstLine(verse).IDBaseline();
                    var romanVerse = NumberScripts.NumberScripts.UnconvertByParts(IDO.Contents(verse), docPrefs.VerseNumberScriptName);
                    CheckForBadVerseNumbers(romanVerse, verse, page);
                    var numbers = new[] {
                        Utilities.ParseUtilities.ParseFirstVerse(romanVerse)
                    };
                    markerIndex--;
                    var count = 1;

                    for (; markerIndex >= 0 && Utilities.MathUtilities.DoubleEquals(Utilities.IDUtilities.FirstLine(vFinds[markerIndex]).IDBaseline(), baseline, min); markerIndex--)
                    {
                        var old = numbers;
                        numbers = new int[count + 1];
                        // count always equals old.Length here, so the whole old array is copied
                        // into one that is one slot longer. The new number then goes in the last
                        // slot.
                        Array.Copy(old, numbers, Math.Min(count + 1, old.Length));
                        romanVerse = NumberScripts.NumberScripts.UnconvertByParts(IDO.Contents(vFinds[markerIndex]), docPrefs.VerseNumberScriptName);
                        CheckForBadVerseNumbers(romanVerse, verse, page);
                        numbers[count] = Utilities.ParseUtilities.ParseFirstVerse(romanVerse);
                        count++;
                    }

                    string newCounts = PtxUtils.ListUtils.CreateRangeString(numbers, Convert);
                    // For example, a range string "3-4" becomes "3", then the first entry of
                    // VerseRangeSeparatorList, then "4". A ", " between separate numbers is
                    // replaced by the first sequence separator.
                    newCounts = newCounts.Replace("-", scrRefSettings.VerseRangeSeparatorList.First());
                    newCounts = newCounts.Replace(", ", scrRefSettings.VerseSequenceSeparatorList.First());
                    verseText = NumberScripts.NumberScripts.ConvertByParts(newCounts, docPrefs.VerseNumberScriptName);
                }
                else
                {
                    // A lone marker keeps its text as written in the verse number script. It is
                    // still converted to digits, only so that CheckForBadVerseNumbers can validate
                    // it.
                    verseText = IDO.Contents(verse);
                    var romanVerse = NumberScripts.NumberScripts.UnconvertByParts(verseText, docPrefs.VerseNumberScriptName);
                    CheckForBadVerseNumbers(romanVerse, verse, page);
                    markerIndex--;
                }

                verseText = verseText.Trim();
                ///////////////////////////////////////////////////////
                // Time to actually create an anchored marginal verse object
                ///////////////////////////////////////////////////////
                // Insert Text Frame
                IDTextFrame tf = IDO.InsertionPoints(verse).IDFirst().TextFrames.IDAdd();
                tf.Label = ANCHORED_VERSE_LABEL + verseText;
                tf.ApplyObjectStyle(idDoc.ObjectStyles.IDItem("AnchoredVerse" + pos), true, true);
                tf.Contents = verseText;
                MyFitFrame(tf, idDoc, docPrefs);

                PublishingAssistant.Utilities.IDUtilities.ApplyObjectStyleToObject(idDoc, tf, "AnchoredVerse" + pos);

                // This is a little awkward, but because we can't pass a parameter to modify the 'Justification' property of the paragraph style,
                // including the offset can give us some success back again that gives us consistancy in anchored verse alignment (Right inside).
                // Example, with the script Libertinus Sans, verse 14:24 '἟14:24' reads as 5 characters rather than 6.
                // The markerIndex will reflect that (still reading as 6 'Verse Objects'|'Fields'|'Whatever GREP Found'), but no actual glyph exists in the 'AnchoredVerse' textframe
                // sitting at the margin (Right Alignment).
                if (pos == "Right")
                {
                    // The frame width is right minus left. For example, a frame 10 units wide gets
                    // an anchor X offset of 10.
                    double[] getBounds = tf.IDGeometricBounds();
                    double anchoredVerseFrameWidth = getBounds[3] - getBounds[1];
                    tf.AnchoredObjectSettings.AnchorXoffset = anchoredVerseFrameWidth;
                }

                // Cancellation is checked once per inserted frame, so a long column can be stopped
                // between markers.
                PublishingAssistant.Utilities.CancelUtilities.CheckCancel();
            }

            // This runs once per column, after all its frames are inserted, on the page that holds
            // the column.
            PublishingAssistant.Utilities.IDUtilities.WaitForPageToSettle(Utilities.IDUtilities.MyParentPage(col));
        }

        /// <summary>
        /// The converted string must start with a digit. For example, "12a" passes, while text that
        /// converts to letters throws. The message names the character style of the marker's first
        /// character and the page name, so the user can find the wrongly styled text.
        /// </summary>
        private static void CheckForBadVerseNumbers(string romanVerse, object verseObject, Page page)
        {
            if (!Regex.IsMatch(romanVerse, @"^\d"))
            {
                string verseCharStyle = IDO.Characters(verseObject).IDFirst().IDAppliedCharacterStyle().Name;
                string pageName = page.Name;
                var engMessage = $"\"{romanVerse}\" is not a valid verse number string. Look for unexpected \"{verseCharStyle}\" character styles on page \"{pageName}\".";
                var message = string.Format(NetLoc.Localizer.Str("\"{0}\" is not a valid verse number string. Look for unexpected \"{1}\" character styles on page \"{2}\"."), romanVerse, verseCharStyle, pageName);
                throw new InvalidPADataException(engMessage, message);
            }
        }

        /// <summary>
        /// Orders two found text objects by their baseline values, in ascending order; this is the
        /// comparer used by the sort of the finds.
        /// </summary>
        private static int Comparison(object x, object y)
        {
            return IDO.Baseline(x).CompareTo(IDO.Baseline(y));
        }

        /// <summary>
        /// An empty inset becomes "0". An existing style is not rebuilt. If it still applies the
        /// document's first paragraph style, it is pointed at the paragraph style named like
        /// itself, and the method returns without changing any other setting. A new style is made
        /// through the utility when the NewObjectStyle breaking change is on. Otherwise it is added
        /// directly with fill, stroke, story options and text wrap disabled.
        /// </summary>
        private static void SetupAnchoredMarginalVersesObjectStyles(string pos, Document doc, string insetSpacing)
        {
            if (insetSpacing == "")
                insetSpacing = "0";

            string myObjectStyleName = "AnchoredVerse" + pos;
            ObjectStyle anchoredMargVerseStyle;
            // if the ObjectStyle already exists, don't attempt to create a duplicate.
            if (PublishingAssistant.Utilities.IDUtilities.ObjectStyleExists(myObjectStyleName, doc) == true)
            {
                anchoredMargVerseStyle = doc.ObjectStyles.IDItem(myObjectStyleName);

                // fix bug where it's easier to fix the document front page than the template file
                if (anchoredMargVerseStyle.IDAppliedParagraphStyle().Name == doc.IDAllParagraphStyles().First().Name)
                {
                    anchoredMargVerseStyle.AppliedParagraphStyle = myObjectStyleName;
                }

                return;
            }
            if (breakingChanges[BreakingChangesEnum.NewObjectStyle])
            {
                anchoredMargVerseStyle = PublishingAssistant.Utilities.IDUtilities.CreateNewObjectStyle(myObjectStyleName, doc);
            }
            else
            {
                anchoredMargVerseStyle = doc.ObjectStyles.Add();
                anchoredMargVerseStyle.Name = myObjectStyleName;
                anchoredMargVerseStyle.EnableFill = false;
                anchoredMargVerseStyle.EnableStroke = false;
                anchoredMargVerseStyle.EnableStoryOptions = false;
                anchoredMargVerseStyle.EnableTextWrapAndOthers = false;
            }
            anchoredMargVerseStyle.AppliedParagraphStyle = myObjectStyleName;
            // The frame is anchored relative to the column edge horizontally and to the line
            // baseline vertically, so the number follows its verse's line.
            anchoredMargVerseStyle.AnchoredObjectSettings.AnchoredPosition = idAnchorPosition.idAnchored;
            anchoredMargVerseStyle.AnchoredObjectSettings.HorizontalReferencePoint = idAnchoredRelativeTo.idColumnEdge;
            anchoredMargVerseStyle.AnchoredObjectSettings.VerticalReferencePoint = idVerticallyRelativeTo.idLineBaseline;
            object[] insetValues;
            // Inset arrays are ordered top, left, bottom, right. A Right frame gets the spacing as
            // its left inset and a Left frame gets it as its right inset. The other three sides
            // are 0.
            if (pos == "Right")
            {
                insetValues = new object[] { "0", insetSpacing, "0", "0" };
                anchoredMargVerseStyle.AnchoredObjectSettings.HorizontalAlignment = idHorizontalAlignment.idRightAlign;
            }
            else
            {
                insetValues = new object[] { "0", "0", "0", insetSpacing };
                anchoredMargVerseStyle.AnchoredObjectSettings.HorizontalAlignment = idHorizontalAlignment.idLeftAlign;
            }

            anchoredMargVerseStyle.TextFramePreferences.InsetSpacing = insetValues;
            anchoredMargVerseStyle.TextFramePreferences.VerticalJustification = idVerticalJustification.idCenterAlign;
            anchoredMargVerseStyle.TextFramePreferences.FirstBaselineOffset = idFirstBaseline.idLeadingOffset;
            anchoredMargVerseStyle.EnableParagraphStyle = true;
            anchoredMargVerseStyle.EnableTextFrameGeneralOptions = true;
            anchoredMargVerseStyle.EnableTextFrameBaselineOptions = true;
            anchoredMargVerseStyle.EnableAnchoredObjectOptions = true;
        }

        private static void SetupAnchoredMarginalVersesParagraphStyles(string pos, Document doc, string charStyleName)
        {
            // if the ParagraphStyle already exists, don't attempt to create a duplicate.
            string myParaStyleName = "AnchoredVerse" + pos;
            // Existing paragraph styles are left unchanged. A new one is based on the "default"
            // paragraph style and copies font, font style, point size and baseline shift from the
            // named character style. If that character style is missing, only the name and parent
            // are set.
            if (Utilities.IDUtilities.ParagraphStyleExists(myParaStyleName, doc) == true)
            {
                return;
            }

            var vStyle = Utilities.IDUtilities.GetCharStyle(charStyleName, doc);
            var newVerse = doc.ParagraphStyles.Add();
            newVerse.Name = myParaStyleName;
            newVerse.BasedOn = Utilities.IDUtilities.GetParaStyle("default", doc);
            if (vStyle != null)
            {
                try
                {
                    // this bit had an issue when there was missing fonts, defo one of those just activated catchables, but problem was the style 
                    // is available in the UI just disabled, so it's set. But there the tooltip will still show the correct name.
                    newVerse.AppliedFont = vStyle.AppliedFont;
                    newVerse.FontStyle = vStyle.FontStyle.ToString();
                }
                catch (System.Runtime.InteropServices.COMException e)
                {
                    // Every COM error here is logged. Only the two font-missing codes are turned
                    // into a user-facing message; any other code is rethrown unchanged.
                    PtxUtils.ErrorUtils.LogException(e);
                    if (e.ErrorCode != 15874 /* Error number found when a font style specified but the font family doesn't exist */
                        && e.ErrorCode != 15875 /* Error number found when a font style specified but the font family doesn't exist */)
                    {
                        throw;
                    }
                    var engMessage = $"The \"{charStyleName}\" character style uses the \"{vStyle.AppliedFont}\" font family and the \"{vStyle.FontStyle}\" font style which don't exist on your computer.";
                    var message = string.Format(NetLoc.Localizer.Str("The \"{0}\" character style uses the \"{1}\" font family and the \"{2}\" font style which don't exist on your computer."), charStyleName, vStyle.AppliedFont, vStyle.FontStyle);
                    throw new InvalidPADataException(engMessage, message);
                }
                newVerse.PointSize = vStyle.PointSize;
                newVerse.BaselineShift = vStyle.BaselineShift;
            }
        }

        // Much more efficient to use names -> id mapping than to search for
        // individual objects by ID because no caching can be used for live objects.
        private static Dictionary<string, int> NameToId(CharacterStyles col)
        {
            Dictionary<string, int> dict = new Dictionary<string, int>();
            // Collection items are read by index from Count down to 1. Each name maps to its style
            // id, and a repeated name keeps the id of the lowest index.
            for (int i = col.Count; i >= 1; i--)
            {
                CharacterStyle cs = col.IDItem(i);
                dict[cs.Name] = cs.Id;
            }
            return dict;
        }

        /// <summary>
        /// Returns null when the document or style is null, and otherwise a list that may be empty.
        /// The find options and find preferences are application-wide, so the changes made here
        /// stay set after the search. Only the given column is searched, and footnotes, hidden or
        /// locked layers, locked stories and master pages are excluded.
        /// </summary>
        private static List<object> FindByStyle(TextColumn col, Document doc, CharacterStyle style)
        {
            if (doc == null || style == null)
            {
                return null;
            }
            FindChangeObjectOption findChangeOptions = (FindChangeObjectOption)PAGlobal.IDApp.FindChangeObjectOptions;
            findChangeOptions.IncludeFootnotes = false;
            findChangeOptions.IncludeHiddenLayers = false;
            findChangeOptions.IncludeLockedLayersForFind = false;
            findChangeOptions.IncludeLockedStoriesForFind = false;
            findChangeOptions.IncludeMasterPages = false;

            // Glyph and GREP preferences are cleared so a search left over from before cannot narrow
            // this search.
            PAGlobal.IDApp.FindGlyphPreferences = idNothingEnum.idNothing;
            PAGlobal.IDApp.FindGrepPreferences = idNothingEnum.idNothing;
            ((FindGrepPreference)PAGlobal.IDApp.FindGrepPreferences).AppliedCharacterStyle = style;

            List<object> combined = new List<object>();
            combined.AddRange(col.FindGrep().IDToList());

            return combined;
        }

        /// <summary>
        /// The cache is tied to one document. It is reset when a frame from a document with a
        /// different full name is fitted.
        /// </summary>
        private static string cachedDocumentFullName = "";
        /// <summary>
        /// The key is the single-line text width times 100, rounded. The value is the fitted
        /// frame's width and height, which are reused for later frames whose text has the same
        /// width.
        /// </summary>
        private static Dictionary<int, Tuple<double, double>> cachedFrameSizes = new Dictionary<int, Tuple<double, double>>();

        private static void MyFitFrame(IDTextFrame tf, Document idDoc, PADocPreferences docPreferences)
        {
            if (cachedDocumentFullName != idDoc.FullName)
            {
                cachedDocumentFullName = idDoc.FullName;
                cachedFrameSizes = new Dictionary<int, Tuple<double, double>>();
            }
            // The frame's default leading in ruler units acts as the size unit. For example, with
            // a leading of 12, an overflowing frame is given at least 18 of height and 36 of
            // width.
            var one_point = PublishingAssistant.Utilities.UnitUtilities.ConvertUnits(PublishingAssistant.Utilities.IDUtilities.FrameDefaultLeadingInPoints(tf),
            MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, idDoc);
            ///////////////////////////////////////////////////////////
            // Make sure the imported text fits into the text frame
            //////////////////////////////////////////////////////////
            if (tf.Overflows)
            {
                // if not enough space above marker, then push frame down
                double[] geo = tf.IDGeometricBounds();
                if (geo[2] - geo[0] < one_point * 1.5) // (y2 - y1 < height) then y1 = y2 - height
                {
                    geo[0] = geo[2] - one_point * 1.5;
                    tf.GeometricBounds = geo;

                }
                if (tf.Overflows && geo[3] - geo[1] < 3 * one_point) // (x2 - x1 < width) then x2 = x1 + width
                {
                    geo[1] = geo[3] - (3 * one_point);
                    tf.GeometricBounds = geo;
                }
            }
            // don't bother if the frame already overflows... Increases efficiency?
            var size = -1;
            // The cache is only used for an unwrapped single line that already fits. For example,
            // a line from offset 10.25 to 22.5 has the key 1225. On a hit, the cached width and
            // height are applied, and the method returns if the text now fits; otherwise full
            // fitting continues.
            if (tf.Lines.Count == 1 && !tf.Overflows)
            {
                size = System.Convert.ToInt32(Math.Round((tf.Lines.IDFirst().IDEndHorizontalOffset() - tf.Lines.IDFirst().IDHorizontalOffset()) * 100.0));
                if (cachedFrameSizes.Keys.Contains(size))
                {
                    double[] geo = tf.IDGeometricBounds();
                    geo[3] = geo[1] + cachedFrameSizes[size].Item1;
                    geo[2] = geo[0] + cachedFrameSizes[size].Item2;
                    tf.GeometricBounds = geo;
                    if (!tf.Overflows)
                    {
                        return;
                    }
                }
            }

            var myPage = Utilities.IDUtilities.MyParentPage(tf);
            var paraStyle = tf.Paragraphs.IDFirst().IDAppliedParagraphStyle();
            var paraStyleName = paraStyle.Name;
            var forFittingStyleName = paraStyleName + "_ForFitting";
            // The fitting style is a child of the frame's paragraph style, named with
            // "_ForFitting". Its minimum glyph scaling, letter spacing and word spacing are set
            // equal to the desired values, so justification cannot squeeze the text while the
            // frame is sized. It is created once and reused.
            var forFittingStyle = idDoc.ParagraphStyles.IDItemOrNull(forFittingStyleName);
            if (forFittingStyle == null)
            {
                forFittingStyle = Utilities.IDUtilities.EnsureParagraphStyleExists(forFittingStyleName, idDoc, paraStyleName);
                forFittingStyle.MinimumGlyphScaling = forFittingStyle.DesiredGlyphScaling;
                forFittingStyle.MinimumLetterSpacing = forFittingStyle.DesiredLetterSpacing;
                forFittingStyle.MinimumWordSpacing = forFittingStyle.DesiredWordSpacing;
            }
            tf.Paragraphs.IDFirst().ApplyParagraphStyle(forFittingStyle);
            if (tf.Overflows)
            {
                Utilities.IDUtilities.FitFrameRightToText(tf, myPage);
                double[] geo = tf.IDGeometricBounds();
                // A frame that ends up more than three times as wide as it is tall is made taller
                // and fitted again. For example, a height of 10 and a width of 40 gives 30 < 40,
                // so the top is moved to 2.5 leadings above the bottom. If the text still
                // overflows, an exception is thrown.
                if ((geo[2] - geo[0]) * 3 < (geo[3] - geo[1]))
                {
                    geo[0] = geo[2] - (one_point * 2.5);
                    tf.GeometricBounds = geo;
                    Utilities.IDUtilities.FitFrameRightToText(tf, myPage);
                }
                if (tf.Overflows)
                {
                    throw new Exception("The frame still overflows.");
                }
            }
            else
            {
                Utilities.IDUtilities.FitFrameRightToText(tf, myPage);
            }
            // The original paragraph style is restored before the bottom is fitted, so the
            // finished frame shows the normal style and is sized by it.
            tf.Paragraphs.IDFirst().ApplyParagraphStyle(paraStyle);
            Utilities.IDUtilities.FitFrameBottomToContent(tf, myPage, docPreferences);
            // Only frames that took the single-line check above store their final size.
            // Overflowing or multi-line frames leave size at -1.
            if (size > 0)
            {
                var geo = tf.IDGeometricBounds();
                cachedFrameSizes[size] = new Tuple<double, double>(geo[3] - geo[1], geo[2] - geo[0]);
            }
        }

        /// <summary>
        /// Used by CreateRangeString to turn each verse number into its plain decimal text.
        /// </summary>
        private static string Convert(int num)
        {
            return num.ToString();
        }
    }
}
