using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using PublishingAssistant.Documents;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.Utilities.Migration
{
    public class BookNameDiscoverer
    {
        private readonly PADocPreferences docPrefs;
        private readonly Paratext.Data.ScrText scrText;
        private readonly InDesign.Document doc;
        private DocBookNameInfo bookNameInfo = null;
        private readonly DocBookNameData bookNameInfos = new DocBookNameData();
        private string currentDefaultHeader = ""; // Keep track of a default header from an early page
        private string lastDefaultHeader = ""; // Keep track of last default header

        public BookNameDiscoverer(Paratext.Data.ScrText scrText, InDesign.Document doc, PADocPreferences docPrefs)
        {
            this.scrText = scrText;
            this.doc = doc;
            this.docPrefs = docPrefs;
        }

        // Record book name info for the specified page
        public void BookNamesOnPage(InDesign.Page idPage)
        {
            // We'll obtain:
            // - a book code (if a new paragraph starts on this page);
            // - possibly a default header (could be on any page of a book)
            // - possibly a last header occurring on this page
            string onPageUSFMCode = "";
            string onPageDefaultHeader = "";
            string onPageLastHeader = "";
            double defaultHeaderY = 0; // remember when we found earliest default header of the book
            double lastHeaderY = 0; // remember when we found latest header of the book
            double mtspaceY = -1; // remember the Y position of an mt_space frame

            for (int item = 1; item <= idPage.AllPageItems.Count; item = checked(item + 1))
            {
                // Treat any page items, except graphics or media, as text boxes
                IDTextFrame idTextFrame = new IDTextFrame(idPage.AllPageItems.IDItem(item), true);
                // If pageitem is valid, let's continue
                if (idTextFrame.IsValid)
                {
                    double[] idTextFrameBounds = idTextFrame.IDGeometricBounds();
                    // Sort key that orders frames mainly by top edge, then bottom edge, then left
                    // and right edges, so a larger value means lower on the page. For bounds {10,
                    // 20, 50, 80} it gives 10 + 0.5 + 0.01 = 10.51.
                    double frameY = idTextFrameBounds[0] + idTextFrameBounds[2] / 100 + (idTextFrameBounds[1] + idTextFrameBounds[3]) / 10000;
                    if (!(idTextFrame.Contents is int))
                    {
                        List<InDesign.TextStyleRange> observableCollection = IDUtilities.MyInDesignSearchForTextStyleRanges(idTextFrame, "hiddenChapter", doc);
                        // If any matches found, add them to the collection
                        if (observableCollection.Count > 0)
                        {
                            // Keep only the topmost default header on the page, so a frame further
                            // down never replaces an earlier one.
                            if (onPageDefaultHeader == "" || defaultHeaderY > frameY)
                            {
                                string defaultHeader = Convert.ToString(observableCollection.First().Contents);

                                // Check to see if we need to cut back to before UNIX line endings
                                if (defaultHeader.Contains("\\"))
                                {
                                    // Only the text before the first backslash is kept, so the
                                    // split on '|' below works on the header entry alone.
                                    defaultHeader = defaultHeader.Split(Convert.ToChar("\\"))[0];
                                }

                                // The header text is the third '|'-separated field. Contents with
                                // fewer than three fields throw IndexOutOfRangeException here.
                                onPageDefaultHeader = defaultHeader.Split("|".ToCharArray())[2];
                                defaultHeaderY = frameY;
                            }

                            // Keep the header from the lowest frame, which is the last one the
                            // reader sees on the page.
                            if (onPageLastHeader == "" || lastHeaderY < frameY)
                            {
                                string lastHeader = observableCollection.Last().IDContents();

                                // Check to see if we need to cut back to before UNIX line endings
                                if (lastHeader.Contains("\\"))
                                {
                                    lastHeader = lastHeader.Split(Convert.ToChar("\\"))[0];
                                }

                                onPageLastHeader = lastHeader.Split("|".ToCharArray())[2];
                                lastHeaderY = frameY;

                            }
                        }

                        // If we find a paragraph starting with "mt ",
                        // remember its Y position.
                        // This will come into play if the running header page
                        // also has an mt_space paragrph (at the top of the frame).
                        InDesign.Paragraph texboxItem = IDUtilities.GetParagraphsInFrameByStyleName(idTextFrame, "mt space before").FirstOrDefault();
                        if (texboxItem != null)
                        {
                            // The first three characters of the trimmed paragraph are taken as the
                            // book code. A paragraph shorter than three characters throws here.
                            onPageUSFMCode = texboxItem.IDContents().Trim().Substring(0, 3);
                            // Frame position of the book-start paragraph. The last header only
                            // counts as a running header when it sits below this.
                            mtspaceY = frameY;
                        }
                    }
                }
            }

            // Record the earliest header on this page for the current book,
            // if it has no default header yet.
            if (onPageDefaultHeader != "" && bookNameInfo != null && bookNameInfo.DefaultHeader == "")
            {
                bookNameInfo.DefaultHeader = onPageDefaultHeader;
            }

            if (onPageUSFMCode != "")
            {
                // Current paragraph starts a new book
                // Save the previous book info (if we have one)
                // and start a fresh one.
                if (bookNameInfo == null || onPageUSFMCode != bookNameInfo.Code)
                {
                    if (bookNameInfo != null)
                    {
                        // At this point we've retrieved all we can from an old single-book project.
                        if (bookNameInfos.Count == 0 && bookNameInfo.DefaultHeader == "")
                        {
                            bookNameInfo.DefaultHeader = docPrefs.DefaultHeader;
                        }

                        bookNameInfos.SetBookNameInfo(bookNameInfo.Code, bookNameInfo);
                    }

                    // This is a substring test, so a code matching any part of this string is
                    // replaced by the document's book id.
                    if ("per.onc.idx".Contains(onPageUSFMCode.ToLowerInvariant()))
                    {
                        // Bad USFM coming from an import. Use known book id.
                        onPageUSFMCode = docPrefs.BookId;
                    }

                    // Names come from the Paratext project, indexed by the canonical book number
                    // of the code.
                    bookNameInfo = new DocBookNameInfo(onPageUSFMCode);
                    var pdBookNames = Paratext.Data.BookNames.Get(scrText);
                    if (pdBookNames != null)
                    {
                        // During initial creation of BookNamesIDML.txt we must get names here, not rely on PDM
                        bookNameInfo.Abbreviation = pdBookNames.GetAbbreviation(SIL.Scripture.Canon.BookIdToNumber(onPageUSFMCode));
                        bookNameInfo.ShortName = pdBookNames.GetShortName(SIL.Scripture.Canon.BookIdToNumber(onPageUSFMCode));
                        bookNameInfo.LongName = pdBookNames.GetLongName(SIL.Scripture.Canon.BookIdToNumber(onPageUSFMCode));
                    }
                }
            }

            // Record default header, if we found one on this page.
            // Default to the defaultHeader already established for this book.

            if (onPageLastHeader != "" && lastHeaderY > mtspaceY && bookNameInfo != null)
            {
                // Last header on page is at a different Y position from an mt_space paragraph
                // So this is not a running header page.
                if (bookNameInfo.DefaultHeader == "")
                {
                    // No default header established for this book yet
                    // Use the one we've found on this page.
                    bookNameInfo.DefaultHeader = onPageLastHeader;
                    currentDefaultHeader = onPageLastHeader;

                    // No need to look at last page.
                    return;
                }
                // else this booknameInfo already has an effectve default header
                currentDefaultHeader = bookNameInfo.DefaultHeader;
            }
        }

        // Return true if we're finished checking pages.
        // For books we're checking the EBA setting,
        // which tells us whether to expect consistent hiddenChapter entries on each page.
        public bool Finished()
        {
            if (!SIL.Scripture.Canon.IsCanonical(docPrefs.BookId))
            {
                // Not a Bible book. No default headers to check. No point scanning pages.
                return true;
            }

            // Without a header from the early pages there is nothing to compare the last page
            // against.
            if (currentDefaultHeader == "")
            {
                // We haven't found one yet. Keep looking.
                return false;
            }

            double lastHeaderY = 0; // remember latest  running header found yet on last page
            // The last page is read only once. The result is cached in lastDefaultHeader for later
            // calls.
            if (lastDefaultHeader == "")
            {
                // Look at last page 
                InDesign.Page idPage = doc.Pages.IDLast();
                for (int item = 1; item <= idPage.AllPageItems.Count; item = checked(item + 1))
                {
                    // Treat any page items, except graphics or media, as text boxes
                    IDTextFrame idTextFrame = new IDTextFrame(idPage.AllPageItems.IDItem(item), true);
                    // If pageitem is valid, let's continue
                    if (idTextFrame.IsValid)
                    {
                        double[] idTextFrameBounds = idTextFrame.IDGeometricBounds();
                        double frameY = idTextFrameBounds[0] + idTextFrameBounds[2] / 100 + (idTextFrameBounds[1] + idTextFrameBounds[3]) / 10000;
                        if (!(idTextFrame.Contents is int))
                        {
                            List<InDesign.TextStyleRange> observableCollection = IDUtilities.MyInDesignSearchForTextStyleRanges(idTextFrame, "hiddenChapter", doc);
                            // If any matches found, add them to the collection
                            if (observableCollection.Count > 0)
                            {
                                // Because lastDefaultHeader starts empty, the first matching frame
                                // always sets it. After that only lower frames replace it.
                                if (lastDefaultHeader == "" || lastHeaderY < frameY)
                                {
                                    string lastHeader = observableCollection.Last().IDContents();

                                    // Check to see if we need to cut back to before UNIX line endings
                                    if (lastHeader.Contains("\\"))
                                    {
                                        lastHeader = lastHeader.Split(Convert.ToChar("\\"))[0];
                                    }

                                    lastDefaultHeader = lastHeader.Split("|".ToCharArray())[2];
                                    lastHeaderY = frameY;
                                }
                            }
                        }
                    }
                }

                if (lastDefaultHeader == "")
                {
                    // No running header found on last page
                    // Book must start at chapter 1 to get here.
                    lastDefaultHeader = "Not on last page";
                }
            }

            return currentDefaultHeader == lastDefaultHeader;
        }

        /// <summary>
        /// Flushes the book still in progress. It can be called more than once, since
        /// SetBookNameInfo stores the entry under its code.
        /// </summary>
        private DocBookNameData Result()
        {
            // For Scripture projects store book info for last book
            if (bookNameInfo != null)
            {
                if (bookNameInfos.Count == 0 && bookNameInfo.DefaultHeader == "")
                {
                    bookNameInfo.DefaultHeader = docPrefs.DefaultHeader;
                }

                bookNameInfos.SetBookNameInfo(bookNameInfo.Code, bookNameInfo);
            }
            return bookNameInfos;
        }

        // Store book info in docPrefs object
        public void StoreResult(PADocPreferences docPrefs)
        {
            docPrefs.BookNameInfos = Result();
            // A default header the document already has is never overwritten.
            if (docPrefs.DefaultHeader == "")
            {
                docPrefs.DefaultHeader = docPrefs.BookNameInfos.DefaultHeader;
            }
        }
    }
}
