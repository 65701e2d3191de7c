// Replacement of outside code: the study-Bible additions of a project and the laying of them over its text,
// written from the callers in this repo (005 ScriptureEditor/EditHandlers/StudyBibleEditHandler.cs,
// StudyBible/StudyBibleMergedUsfmProvider.cs, MoveStudyBibleCaller*.cs, ProjectComments/CommentEditHelperUI.cs,
// ParatextWindows/ParatextWindowWithMenus.cs). Plain stand-in: the additions are kept in memory (none at start).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using SIL.Scripture;

namespace Paratext.Data.StudyBible
{
	/// <summary>An addition that no longer fits where it was attached, waiting to be approved where it now stands.</summary>
	public class DisconnectEntry
	{
		public DisconnectEntry(UsfmModify addition)
		{
			Addition = addition;
		}

		public UsfmModify Addition { get; }
	}

	/// <summary>Additions attached at the same point, in the order they are shown.</summary>
	public class AdjacentAdditions
	{
		public AdjacentAdditions(Guid[] additionIds)
		{
			AdditionIds = additionIds;
		}

		public Guid[] AdditionIds { get; }
	}

	/// <summary>A kind of study note or sidebar (\cat) a project offers.</summary>
	public class StudyBibleCategory
	{
		public StudyBibleCategory(string name, bool showInFootnotes, bool showInSidebars)
		{
			Name = name;
			ShowInFootnotes = showInFootnotes;
			ShowInSidebars = showInSidebars;
		}

		public string Name { get; }
		public bool ShowInFootnotes { get; }
		public bool ShowInSidebars { get; }

		/// <summary>The categories of the project (setting "StudyBibleCategories": "name" or "name|footnotes|sidebars" items separated by ";").</summary>
		public static IEnumerable<StudyBibleCategory> GetCategories(ScrText scrText)
		{
			foreach (string item in scrText.Settings.GetSetting("StudyBibleCategories").Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
			{
				string[] parts = item.Split('|');
				yield return new StudyBibleCategory(parts[0].Trim(), parts.Length < 2 || parts[1] == "T", parts.Length < 3 || parts[2] == "T");
			}
		}
	}

	/// <summary>The additions of a study-Bible additions project.</summary>
	public class StudyBibleOperations
	{
		private readonly List<UsfmModify> additions = new List<UsfmModify>();
		private readonly Dictionary<Guid, DisconnectEntry> disconnects = new Dictionary<Guid, DisconnectEntry>();

		/// <summary>Additions that still fit where they were attached.</summary>
		public List<UsfmModify> ConnectedAdditions => additions.Where(a => !a.Deleted && !disconnects.ContainsKey(a.Guid)).ToList();

		/// <summary>The addition being moved by cut and paste; null when none is.</summary>
		public UsfmModify AdditionBeingCut { get; set; }

		/// <summary>Additions at the same point can be put in order.</summary>
		public bool SupportsAdjacentNotes => true;

		/// <summary>The additions are kept a file a book.</summary>
		public bool IsSplitFileFormat => true;

		public UsfmModify FindById(Guid id) => additions.FirstOrDefault(a => a.Guid == id && !a.Deleted);

		public void AddAddition(UsfmModify addition) => additions.Add(addition);

		public void RemoveAddition(UsfmModify addition) => additions.RemoveAll(a => a.Guid == addition?.Guid);

		public bool IsConnected(UsfmModify addition) => !disconnects.ContainsKey(addition.Guid);

		/// <summary>The record of an addition that does not fit; with <paramref name="create"/>, one is made for it.</summary>
		public DisconnectEntry GetCachedDisconnectEntryForUsfmModify(UsfmModify addition, bool create)
		{
			if (!disconnects.TryGetValue(addition.Guid, out DisconnectEntry entry) && create)
				disconnects[addition.Guid] = entry = new DisconnectEntry(addition);
			return entry;
		}

		/// <summary>The addition is connected where it now stands.</summary>
		public void ApproveDisconnect(DisconnectEntry entry) => disconnects.Remove(entry.Addition.Guid);

		/// <summary>Takes the additions as edited: they replace the kept ones of the same ids; deleted ones are dropped.</summary>
		public void SyncCachedGlobalDisconnects(IEnumerable<UsfmModify> edited)
		{
			foreach (UsfmModify addition in edited)
			{
				additions.RemoveAll(a => a.Guid == addition.Guid);
				if (addition.Deleted)
					disconnects.Remove(addition.Guid);
				else
					additions.Add(addition);
			}
		}

