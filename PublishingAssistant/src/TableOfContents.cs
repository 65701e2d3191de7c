/*
 * Builds a table of contents inside an InDesign story for a book of documents, and later checks
 * and refreshes it. Rows are gathered by visiting each acceptable book document and reading its
 * hidden field metadata for a book id, the page it sits on and an optional tab-separated toc
 * string. Each row becomes (document file name, book code, up to three column texts, page).
 * InsertTableOfContents writes the rows between Start, Line and End marker metadata;
 * FindExistingTable locates such a block and must run first if the old block is to be deleted.
 * UpdateTableOfContents re-collects the rows, rewrites page numbers in place and reports every
 * other difference. Per-file user overrides, loaded lazily from the job directory, take precedence
 * over computed column text.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using Newtonsoft.Json;
using PublishingAssistant.Documents;
using PublishingAssistant.Extensions;
using PublishingAssistant.NumberScripts;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
    class TableOfContents
    {
        /// <summary>
        /// Selects what text fills a column. The four name codes read the book name preferences,
        /// and their Secondary forms read the secondary preferences. Alternate1–3 read fields 3–5
        /// of the tab-separated toc string. Codes are written into the Start marker by their enum
        /// names and read back with a case-insensitive parse, so renaming a member makes existing
        /// tables parse that column as None.
        /// </summary>
        public enum ContentCode
        {
            None,
            LongName,
            ShortName,
            Abbreviation,
            Header,
            Alternate1,
            Alternate2,
            Alternate3,
            LongNameSecondary,
            ShortNameSecondary,
            AbbreviationSecondary,
            HeaderSecondary,
            Alternate1Secondary,
            Alternate2Secondary,
            Alternate3Secondary
        }

        private readonly PADocument document;
        private PABook book;
        private readonly InsertionPoint selectedPoint;
        private readonly Document idDocument;
        private readonly BreakingChanges breakingChanges;
        /// <summary>
        /// Start and End markers of the table being replaced or updated. Set by FindExistingTable
        /// and read by InsertTableOfContents and UpdateTableOfContents.
        /// </summary>
        private TextMetadata startTextMetadata;
        private TextMetadata endTextMetadata;


        private TableOfContentsData userData;

        /// <summary>
        /// Loaded from the book's job directory on first use, then shared by every get and set of
        /// user values; only SetUserCodeValues saves it back.
        /// </summary>
        private TableOfContentsData UserData => userData ?? (userData = TableOfContentsData.Load(book.JobDirectory));

        public TableOfContents(PADocument document, PABook book, InsertionPoint selectedPoint)
        {
            this.document = document;
            this.book = book;
            this.selectedPoint = selectedPoint;
            idDocument = document.IDDoc;
            // Passed to every metadata read, write and renumber call so they all use the same
            // document preferences.
            breakingChanges = new BreakingChanges(document.Preferences);
        }

        public void InsertTableOfContents(string title, ContentCode firstCode, ContentCode secondCode, ContentCode thirdCode)
        {
            // Converts page names into the page number script the document preferences ask for.
            var pageNumberScript = NumberScripts.NumberScripts.LanguageFactory(document.Preferences.PageNumberScriptName);

            // Rows arrive grouped by document in the order the book loop visits them, and within a
            // document in BookNameInfos order.
            var data = CollectDataFromDocuments(paDocument => CollectData(paDocument, pageNumberScript, firstCode, secondCode, thirdCode));

            // Set only when FindExistingTable ran earlier and found a block; otherwise nothing is
            // deleted and a new table is added beside any old one.
            if (startTextMetadata != null)
            {
                // Paragraphs from the start marker's index up to the end marker's index, both
                // inclusive, are the old table.
                int startIndex = startTextMetadata.StartOffset.Index;
                int endIndex = endTextMetadata.StartOffset.Index;

                // From the last, since a paragraph is found by its place in the story, which deleting one before it moves.
                var pl = startTextMetadata.StartOffset.ParentStory.Paragraphs.IDToList()
                    .Where(p => p.Index >= startIndex && p.Index <= endIndex).Reverse().ToList();

                foreach (var p in pl)
                {
                    p.Delete();
                }
            }

            //  Insert the Table of Contents
            //
            // - Start: Everything between this tag...
            // - TOC: ... will be cleaned up when a new Table of Contents is inserted
            // - End: ... and this tag

            var insertionPoint = selectedPoint;
            // With paragraphs in the selection, the table goes after the last of them; otherwise
            // it goes at the selected point itself.
            if (selectedPoint.Paragraphs.Count > 0)
            {
                insertionPoint = selectedPoint.Paragraphs.IDLast().InsertionPoints.IDLast();
            }
            // Starts a new paragraph for the table. Each insert below is followed by stepping to
            // the last insertion point, so the next piece of text lands after the previous one.
            insertionPoint.Contents = "\r";
            insertionPoint = insertionPoint.InsertionPoints.IDLast();

            // Taken before anything is inserted, and later applied to every row and to the closing
            // paragraph.
            var characterStyle = insertionPoint.AppliedCharacterStyle;
            
            ParagraphStyle titleStyle = null;
            ParagraphStyle footerStyle = null;

            // A third column forces two-column mode even when the second code is None. For
            // example, LongName, None, Abbreviation gives three columns whose middle one is empty.
            bool threeItems = thirdCode != ContentCode.None;
            bool twoItems = threeItems || secondCode != ContentCode.None;

            // The row style is chosen by column count: 1, 2 or 3 columns.
            var defaultStyle = IDUtilities.EnsureParagraphStyleExists(
                    threeItems ? "ToC 3 columns" : (twoItems ? "ToC 2 columns" : "ToC 1 column"),
                    idDocument,
                    "default");

            // A title of only whitespace counts as no title. The Start marker then takes the row
            // style instead of the title style.
            if (title.Trim().Length > 0)
            {
                var headingsStyle = IDUtilities.EnsureParagraphStyleExists("mt", idDocument, "defaultHeadings");
                // "mt" was ensured on the line before, so it exists when its name is passed while
                // ensuring "mt1".
                titleStyle = IDUtilities.EnsureParagraphStyleExists("mt1", idDocument, "mt");
                footerStyle = titleStyle;
            }
            else
            {
                footerStyle = defaultStyle;
            }
            
            // If any column text holds a straight quote, typographer's quotes are switched off
            // during insertion so the quotes stay as typed. They are switched back on at the end
            // only if they were on before.
            bool adjust = data.Any(d => d.Item3.Contains('\'') || d.Item4.Contains('\'') || d.Item5.Contains('\'') || d.Item3.Contains('"') || d.Item4.Contains('"') || d.Item5.Contains('"'));
            bool remove = false;
            if (adjust)
            {
                remove = idDocument.TextPreferences.TypographersQuotes;
                if (remove)
                {
                    idDocument.TextPreferences.TypographersQuotes = false;
                }
            }

            // The marker records the three codes and the title separated by '|', for example
            // "LongName|Abbreviation|None|Contents". FindExistingTable splits this into at most
            // four parts, so a title that itself holds '|' survives intact.
            TextMetadataUtilities.InsertTextMetadata(
                "000000:000000:TOC:Start:" + firstCode + "|" + secondCode + "|" + thirdCode + "|" + title,
                footerStyle, ref insertionPoint,
                idDocument,
                breakingChanges);

            if (title.Trim().Length > 0)
            {
                // The title paragraph comes right after the Start marker. The update pass skips it
                // because it has no Line marker.
                insertionPoint.Contents = title + "\r";
                insertionPoint.AppliedParagraphStyle = titleStyle;
                insertionPoint = insertionPoint.InsertionPoints.IDLast();
            }

            foreach (var item in data)
            {
                // Builds "col1[\tcol2][\tcol3]\tpage\r", for example "Genesis\tGen\t12\r". The
                // update pass treats the text after the last tab as the page number.
                string combinedItem = item.Item3;
                if (twoItems)
                {
                    combinedItem += "\t" + item.Item4;
                }
                if (threeItems)
                {
                    combinedItem += "\t" + item.Item5;
                }
                combinedItem += "\t" + item.Item6 + "\r";

                // The Line marker holds "docFileName|bookCode", the same form Tupify produces,
                // which is how UpdateTableOfContents matches paragraphs back to rows.
                TextMetadataUtilities.InsertTextMetadata(
                    "000000:000000:TOC:Line:" + item.Item1 + "|" + item.Item2,
                    defaultStyle, ref insertionPoint,
                    idDocument,
                    breakingChanges);

                insertionPoint.Contents = combinedItem;
                insertionPoint.AppliedParagraphStyle = defaultStyle;
                insertionPoint.AppliedCharacterStyle = characterStyle;
                // Clears local formatting so each row shows only its paragraph and character
                // style.
                insertionPoint.ClearOverrides(idOverrideType.idOverrideAll);

                insertionPoint = insertionPoint.InsertionPoints.IDLast();
            }

            // The End marker closes the block that FindExistingTable later searches for, and that
            // a later insert deletes up to.
            TextMetadataUtilities.InsertTextMetadata(
                "000000:000000:TOC:End:",
                defaultStyle, ref insertionPoint,
                idDocument,
                breakingChanges);

            // A final paragraph break with the same styling follows the End marker.
            insertionPoint.Contents = "\r";
            insertionPoint.AppliedParagraphStyle = defaultStyle;
            insertionPoint.AppliedCharacterStyle = characterStyle;
            insertionPoint.ClearOverrides(idOverrideType.idOverrideAll);

            // Markers were inserted with placeholder numbering, so the whole story's metadata is
            // renumbered once after all inserts.
            TextMetadataUtilities.RenumberTextMetadata(selectedPoint.ParentStory, breakingChanges);

            if (remove)
            {
                idDocument.TextPreferences.TypographersQuotes = true;
            }
        }

        /// <summary>
        /// Returns the three codes and the title stored in the found Start marker, or null when no
        /// table is found. As a side effect it sets the start and end marker fields used by the
        /// insert and update methods.
        /// </summary>
        public Tuple<ContentCode, ContentCode, ContentCode, string> FindExistingTable(bool offerToReplace)
        {
            // Collects all internal hidden metadata of the story holding the selected point.
            var textMetadata = TextMetadataUtilities.ExtractTextMetadata(selectedPoint.ParentStory, "HiddenInternal", breakingChanges);

            if (startTextMetadata == null)
            {
                // Searches for the nearest Start at or before the selection and the first End at
                // or after it. For example, with Start at 10, End at 50 and the selection at 30,
                // both are found. With the selection at 60, no End qualifies and both are cleared.
                int midIndex = selectedPoint.Index;

                startTextMetadata = textMetadata.LastOrDefault(h => h.StartOffset.Index <= midIndex && h.Contents.StartsWith("TOC:Start:", StringComparison.Ordinal));

                endTextMetadata = textMetadata.FirstOrDefault(h => h.StartOffset.Index >= midIndex && h.Contents.StartsWith("TOC:End:", StringComparison.Ordinal));

                if ((startTextMetadata == null) || (endTextMetadata == null) ||
                    (!startTextMetadata.Contents.StartsWith("TOC:Start:", StringComparison.Ordinal))
                    || (!endTextMetadata.Contents.StartsWith("TOC:End:", StringComparison.Ordinal)))
                {
                    startTextMetadata = null;
                    endTextMetadata = null;
                }
            }

            // Fallback for a selection outside any block: it applies only when the story holds
            // exactly one Start and exactly one End, with the Start listed first.
            if (startTextMetadata == null)
            {
                int sc = textMetadata.Count(h => h.Contents.StartsWith("TOC:Start:", StringComparison.Ordinal));
                if (sc == 1)
                {
                    int sc2 = textMetadata.Count(h => h.Contents.StartsWith("TOC:End:", StringComparison.Ordinal));
                    if (sc2 == 1)
                    {
                        var tstart = textMetadata.FirstOrDefault(h => h.Contents.StartsWith("TOC:Start:", StringComparison.Ordinal));
                        var tend = textMetadata.FirstOrDefault(h => h.Contents.StartsWith("TOC:End:", StringComparison.Ordinal));

                        if (textMetadata.IndexOf(tstart) < textMetadata.IndexOf(tend))
                        {
                            if (offerToReplace)
                            {
                                // Answering No leaves the fields null, so InsertTableOfContents
                                // adds a new table without removing the old one.
                                if (DialogResult.Yes == UI.TestableMessageBox("There is already a table of contents in this document. Would you like to replace it?", Localizer.Str("There is already a table of contents in this document. Would you like to replace it?"), Localizer.Str("Table of Contents"), MessageBoxButtons.YesNo, MessageBoxIcon.Question))
                                {
                                    startTextMetadata = tstart;
                                    endTextMetadata = tend;
                                }
                            }
                            else
                            {
                                startTextMetadata = tstart;
                                endTextMetadata = tend;
                            }
                        }
                    }
                }
            }

            // An unknown or empty code name becomes None instead of throwing.
            ContentCode SafeParse(string data)
            {
                ContentCode code;
                if (Enum.TryParse(data, true, out code))
                    return code;

                return ContentCode.None;
            }

            if (startTextMetadata == null)
                return null;

            // Splits into at most four parts: three code names, then the whole remaining title.
            var parts = startTextMetadata.Data.Split(new[] { '|' }, 4);

            return new Tuple<ContentCode, ContentCode, ContentCode, string>(SafeParse(parts[0]),
                SafeParse(parts[1]), SafeParse(parts[2]), parts[3]);
        }

        /// <summary>
        /// Runs the given collector on each acceptable book document, starting from this document's
        /// path. It concatenates the results in visiting order.
        /// </summary>
        public List<T> CollectDataFromDocuments<T>(Func<PADocument, List<T>> dataMethod)
        {
            var retVal = new List<T>();

            IDUtilities.LoopThroughAcceptableBookDocuments(document.FilePath, book,
                "Collecting Table of Contents information", Localizer.Str("Collecting Table of Contents information"),
                (d) =>
                {
                    retVal.AddRange(dataMethod(d));
                });
            return retVal;
        }

        /// <summary>
        /// Returns one row per BookNameInfo found in the document that has some non-empty column
        /// text. The row is (DocFileName, book code, column 1, column 2, column 3, page).
        /// </summary>
        private List<Tuple<string, string, string, string, string, string>> CollectData(PADocument openDocument,
            NumberScriptInterface pageNumberScript,
            ContentCode firstCode, ContentCode secondCode, ContentCode thirdCode)
        {
            // Book codes whose id field had no toc1 field, mapped to their page. This dictionary
            // is kept across both scanning passes below.
            var expectedData = new Dictionary<string, string>();

            // Reads one story's hidden fields. The id field gives the book code and page, and toc1
            // gives the tab-separated toc string. If a story holds several id fields, the last one
            // wins.
            void CollectDataFromStory(Story story, Dictionary<string, Tuple<string, string>> dictionary)
            {
                var data = TextMetadataUtilities.ExtractTextMetadata(story, "HiddenField", breakingChanges);

                string id = null;
                string abbreviation = null;
                string page = null;
                foreach (var item in data)
                {
                    if (item.Type == "Field" && item.Subtype == "id")
                    {
                        // Only the first three characters of the id field's data are used as the
                        // book code.
                        id = item.Data.Substring(0, 3);
                        var page1 = item.StartOffset.MyParentPage();
                        // A field with no parent page cannot be given a page number, so collection
                        // stops with an error the user sees.
                        if (page1 == null)
                        {
                            throw new InvalidPADataException(
                                "It looks like part of a story has been moved onto the pasteboard. This makes it impossible for Publishing Assistant to collect page number information.", Localizer.Str("It looks like part of a story has been moved onto the pasteboard. This makes it impossible for Publishing Assistant to collect page number information."));
                        }

                        page = pageNumberScript.ConvertByParts(page1.Name);
                    }
                    else if (item.Type == "Field" && item.Subtype == "toc1")
                    {
                        abbreviation = item.Data;
                    }
                }

                if ((id != null) && (page != null))
                {
                    string idcode;
                    // Stories labelled with a "_secondary" ending store under "code-S", so a
                    // primary and a secondary toc string for one book can coexist.
                    if (story.Label.EndsWith("_secondary", StringComparison.Ordinal))
                    {
                        idcode = id + "-S";
                    }
                    else
                    {
                        idcode = id;
                    }

                    if (abbreviation != null)
                    {
                        dictionary[idcode] = new Tuple<string, string>(abbreviation, page);
                    }
                    else
                    {
                        expectedData[idcode] = page;
                    }
                }
            }

            // The first pass reads only stories whose label contains "intro".
            var dict = new Dictionary<string, Tuple<string, string>>();
            foreach (var story in openDocument.IDDoc.Stories.IDToList())
            {
                if (story.Label.Contains("intro"))
                    CollectDataFromStory(story, dict);
            }

            // If the intro stories yielded fewer entries than there are BookNameInfos, every story
            // is rescanned into a fresh dictionary. For example, 3 books but 1 entry found
            // triggers the rescan.
            if (dict.Count < openDocument.Preferences.BookNameInfos.Count)
            {
                dict = new Dictionary<string, Tuple<string, string>>();
                foreach (var story in openDocument.IDDoc.Stories.IDToList())
                {
                    CollectDataFromStory(story, dict);
                }
            }

            // A book with an id but no toc1 field gets five tabs as its toc string. Splitting that
            // on '\t' gives six empty fields, so Alternate1–3 read "".
            foreach (var item in expectedData)
            {
                if (!dict.ContainsKey(item.Key))
                    dict[item.Key] = new Tuple<string, string>("\t\t\t\t\t", item.Value);
            }

            var data = new List<Tuple<string, string, string, string, string, string>>();
            // Row order follows BookNameInfos, not the order of stories in the document.
            foreach (var item in openDocument.Preferences.BookNameInfos.ValueEnumerator)
            {
                string idcode = item.Code;
                if (dict.ContainsKey(idcode))
                {
                    string abbreviation2 = "";
                    // The secondary toc string is taken from the "-S" entry when present;
                    // otherwise it stays empty.
                    if (dict.ContainsKey(idcode + "-S"))
                    {
                        abbreviation2 = dict[idcode + "-S"].Item1;
                    }
                    var item1 = ExtractData(openDocument, idcode, dict[idcode].Item1, abbreviation2, firstCode);
                    var item2 = ExtractData(openDocument, idcode, dict[idcode].Item1, abbreviation2, secondCode);
                    var item3 = ExtractData(openDocument, idcode, dict[idcode].Item1, abbreviation2, thirdCode);

                    // A book whose three columns are all empty or null gets no row.
                    if (!string.IsNullOrEmpty(item1) || !string.IsNullOrEmpty(item2) || !string.IsNullOrEmpty(item3))
                    {
                        data.Add(new Tuple<string, string, string, string, string, string>(openDocument.DocFileName, idcode, item1, item2, item3, dict[idcode].Item2));
                    }
                }
            }

            return data;
        }

        /// <summary>
        /// Computes one column's text for a book and then lets a non-blank user override replace
        /// it. Files whose name contains "periph" get no computed text, only overrides.
        /// </summary>
        private string ExtractData(PADocument openDocument, string bookCode, string tocs, string tocs2, ContentCode key)
        {
            string retVal = "";

            // The file name without ".indd" is also the first half of the user-data key.
            string trimmedName = Path.GetFileName(openDocument.FilePath).EnsureNotEndsWith(".indd", StringComparison.Ordinal);

            if (!trimmedName.Contains("periph"))
            {
                switch (key)
                {
                    case ContentCode.None:
                        return "";
                    case ContentCode.LongName:
                        retVal = openDocument.Preferences.BookNameInfo(bookCode).LongName;
                        break;
                    case ContentCode.ShortName:
                        retVal = openDocument.Preferences.BookNameInfo(bookCode).ShortName;
                        break;
                    case ContentCode.Abbreviation:
                        retVal = openDocument.Preferences.BookNameInfo(bookCode).Abbreviation;
                        break;
                    case ContentCode.Header:
                        retVal = openDocument.Preferences.BookNameInfo(bookCode).DefaultHeader;
                        break;
                    case ContentCode.Alternate1:
                        // Example: the toc string "A\tB\tC\tD\tE\tF\r" loses its trailing \r and
                        // splits into six fields, so Alternate1, 2 and 3 give "D", "E" and "F".
                        retVal = tocs.EnsureNotEndsWith("\r", StringComparison.Ordinal).Split('\t')[3];
                        break;
                    case ContentCode.Alternate2:
                        retVal = tocs.EnsureNotEndsWith("\r", StringComparison.Ordinal).Split('\t')[4];
                        break;
                    case ContentCode.Alternate3:
                        retVal = tocs.EnsureNotEndsWith("\r", StringComparison.Ordinal).Split('\t')[5];
                        break;
                    case ContentCode.LongNameSecondary:
                        retVal = openDocument.Preferences.SecondaryDocPrefs.BookNameInfo(bookCode).LongName;
                        break;
                    case ContentCode.ShortNameSecondary:
                        retVal = openDocument.Preferences.SecondaryDocPrefs.BookNameInfo(bookCode).ShortName;
                        break;
                    case ContentCode.AbbreviationSecondary:
                        retVal = openDocument.Preferences.SecondaryDocPrefs.BookNameInfo(bookCode).Abbreviation;
                        break;
                    case ContentCode.HeaderSecondary:
                        retVal = openDocument.Preferences.SecondaryDocPrefs.BookNameInfo(bookCode).DefaultHeader;
                        break;
                    case ContentCode.Alternate1Secondary:
                        retVal = tocs2.EnsureNotEndsWith("\r", StringComparison.Ordinal).Split('\t')[3];
                        break;
                    case ContentCode.Alternate2Secondary:
                        retVal = tocs2.EnsureNotEndsWith("\r", StringComparison.Ordinal).Split('\t')[4];
                        break;
                    case ContentCode.Alternate3Secondary:
                        retVal = tocs2.EnsureNotEndsWith("\r", StringComparison.Ordinal).Split('\t')[5];
                        break;
                    default:
                        throw new ArgumentOutOfRangeException(nameof(key), key, null);
                }
            }


            // The override wins only when it is neither null nor whitespace. A blank saved value
            // therefore means "use the computed text".
            string userValue = GetUserCodeValue(trimmedName, bookCode, key);
            if (!string.IsNullOrWhiteSpace(userValue))
            {
                retVal = userValue;
            }


            return retVal;
        }

        /// <summary>
        /// Looks up the override stored under "fileName:bookCode" for one column code. It returns
        /// null when there is no entry for that key, or for None.
        /// </summary>
        public string GetUserCodeValue(string fileName, string bookCode, ContentCode key)
        {
            if (UserData.Data.TryGetValue(fileName + ":" + bookCode, out var itemValue))
            {
                switch (key)
                {
                    case ContentCode.None:
                        return null;
                    case ContentCode.LongName:
                        return itemValue.LongName;
                    case ContentCode.ShortName:
                        return itemValue.ShortName;
                    case ContentCode.Abbreviation:
                        return itemValue.Abbreviation;
                    case ContentCode.Header:
                        return itemValue.Header;
                    case ContentCode.Alternate1:
                        return itemValue.Alternate1;
                    case ContentCode.Alternate2:
                        return itemValue.Alternate2;
                    case ContentCode.Alternate3:
                        return itemValue.Alternate3;
                    case ContentCode.LongNameSecondary:
                        return itemValue.LongNameSecondary;
                    case ContentCode.ShortNameSecondary:
                        return itemValue.ShortNameSecondary;
                    case ContentCode.AbbreviationSecondary:
                        return itemValue.AbbreviationSecondary;
                    case ContentCode.HeaderSecondary:
                        return itemValue.HeaderSecondary;
                    case ContentCode.Alternate1Secondary:
                        return itemValue.Alternate1Secondary;
                    case ContentCode.Alternate2Secondary:
                        return itemValue.Alternate2Secondary;
                    case ContentCode.Alternate3Secondary:
                        return itemValue.Alternate3Secondary;
                    default:
                        throw new ArgumentOutOfRangeException(nameof(key), key, null);
                }
            }

            return null;
        }

        /// <summary>
        /// Builds "docFileName|bookCode", the key form written into each Line marker and used to
        /// match paragraphs to rows.
        /// </summary>
        internal static string Tupify(Tuple<string, string, string, string, string, string> s)
        {
            return s.Item1 + "|" + s.Item2;
        }

        /// <summary>
        /// Changes the in-memory user data only; the caller saves. An entry is created under
        /// "fileName:bookCode" even when the key is None.
        /// </summary>
        private void SetUserCodeValue(string fileName, string bookCode, ContentCode key, string userValue)
        {
            if (!UserData.Data.TryGetValue(fileName + ":" + bookCode, out var itemValue))
            {
                itemValue = new TableOfContentsDataItem
                {
                    FileName = fileName,
                    BookCode = bookCode
                };
            }

            switch (key)
            {
                case ContentCode.None:
                    break;
                case ContentCode.LongName:
                    itemValue.LongName = userValue;
                    break;
                case ContentCode.ShortName:
                    itemValue.ShortName = userValue;
                    break;
                case ContentCode.Abbreviation:
                    itemValue.Abbreviation = userValue;
                    break;
                case ContentCode.Header:
                    itemValue.Header = userValue;
                    break;
                case ContentCode.Alternate1:
                    itemValue.Alternate1 = userValue;
                    break;
                case ContentCode.Alternate2:
                    itemValue.Alternate2 = userValue;
                    break;
                case ContentCode.Alternate3:
                    itemValue.Alternate3 = userValue;
                    break;
                case ContentCode.LongNameSecondary:
                    itemValue.LongNameSecondary = userValue;
                    break;
                case ContentCode.ShortNameSecondary:
                    itemValue.ShortNameSecondary = userValue;
                    break;
                case ContentCode.AbbreviationSecondary:
                    itemValue.AbbreviationSecondary = userValue;
                    break;
                case ContentCode.HeaderSecondary:
                    itemValue.HeaderSecondary = userValue;
                    break;
                case ContentCode.Alternate1Secondary:
                    itemValue.Alternate1Secondary = userValue;
                    break;
                case ContentCode.Alternate2Secondary:
                    itemValue.Alternate2Secondary = userValue;
                    break;
                case ContentCode.Alternate3Secondary:
                    itemValue.Alternate3Secondary = userValue;
                    break;
                default:
                    throw new ArgumentOutOfRangeException(nameof(key), key, null);
            }

            // Writing the entry back stores newly created items; for existing ones it is the same
            // object.
            UserData.Data[fileName + ":" + bookCode] = itemValue;
        }

        /// <summary>
        /// Each row holds the file name in column 0, the book code in column 1 and the values for
        /// the first, second and third codes in columns 2–4. Columns for unused codes are ignored,
        /// and all changes are saved once at the end.
        /// </summary>
        public void SetUserCodeValues(DataTable dataTable, ContentCode firstCode, ContentCode secondCode, ContentCode thirdCode)
        {
            bool threeItems = thirdCode != ContentCode.None;
            bool twoItems = threeItems || secondCode != ContentCode.None;

            foreach (DataRow row in dataTable.Rows)
            {
                SetUserCodeValue((string)row[0], (string)row[1], firstCode, MakeString(row[2]));
                if (twoItems)
                    SetUserCodeValue((string)row[0], (string)row[1], secondCode, MakeString(row[3]));
                if (threeItems)
                    SetUserCodeValue((string)row[0], (string)row[1], thirdCode, MakeString(row[4]));
            }

            UserData.Save();
        }

        /// <summary>
        /// Empty table cells arrive as DBNull and become "". Saved as "", they leave the computed
        /// text in effect.
        /// </summary>
        private static string MakeString(object o)
        {
            if (o == DBNull.Value)
                return "";
            return (string)o;
        }

        /// <summary>
        /// Re-collects rows for an existing table and matches each Line-marked paragraph to its
        /// row. It replaces the page number after the last tab and reports extra, out-of-order,
        /// wrongly worded, tabless and missing entries in one error message. Wording differences
        /// are reported but not rewritten.
        /// </summary>
        public static void UpdateTableOfContents(InsertionPoint insertionPoint, PADocument document, PABook paBook)
        {
            // Splits on every whitespace character and rejoins. For example, "Genesis\tGen" and
            // "Genesis  Gen" both become "GenesisGen", so spacing differences do not count as
            // wrong wording.
            string RemoveWhiteSpace(string text)
            {
                var x = Regex.Split(text, @"\s");
                return string.Join("", x);
            }

            // Declared before MakeItem, which captures them. They are set after the codes are read
            // and before MakeItem is first called.
            bool twoItems = false;
            bool threeItems = false;

            // Rebuilds a row's expected text without the page, in the same column layout the
            // insert writes.
            string MakeItem(Tuple<string, string, string, string, string, string> s)
            {
                string item = s.Item3;
                if (twoItems)
                {
                    item += "\t" + s.Item4;
                }
                if (threeItems)
                {
                    item += "\t" + s.Item5;
                }
                return item;
            }

            var table = new TableOfContents(document, paBook, insertionPoint);

            // Never asks the user. It takes the block around the selection or the story's single
            // block, and throws when none is found.
            var existingTable = table.FindExistingTable(false);
            if (existingTable == null)
                throw new InvalidPADataException("This selected frame does not contain a Table of Contents. Either select a different frame or use \"Menu > Tools > Insert Table of Contents\" to insert a new Table of Contents in this frame.", Localizer.Str("This selected frame does not contain a Table of Contents. Either select a different frame or use \"Menu > Tools > Insert Table of Contents\" to insert a new Table of Contents in this frame."));

            var firstCode = existingTable.Item1;
            var secondCode = existingTable.Item2;
            var thirdCode = existingTable.Item3;

            threeItems = thirdCode != ContentCode.None;
            twoItems = threeItems || secondCode != ContentCode.None;

            var pageNumberScript = NumberScripts.NumberScripts.LanguageFactory(document.Preferences.PageNumberScriptName);

            var data = table.CollectDataFromDocuments(paDocument => table.CollectData(paDocument, pageNumberScript, firstCode, secondCode, thirdCode));

            int startIndex = table.startTextMetadata.StartOffset.Index;
            int endIndex = table.endTextMetadata.StartOffset.Index;

            // A paragraph is included if its end reaches the start marker and it begins no later
            // than the end marker.
            List<Paragraph> pl = table.startTextMetadata.StartOffset.ParentStory.Paragraphs.IDToList()
                .Where(p => p.InsertionPoints.IDLast().Index >= startIndex && p.Index <= endIndex).ToList();

            // The English and localized messages are built side by side, one bullet line each.
            string errorMessageFrench = "";
            string errorMessageEnglish = "";

            // The row last reported as expected next, so an out-of-order run is reported once per
            // missing row.
            string previousBook = "";

            foreach (var p in pl)
            {
                // Paragraphs without a Line marker, such as the markers' own paragraphs and the
                // title, are skipped.
                string line = p.
                    ExtractTextMetadata("HiddenInternal", new BreakingChanges(document.Preferences)).
                    FirstOrDefault(m => m.Contents.StartsWith("TOC:Line:", StringComparison.Ordinal))?.Contents;
                if (line != null)
                {
                    // Line marker contents begin "TOC:Line:", so the part after the last colon is
                    // the "docFileName|bookCode" key.
                    string lineKey = line.Split(':').Last();

                    int idx = data.FindIndex(s => Tupify(s) == lineKey);
                    if (idx == -1)
                    {
                        errorMessageEnglish += "* The existing table of contents has an extra paragraph. The paragraph says \"" + p.IDContentsWithoutMetadata().Trim() + "\" and refers to the \"" + lineKey + "\" document.\r\n";
                        errorMessageFrench += "* " + string.Format(Localizer.Str("The existing table of contents has an extra paragraph. The paragraph says \"{0}\" and refers to the \"{1}\" document."), p.IDContentsWithoutMetadata().Trim(), lineKey) + "\r\n";
                    }
                    else
                    {
                        // Matched rows are removed as they are found, so any match past index 0
                        // means an earlier row has not appeared yet. For example, with rows [A, B,
                        // C] and a paragraph for B first, the report says A should come next. B is
                        // then removed, leaving [A, C].
                        if (idx > 0)
                        {
                            string s = Tupify(data[0]);
                            if (previousBook != s)
                            {
                                previousBook = s;
                                errorMessageEnglish += "* The existing table of contents is out of order. The next paragraph says \"" + p.IDContentsWithoutMetadata().Trim() + "\" and refers to the \"" + lineKey + "\" document but the next paragraph should be \"" + MakeItem(data[0]) + "\" and should refer to the \"" + previousBook + "\" document.\r\n";
                                errorMessageFrench += "* " + string.Format(Localizer.Str("The existing table of contents is out of order. The next paragraph says \"{0}\" and refers to the \"{1}\" document but the next paragraph should be \"{2}\" and should refer to the \"{3}\" document."), p.IDContentsWithoutMetadata().Trim(), lineKey, MakeItem(data[0]), previousBook) + "\r\n";
                            }
                        }

                        string shouldBe = MakeItem(data[idx]);
                        string soFar = p.IDContentsWithoutMetadata();

                        // Text after the last tab is the page number; text before it is compared
                        // with the expected columns.
                        int indexOfLastTab = soFar.LastIndexOf('\t');
                        if (indexOfLastTab < 0)
                        {
                            errorMessageEnglish += "* The existing table of contents has a paragraph without a tab character. The paragraph says \"" + p.IDContentsWithoutMetadata().Trim() + "\" and refers to the document \"" + lineKey + "\". This paragraph will be ignored.\r\n";
                            errorMessageFrench += "* " + string.Format(Localizer.Str("The existing table of contents has a paragraph without a tab character. The paragraph says \"{0}\" and refers to the document \"{1}\". This paragraph will be ignored."), p.IDContentsWithoutMetadata().Trim(), lineKey) + "\r\n";
                        }
                        else
                        {
                            soFar = soFar.Substring(0, indexOfLastTab);

                            if (RemoveWhiteSpace(shouldBe) != RemoveWhiteSpace(soFar))
                            {
                                errorMessageEnglish += "* The table of contents entry for the \"" + lineKey + "\" document says \"" + soFar.Trim() + "\" but should say \"" + shouldBe.Trim() + "\".\r\n";
                                errorMessageFrench += "* " + string.Format(Localizer.Str("The table of contents entry for the \"{0}\" document says \"{1}\" but should say \"{2}\"."), lineKey, soFar.Trim(), shouldBe.Trim()) + "\r\n";
                            }

                            // Walks backwards from the paragraph end. It collects characters up to
                            // the last tab, keeping the paragraph return, then puts the new page
                            // number right after that tab. For example, "Genesis\tGen\t12\r"
                            // becomes "Genesis\tGen\t15\r".
                            var toDelete = new List<Character>();
                            InsertionPoint ip = null;
                            foreach (var c in p.Characters.IDToEnumerableReversed())
                            {
                                var d = c.IDContents();
                                if (d == "\t")
                                {
                                    ip = c.InsertionPoints.IDLast();
                                    break;
                                }

                                if (d != "\r")
                                {
                                    toDelete.Add(c);
                                }
                            }

                            // The characters were collected from the end, so they are deleted
                            // last-first.
                            foreach (var c in toDelete)
                            {
                                c.Delete();
                            }

                            ip.Contents = data[idx].Item6;

                            // Removing the matched row consumes it, so a duplicate paragraph for
                            // the same key counts as extra and the leftovers are the missing
                            // entries.
                            data.RemoveAt(idx);
                        }
                    }
                }
            }

            // Rows never matched to any paragraph are reported as missing, with the full text they
            // should have.
            foreach (var d in data)
            {
                string mib = MakeItem(d) + "\t" + d.Item6;
                errorMessageEnglish += "* The existing table of contents is missing a paragraph for the \"" + Tupify(d) + "\" document. This paragraph should say \"" + mib + "\".\r\n";
                errorMessageFrench += "* " + string.Format(Localizer.Str("The existing table of contents is missing a paragraph for the \"{0}\" document. This paragraph should say \"{1}\"."), Tupify(d), mib) + "\r\n";
            }

            if (errorMessageEnglish.Length > 0)
            {
                // Drops the final "\r\n" and shows tabs as three spaces in the message box.
                errorMessageEnglish = errorMessageEnglish.Substring(0, errorMessageEnglish.Length - 2).Replace("\t", "   ");
                errorMessageFrench = errorMessageFrench.Substring(0, errorMessageFrench.Length - 2).Replace("\t", "   ");
                UI.TestableMessageBox(errorMessageEnglish, errorMessageFrench, Localizer.Str("Update Table of Contents"), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }
}
