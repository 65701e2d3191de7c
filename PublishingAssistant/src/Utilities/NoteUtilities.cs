using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;

using NetLoc;
using Paratext.Data;
using PtxUtils;

using PublishingAssistant.Documents;
using PublishingAssistant.Extensions;
using PublishingAssistant.Scripture;
using PublishingAssistant.StudyBible;

using static PublishingAssistant.Utilities.ReferenceUtilities;

using InDesign = Interop.InDesign;

namespace PublishingAssistant.Utilities
{
	public class NoteUtilities
	{
		/// <summary>
		/// Cache entries are (note type key, frame contents, notes); the note list keeps null
		/// placeholders so it stays aligned with the hidden notes in the text and can be cut with
		/// Take.
		/// </summary>
		private static List<Tuple<string, string, List<PANote>>> cachedNotes = new List<Tuple<string, string, List<PANote>>>();

		/// <summary>
		/// Replaces the list instead of clearing it, so a list already handed out is left
		/// untouched.
		/// </summary>
		public static void ResetNotesCache()
		{
			cachedNotes = new List<Tuple<string, string, List<PANote>>>();
		}

		/// <summary>
		/// True for any object that is neither kind of text frame; only a text frame whose story
		/// has a table returns false.
		/// </summary>
		private static bool IsTextFrameAndDoesNotHaveTables(object obj)
		{
			bool isTextFrameAndDoesNotHaveTables = true;
			// InDesign.TextFrame is a C# wrapper for the com object.
			if (obj.GetType() == typeof(InDesign.TextFrame))
			{
				isTextFrameAndDoesNotHaveTables = ((InDesign.TextFrame)obj).ParentStory.Tables.Count == 0;
			}
			else if (obj.GetType() == typeof(IDTextFrame))
			{
				isTextFrameAndDoesNotHaveTables = ((IDTextFrame)obj).ParentStory.Tables.Count == 0;
			}

			return isTextFrameAndDoesNotHaveTables;
		}

		private static string NoteTypeToNoteCallerName(string noteType)
		{
			if (noteType == "x")
			{
				return "crossReferenceCaller";
			}

			if (noteType == "f")
			{
				return "noteCaller";
			}

			// Only "x" and "f" map to caller styles; any other type throws, even when it isn't
			// asked for.
			var englishMessage = $"NoteType {noteType} cannot be transformed into a NoteCallerName.";
			var territoryMessage = string.Format(Localizer.Str("NoteType {0} cannot be transformed into a NoteCallerName."), noteType);
			throw new InvalidPADataException(englishMessage, territoryMessage);
		}

		private static List<InDesign.TextStyleRange> FindNoteCallers(string noteType, object obj, InDesign.Document doc, string[] noteTypes)
		{
			var noteCallers = new List<InDesign.TextStyleRange>();
			// Resolved before the noteTypes check, so an unmappable type throws even when the
			// search would be skipped.
			var noteCallerName = NoteTypeToNoteCallerName(noteType);

			if (noteTypes.Contains(noteType))
			{
				noteCallers = obj.MyInDesignSearchForTextStyleRanges(noteCallerName, doc);
			}
			return noteCallers;
		}

		/// <summary>
		/// Throws on the first key seen twice in one call; keys are type plus id, without the
		/// prefix.
		/// </summary>
		private static void EnsureIsNotADuplicate(string noteKey, List<string> noteKeyList)
		{
			if (noteKeyList.Contains(noteKey))
			{
				var englishMessage = $"Duplicate NoteId found in frame: {noteKey}.";
				var territoryMessage = string.Format(Localizer.Str("Duplicate NoteId found in frame: {0}."), noteKey);
				throw new InvalidPADataException(englishMessage, territoryMessage);
			}
		}

