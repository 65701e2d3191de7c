/*
 * Produces USFM for a Study Bible Additions project with its connected additions merged in.
 * GetText returns the plain text for books missing from the project's books-present set. Otherwise
 * it fetches the text and passes it to GetMergedText, which applies additions, sidebars and
 * paragraph changes through a UsfmModifier. With ignoreErrors, each failure is marked handled and
 * reported instead of stopping the merge.
 */
using System.Collections.Generic;
using System.Linq;
using Paratext.Data;
using Paratext.Data.StudyBible;
using SIL.Scripture;

namespace Paratext.Base.StudyBible
{
    public class StudyBibleMergedUsfmProvider : IGetText
    {
        private ScrText _scrText;

        public StudyBibleMergedUsfmProvider(ScrText scrText)
        {
            _scrText = scrText;
        }

        public string GetText(VerseRef vref, bool singleChapter, bool doMapIn)
        {
            var booksPresent = _scrText.Settings.BooksPresentSet.SelectedBookNumbers.ToArray();
            // Example: if the books-present set lacks vref.BookNum, the stored text is returned
            // and no additions are looked up.
            if (!booksPresent.Any(x => x == vref.BookNum))
            {
                return _scrText.GetText(vref, singleChapter, doMapIn);
            }

            string usfm = _scrText.GetText(vref, singleChapter, doMapIn);
           
            var additions = _scrText.StudyBibleOperations.ConnectedAdditions;
            // ignoreErrors is true, so a badly attached addition is reported while the rest of the
            // text is still merged.
            return GetMergedText(_scrText, usfm, additions, vref.BookNum, singleChapter, ignoreErrors: true);

        }

        public event System.EventHandler<TextChangedEventArgs> TextChanged
        {
            // Handlers are discarded, so subscribers are never notified.
            add { }
            remove { }
        }

        public static string GetMergedText(ScrText scrText, string usfm, IEnumerable<UsfmModify> additions, int bookNum,
                                           bool singleChapter = true, bool ignoreErrors = false)
        {
            UsfmModifier usfmModifier = new UsfmModifier(scrText, additions)
            {
                ApplyDisconnectedItems = false,
                AddUsfm = true,
                AddSidebar = true,
                AddParagraph = true,
                HideParagraph = true,
                ReplaceParagraph = true
            };

            if (ignoreErrors)
            {
                usfmModifier.Failure += (UsfmModify modify, VerseTokens tokens, string errorString, ref bool handled, ref bool success) =>
                {
                    // success is left as the modifier set it.
                    handled = true;

                    // We could be significantly off on the verseref here,
                    //  so we should get different  additions and report those.
                    // We really shouldn't care about what other additions
                    //   might be affected, because we want to tell users when
                    //   they attach things badly, because then they really
                    //   should attach it correctly.
                    string verseRefStr = modify.Attachment.VerseRefStr;
                    // The reference comes from the addition's own attachment in the project
                    // versification, since the failing tokens may lie far from it.
                    VerseRef verseRef = new VerseRef(verseRefStr, scrText.Settings.Versification);
                    // Reports the additions of that book and chapter.
                    List<UsfmModify> usfmModifys = usfmModifier.GetFilteredAdditions(verseRef.BookNum, verseRef.ChapterNum).ToList();

                    StudyBibleUtilsUI.ReportStudyBibleException(scrText, singleChapter, verseRef,
                        usfmModifys, modify, errorString, tokens);
                };
            }

            return usfmModifier.Apply(usfm, bookNum, singleChapter);
        }
    }
}
