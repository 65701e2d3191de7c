using PublishingAssistant.DocumentNotes;
using PublishingAssistant.Illustrations;
using PublishingAssistant.Utilities;
using SIL.Scripture;

namespace PublishingAssistant
{
	public class ManualInsertionItem
	{
		public enum ManualInsertionItemType
		{
			SidebarNote = 1,
			Illustration
		}

		public ManualInsertionItemType ItemType;

		/// <summary>
		/// This field is null if the item is not for an illustration.
		/// </summary>
		public IllustrationInfo illustrationInfoItem;

		/// <summary>
		/// This field is null if the item is not for a textual note.
		/// </summary>
		public PANote NoteItem;

		/// <summary>
		/// Throws NullReferenceException for sidebar-note items, because illustrationInfoItem is
		/// null for them.
		/// </summary>
		public bool HasCaption => illustrationInfoItem.HasCaption;

		public int BBBCCCVVV;

		public string HiddenChapText = "";

		/// <summary>
		/// Both fields come from the same hidden chapter text, so they stay in step.
		/// </summary>
		public void ParseRef(string hiddenChapText, ScrVers versification)
		{
			var vref = ReferenceUtilities.HiddenChapterToVerseRef(hiddenChapText, versification);
			HiddenChapText = hiddenChapText;
			BBBCCCVVV = vref.BBBCCCVVV;
		}
	}

}
