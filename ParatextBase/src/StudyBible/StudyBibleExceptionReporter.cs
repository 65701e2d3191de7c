using System.Collections.Generic;
using Paratext.Data;
using Paratext.Data.StudyBible;
using Paratext.Data.Users;
using SIL.Scripture;

namespace Paratext.Base.StudyBible
{
    /// <summary>
    /// Reports Study Bible exceptions. Reporting them depends on UI functions,
    /// which aren't available in Data, so the reporting is done here
    /// where UI functions can be relied on.
    /// </summary>
    public class StudyBibleExceptionReporter : IStudyBibleExceptionReporter
    {
        /// <summary>
        /// Forwards every argument unchanged to the UI helper so Data code can report without
        /// referencing UI.
        /// </summary>
        public void ReportStudyBibleException(ScrText scrText, bool singleChapter, VerseRef verseRef,
            List<UsfmModify> usfmModifys, UsfmModify modify, string errorString, VerseTokens verseTokens)
        {
            StudyBibleUtilsUI.ReportStudyBibleException(scrText, singleChapter, verseRef,
                usfmModifys, modify, errorString, verseTokens);
        }
    }
}