		/// <summary>
		/// Pairs each hidden note with the last caller before it. Callers are removed from the
		/// lists as they are used, so a caller is never given to a later note. Returns one entry
		/// per parsed note id, null where that type isn't typeset or wasn't requested.
		/// </summary>
		private static List<PANote> FindNotes(List<TextMetadata> notesInObject, string[] noteTypes, List<InDesign.TextStyleRange> fnoteCallers, List<InDesign.TextStyleRange> xrefCallers, bool isTextFrameAndDoesNotHaveTables, string idPrefix, PADocPreferences docPreferences)
		{
			var notes = new List<PANote>();
			var noteKeyList = new List<string>();

			foreach (var n in notesInObject)
			{
				// One hidden note can hold several ids, e.g. ":f12 :x3" gives two entries.
				foreach (Match m in Regex.Matches(n.Contents, ":([a-z]+[0-9]+)"))
				{
					string noteType;
					string noteId;
					try
					{
						noteType = TaggedTextUtilities.GetNoteType(m.Groups[1].Value);
						noteId = TaggedTextUtilities.GetNoteId(m.Groups[1].Value);
					}
					catch (ArgumentOutOfRangeException)
					{
						// A note id that can't be parsed is reported and skipped.
						var englishMessage = $"Invalid NoteId found in body frame: {n.Contents}.";
						var territoryMessage = string.Format(Localizer.Str("Invalid NoteId found in body frame: {0}."), n.Contents);
						UI.TestableMessageBox(englishMessage, territoryMessage, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
						continue;
					}
					var noteKey = noteType + noteId;

					var note = new PANote { NoteType = noteType, NoteId = idPrefix + noteKey };
					// Checked before the typeset filter, so a duplicate throws even for a note
					// type that is then dropped.
					EnsureIsNotADuplicate(noteKey, noteKeyList);
					noteKeyList.Add(noteKey);

					InDesign.TextStyleRange caller = null;
					// Inside a table, only callers in the same cell (same parent) count as
					// candidates.
					int parentId = n.StartOffset.Parent.Id();
					// Find the next footnote caller in the table cell
					while (fnoteCallers.Any(c => isTextFrameAndDoesNotHaveTables || c.Parent.Id() == parentId) && fnoteCallers.First(c => isTextFrameAndDoesNotHaveTables || c.Parent.Id() == parentId).Index < n.StartOffset.Index)
					{
						caller = fnoteCallers.First(c => isTextFrameAndDoesNotHaveTables || c.Parent.Id() == parentId);
						fnoteCallers.Remove(caller);
					}

					// Find the next xref caller in the table cell
					while (xrefCallers.Any(c => isTextFrameAndDoesNotHaveTables || c.Parent.Id() == parentId) && xrefCallers.First(c => isTextFrameAndDoesNotHaveTables || c.Parent.Id() == parentId).Index < n.StartOffset.Index)
					{
						var randomXRefCaller = xrefCallers.First(c => isTextFrameAndDoesNotHaveTables || c.Parent.Id() == parentId);
						xrefCallers.Remove(randomXRefCaller);

						// Compare positions against footnotes in the same table cell
						if (caller == null || randomXRefCaller.Index > caller.Index)
						{
							caller = randomXRefCaller;
						}
					}

					if (!(note.NoteType == "f" && !docPreferences.TypesetFNotes || note.NoteType == "x" && !docPreferences.TypesetXRefs) && noteTypes.Contains(note.NoteType))
					{
						note.NoteText = n;
						note.Caller = caller != null ? caller.IDContents() : null;
						notes.Add(note);
					}
					else
					{
						// The null keeps the position so the cached list lines up with the hidden
						// notes on later Take calls.
						notes.Add(null);
					}
				}
			}

			return notes;
		}

		/// <summary>
		/// Returned lists never contain nulls, but the cache keeps them. Caching applies only to
		/// frames without tables; a table frame is always scanned again.
		/// </summary>
		public static List<PANote> GatherNotesInObject(object obj, InDesign.Document idDocument, PADocPreferences docPreferences, params string[] noteTypes)
		{
			// noteTypes order matters: "f","x" and "x","f" make different keys.
			var noteTypeKey = string.Join("|", noteTypes);

			// Contents is the full story text, used as the cache key for exact and prefix matches.
			var thisContents = obj.Contents();
			var isTextFrameAndDoesNotHaveTables = IsTextFrameAndDoesNotHaveTables(obj);
			// In the case of a second footnote inlined into a table cell
			// (or when Cooperator didn't export correctly)
			// we might have an IDTextFrame with an empty contents
			if (isTextFrameAndDoesNotHaveTables && thisContents.Length == 0)
			{
				return new List<PANote>();
			}

			if (isTextFrameAndDoesNotHaveTables)
			{
				// First lets check whether we have a scenario where we have exactly the same
				// note types and story (we cache our last story along with noteTypeKey).
				// This scenario occurs when performing stories unlock operation.
				var cachedNoteSameStory = cachedNotes.FirstOrDefault(n => n.Item1 == noteTypeKey && n.Item2 == thisContents);
				if (cachedNoteSameStory != null)
				{
					// Filtering makes a new list, so callers can't change the cached one.
					return cachedNoteSameStory.Item3.Where(n => n != null).ToList(); // Don't mess with the notes in the cache.
				}
			}

			// Body isn't empty, but we need to scan note text to see if there are any real words.
			var currentNotesInObject = TextMetadataUtilities.ExtractTextMetadata(obj, "HiddenNote", new BreakingChanges(docPreferences));

			// Note that even a validly formatted hidden note might not actually be allowed to be displayed.
			if (currentNotesInObject.Count == 0)
			{
				return new List<PANote>();
			}

			if (isTextFrameAndDoesNotHaveTables)
			{
				// Check whether we have the same note types but we have a story that begins with exactly
				// the same contents as our last story.
				// This scenario occurs when performing stories unlock operation.
				var cachedNoteSimilarStory = cachedNotes.FirstOrDefault(n => n.Item1 == noteTypeKey && n.Item2.StartsWith(thisContents, StringComparison.Ordinal));
				if (cachedNoteSimilarStory != null)
				{
					// This assumes the hidden notes in the shorter story are the first N of the
					// cached ones, in the same order.
					var notes = cachedNoteSimilarStory.Item3.Take(currentNotesInObject.Sum(n => Regex.Matches(n.Contents, ":([a-z]+[0-9]+)").Count)).ToList(); // .Take will reallocate.

					// update cache with the new story
					cachedNotes.Add(new Tuple<string, string, List<PANote>>(noteTypeKey, thisContents, notes));
					return notes.Where(n => n != null).ToList();
				}
			}

			// A different story for the same types clears the whole cache, including entries for
			// other type keys.
			if (isTextFrameAndDoesNotHaveTables && cachedNotes.Any(n => n.Item1 == noteTypeKey))
			{
				// The scenario here is that we have the same note types but non-matching stories.
				// This normally indicates that we're working on a new book. We now need to reset cache
				// in order to process backgrounds for this new book.
				ResetNotesCache();
			}

			// The tail of the idPrefix looks like this:
			// copyFeats1
			// We want the "copyFeats1" part.
			// This requires browsing up from
			// type=anchored_textframe to type=textframe (the one that contains note text)
			// to type=textstory 
			// to the end of label ""
			// to the beginning of label "copyFeats1"
			var idPrefix = obj.GetStoryLabel().GetLabelPrefix();

			// searching backwards through the document rather than the frame to find matching
			// caller.
			// compare notes in document backwards with notes in frame backwards and 
			// glue them together.

			// Find all notes in document, filtering fnote and xnote styleRanges.
			var fnoteCallers = FindNoteCallers("f", obj, idDocument, noteTypes);
			var xrefCallers = FindNoteCallers("x", obj, idDocument, noteTypes);

			// Match them to the notes in the frame.
			var notesInObject = FindNotes(currentNotesInObject, noteTypes, fnoteCallers, xrefCallers, isTextFrameAndDoesNotHaveTables, idPrefix, docPreferences);

			// The list is cached with its nulls; only the filtered copy goes to the caller.
			cachedNotes.Add(new Tuple<string, string, List<PANote>>(noteTypeKey, thisContents, notesInObject));
			return notesInObject.Where(n => n != null).ToList();
		}

		// Length of the text string should be less than 35 chars, excluding the ellipses
		public static string GetSideBarIdentifyingText(object noteItem)
		{
			InDesign.Group g = noteItem as InDesign.Group;
			IDTextFrame textFrame;
			if (g != null)
			{
				// For a group, the last text frame holds the note text.
				textFrame = g.TextFrames.IDLast();
			}
			else
			{
				textFrame = (IDTextFrame)noteItem;
			}

			// Now check to make sure we're not grabbing the noteId or the cat
			var labelString = "";
			// Text style ranges are 1-based in InDesign.
			for (var index = 1; index <= textFrame.TextStyleRanges.Count; index++)
			{
				var r = textFrame.TextStyleRanges.IDItem(index);
				if (r.IDAppliedCharacterStyle().Name != "noteId" && r.IDAppliedCharacterStyle().Name != "cat" && !String.IsNullOrWhiteSpace(r.IDContents()))
				{
					labelString += r.IDContents();
					// Stops once past 35 characters or after a paragraph whose style name ends in
					// "ms".
					if (labelString.Length > 35 || r.IDAppliedParagraphStyle().Name.EndsWith("ms", StringComparison.Ordinal))
					{
						break;
					}
				}
			}

			// Apparently the limit for insertLabel is 3816 characters
			if (labelString.Length > 35)
			{
				labelString = labelString.Substring(0, 35) + "...";
			}

			// Trimmed after the cut, so the result can be shorter than 35 characters plus the
			// ellipsis.
			return labelString.Trim();
		}

		public static void AddSidebarFrameToLibrary(IDTextFrame esbNoteFrame, InDesign.Library library, ManualInsertionItem manualInsertionItem)
		{
			var frameTextFrame = esbNoteFrame.GetAsTextFrame();
			InDesign.Asset asset = library.Store(frameTextFrame);
			asset.Description = Localizer.Str("*item available");
			// The asset key is the note id, so the stored frame can be matched to its note later.
			asset.KeySet(manualInsertionItem.NoteItem.NoteId);
			asset.TypeSet(IDExtensionsForSBAssets.AssetTypes.Sidebar);
			string labelString = GetSideBarIdentifyingText(esbNoteFrame);
			asset.IdentifyingTextSet(labelString);
			// Use it to store the info necessary to place the note based on the hidden chapter text ID set that's before it.
			asset.ReferenceSet(manualInsertionItem.HiddenChapText);
			string[] hiddenChapText = manualInsertionItem.HiddenChapText.Split('|');
			// The name needs at least two parts; e.g. "3|16|JHN||" gives "sbar [3:16]".
			if (hiddenChapText.GetLength(0) > 1)
			{
				asset.Name = "sbar [" + hiddenChapText[0] + ":" + hiddenChapText[1] + "]";
			}
		}

		public static IDTextFrame CreateEsbNoteFrame(PANote esbNote, SBFrameProperties esbDef, SBPage parentPage, Dictionary<string, string> externalNotes, BreakingChanges breakingChanges)
		{
			// Any existing "sbar" frame on the page is deleted first, so a page holds one sidebar
			// frame.
			var esbFrame = IDUtilities.GetFrameByLabel("sbar", parentPage.IDPage, false);
			esbFrame?.Delete();
			esbFrame = parentPage.IDPage.TextFrames.IDAdd();
			esbFrame.SetStoryDirection(parentPage.DocPrefs);
			SBFrame sbarSBFrame = new SBFrame(parentPage, esbFrame, esbDef, breakingChanges);
			sbarSBFrame.InitializeFrame();
			sbarSBFrame.AssignObjectStyle(sbarSBFrame.Name, parentPage.M_SBPageDefs.FrameDefs);
			List<PANote> listNotes = new List<PANote>();
			listNotes.Add(esbNote);
			esbFrame.MySetTextWrapType("idBoundingBoxTextWrap");
			sbarSBFrame.CreateNotesFileAndPlaceNotes(listNotes, externalNotes);
			// Sizing runs after the notes are placed so it fits the text.
			sbarSBFrame.AdjustSize(true);
			esbFrame.Name = esbNote.NoteId;
			return esbFrame;
		}

		/// <summary>
		/// Keys are BBBCCCVVV plus type, so sorting orders notes by verse. A repeated key gets "1"
		/// added until unique, e.g. "…SidebarNote1".
		/// </summary>
		public static SortedDictionary<string, ManualInsertionItem> CreateEsbNoteCollection(List<PANote> esbNotes, List<TextMetadata> hiddenChaptersInStory, string bookId, Paratext.Data.ScrText scrText)
		{
			var esbNoteCollection = new SortedDictionary<string, ManualInsertionItem>();
			foreach (var esbNote in esbNotes)
			{
				ManualInsertionItem esbDictItem = new ManualInsertionItem();
				esbDictItem.NoteItem = esbNote;
				// This changes the passed note objects, not copies.
				esbDictItem.NoteItem.ManualSideBarNote = true;
				esbDictItem.ItemType = ManualInsertionItem.ManualInsertionItemTypes.SidebarNote;

				string noteText;
				if (hiddenChaptersInStory.Any())
				{
					noteText = GetPreviousReference(esbDictItem.NoteItem.NoteText, hiddenChaptersInStory);
				}
				else
				{
					// With no chapter markers, chapter 0 verse 0 of the book sorts the note first.
					noteText = "0|0|" + bookId + "||";
				}
				esbDictItem.ParseRef(noteText, scrText.Settings.Versification);
				var key = esbDictItem.BBBCCCVVV.ToString() + esbDictItem.ItemType.ToString();
				while (esbNoteCollection.ContainsKey(key))
				{
					key = key + "1";
				}

				esbNoteCollection.Add(key, esbDictItem);
			}

			return esbNoteCollection;
		}

		/// <summary>
		/// Same key rules as the sidebar notes, so both collections sort by verse.
		/// </summary>
		public static SortedDictionary<string, ManualInsertionItem> CreateIllustrationCollection(
			Paratext.Data.ProjectSettingsAccess.ProjectSettings projectSettings, 
			string bookId, 
			List<TextMetadata> hiddenChaptersInStory, 
			string docFileName, 
			Dictionary<string, PublishingAssistant.Illustrations.Illustration>[] illustrationsDictionaries)
		{
			var illustrationCollection = new SortedDictionary<string, ManualInsertionItem>();
			foreach (var illustrationsDictionary in illustrationsDictionaries)
			{
				foreach (var illustrationItem in illustrationsDictionary)
				{
					ManualInsertionItem illusDictItem = new ManualInsertionItem();
					illusDictItem.IllustrationItem = illustrationItem.Value;
					illusDictItem.ItemType = ManualInsertionItem.ManualInsertionItemTypes.Illustration;

					if (illusDictItem.IllustrationItem.illustrationTextMetadata == null)
					{
						try
						{
							// bbbBookCode used in png filenames requires a special suffix in the format "CHAP:VERSE".
							// It differs from a hidden chapter text (see usage of GetPreviousReference in the else brace arm)
							// in that it contains a colon (depending on chapter verse separator settings of course)
							// and doesn't denote a shared verse
							var techReference = $"{illusDictItem.IllustrationItem.Reference.Replace(projectSettings.ChapterVerseSeparator, "|")}|{docFileName.Substring(2, 3)}";
							illusDictItem.ParseRef(techReference, projectSettings.Versification);
						}
						catch (FormatException e)
						{
							// FormatException will be thrown by ScriptureReference ctor if verse range crosses chapter boundaries.
							ErrorUtils.LogException(e);

							// This can happen if there are reference/marker errors in the source text.
							var englishMessage = $"Could not parse the figure reference: \"{illusDictItem.IllustrationItem.Reference}\". Make sure that the marker and reference checks are clean.";
							var territoryMessage = string.Format(Localizer.Str("Could not parse the figure reference: \"{0}\". Make sure that the marker and reference checks are clean."), illusDictItem.IllustrationItem.Reference);
							throw new InvalidPADataException(englishMessage, territoryMessage);
						}
					}
					else
					{
						// A dummy ID string is used when there hasn't been a preceding chapter/book.
						var noteText = GetPreviousReference(illusDictItem.IllustrationItem.illustrationTextMetadata, hiddenChaptersInStory);
						// An empty result falls back to chapter 0 verse 0 of the book.
						if (string.IsNullOrEmpty(noteText))
						{
							noteText = "0|0|" + bookId + "||";
						}
						illusDictItem.ParseRef(noteText, projectSettings.Versification);
					}

					// BBBCCCVVV + type ensures latest verse reference and caption are inserted first. Before image is placed.
					var key = illusDictItem.BBBCCCVVV.ToString() + illusDictItem.ItemType.ToString();
					while (illustrationCollection.ContainsKey(key))
					{
						// Unlikely to be more than 2 non-unique keys.
						key = key + "1";
					}

					illustrationCollection.Add(key, illusDictItem);
				}
			}

			return illustrationCollection;
		}
	}
}
