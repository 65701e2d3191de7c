/*
 * Gathers the hidden notes inside an InDesign object as NoteInfo records, and pairs each note with
 * the nearest footnote or cross-reference caller before it. Results are kept in a static cache
 * keyed by note types and object contents. For text frames without tables, a repeated or
 * prefix-matching contents string skips the slow InDesign enumeration. The sidebar helpers place a
 * manual-insertion sidebar on a page, store that frame in a library with key, type, identifying
 * text and reference metadata, and then delete the frame from the page.
 */
using InDesign;
using NetLoc;
using PublishingAssistant.Extensions;
using PublishingAssistant.StudyBible;
using PublishingAssistant.DocumentNotes;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace PublishingAssistant.Utilities
{
	public partial class NoteUtilities
 	{
		/// <summary>
		/// Item1 is the note-type key, Item2 is the object's contents, and Item3 is the full result
		/// list. Item3 still holds null entries, one per id match, so that later prefix reuse can
		/// take the first N entries.
		/// </summary>
		static List<Tuple<string, string, List<NoteInfo>>> cachedNotes = new List<Tuple<string, string, List<NoteInfo>>>();

		public static void ResetNotesCache()
		{
			cachedNotes = new List<Tuple<string, string, List<NoteInfo>>>();
		}

		/// <summary>
		/// The checks compare exact types. Any object that is neither type returns true and is
		/// handled like a text frame without tables.
		/// </summary>
		static bool IsTextFrameAndDoesNotHaveTables(object obj)
		{
			if (obj.GetType() == typeof(TextFrame))
				return ((TextFrame)obj).ParentStory.Tables.Count == 0;
			if (obj.GetType() == typeof(IDTextFrame))
				return ((IDTextFrame)obj).ParentStory.Tables.Count == 0;
			return true;
		}

		/// <summary>
		/// Only "f" and "x" map to a caller style name. Any other type throws.
		/// </summary>
		static string NoteTypeToNoteCallerName(string noteType)
		{
			if (noteType == "x")
				return "crossReferenceCaller";
			if (noteType == "f")
				return "noteCaller";
				
			const string msg = "NoteType {0} cannot be transformed into a NoteCallerName.";
			throw new InvalidPADataException(
			    string.Format(msg, noteType),
			    string.Format(Localizer.Str(msg), noteType)
			);
		}

		/// <summary>
		/// The name is resolved before the Contains check, so an unsupported type throws even when
		/// it was not requested. An unrequested type gives an empty list.
		/// </summary>
		static List<InDesign.TextStyleRange> FindNoteCallers(string noteType, object obj, Document doc, string[] noteTypes)
		{
			var noteCallers = new List<InDesign.TextStyleRange>();
			string noteCallerName = NoteTypeToNoteCallerName(noteType);

			if (noteTypes.Contains(noteType))
				noteCallers = IDUtilities.MyInDesignSearchForTextStyleRanges(obj, noteCallerName, doc);
			return noteCallers;
		}

		static void EnsureIsNotADuplicate(string noteKey, List<string> noteKeyList)
		{
			if (noteKeyList.Contains(noteKey))
			{
				const string msg = "Duplicate NoteId found in frame: {0}.";
				throw new InvalidPADataException(
					string.Format(msg, noteKey),
					string.Format(Localizer.Str(msg), noteKey)
				);
			}
		}

		/// <summary>A note id in hidden note text, such as ":f12"; its group is the id.</summary>
		const string NoteIdPattern = @":([a-z]+[0-9]+)";

		/// <summary>
		/// The caller lists are consumed: each caller that is claimed is removed, so a later note
		/// only sees the callers left over. Each id match adds exactly one entry, which is either a
		/// NoteInfo or null.
		/// </summary>
		static List<NoteInfo> FindNotes(List<TextMetadata> notesInObject, 
			string[] noteTypes,
			List<InDesign.TextStyleRange> fnoteCallers, 
			List<InDesign.TextStyleRange> xrefCallers,
			bool isTextFrameAndDoesNotHaveTables,
			string idPrefix,
			PADocPreferences docPreferences)
		{
			// Step 3. Populate NoteInfo instances
			var notesInInDesign = new List<NoteInfo>();
			var noteKeyList = new List<string>();
			foreach (var noteText in notesInObject)
			{
				// A single metadata item can hold several ids, and each match becomes its own
				// entry.
				MatchCollection matchesInNoteText = System.Text.RegularExpressions.Regex.Matches(noteText.Contents, NoteIdPattern);
				foreach (Match match in matchesInNoteText)
				{
					string noteType, noteId;
					try
					{
						// Group 1 is the text such as "f12". If the helpers throw
						// ArgumentOutOfRangeException, a message is shown and a null entry keeps
						// the count aligned.
						noteType = TaggedTextUtilities.GetNoteType(match.Groups[1].Value);
						noteId = TaggedTextUtilities.GetNoteId(match.Groups[1].Value);
					}
					catch (ArgumentOutOfRangeException)
					{
						var msg = string.Format("Invalid NoteId found in body frame: {0}.", noteText.Contents);
						const string locMsg = "Invalid NoteId found in body frame: {0}.";
						var localizedMsg = string.Format(Localizer.Str(locMsg), noteText.Contents);
						UI.TestableMessageBox(msg, localizedMsg, Localizer.Str("Publishing Assistant"),
							System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
						notesInInDesign.Add(null);
						continue;
					}

					var baseNoteId = noteType + noteId;

					var noteInInDesign = new NoteInfo
					{
						NoteType = noteType,
						NoteID = idPrefix + baseNoteId
					};

					// The duplicate check uses the id without the prefix, so a repeat within one
					// call throws.
					EnsureIsNotADuplicate(baseNoteId, noteKeyList);
					noteKeyList.Add(baseNoteId);

					// Find the closest caller in index that precedes the note text, searching through all callers of both types.
					InDesign.TextStyleRange caller = null;

					// When the object is not a text frame without tables, only callers whose
					// parent matches the note text's parent count as candidates.
					int parentId = IDO.Id(noteText.StartOffset.Parent);
					// This pops every footnote caller that lies before the note text, and the last
					// one popped is kept. With callers at indices 5, 20 and 40 in that order and
					// note text at 30, it pops 5 and 20, keeps 20, and leaves 40 for later notes.
					while (fnoteCallers.Any(c=> isTextFrameAndDoesNotHaveTables || IDO.Id(c.Parent) == parentId) && 
						fnoteCallers.First(c => isTextFrameAndDoesNotHaveTables || IDO.Id(c.Parent) == parentId).Index < noteText.StartOffset.Index)
					{
						caller = fnoteCallers.First(c => isTextFrameAndDoesNotHaveTables || IDO.Id(c.Parent) == parentId);
						fnoteCallers.Remove(caller);
					}

					while (xrefCallers.Any(c => isTextFrameAndDoesNotHaveTables || IDO.Id(c.Parent) == parentId) && 
						xrefCallers.First(c => isTextFrameAndDoesNotHaveTables || IDO.Id(c.Parent) == parentId).Index < noteText.StartOffset.Index)
					{
						InDesign.TextStyleRange xcaller = xrefCallers.First(c => isTextFrameAndDoesNotHaveTables || IDO.Id(c.Parent) == parentId);
						xrefCallers.Remove(xcaller);
						// A cross-reference caller replaces the footnote caller only if it comes
						// later. With a footnote caller at 20 and cross-reference callers at 10
						// and 25, the result is 25.
						if (caller == null || xcaller.Index > caller.Index)
							caller = xcaller;
					}

					// A note is kept only if its type was requested, and only if footnotes or
					// cross-references are enabled for typesetting in the preferences.
					if ((noteInInDesign.NoteType != "f" || docPreferences.TypesetFNotes) &&
						(noteInInDesign.NoteType != "x" || docPreferences.TypesetXRefs) &&
						noteTypes.Contains(noteInInDesign.NoteType))
					{
						noteInInDesign.NoteText = noteText;
						noteInInDesign.Caller = caller?.IDContents();
						notesInInDesign.Add(noteInInDesign);
					}
					else
					{
						// Filtered notes still add a null slot, so the list keeps one entry per
						// id match in order; the prefix cache relies on that alignment.
						notesInInDesign.Add(null);
					}
				}
			}
			return notesInInDesign;
		}

		public static List<NoteInfo> GatherNotesInObject(object obj, Document idDocument, PADocPreferences docPreferences, params string[] noteTypes)
		{
			// The type order matters here: "f","x" gives the key "f|x", which is a different key
			// from "x|f".
			var noteTypeKey = string.Join("|", noteTypes);
			var thisContents = IDO.Contents(obj);
			bool isTextFrameAndDoesNotHaveTables = IsTextFrameAndDoesNotHaveTables(obj);

			if (isTextFrameAndDoesNotHaveTables && thisContents.Length == 0)
				return new List<NoteInfo> { };

			// InDesign is very sluggish enumerating through collections. We'll try optimizing the code so that we don't have to
			// enumerate cross-references more than once (unless absolutely necessary, in case of textframes containing CNotesetExpansions).

			if (isTextFrameAndDoesNotHaveTables)
			{ 
				// An exact match on key and contents returns the cached list with its nulls
				// removed.
				var cachedNotesLocal = cachedNotes.FirstOrDefault(n => n.Item1 == noteTypeKey && n.Item2 == thisContents);
				if (cachedNotesLocal != null)
				{
					return cachedNotesLocal.Item3.Where(n => n != null).ToList();
				}
			}

			// Step 1. Find hidden note ids
			var notesInObject = TextMetadataUtilities.ExtractTextMetadata(obj, "HiddenNote", new BreakingChanges(docPreferences));
			if (notesInObject.Count == 0)
				return new List<NoteInfo> { };

			if (isTextFrameAndDoesNotHaveTables)
			{
				// A cached entry whose contents begin with this frame's contents covers its first
				// notes, e.g. a cache of 5 entries and 3 note ids here reuses the first 3.
				var cachedNotesLocal = cachedNotes.FirstOrDefault(n => n.Item1 == noteTypeKey && n.Item2.StartsWith(thisContents, StringComparison.Ordinal));
				if (cachedNotesLocal != null)
				{
					// The count of id matches equals the number of entries FindNotes would
					// produce, nulls included. That is why taking that many cached entries gives
					// the same result.
					var idCount = notesInObject.Sum(n => System.Text.RegularExpressions.Regex.Matches(n.Contents, NoteIdPattern).Count);
					var result = cachedNotesLocal.Item3.Take(idCount).ToList();
					cachedNotes.Add(new Tuple<string, string, List<NoteInfo>>(noteTypeKey, thisContents, result));
					return result.Where(n => n != null).ToList();
				}
			}

			// Reaching this point means no cached entry could be reused. If any entry exists for
			// this key, the whole cache is cleared for every key.
			if (isTextFrameAndDoesNotHaveTables && cachedNotes.Any(n => n.Item1 == noteTypeKey))
				ResetNotesCache();

			// Step 2. Find cross-reference and note call markers
			var idPrefix = IDTextUtilities.GetLabelPrefix(IDTextUtilities.GetStoryLabel(obj));
			IEnumerable<InDesign.TextStyleRange> fnoteCallers = FindNoteCallers("f", obj, idDocument, noteTypes);
			IEnumerable<InDesign.TextStyleRange> xrefCallers = FindNoteCallers("x", obj, idDocument, noteTypes);

			// ToList hands FindNotes fresh lists, which it then consumes by removing callers.
			var result2 = FindNotes(notesInObject, noteTypes, fnoteCallers.ToList(), xrefCallers.ToList(), isTextFrameAndDoesNotHaveTables, idPrefix, docPreferences);

			// The result is stored for every object type, but lookups above happen only for text
			// frames without tables.
			cachedNotes.Add(new Tuple<string, string, List<NoteInfo>>(noteTypeKey, thisContents, result2));
			return result2.Where(n=>n!=null).ToList();
		}

		/// <summary>
		/// The text is built from ranges 1 to Count. It skips "noteId" and "cat" character styles
		/// and whitespace-only ranges. It stops once the text passes 35 characters, or after a
		/// range whose paragraph style name ends in "ms".
		/// </summary>
		public static string GetSideBarIdentifyingText( IDTextFrame tf)
		{
			string ret = "";

			for (int i = 1; i <= tf.TextStyleRanges.Count; i++)
			{
				var tsr = tf.TextStyleRanges.IDItem(i);
				if (tsr.IDAppliedCharacterStyle().Name != "noteId"
					&& tsr.IDAppliedCharacterStyle().Name != "cat"
					&& !string.IsNullOrWhiteSpace(tsr.IDContents()))
				{
					ret += tsr.IDContents();
					if (ret.Length > 35 || tsr.IDAppliedParagraphStyle().Name.EndsWith("ms", StringComparison.Ordinal))
						break;
				}
			}
			// For example, 50 collected characters become the first 35 plus "...", and the result
			// is then trimmed.
			if (ret.Length > 35)
			{
				ret = ret.Substring(0, 35) + "...";
			}
			return ret.Trim();
		}

		public static Asset AddSideBarFrameToLibrary(ESBNoteFrame esbNoteFrame, Library library, PALibraries.ManualInsertionItem manualInsertionItem)
		{
			TextFrame copyTextFrame = esbNoteFrame.IDTextFrame.GetAsTextFrame();

			Asset library_item = library.Store(copyTextFrame);

			library_item.Description = Localizer.Str("*item available");
			library_item.KeySet(manualInsertionItem.NoteItem.NoteID);
			library_item.TypeSet(IDExtensionsForSBAssets.AssetTypes.Sidebar);
			string identifyingText = GetSideBarIdentifyingText(esbNoteFrame.IDTextFrame);
			library_item.IdentifyingTextSet(identifyingText);
			library_item.ReferenceSet(manualInsertionItem.HiddenChapText);
			// For example, a HiddenChapText of "3|16" names the item "sbar [3:16]". With no '|',
			// the library's default name is kept.
			var chapParts = manualInsertionItem.HiddenChapText.Split('|');
			if (chapParts.GetLength(0) > 1)
			{
				library_item.Name = "sbar [" + chapParts[0] + ":" + chapParts[1] + "]";
			}

			return library_item;
		}

		public static Asset CreateSideBarLibraryItem(PALibraries.ManualInsertionItem manualInsertionItem, Library library, 
			SBPage sbPage, OperationOptions options)
		{
			// The sidebar frame exists on the page only long enough to be stored, and it is
			// deleted right after.
			var externalNotes = sbPage.SBDocument.GetExternalNotes();

			var sideBarFrame = sbPage.CreateAndPlaceSideBarManualInsertionItemOnPage(manualInsertionItem,
				externalNotes, options);

			var library_item = AddSideBarFrameToLibrary(sideBarFrame, library, manualInsertionItem);

			sideBarFrame.IDTextFrame.Delete();

			return library_item;
		}

		public static (Asset, PALibraries.ManualInsertionItem) CreateSideBarLibraryItemAndUpdateMii(
			PALibraries.ManualInsertionItem manualInsertionItem, Library library, SBPage sbPage,
			BreakingChanges breakingChanges,
			OperationOptions options)
		{
			var externalNotes = sbPage.SBDocument.GetExternalNotes();

			var sideBarFrame = sbPage.CreateAndPlaceSideBarManualInsertionItemOnPage(manualInsertionItem, 
				externalNotes, options);

			var libraryItem = AddSideBarFrameToLibrary(sideBarFrame, library, manualInsertionItem);
			// The first illustration is read before the frame is deleted, and it is null if the
			// frame has no figure field. The item passed in is changed in place and also returned.
			manualInsertionItem.illustrationInfoItem = sideBarFrame.FindFigFields().Illustrations.FirstOrDefault();
			sideBarFrame.IDTextFrame.Delete();

			return (libraryItem, manualInsertionItem);
		}

	}
}
