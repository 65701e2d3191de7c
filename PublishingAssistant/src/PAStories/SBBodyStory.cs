using System.Collections.Generic;
using System.Linq;
using InDesign;
using Paratext.Data;
using PublishingAssistant.DocumentNotes;
using PublishingAssistant.Documents;
using PublishingAssistant.Illustrations;
using PublishingAssistant.PALibraries;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAStories
{
    /// <summary>
    /// Story to handle InDesign stories for Study Bible Documents
    /// </summary>
    public class SBBodyStory : PAStoryBase
    {
        /// <summary>
        /// Cast throws if the story was built with a document that is not an SBDocument.
        /// </summary>
        protected SBDocument SBDocument => (SBDocument)PADocument;

        public SBBodyStory(InDesign.Story story, SBDocument parentDocument) : base(story, parentDocument)
        { }

        /// <summary>
        /// Sidebar notes come first in the result, followed by the illustrations.
        /// </summary>
        public override ManualInsertionItemCollection GetAllManualInsertionItems()
        {
            ManualInsertionItemCollection illustrations = GetIllustrationsAsManualInsertionItems();
            return GetESBNotesAsManualInsertionItems().Extend(illustrations);
        }

        /// <summary>
        /// Find all EF notes in this Story.
        /// </summary>
        public List<NoteInfo> FindEFNotes()
        {
            return NoteUtilities.GatherNotesInObject(Story, Document, DocumentPreferences, new string[] { "ef" });
        }

        /// <summary>
        /// Find all ESB notes for this documents.
        /// </summary>
        /// <returns>List of NoteInfo objects</returns>
        public List<NoteInfo> FindESBNotes()
        {
            // Sidebar notes are only gathered when the page definition asks for manual sidebars;
            // otherwise an empty list is returned, not null.
            if (SBDocument.SBPageDefinition.ManualSideBars)
            {
                return NoteUtilities.GatherNotesInObject(Story, Document, DocumentPreferences, new string[] { "esb" });
            }
            return new List<NoteInfo>();
        }

        /// <summary>
        /// Extract ESB notes in this StudyBible Story as ManualInsertionItems
        /// </summary>
        protected ManualInsertionItemCollection GetESBNotesAsManualInsertionItems()
        {
            List<NoteInfo> esbNotes = FindESBNotes();
            return TransformESBNotesIntoManualInsertionItems(esbNotes);
        }

        /// <summary>
        /// Takes a list of ESB note infos from this document and transforms them into some
        /// ManualInsertionItems
        /// </summary>
        protected ManualInsertionItemCollection TransformESBNotesIntoManualInsertionItems(List<NoteInfo> esbNotes)
        {
            // Sorted by key so items come out in reference order, then item type.
            SortedDictionary<string, ManualInsertionItem> manualInsertionItems = new SortedDictionary<string, ManualInsertionItem>();
            foreach (var item in esbNotes)
            {
                ManualInsertionItem itemToAdd = new ManualInsertionItem
                {
                    NoteItem = item,
                    ItemType = ManualInsertionItem.ManualInsertionItemType.SidebarNote
                };
                // Sets the flag on the NoteInfo itself, so the caller's list entries are changed
                // too.
                itemToAdd.NoteItem.IsManualSideBarNote = true;

                string latestHiddenChapter;
                // Called with resetCache false, so the story is scanned at most once here; for a
                // canonical book with no markers this throws instead of reaching the fallback.
                if (GetHiddenChapters(resetCache: false).Any())
                {
                    // The note is tied to the nearest hidden chapter marker before its text.
                    latestHiddenChapter = ReferenceUtilities.GetPreviousReference(itemToAdd.NoteItem.NoteText, GetHiddenChapters(resetCache: false));
                }
                else
                {
                    // In case we've somehow not found hidden chapters (although this type of document
                    // should always have them) just set the ref to chapter and verse 0 of this book.
                    latestHiddenChapter = $"0|0|{DocumentPreferences.BookId}||";
                }

                // Reference is parsed with the project's versification, which fills BBBCCCVVV.
                itemToAdd.ParseRef(latestHiddenChapter, ScrText.Settings.Versification);

                // Several notes under the same chapter share a key; appending "1" until unique
                // keeps all of them, e.g. a key, then the key plus "1", then plus "11", in
                // insertion order.
                string key = itemToAdd.BBBCCCVVV.ToString().PadLeft(9, '0') + itemToAdd.ItemType.ToString();
                while (manualInsertionItems.ContainsKey(key))
                {
                    key += "1";
                }
                manualInsertionItems.Add(key, itemToAdd);
            }

            return new PALibraries.ManualInsertionItemCollection(manualInsertionItems);
        }

    }
}
