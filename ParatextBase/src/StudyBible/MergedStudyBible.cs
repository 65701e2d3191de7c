/*
 * Presents a Study Bible Additions project as a ScrText whose text has the project's additions
 * merged in. The constructor rejects any other project and builds a StudyBibleMergedUsfmProvider,
 * to which GetText delegates. Language, settings and name are read from the wrapped project, and
 * the parser is built over this wrapper.
 */
using System;
using Paratext.Data;
using Paratext.Data.Languages;
using Paratext.Data.ProjectSettingsAccess;
using SIL.Scripture;

namespace Paratext.Base.StudyBible
{
    /// <summary>
    /// This gets used when someone has turned on "View Study Bible Additions with Text"
    /// in the Scripture Editor's View menu.
    /// </summary>
    public class MergedStudyBible : ScrText
    {
        private ScrParser parser;
        private readonly ScrText _studyBibleScrText;
        private readonly StudyBibleMergedUsfmProvider _studyBibleMergedUsfmProvider;

        public MergedStudyBible(ScrText studyBibleScrText)
        {
            _studyBibleScrText = studyBibleScrText;
            // Checked before the provider is built, so a non-additions project throws here and no
            // wrapper is created.
            if (!studyBibleScrText.Settings.IsStudyBibleAdditions)
                throw new Exception("MergedStudyBible can only be used for StudyBible Additions projects.");

            _studyBibleMergedUsfmProvider = new StudyBibleMergedUsfmProvider(studyBibleScrText);
        }


        public override string GetText(VerseRef vref, bool singleChapter, bool doMapIn)
        {            
            return _studyBibleMergedUsfmProvider.GetText(vref, singleChapter, doMapIn);
        }

        public override ScrParser Parser
        {
            get
            {
                // Built on first access and reused afterwards, with this wrapper as its text.
                if (parser == null)
                    parser = new ScrParser(this);

                return parser;
            }
        }

        public override ScrLanguage Language => _studyBibleScrText.Language;
        public override ProjectSettings Settings => _studyBibleScrText.Settings;

        /// <summary>
        /// The getter always returns the wrapped project's name; a set stores into the base
        /// property, which this getter does not read.
        /// </summary>
        public override string Name { get => _studyBibleScrText.Name; set => base.Name = value; }
    }
}
