using System.Collections.Generic;
using SIL.Extensions;
using System.Linq;
using NetLoc;
using PtxUtils;
using PublishingAssistant.DocumentNotes;
using PublishingAssistant.Illustrations;
using PublishingAssistant.PAStories;
using PublishingAssistant.Utilities;
using SIL.Scripture;

namespace PublishingAssistant.PALibraries
{
	/// <summary>
	/// Ordered by string key, so items sort lexically: callers that want verse order rely on keys
	/// that start with a BBBCCCVVV value.
	/// </summary>
	public class ManualInsertionItemCollection
	{
		public SortedDictionary<string, ManualInsertionItem> ManualInsertionItems { get; }

		public int Count => ManualInsertionItems.Count;

		public ManualInsertionItem[] Values => ManualInsertionItems.Values.ToArray();

		public ManualInsertionItemCollection(SortedDictionary<string, ManualInsertionItem> miis)
		{
			ManualInsertionItems = miis;
		}

		/// <summary>
		/// Leaves this collection untouched and returns a new one; a key already present makes the
		/// underlying Add throw.
		/// </summary>
		public ManualInsertionItemCollection Add(string key, ManualInsertionItem mii)
		{
			var items = new SortedDictionary<string, ManualInsertionItem>();
			items.AddRange(ManualInsertionItems);
			items.Add(key, mii);
			return new ManualInsertionItemCollection(items);
		}

		/// <summary>
		/// Unlike Add and Extend, this changes the shared dictionary in place, so every holder of
		/// this collection sees the removal.
		/// </summary>
		public bool Remove(string key)
		{
			return ManualInsertionItems.Remove(key);
		}

		/// <summary>
		/// Returns a new collection; a key present in both collections is expected to make AddRange
		/// fail rather than overwrite.
		/// </summary>
		public ManualInsertionItemCollection Extend(ManualInsertionItemCollection miis)
		{
			var items = new SortedDictionary<string, ManualInsertionItem>();
			items.AddRange(ManualInsertionItems);
			items.AddRange(miis.ManualInsertionItems);
			return new ManualInsertionItemCollection(items);
		}

		public List<KeyValuePair<string, ManualInsertionItem>> ToKvpList()
		{
			return ManualInsertionItems.ToList();
		}
	}

	public class ManualInsertionItem
	{
		public enum ManualInsertionItemType
		{
			SidebarNote = 1,
			Illustration = 2,
		}

		public ManualInsertionItemType ItemType;
		/// <summary>
		/// If FullImageFileName is a null string, then this is the image file.
		/// Will be null if this manual insert is a sidebar.
		/// </summary>
		public Illustrations.IllustrationInfo illustrationInfoItem;
		/// <summary>
		/// Contains a sidebar note.
		/// </summary>
		public DocumentNotes.NoteInfo NoteItem;

		public int BBBCCCVVV;
		public string HiddenChapText = "";

		/// <summary>
		/// Throws for a sidebar note, since illustrationInfoItem is null there.
		/// </summary>
		public bool HasCaption => illustrationInfoItem.HasCaption;

		public ManualInsertionItem()
		{
		}

		/// <summary>
		/// Reads the verse reference first, so if parsing throws, neither HiddenChapText nor
		/// BBBCCCVVV is changed.
		/// </summary>
		public void ParseRef(string hiddenChapText, ScrVers versification)
		{
			var verseRef = ReferenceUtilities.HiddenChapterToVerseRef(hiddenChapText, versification);
			HiddenChapText = hiddenChapText;
			BBBCCCVVV = verseRef.BBBCCCVVV;
		}

		/// <summary>
		/// This initializes an intance of ManualInsertItem,
		/// using the caption and ref specified by the Marker object.
		/// </summary>
		public static ManualInsertionItem FromIllustrationInfo(Illustrations.IllustrationInfo illustration, PAStoryBase story)
		{
			var instance = new ManualInsertionItem();
			instance.illustrationInfoItem = illustration;
			var scrText = story.PADocument.ScrText;
			var projectSettings = scrText.Settings;
			instance.ItemType = ManualInsertionItemType.Illustration;
			if (instance.illustrationInfoItem.illustrationTextMetadata == null)
			{
				// The metadata will only be null when this is used by the Marker Events Checker/Fixer.
				try
				{
					// Turns the figure reference into the pipe-separated hidden chapter form, with
					// three characters of the document file name starting at index 2 appended.
					var hiddenChapText = instance.illustrationInfoItem.Reference.Replace(projectSettings.ChapterVerseSeparator, "|") + "|" +
						story.PADocument.DocFileName.Substring(2, 3);
					instance.ParseRef(hiddenChapText, projectSettings.Versification);
				}
				catch (System.FormatException e)
				{
					ErrorUtils.LogException(e);
					var typeNameErrMsg = string.Format("Could not parse the figure reference: \"{0}\". Make sure that the marker and reference checks are clean.",
						instance.illustrationInfoItem.Reference);
					var userErrMsg = string.Format(Localizer.Str("Could not parse the figure reference: \"{0}\". Make sure that the marker and reference checks are clean.", "PublishingAssistant:PALibraries.ManualInsertionItemCollection.FromIllustrationInfo.CouldNotParseFigReferenceError"
					+ UserErrorAppendix.UIParatext8, "", ""), instance.illustrationInfoItem.Reference);
					// We use an invalid data exception instead of a FormatException,
					// because the real error is caused by invalid data.
					throw new InvalidPADataException(typeNameErrMsg, userErrMsg);
				}
			}
			else
			{
				// Look for a prevRef.
				var prevRef = ReferenceUtilities.GetPreviousReference(instance.illustrationInfoItem.illustrationTextMetadata, story.GetHiddenChapters(false));

				// If not found, try to find it in any preceding volume.
				if (string.IsNullOrEmpty(prevRef))
				{
					// Passing true widens the search beyond the current volume, which is tried
					// first.
					prevRef = ReferenceUtilities.GetPreviousReference(instance.illustrationInfoItem.illustrationTextMetadata, story.GetHiddenChapters(true));
				}
				// If not found, create one from the project properties.
				if (string.IsNullOrEmpty(prevRef))
				{
					// Fallback with chapter and verse zero, so the item sorts ahead of any real
					// reference in the book.
					prevRef = "0|0|" + story.PADocument.Preferences.BookId + "||";
				}
				instance.ParseRef(prevRef, projectSettings.Versification);
			}
			return instance;
		}
	}
}
