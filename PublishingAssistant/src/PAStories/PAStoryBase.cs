using System;
using System.Collections.Generic;
using System.Linq;
using InDesign;
using NetLoc;
using PublishingAssistant.DocumentNotes;
using Paratext.Data;
using PublishingAssistant.Documents;
using PublishingAssistant.Illustrations;
using PublishingAssistant.PALibraries;
using PublishingAssistant.Utilities;
using SIL.Scripture;

namespace PublishingAssistant.PAStories
{
    /// <summary>
    /// Generic story object to handle InDesign stories.
    /// </summary>
    public abstract class PAStoryBase
    {
        /// <summary>
        /// Null means not yet scanned; an empty list is a cached result too.
        /// </summary>
        private List<TextMetadata> cachedHiddenChapters;

        public abstract ManualInsertionItemCollection GetAllManualInsertionItems();

        protected PADocPreferences DocumentPreferences => PADocument.Preferences;
        public PADocument PADocument { get; }

        protected ScrText ScrText => PADocument.ScrText;
        protected Job Job => PADocument.Job;
        protected Document Document => PADocument.IDDoc;

        /// <summary>
        /// The InDesign Story that this object wraps.
        /// </summary>
        public Story Story { get; protected set; }

        /// <summary>
        /// The contents of this InDesign story
        /// </summary>
        public string Contents => (string)Story.Contents;

        protected PAStoryBase(InDesign.Story story, PADocument parentDocument)
        {
            Story = story;
            PADocument = parentDocument;
        }

        /// <summary>
        /// Gathers all ESB notes in this story.
        /// </summary>
        protected List<NoteInfo> GatherNotes()
        {
            // Same "esb" note gathering as SBBodyStory, but without the manual sidebar check.
            return NoteUtilities.GatherNotesInObject(Story, Document, DocumentPreferences, new string[] { "esb" });
        }

        /// <summary>
        /// Returns a list of hidden chapters in the Story.
        /// </summary>
        /// <param name="resetCache">If true - forces the re-scanning of the story for chapter information, otherwise uses a cached version</param>
        /// <exception cref="InvalidPADataException"></exception>
        /// <returns>A List of TextMetadata items that represent hidden chapters info in this Story.</returns>
        public List<TextMetadata> GetHiddenChapters(bool resetCache = false)
        {
            // The cached list itself is returned, so callers that modify it change what later
            // calls see.
            if (cachedHiddenChapters != null && !resetCache)
            {
                return cachedHiddenChapters;
            }

            // The cache is assigned before the check, so after a throw later calls without reset
            // return the empty list instead of throwing again.
            cachedHiddenChapters = TextMetadataUtilities.ExtractTextMetadata(Story, "HiddenChapter", PADocument.BreakingChanges);
            // Missing markers are only an error for canonical books; others may legitimately have
            // none.
            if (!cachedHiddenChapters.Any() && Canon.IsCanonical(DocumentPreferences.GuessBookNum))
            {
                throw new InvalidPADataException("This book does not seem to have any hidden chapter markers.",
                    Localizer.Str("This book does not seem to have any hidden chapter markers."));
            }

            return cachedHiddenChapters;
        }

        /// <summary>
        /// Always returns a new list of all the ``HiddenIllustration``s in this Story.
        /// </summary>
        public List<TextMetadata> FindHiddenIllustrations()
        {
            // Not cached, unlike hidden chapters, so each call rescans the story.
            return TextMetadataUtilities.ExtractTextMetadata(Story, "HiddenIllustration", PADocument.BreakingChanges);
        }

        /// <summary>
        /// Finds a collection of ``Illustration``s in this Story.
        /// </summary>
        /// <returns>An IllustrationCollection of all the Illustrations in this Story.</returns>
        public IllustrationCollection FindIllustrations()
        {
            // An empty story skips the metadata scan and job lookup.
            if (Contents.Length == 0)
            {
                return IllustrationCollection.Empty();
            }

            return IllustrationCollection.FromHiddenTexts(FindHiddenIllustrations(), Job);
        }

        /// <summary>
        /// Convert Illustrations in this story into a collection of POSS ManualInsertionItems
        /// </summary>
        public ManualInsertionItemCollection GetIllustrationsAsManualInsertionItems()
        {
            return FindIllustrations().ToManualInsertionItems(this);
        }
    }
}