		/// <summary>Groups of two or more additions attached at the same point (same verse and contexts).</summary>
		public IEnumerable<AdjacentAdditions> GetAdjacentAdditions(IEnumerable<UsfmModify> list)
		{
			return list.Where(a => !a.Deleted)
				.GroupBy(a => a.Attachment.VerseRefStr + "\u0001" + a.Attachment.BeforeContext + "\u0001" + a.Attachment.AfterContext)
				.Where(g => g.Count() > 1)
				.Select(g => new AdjacentAdditions(g.OrderBy(a => a.Attachment.AdjacentIndex).Select(a => a.Guid).ToArray()));
		}
	}

	/// <summary>An addition could not be laid over the text; set handled (and success) to go on.</summary>
	public delegate void UsfmModifyFailure(UsfmModify modify, VerseTokens tokens, string errorString, ref bool handled, ref bool success);

	/// <summary>
	/// Lays additions over USFM: a note or other USFM at the attachment point (after the verse number, at the
	/// verse's end, or after its before context / before its after context), a paragraph or sidebar on its own
	/// line there, a hidden note or paragraph removed, a replaced one removed and its replacement put there.
	/// </summary>
	public class UsfmModifier
	{
		private static readonly Regex verseRegex = new Regex(@"\\v\s+(\S+)\s?", RegexOptions.Compiled);
		private readonly ScrText scrText;
		private readonly List<UsfmModify> additions;

		public UsfmModifier(ScrText scrText, IEnumerable<UsfmModify> additions)
		{
			this.scrText = scrText;
			this.additions = additions?.ToList() ?? new List<UsfmModify>();
		}

		public bool ApplyDisconnectedItems { get; set; } = true;
		public bool AddUsfm { get; set; }
		public bool AddSidebar { get; set; }
		public bool AddParagraph { get; set; }
		public bool HideParagraph { get; set; }
		public bool ReplaceParagraph { get; set; }

		public event UsfmModifyFailure Failure;

		/// <summary>The additions of a chapter of a book (all of the book for chapter 0).</summary>
		public IEnumerable<UsfmModify> GetFilteredAdditions(int bookNum, int chapterNum)
		{
			return additions.Where(a => !a.Deleted && a.Attachment.BookNum == bookNum &&
				(chapterNum == 0 || a.Attachment.GetVerseRef(scrText).ChapterNum == chapterNum));
		}

		public string Apply(string usfm, int bookNum, bool singleChapter)
		{
			foreach (UsfmModify addition in GetFilteredAdditions(bookNum, 0).Where(Applies).OrderBy(a => a.Attachment.AdjacentIndex))
			{
				VerseRef verseRef = addition.Attachment.GetVerseRef(scrText);
				int start = VerseStart(usfm, verseRef), end = start < 0 ? -1 : VerseEnd(usfm, start);
				int point = start < 0 ? -1 : AttachmentPoint(usfm, start, end, addition.Attachment);
				if (point < 0)
				{
					bool handled = false, success = false;
					Failure?.Invoke(addition, new VerseTokens(verseRef, UsfmToken.Tokenize(scrText, bookNum, start < 0 ? "" : usfm.Substring(start, end - start))),
						"The attachment point was not found.", ref handled, ref success);
					if (!handled)
						throw new InvalidOperationException("Study Bible addition " + addition.Guid + " could not be attached at " + verseRef);
					continue;
				}
				usfm = ApplyAt(usfm, point, addition);
			}
			return usfm;
		}

		private bool Applies(UsfmModify addition)
		{
			if (!ApplyDisconnectedItems && !scrText.StudyBibleOperations.IsConnected(addition))
				return false;
			switch (addition.Type)
			{
				case ModificationType.AddUsfm: return AddUsfm;
				case ModificationType.AddSidebar: return AddSidebar;
				case ModificationType.AddParagraph: return AddParagraph;
				case ModificationType.HideParagraph:
				case ModificationType.HideNote: return HideParagraph;
				default: return ReplaceParagraph;
			}
		}

		private static string ApplyAt(string usfm, int point, UsfmModify addition)
		{
			switch (addition.Type)
			{
				case ModificationType.AddUsfm:
					return usfm.Insert(point, addition.UsfmContent);
				case ModificationType.AddParagraph:
				case ModificationType.AddSidebar:
					return usfm.Insert(point, "\r\n" + addition.UsfmContent + "\r\n");
				default:
					bool note = addition.Type == ModificationType.HideNote || addition.Type == ModificationType.ReplaceNote;
					int length = note ? NoteLength(usfm, point) : ParagraphLength(usfm, point);
					string replacement = addition.Type == ModificationType.ReplaceNote || addition.Type == ModificationType.ReplaceParagraph
						? addition.UsfmContent : "";
					return usfm.Remove(point, length).Insert(point, replacement);
			}
		}

