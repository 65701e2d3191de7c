/*
 * Wraps an InDesign story whose manual insertion items are only its illustrations, taken through
 * the base class helper; no sidebar notes are gathered here.
 */
using InDesign;
using PublishingAssistant.DocumentNotes;
using PublishingAssistant.Documents;
using PublishingAssistant.Illustrations;
using PublishingAssistant.PALibraries;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAStories
{
    public class EFNotesStory : PAStoryBase
    {
        public EFNotesStory(Story story, PADocument parent) : base(story, parent)
        { }

        public override ManualInsertionItemCollection GetAllManualInsertionItems()
        {
            return GetIllustrationsAsManualInsertionItems();
        }

    }
}
