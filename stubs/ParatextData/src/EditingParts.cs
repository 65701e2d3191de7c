// Replacement of outside code: what the Scripture editor of 005 needs of the data library, written from its
// callers (005 ScriptureEditor/ScriptureEditorControl.cs, UsfmEditorTextLoader.cs, StyleComboBoxController.cs,
// UsfmSnippetInserter.cs, EditScrTextForm.cs).
using System;
using System.Collections.Generic;
using System.Drawing;
using Paratext.Data.ProjectSettingsAccess;
using SIL.Scripture;

namespace Paratext.Data
{
	/// <summary>Where an editor saves its text: a book or one chapter of it.</summary>
	public interface IPutText
	{
		void PutText(int bookNum, int chapterNum, bool mergeNeeded, string text, WriteLock writeLock);
	}

	/// <summary>The outcome of asking for the lock of a text to be written.</summary>
	public enum LockRequestResult
	{
		Success,
		Cancel,
		Failed,
	}

	/// <summary>A book asked for a chapter at a time has no chapters (it is read verse by verse).</summary>
	public class ChapterizationException : Exception
	{
		public ChapterizationException(string message) : base(message)
		{
		}
	}

	public static class ColorExtensions
	{
		/// <summary>A colour of a stylesheet (0xBBGGRR) as a colour.</summary>
		public static Color ToColor(this int bgr) => Color.FromArgb(bgr & 0xFF, (bgr >> 8) & 0xFF, (bgr >> 16) & 0xFF);
	}
}

namespace Paratext.Data.BibleModule
{
	/// <summary>The raw text of a Bible module's specification: read and written as it stands, so attributes of unknown markers stay.</summary>
	public class BibleModuleUsfmProvider : IGetText, IPutText
	{
		private readonly ScrText scrText;

		public BibleModuleUsfmProvider(ScrText scrText)
		{
			this.scrText = scrText;
		}

		public string GetText(VerseRef vref, bool singleChapter, bool doMapIn) => scrText.GetText(vref, singleChapter, false);

		public void PutText(int bookNum, int chapterNum, bool mergeNeeded, string text, WriteLock writeLock) =>
			scrText.PutText(bookNum, chapterNum, mergeNeeded, text, writeLock);

		public event EventHandler<TextChangedEventArgs> TextChanged
		{
			add => scrText.TextChanged += value;
			remove => scrText.TextChanged -= value;
		}
	}
}

namespace Paratext.Data.Ruby
{
	/// <summary>The ruby glosses (\rb) of a project: their counts and the file they are kept in.</summary>
	public class RubyGlossing
	{
		public const string FileName = "RubyGlosses.xml";
		private readonly ScrText scrText;

		public RubyGlossing(ScrText scrText)
		{
			this.scrText = scrText;
		}

		/// <summary>How often each base text is glossed with each gloss, counted anew from the books.</summary>
		public Dictionary<string, int> Counts { get; private set; } = new Dictionary<string, int>();

		public void RecalculateCounts(bool onlyIfMissing)
		{
			if (onlyIfMissing && Counts.Count > 0)
				return;
			var counts = new Dictionary<string, int>();
			foreach (int bookNum in scrText.Settings.BooksPresentSet.SelectedBookNumbers)
			{
				foreach (System.Text.RegularExpressions.Match m in System.Text.RegularExpressions.Regex.Matches(scrText.GetText(bookNum), @"\\rb\s+([^\\]*?)\\rb\*"))
				{
					counts.TryGetValue(m.Groups[1].Value, out int count);
					counts[m.Groups[1].Value] = count + 1;
				}
			}
			Counts = counts;
		}

		/// <summary>Makes the project's glosses file (empty) when it has none.</summary>
		public static void EnsureFileExists(ScrText scrText)
		{
			string path = System.IO.Path.Combine(scrText.Directory, FileName);
			if (!System.IO.File.Exists(path))
				System.IO.File.WriteAllText(path, "<RubyGlosses />");
		}
	}
}

namespace Paratext.Data.ProjectSettingsAccess
{
	/// <summary>What the origin reference of a note made over several verses gives.</summary>
	public enum OriginRangeOption
	{
		/// <summary>The verse the note is in.</summary>
		NumberedVerse,
		/// <summary>The range of the verses selected, between chapter and verse.</summary>
		BetweenChapterAndVerse,
	}
}