		private static int VerseStart(string usfm, VerseRef verseRef)
		{
			Match chapterMarker = Regex.Match(usfm, @"\\c\s+" + verseRef.ChapterNum + @"\b");
			int chapter = chapterMarker.Success ? chapterMarker.Index : verseRef.ChapterNum <= 1 ? 0 : -1;
			if (chapter < 0)
				return -1;
			if (verseRef.VerseNum == 0)
				return chapter;
			for (Match m = verseRegex.Match(usfm, chapter); m.Success; m = m.NextMatch())
			{
				if (m.Groups[1].Value.Split('-')[0] == verseRef.Verse.Split('-')[0])
					return m.Index;
				if (usfm.IndexOf("\\c ", chapter + 1, m.Index - chapter - 1, StringComparison.Ordinal) >= 0)
					break;
			}
			return -1;
		}

		private static int VerseEnd(string usfm, int start)
		{
			var next = new Regex(@"\\[vc]\s").Match(usfm, start + 2);
			return next.Success ? next.Index : usfm.Length;
		}

		private static int AttachmentPoint(string usfm, int start, int end, UsfmAttachment attachment)
		{
			string verse = usfm.Substring(start, end - start);
			switch (attachment.Type)
			{
				case AttachmentType.VerseStart:
					var number = verseRegex.Match(verse);
					return start + (number.Success && number.Index == 0 ? number.Length : 0);
				case AttachmentType.VerseEnd:
					return end;
			}
			if (!string.IsNullOrEmpty(attachment.BeforeContext))
			{
				int before = verse.IndexOf(attachment.BeforeContext, StringComparison.Ordinal);
				return before < 0 ? -1 : start + before + attachment.BeforeContext.Length;
			}
			if (!string.IsNullOrEmpty(attachment.AfterContext))
			{
				int after = verse.IndexOf(attachment.AfterContext, StringComparison.Ordinal);
				return after < 0 ? -1 : start + after;
			}
			return start;
		}

		private static int NoteLength(string usfm, int point)
		{
			var note = new Regex(@"\G\s*\\(\w+)\s.*?\\\1\*", RegexOptions.Singleline).Match(usfm, point);
			return note.Success ? note.Length : 0;
		}

		private static int ParagraphLength(string usfm, int point)
		{
			int next = usfm.IndexOf("\n\\", point + 1, StringComparison.Ordinal);
			return (next < 0 ? usfm.Length : next + 1) - point;
		}
	}

	/// <summary>USFM checks and list changes of study-Bible additions.</summary>
	public static class StudyBibleUtils
	{
		/// <summary>Where additions that do not fit are reported (the program sets it); traced when none is set.</summary>
		public static IStudyBibleExceptionReporter ExceptionReporter { get; set; }

		/// <summary>An extended footnote or cross reference (\ef ... \ef*, \ex ... \ex*).</summary>
		public static bool IsUsfmForExtendedFootnote(string usfm) =>
			usfm != null && Regex.IsMatch(usfm, @"\\e[fx]\s") && Regex.IsMatch(usfm, @"\\e[fx]\*");

		/// <summary>A sidebar with no text between its markers (or no text at all).</summary>
		public static bool IsEmptySidebar(string usfm) =>
			string.IsNullOrWhiteSpace(Regex.Replace(usfm ?? "", @"\\esbe?\b|\\cat\s.*?\\cat\*", ""));

		/// <summary>Puts the sidebar's start and end markers around the USFM where they are missing.</summary>
		public static void EnsureSidebarMarkersPresent(ref string usfm)
		{
			usfm = usfm?.Trim() ?? "";
			if (!usfm.StartsWith("\\esb", StringComparison.Ordinal))
				usfm = "\\esb " + usfm;
			if (!usfm.EndsWith("\\esbe", StringComparison.Ordinal))
				usfm += " \\esbe";
		}

		/// <summary>Puts the new addition where the old one was (at the end when there is no old one).</summary>
		public static void Replace(List<UsfmModify> additions, UsfmModify newAddition, UsfmModify oldAddition)
		{
			int index = oldAddition == null ? -1 : additions.IndexOf(oldAddition);
			if (index < 0)
				additions.Add(newAddition);
			else
				additions[index] = newAddition;
		}

		public static void ReportStudyBibleException(ScrText scrText, bool singleChapter, VerseRef verseRef, List<UsfmModify> usfmModifys,
			UsfmModify modify, string errorString)
		{
			if (ExceptionReporter != null)
				ExceptionReporter.ReportStudyBibleException(scrText, singleChapter, verseRef, usfmModifys, modify, errorString, null);
			else
				System.Diagnostics.Trace.TraceError("Study Bible addition {0} at {1}: {2}", modify?.Guid, verseRef, errorString);
		}
	}
}

namespace Paratext.Data
{
	public static class ArrayExtensions
	{
		public static int IndexOf<T>(this T[] array, T value) => Array.IndexOf(array, value);

		public static void Swap<T>(this T[] array, int index1, int index2)
		{
			T item = array[index1];
			array[index1] = array[index2];
			array[index2] = item;
		}
	}
}
