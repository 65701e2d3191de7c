/*
 * Wraps InDesign's COM object model with helpers. They cover text searches by style, finding the
 * active document, book, selected group or picture frame, frame geometry and insets, tagged-text
 * export, and adjusting pages, columns and paragraphs. Searches write into the application's
 * global FindTextPreferences and FindChangeTextOptions, so each call replaces the settings left by
 * the one before. The selection walkers step into a collection's first item or up to an object's
 * parent until they reach the wanted type, and give up at a Page or Document. The adjustment
 * wrappers reload AdjustmentProps.ini from the document's folder on every call and pass a page,
 * column or paragraph to PageParas, PAColumn or PAParagraph. Several methods turn specific
 * COMException error codes into a null result and rethrow the rest.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using PtxUtils;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.Utilities
{
    public static partial class IDUtilities { 
        /// <summary>
        /// Finds text in the given scope that carries charStyleName and reduces each hit to a
        /// single TextStyleRange. When a hit spans mixed ranges, it rewrites the document so one
        /// range holds the hit's text.
        /// </summary>
        static List<InDesign.TextStyleRange> SearchAndFixTextStyleRanges(object o, string charStyleName, InDesign.Document iddoc, out string errorWord)
        {
            // Stays null unless a hit had to be rebuilt in the last branch below; if several are
            // rebuilt, the contents of the last one are kept.
            errorWord = null;
            // Empty find text means hits are matched by character style alone; the empty paragraph
            // style resolves to the document's first paragraph style inside MyInDesignSearch.
            var itemList3 = MyInDesignSearch(o, "", charStyleName: charStyleName, "", iddoc);
            var result = new List<TextStyleRange>();
            foreach (object item in itemList3)
            {
                // Hits that already are a TextStyleRange are taken as they are, with no further
                // checks.
                var idss = item as InDesign.TextStyleRange;
                if (idss != null)
                    result.Add(idss);
                else
                {
                    // The text-like types are tried in turn and the first successful cast is used;
                    // Character is handled last so that a lone newline can be skipped.
                    object t = item as InDesign.Text;
                    if (t == null)
                        t = item as InDesign.Word;
                    if (t == null)
                        t = item as InDesign.Line;
                    if (t == null)
                        t = item as InDesign.Paragraph;
                    if (t == null)
                        t = item as InDesign.TextColumn;
                    if (t == null)
                    {
                        var p = item as InDesign.Character;
                        if (p != null)
                        {
                            // A hit that is only a newline character is dropped and adds nothing
                            // to the result.
                            if (p.IDContents() == "\n")
                            {
                                continue;
                            }
                            t = p;
                        }
                    }
                    // A single style range means the hit is uniform, so that range is the answer.
                    if (t != null && IDO.TextStyleRanges(t).Count == 1)
                    {
                        result.Add(IDO.TextStyleRanges(t).IDItem(1));
                    }
                    else if ((t != null) && (IDO.TextStyleRanges(t).Count == 2) && (IDO.TextStyleRanges(t).IDItem(1).IDContents().Trim() == ""))
                    {
                        // With two ranges where the first is only whitespace, that leading range
                        // is given the document's first character style, which changes the
                        // document, and the second range is returned.
                        IDO.TextStyleRanges(t).IDFirst().AppliedCharacterStyle = iddoc.CharacterStyles.IDFirst();
                        result.Add(IDO.TextStyleRanges(t).IDItem(2));
                    }
                    else if ((t != null) && (IDO.TextStyleRanges(t).Count == 2) && (IDO.TextStyleRanges(t).IDItem(1).IDContents().Trim() == IDO.Contents(t).Trim()))
                    {
                        // If the first range's trimmed text equals the whole hit's trimmed text,
                        // the second range adds only whitespace, so the first range stands for the
                        // hit.
                        result.Add(IDO.TextStyleRanges(t).IDItem(1));
                    }
                    else if (t != null)
                    {
                        // Any other mix is merged: the full text is captured first, because
                        // emptying ranges below would lose it.
                        string itemContents = IDO.Contents(t);
                        // Counts down to 2 because emptying a range can renumber the ranges after
                        // it; range 1 is kept. Example: ranges "Jo", "h", "n " give contents "John
                        // "; ranges 3 and 2 are emptied.
                        for (int index1 = IDO.TextStyleRanges(t).Count; index1 >= 2; index1--)
                            IDO.TextStyleRanges(t).IDItem(index1).Contents = "";

                        idss = IDO.TextStyleRanges(t).IDItem(1);

                        // Continuing the example, range 1 now holds "John", so the whole word
                        // carries range 1's formatting; errorWord gets the untrimmed "John ".
                        idss.Contents = itemContents.Trim();
                        result.Add(idss);
                        errorWord = itemContents;
                    }
                    else
                    {
                        // An item of none of the handled types is logged and traced, then left out
                        // of the result.
                        PADebug.LogObject(item);
                        ErrorUtils.FirstTimeTraceFail("IDUtilities SearchAndFixTextStyleRanges 1516");
                    }
                }
            }

            return result;
        }


        /// <summary>
        /// Loads the application-wide find preferences and options, then runs FindText on o.
        /// Results are returned as a plain list, empty when nothing is found or a named style is
        /// missing.
        /// </summary>
        public static List<object> MyInDesignSearch(object o, string text, string charStyleName, string paraStyleName, InDesign.Document iddoc, bool resetSearch = false, bool wholeWord = false, bool caseSensitive = false)
        {
            ResetSearchReplace(resetSearch);

            // Unless resetSearch is set, the find preferences are cleared by assigning nothing, so
            // settings from an earlier search do not narrow this one.
            if (!resetSearch)
                PAGlobal.IDApp.FindTextPreferences = InDesign.idNothingEnum.idNothing;

            var pref = PAGlobal.IDApp.FindTextPreferences as InDesign.FindTextPreference;

            // Writes the character style only when it differs from the current one. An empty name
            // resolves to the document's first character style; a name not found in the document
            // ends the search with an empty list before anything else is set.
            if (pref.IDAppliedCharacterStyle() != charStyleName)
            {
                var cs = iddoc.CharacterStyles.IDItemOrNull(charStyleName);
                if (cs == null)
                    if (charStyleName == "")
                        cs = iddoc.CharacterStyles.IDFirst();
                    else
                        return new List<object>();
                pref.AppliedCharacterStyle = cs;
            }

            // Same rule for the paragraph style: empty resolves to the first paragraph style, and
            // an unknown name returns an empty list without searching.
            if (pref.IDAppliedParagraphStyle() != paraStyleName)
            {
                var ps = iddoc.ParagraphStyles.IDItemOrNull(paraStyleName);
                if (ps == null)
                    if (paraStyleName == "")
                        ps = iddoc.ParagraphStyles.IDFirst();
                    else
                        return new List<object>();
                pref.AppliedParagraphStyle = ps;
            }

            // FindWhat is compared as a string and written only on change; an empty string leaves
            // the search matching on styles alone.
            if (pref.FindWhat.ToString() != text)
                pref.FindWhat = text;

            // Case sensitivity and whole-word options are global too, and are each written only
            // when they differ from the requested value.
            var opt = PAGlobal.IDApp.FindChangeTextOptions as InDesign.FindChangeTextOption;
            if (opt.CaseSensitive != caseSensitive)
                opt.CaseSensitive = caseSensitive;
            if (opt.WholeWord != wholeWord)
                opt.WholeWord = wholeWord;

            // On releases after CS6, backward searching is switched off so the search runs forward
            // whatever an earlier search left behind.
            if (IDScriptVersion > IDReleases.CS6 && opt.SearchBackwards)
                opt.SearchBackwards = false;

            // A null from FindTextOrNull means no hits and becomes an empty list.
            var results = IDO.FindTextOrNull(o);

            if (results == null)
                return new List<object>();

            return ((InDesign.Objects)results).IDToList();
        }

        /// <summary>
        /// Runs MyInDesignSearch with the same arguments and returns each hit's contents with
        /// U+FEFF characters stripped, in hit order.
        /// </summary>
        public static List<string> MyInDesignSearchForStrings(object o, string text, string charStyleName, string paraStyleName, InDesign.Document idDoc, bool resetSearch = false, bool wholeWord = false, bool caseSensitive = false)
        {
            return MyInDesignSearch(o, text, charStyleName, paraStyleName, idDoc, resetSearch, wholeWord, caseSensitive)
                .Select(obj=> IDO.Contents(obj).Replace("\uFEFF", ""))
                .ToList();
        }

        /// <summary>
        /// Looks up key in a COM collection and gives null when it is absent (COM error 30475). Any
        /// other COM error propagates. A NullReferenceException is logged with the key and
        /// collection, traced, and also turned into null.
        /// </summary>
        [DebuggerNonUserCode]
        public static object ItemFromCollection_ErrorMasked(object col, string key)
        {
            try
            {
                return IDO.ItemFromCollection(col, key);
            }
            catch (COMException q)
            {
                if (q.ErrorCode == 30475)
                {
                    // key not in collection
                    return null;
                }
                else
                    throw;
            }
            catch (NullReferenceException)
            {
                ErrorUtils.LogParameters(key);
                PADebug.LogObject(col);
                ErrorUtils.FirstTimeTraceFail("Solve this null reference.");
                return null;
            }
        }

        /// <summary>
        /// Height available for text: frame height from the geometric bounds, minus top and bottom
        /// insets, minus the stroke counted once for top and once for bottom. Example: top 10,
        /// bottom 110, insets 2 and 3, stroke 0.5 give 100 - 5 - 1 = 94.
        /// </summary>
        public static double UsableFrameHeight(IDTextFrame tf)
        {
            double[] gb = tf.IDGeometricBounds();

            // Indexes 0 and 2 are the top and bottom edges, matching how InsetSpacingTop and
            // InsetSpacingBottom read the inset array.
            double result = gb[2] - gb[0] - InsetSpacingTop(tf) - InsetSpacingBottom(tf)
                - (FrameStrokeWeight(tf) * (double)2.0);

            return result;
        }

        public static double FrameStrokeWeight(IDTextFrame tf)
        {
            InDesign.Document iddoc = IDParentUntilClassEncountered<InDesign.Document>(tf);
            // The stroke weight is read in points and converted to the document's ruler units so
            // it can be subtracted from bounds measured in those units.
            double units = UnitUtilities.ConvertUnits(tf.IDStrokeWeight(), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, iddoc);
            return units;
        }

        /// <summary>
        /// The inset array is read as top 0, left 1, bottom 2, right 3 by these four accessors.
        /// </summary>
        public static double InsetSpacingBottom(IDTextFrame tf)
        { return tf.TextFramePreferences.IDInsetSpacing()[2]; }
        public static double InsetSpacingLeft(IDTextFrame tf)
        { return tf.TextFramePreferences.IDInsetSpacing()[1]; }
        public static double InsetSpacingRight(IDTextFrame tf)
        { return tf.TextFramePreferences.IDInsetSpacing()[3]; }
        public static double InsetSpacingTop(IDTextFrame tf)
        { return tf.TextFramePreferences.IDInsetSpacing()[0]; }
     

        /// <summary>
        /// Returns the active document, or null when none is open or the only open document is
        /// invisible. COM error 25348 (no window) also yields null, while other COM errors
        /// propagate.
        /// </summary>
        [DebuggerNonUserCode]
        public static InDesign.Document GetActiveIdDoc()
        {
            try
            {
                if (PAGlobal.IDApp.Documents.Count == 0)
                    return null;
                // A single invisible document has no window, so asking for ActiveDocument would
                // not give a usable document; null is returned instead.
                if (PAGlobal.IDApp.Documents.IDFirst().Visible == false && PAGlobal.IDApp.Documents.Count == 1)
                    return null;
                return PAGlobal.IDApp.ActiveDocument;
            }
            catch (COMException q)
            {
                if (q.ErrorCode == 25348)
                {
                    // No window is open
                    return null;
                }
                else
                    throw;
            }
        }

        /// <summary>
        /// ActiveBook is read only when at least one book is open; otherwise null.
        /// </summary>
        public static InDesign.Book GetActiveIdBook()
        {
            if (PAGlobal.IDApp.Books.Count > 0)
                return PAGlobal.IDApp.ActiveBook;
            return null;
        }

      
        /// <summary>
        /// Returns the first text frame on the page whose label matches name, ignoring case. With
        /// matchPartialName the label only has to start with name, otherwise it must be equal. Null
        /// when nothing matches.
        /// </summary>
        public static IDTextFrame GetFrameByLabel(String name, InDesign.Page pg, bool matchPartialName = true)
        {

            // The page's own text frames are checked first, so an ungrouped frame wins over a
            // grouped one with a matching label.
            foreach (IDTextFrame tf in pg.TextFrames.IDToEnumerable())
            {
                if (matchPartialName)
                {
                    if (tf.Label.StartsWith(name, StringComparison.InvariantCultureIgnoreCase))
                        return tf;
                }
                else
                {
                    if (String.Equals(tf.Label, name, StringComparison.InvariantCultureIgnoreCase))
                        return tf;
                }
            }

            // Then the text frames of each group on the page are checked, in collection order.
            foreach (InDesign.Group g in pg.Groups.IDToEnumerable())
                foreach (IDTextFrame tf in g.TextFrames.IDToEnumerable())
                {
                    if (matchPartialName)
                    {
                        if (tf.Label.StartsWith(name, StringComparison.InvariantCultureIgnoreCase))
                            return tf;
                    }
                    else
                    {
                        if (String.Equals(tf.Label, name, StringComparison.InvariantCultureIgnoreCase))
                            return tf;
                    }
                }

            return null;

        }

        /// <summary>
        /// Finds the group that holds the current selection, or null when InDesign is unavailable,
        /// busy, has no document or window, or the selection does not lead to a group.
        /// </summary>
        public static InDesign.Group GetActiveIllustrationGroup()
        {
            object idSel;

            try
            {
                // Each guard short-circuits, so Selection is read only after a running app and an
                // active document are confirmed.
                if (IsIDAppRunning() == false || PAGlobal.IDApp.Documents.Count <= 0 || GetActiveIdDoc() == null || PAGlobal.IDApp.Selection == null)
                {
                    return null;
                }
                idSel = PAGlobal.IDApp.Selection;
            }
            catch (InvalidCastException)
            {
                // An InvalidCastException while reading the selection is treated as no usable
                // selection.
                return null;
            }
            catch (COMException q) // ignore "unable to get active ID document"
            {
                if (q.ErrorCode == 25350)
                {
                    // App is busy
                    return null;
                }
                else if (q.ErrorCode == 25348)
                {
                    // No window is open
                    return null;
                }
                else
                    throw;
            }
            catch (Win32Exception e)
            {
                // Win32 error 299 means the app is not running and yields null; any other native
                // code is logged and rethrown.
                if (e.NativeErrorCode == 299)
                {
                    // App not running
                    return null;
                }
                else
                    ErrorUtils.LogParameters("e.NativeErrorCode", e.NativeErrorCode);
                throw;
            }

            try
            {
                // Walks toward a Group: a collection is replaced by its first item and empty
                // collections end with null; any other object is replaced by its parent. Reaching
                // a Page or Document means the selection is not inside a group.
                while (idSel != null && !(idSel is InDesign.Group))
                {
                    if (idSel is InDesign.Objects)
                    {
                        var ptl = idSel as InDesign.Objects;
                        if (ptl.Count == 0)
                            return null;
                        idSel = ptl.FirstItem();
                    }
                    else
                    {
                        idSel = IDO.Parent(idSel);
                        if (idSel is InDesign.Page || idSel is InDesign.Document)
                            return null;
                    }
                }
            }
            catch (COMException q)
            {
                if (q.ErrorCode == 30476)
                {
                    // PageItem.FirstItem: This operation cannot be performed because the target is locked.
                    return null;
                }
                else if (q.ErrorCode == -2146232829)
                {
                    return null;
                }
                else if (q.ErrorCode == -2147417851)
                {
                    // Message: Call was rejected by callee

                    return null;
                }
                else
                    throw;
            }
            catch (System.Reflection.TargetException)
            {
                return null;
            }
            // The cast is safe here because the loop exits only on null or a Group.
            var result = (InDesign.Group)idSel;
            // A null selection gives a null result before ParentPage is read.
            if (result == null || result.ParentPage == null)
            {
                // if we are looking at an object that no longer exists (for example, in Master Items)
                // this would be a Group within a Group within the Master Spread.
                return null;
            }
            return result;
        }

        /// <summary>
        /// Same walk as GetActiveIllustrationGroup, starting from the given object instead of the
        /// selection. Null when no document is open, a collection is empty, the walk reaches a Page
        /// or Document, or the first item is locked (30476).
        /// </summary>
        public static InDesign.Group GetGroupFromImage(object activeObj)
        {
            if (PAGlobal.IDApp == null || PAGlobal.IDApp.Documents.Count == 0) return null;
            while (!(activeObj is InDesign.Group))
            {
                dynamic ptl = activeObj as InDesign.Objects;
                if (ptl != null)
                {
                    if (ptl.Count == 0)
                        return null;

                    try
                    {
                        // Only the FirstItem call is guarded; errors from walking to a parent
                        // propagate to the caller.
                        activeObj = ptl.FirstItem();
                    }
                    catch (COMException q)
                    {
                        if (q.ErrorCode == 30476)
                        {
                            // PageItem.FirstItem: This operation cannot be performed because the target is locked.
                            return null;
                        }
                        else
                            throw;
                    }
                }
                else
                {
                    activeObj = IDO.Parent(activeObj);
                    if (activeObj is InDesign.Page || activeObj is InDesign.Document)
                        return null;
                }
            }

            return (InDesign.Group)activeObj;
        }

        /// <summary>
        /// Finds the picture frame for the current selection: the first Rectangle reached by
        /// stepping into collections or up to parents. Null when the app is busy (25350), the
        /// target is locked (30476), or the walk reaches a Page or Document.
        /// </summary>
        public static InDesign.Rectangle GetActivePicImage()
        {
            object idSel;
            try
            {
                if (IsIDAppRunning() == false || PAGlobal.IDApp.Documents.Count <= 0 || PAGlobal.IDApp.Selection == null)
                {
                    return null;
                }
                idSel = PAGlobal.IDApp.Selection;
            }
            catch (COMException q) // ignore "unable to get active ID document"
            {
                if (q.ErrorCode == 25350)
                {
                    // App is busy
                    return null;
                }
                else
                    throw;
            }

            try
            {
                while (!(idSel is InDesign.Rectangle))
                {
                    dynamic ptl = idSel as InDesign.Objects;
                    if (ptl != null)
                    {
                        if (ptl.Count == 0)
                            return null;
                        idSel = ptl.FirstItem();
                    }
                    else
                    {
                        idSel = IDO.Parent(idSel);
                        if (idSel is InDesign.Page || idSel is InDesign.Document)
                            return null;
                    }
                }
            }
            catch (COMException q)
            {
                if (q.ErrorCode == 30476)
                {
                    // PageItem.FirstItem: This operation cannot be performed because the target is locked.
                    return null;
                }
                else
                    throw;
            }
            catch (System.Reflection.TargetException)
            {
                return null;
            }

            // A rectangle without any graphics is not treated as a picture, so null is returned.
            if (((InDesign.Rectangle)idSel).AllGraphics.Count == 0)
                return null;

            return (InDesign.Rectangle)idSel;
        }

        #region script-version independent functions

        /// <summary>
        /// Maps a wrap-mode name to its enum value. Before CS2 only bounding box, jump object and
        /// none are recognised; later releases also accept contour and next column. Unknown names
        /// are traced and give the value 0.
        /// </summary>
        public static InDesign.idTextWrapModes MyTextWrapTypes(string twType)
        {
            if (IDScriptVersion < IDReleases.CS2)
            {
                switch (twType)
                {
                    case "idBoundingBoxTextWrap":
                        return InDesign.idTextWrapModes.idBoundingBoxTextWrap;
                    case "idJumpObjectTextWrap":
                        return InDesign.idTextWrapModes.idJumpObjectTextWrap;
                    case "idNone":
                        return InDesign.idTextWrapModes.idNone;
                    default:
                        ErrorUtils.FirstTimeTraceFail("Module1 2325");
                        return 0;
                }
            }
            else
                switch (twType)
                {
                    case "idBoundingBoxTextWrap":
                        return InDesign.idTextWrapModes.idBoundingBoxTextWrap;
                    case "idContour":
                        return InDesign.idTextWrapModes.idContour;
                    case "idJumpObjectTextWrap":
                        return InDesign.idTextWrapModes.idJumpObjectTextWrap;
                    case "idNextColumnTextWrap":
                        return InDesign.idTextWrapModes.idNextColumnTextWrap;
                    case "idNone":
                        return InDesign.idTextWrapModes.idNone;
                    default:
                        ErrorUtils.FirstTimeTraceFail("Module1 2341");
                        return 0;
                }
        }

   
        /// <summary>
        /// Makes pg the active page of the active layout window and the selected page of its
        /// document, recording its name in the active cache; a null page does nothing.
        /// </summary>
        public static void MySetActivePage(InDesign.Page pg)
        {
            if (pg == null) return;

            try
            {
                InvalidPADataException.CheckAndScoldForStoryEditor(PAGlobal.IDApp.ActiveWindow);
                // Pages are compared by Id, and the active page is set only when it differs.
                if (PAGlobal.IDApp.IDActiveLayoutWindow().ActivePage.Id != pg.Id)
                    PAGlobal.IDApp.IDActiveLayoutWindow().ActivePage = pg;


                ActiveCacheUtilities.RecordActivePage(pg.Name);


                // Selecting the page with replace is skipped when the document's selected page
                // already has the same Id.
                InDesign.Page idpg = GetSelectedPage(IDParentUntilClassEncountered<InDesign.Document>(pg));
                if (idpg == null || idpg.Id != pg.Id)
                    pg.Select(InDesign.idSelectionOptions.idReplaceWith);
            }
            catch (COMException q)
            {
                // COM error 30621 becomes an InvalidPADataException telling the user the active
                // document changed mid-operation; 30476 is ignored and any other COM error is
                // rethrown.
                if (q.ErrorCode == 30621)
                    throw new InvalidPADataException(
                        @"This operation is being aborted because the active InDesign document changed. Please don't make any changes in InDesign while Publishing Assistant is processing.",
                        Localizer.Str(
                            "This operation is being aborted because the active InDesign document changed. Please don't make any changes in InDesign while Publishing Assistant is processing.",
                            "", "", ""));
                else if (q.ErrorCode == 30476)
                {
                    // ignore
                }
                else
                    throw;
            }
        }

        #endregion
        /// <summary>
        /// Adds a CMYK color named "Note Error" with 100% yellow only when the document has no
        /// color of that name, so repeated calls leave one color.
        /// </summary>
        public static void CreateNoteErrorColor(InDesign.Document iddoc)
        {
            if (ItemFromCollection_ErrorMasked(iddoc.Colors, "Note Error") == null)
            {
                InDesign.Color err = iddoc.Colors.Add();
                err.Name = "Note Error";
                err.Space = InDesign.idColorSpace.idCMYK;
                err.ColorValue = new Double[] { 0, 0, 100, 0 };
            }
        }
        
        /// <summary>
        /// Returns true for a null frame or one with no contents. A frame with no characters whose
        /// first paragraph starts with a U+0016 character is reported as not empty.
        /// </summary>
        public static bool TextFrameIsEmpty(IDTextFrame tf)
        {
            if (tf == null)
                return true;
            if (tf.IDContents().Length > 0)
                return false;
            //this is used instead of tf.Paragraphs.Count == 0 because empty tfs still have a paragraph for some reason
            if (tf.Characters.Count == 0 && tf.Paragraphs.Count > 0 && tf.Paragraphs.IDFirst().Characters.Count > 0 &&
                ((Character)tf.Paragraphs.IDFirst().Characters.IDFirst()).IDContents() == "\u0016")
                return false;
            return true;
        }

        /// <summary>
        /// Returns the line's descent, or 0 when the line is null or reading it throws; the
        /// exception is logged and traced rather than passed on.
        /// </summary>
        [DebuggerNonUserCode]
        static double LineDescent_ErrorMasked(InDesign.Line l)
        {
            double result = 0;

            if (l == null)
                return result;

            try
            {
                result = l.IDDescent();
            }
            catch (Exception errm)
            {
                ErrorUtils.LogException(errm);
                ErrorUtils.FirstTimeTraceFail("Update code");
            }

            return result;
        }

        /// <summary>
        /// True only when the line's parent text frame exists and has the same Id as frame; a line
        /// in no frame gives false.
        /// </summary>
        public static bool LineIsInFrame(InDesign.Line l, IDTextFrame frame)
        {
            var line_tf = MyParentTextFrame(l);
            return (line_tf != null && line_tf.Id == frame.Id);
        }

        public static bool ExportStoryToFile(InDesign.Story story, string filename, bool convertHiddenNotes = false)
        {
            // Conditional text is shown before the export so that hidden notes (and the other
            // hidden entries) are written into the file.
            if (convertHiddenNotes)
                story.IDParent().SetConditionalTextVisibility(true);

            // These are application-wide tagged-text export preferences and stay set after the
            // export: Unicode character set and verbose tags.
            PAGlobal.IDApp.TaggedTextExportPreferences.CharacterSet =
                InDesign.idTagTextExportCharacterSet.idUnicode;

            PAGlobal.IDApp.TaggedTextExportPreferences.TagForm =
                InDesign.idTagTextForm.idVerbose;

            // Any export failure surfaces as an exception; when the export returns, the method
            // returns true.
            story.Export(InDesign.idExportFormat.idTaggedText, filename, false);

            return true;
        }

        /// <summary>
        /// Exports the frame's whole parent story, not just the frame's text, to a temporary file,
        /// then reads it back as UTF-16 to match the Unicode export and deletes the file.
        /// </summary>
        public static string ExportStoryToString(IDTextFrame textFrame, bool convertHiddenNotes = false)
        {
            string tempTextFileName = Path.GetTempFileName();
            ExportStoryToFile(textFrame.ParentStory, tempTextFileName, convertHiddenNotes);
            string result = File.ReadAllText(tempTextFileName, Encoding.Unicode);
            File.Delete(tempTextFileName);
            return result;
        }

        /// <summary>
        /// For a frame directly inside a group, the group's bounds are returned instead of the
        /// frame's own.
        /// </summary>
        public static double[] MyGetGeometricBounds(IDTextFrame tf)
        {
            var g = tf.Parent as InDesign.Group;
            if (g != null)
            {
                return g.IDGeometricBounds();
            }
            else
                return tf.IDGeometricBounds();
        }


        /// <summary>
        /// Each adjustment wrapper reloads AdjustmentProps.ini from the document's folder, so
        /// changes to that file apply on the next call. This one resets the paragraph to its
        /// default values and returns the result.
        /// </summary>
        public static bool ResetPara(InDesign.Document idDoc, InDesign.Paragraph idPara, bool isCJKJob)
        {
            AdjustmentProperties props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));
            PAParagraph paraProps = new PAParagraph(idPara, props, isCJKJob);
            return paraProps.ResetToDefaultValues();
        }

        /// <summary>
        /// Returns false without trying, or beeping, when word spacing, tracking and glyph scaling
        /// are all disallowed. If the page shrink fails it beeps and returns false.
        /// </summary>
        public static bool ShrinkPage(InDesign.Document idDoc, InDesign.Page idPg, PADocPreferences docPreferences, BreakingChanges breakingChanges)
        {
            AdjustmentProperties props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));
            if (!props.AllowWordSpacing && !props.AllowTracking && !props.AllowGlyphScale)
            {
                return false;
            }

            PageParas pageProps = new PageParas(idPg, props, true, docPreferences, breakingChanges);

            if (!pageProps.Shrink(false, true, true))
            {
                UI.Beep();
                return false;
            }

            return true;
        }

        /// <summary>
        /// Unlike shrink and expand, reset runs even when every adjustment kind is disallowed.
        /// </summary>
        public static bool ResetPage(InDesign.Document idDoc, InDesign.Page idPg, PADocPreferences docPreferences, BreakingChanges breakingChanges)
        {
            AdjustmentProperties props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));
            PageParas pageProps = new PageParas(idPg, props, true, docPreferences, breakingChanges);

            return pageProps.ResetToDefaultValues(false);
        }


        /// <summary>
        /// Same guard as ShrinkPage. A failed page expansion beeps and returns false.
        /// </summary>
        public static bool ExpandPage(InDesign.Document idDoc, InDesign.Page idPg, PADocPreferences docPreferences, BreakingChanges breakingChanges)
        {
            AdjustmentProperties props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));
            if (!props.AllowWordSpacing && !props.AllowTracking && !props.AllowGlyphScale)
            {
                return false;
            }

            PageParas pageProps = new PageParas(idPg, props, true, docPreferences, breakingChanges);

            if (!pageProps.Expand(true,
                90, true))
            {
                UI.Beep();
                return false;
            }

            return true;
        }

        /// <summary>
        /// Expands the first paragraph of idSel by one line. The same disallowed-adjustment guard
        /// applies, and a failure beeps.
        /// </summary>
        public static bool ExpandPara(InDesign.Document idDoc, InDesign.Paragraph idSel, bool isCJKJob)
        {
            AdjustmentProperties props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));
            if (!props.AllowWordSpacing && !props.AllowTracking && !props.AllowGlyphScale)
            {
                return false;
            }

            PAParagraph paraProps = new PAParagraph(idSel.Paragraphs.IDFirst(), props, isCJKJob);

            if (!paraProps.ExpandOneLine())
            {
                UI.Beep();
                return false;
            }

            return true;
        }

        /// <summary>
        /// Resets the column's height through PAColumn and returns its result, with no adjustment
        /// guard.
        /// </summary>
        public static bool ResetColHeight(InDesign.Document idDoc, IDTextFrame idCol, bool isCJKJob)
        {
            AdjustmentProperties props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));
            PAColumn colProps = new PAColumn(idCol, props, isCJKJob);

            return colProps.ResetColHeight();
        }

        /// <summary>
        /// Resets the column's adjustments to default values through PAColumn, with no adjustment
        /// guard.
        /// </summary>
        public static bool ResetCol(InDesign.Document idDoc, IDTextFrame idCol, bool isCJKJob)
        {
            AdjustmentProperties props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));

            PAColumn colProps = new PAColumn(idCol, props, isCJKJob);

            return colProps.ResetToDefaultValues();
        }

        public static bool ExpandCol(InDesign.Document idDoc, IDTextFrame idCol, bool onlyOneLine, bool isCJKJob)
        {
            AdjustmentProperties props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));
            // The column object is built before the guard below, so its construction runs even
            // when the method then returns false.
            PAColumn colProps = new PAColumn(idCol, props, isCJKJob);

            if (!props.AllowWordSpacing && !props.AllowTracking && !props.AllowGlyphScale)
            {
                return false;
            }

            if (!colProps.Expand(false, onlyOneLine,
                false, true))
            {
                UI.Beep();
                return false;
            }

            return true;
        }

        /// <summary>
        /// Shrinks the column, or only one line when onlyOneLine is set, after the same guard; a
        /// failure beeps.
        /// </summary>
        public static bool ShrinkCol(InDesign.Document idDoc, IDTextFrame idCol, bool onlyOneLine, bool isCJKJob)
        {
            AdjustmentProperties props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));
            if (!props.AllowWordSpacing && !props.AllowTracking && !props.AllowGlyphScale)
            {
                return false;
            }

            PAColumn colProps = new PAColumn(idCol, props, isCJKJob);
            if (!colProps.Shrink(false, onlyOneLine, true))
            {
                UI.Beep();
                return false;
            }

            return true;
        }

        /// <summary>
        /// Shrinks the paragraph after the same guard; a failure beeps and returns false.
        /// </summary>
        public static bool ShrinkPara(InDesign.Document idDoc, InDesign.Paragraph idPara, bool isCJKJob)
        {
            AdjustmentProperties props = new AdjustmentProperties(Path.Combine(idDoc.FilePath, "AdjustmentProps.ini"));
            if (!props.AllowWordSpacing && !props.AllowTracking && !props.AllowGlyphScale)
            {
                return false;
            }

            PAParagraph paraProps = new PAParagraph(idPara, props, isCJKJob);
            if (!paraProps.Shrink())
            {
                UI.Beep();
                return false;
            }

            return true;
        }

        /// <summary>
        /// True when the group's bounds and the frame's bounds intersect, as reported by a non-null
        /// result from GbIntersection.
        /// </summary>
        public static bool IsIllustrationInColumn(InDesign.Group illustrationGroup, IDTextFrame tf)
        {
            double[] igb = illustrationGroup.IDGeometricBounds();

            return GeometryUtilities.GbIntersection(tf.IDGeometricBounds(), igb) != null;
        }

        /// <summary>
        /// Moves the bottom edge to 1e-7 above the top, giving the frame almost no height while
        /// keeping its top and width.
        /// </summary>
        public static void SetFrameHeightToMinimumAllowedSize(IDTextFrame tf)
        {
            double[] gb = tf.IDGeometricBounds();
            gb[2] = gb[0] + 1e-07;
            tf.GeometricBounds = gb;
        }

        /// <summary>
        /// For each item in the group whose object style is IMAGE_RECTANGLE_OSTYLE_NAME, sets the
        /// bottom text-wrap offset (index 2) to zero. It writes only when the offset is not already
        /// zero; the loop is 1-based like the COM collection.
        /// </summary>
        public static void RemoveRectangleBottomOffset(InDesign.Group grp)
        {
            for (int i = 1; i <= grp.AllPageItems.Count; i++)
            {
                object aPgItem = grp.AllPageItems[i];
                if (IDO.AppliedObjectStyle(aPgItem).Name == IMAGE_RECTANGLE_OSTYLE_NAME)
                {
                    double[] offsets = MyTextWrapOffset(
                      IDO.TextWrapPreferences(aPgItem).TextWrapOffset);
                    if (offsets[2] != 0)
                    {
                        offsets[2] = 0;
                        IDO.TextWrapPreferences(aPgItem).TextWrapOffset = offsets;
                    }
                }
            }

        }

        /// <summary>
        /// Applies bounds to a text frame, or to its parent group when it has one. The caller's gb
        /// array is changed in place when the height is raised to the minimum.
        /// </summary>
        public static void MySetGeometricBounds(IDTextFrame tf, double[] gb)
        {
            try
            {
                // An auto-sizing frame makes the user choose: Yes turns auto-sizing off and
                // continues, No or Cancel throw QuietPACancel and abort the operation.
                if (IsAutoSizing(tf))
                {
                    // The name shown in the prompt falls back from object style name to frame name
                    // to label, taking the first that is not blank.
                    var frameName = tf.AppliedObjectStyle.Name;
                    if (string.IsNullOrWhiteSpace(frameName))
                        frameName = tf.Name;
                    if (string.IsNullOrWhiteSpace(frameName))
                        frameName = tf.Label;
                    
                    var problem_eng = $"The \"{frameName}\" frame cannot be properly resized since it has auto-sizing turned on. Would you like Publishing Assistant to turn it off?";
                    var problem = string.Format(Localizer.Str("The \"{0}\" frame cannot be properly resized since it has auto-sizing turned on. Would you like Publishing Assistant to turn it off?"), frameName);
                    var dr = UI.TestableMessageBox(problem_eng, problem, Localizer.Str("Frame Sizing Problem"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Hand);
                    if (dr == DialogResult.Yes)
                        tf.TextFramePreferences.AutoSizingType = InDesign.idAutoSizingTypeEnum.idOff;
                    else if (dr == DialogResult.No)
                        throw new QuietPACancel("The user chose not to turn off auto-sizing.", Localizer.Str("The operation cannot continue."));
                    else
                        throw new QuietPACancel("The user chose not to cancel the operation.");
                }
                InDesign.Document idDoc = IDParentUntilClassEncountered<InDesign.Document>(tf);
                // The minimum height is 3 points, converted to the document's ruler units. Example
                // in points: bounds top 100, bottom 90 is not positive, so the bottom becomes 103.
                double minimalSize = UnitUtilities.ConvertUnits(3, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, idDoc);
                // automatically adjusts bot. to allowed minimum size
                // not necessary to test for width exceeding minimum size

                if (gb[2] <= gb[0] || MathUtilities.DoubleEquals(gb[0], gb[2], minimalSize))
                    gb[2] = gb[0] + minimalSize;

                // A grouped frame has the bounds applied to its group, so the group moves or
                // resizes as a whole.
                var grp = tf.Parent as InDesign.Group;
                if (grp != null)
                    grp.GeometricBounds = gb;
                else
                    tf.GeometricBounds = gb;
            }
            catch (COMException q)
            {
                // bug in ID 9 - sometimes KillNote deletes PA Note Error since frame is empty
                // but this sometimes generates null reference exception.
                // ignoring for now
                if (q.ErrorCode != 11270) //ID Err # 11270
                    throw;
            }
        }

        /// <summary>
        /// Releases before CS6 have no auto-sizing, so those frames never count as auto-sizing.
        /// </summary>
        public static bool IsAutoSizing(IDTextFrame tf)
        {
            // The script version is parsed with the invariant culture on every call; releases up
            // to CS5.5 return false before the property is read.
            var version = new IDApplicationVersion(Convert.ToString(PAGlobal.IDApp.ScriptPreferences.Version, System.Globalization.CultureInfo.InvariantCulture));
            if (version.IDRelease <= IDReleases.CS55)
                return false; // this is no such property
            return tf.TextFramePreferences.AutoSizingType != InDesign.idAutoSizingTypeEnum.idOff;
        }

        /// <summary>
        /// Scans the frame's story paragraphs in order and returns the first that has no parent
        /// text frame, or null when every paragraph is in a frame.
        /// </summary>
        public static InDesign.Paragraph GetFirstParagraphInStoryThatIsNotInAFrame(IDTextFrame tfintro)
        {
            InDesign.Paragraphs ps = tfintro.ParentStory.Paragraphs;
            for (int i = 1; i <= ps.Count; i++)
            {
                InDesign.Paragraph p = ps.IDItem(i);
                if (MyParentTextFrame(p) == null)
                    return p;
            }
            return null;

        }

        /// <summary>
        /// True when the gap between the frame's bottom and the top of the page's frame labelled
        /// with a "note" prefix is at least requiredAmount. Example: bottom 500, note top 520,
        /// required 15 gives 20 &gt;= 15, true. A missing note frame throws.
        /// </summary>
        public static bool EnoughRoomForTextUnderFrame(InDesign.Page pg, IDTextFrame tf, double requiredAmount)
        {
            double tfbottom = tf.IDGeometricBounds()[2];
            IDTextFrame backpage_note_tf = GetFrameByLabel("note", pg);
            if (backpage_note_tf == null)
                throw new InvalidPADataException("The last page in your document doesn't have a note frame. You need to completely validate your document before you can append to it.",
                    Localizer.Str("The last page in your document doesn't have a note frame. You need to completely validate your document before you can append to it."));
            double butbottom = backpage_note_tf.IDGeometricBounds()[0];
            return (butbottom - tfbottom >= requiredAmount);
        }


        /// <summary>
        /// Returns o itself when it is a Document. Otherwise it climbs parents and returns the
        /// first Document found, or null once the Application is reached.
        /// </summary>
        public static InDesign.Document MyParentDocument(object o)
        {
            InDesign.Document result = o as Document;
            if (result != null)
                return result;

            dynamic p = IDO.Parent(o);
            while (!(p is InDesign.Application))
            {
                if (p is Document)
                {
                    return p as Document;
                }
                p = IDO.Parent(p);
            }
            return null;
        }
    }
}
