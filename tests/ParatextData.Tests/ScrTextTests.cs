/*
 * Loads the shipped sample projects through ScrTextCollection and checks reading, writing,
 * importing and checking a project. The shared SampleProjectsFolder property locates the stubs
 * folder by walking up from the test directory. Tests that modify text first copy SMP into a
 * temporary folder with CopyOfSample and delete that folder in finally, so the shipped sample
 * stays unchanged. The collection is static, so each test that uses it calls Initialize first.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using NUnit.Framework;
using Paratext.Data;
using Paratext.Data.Checking;
using Paratext.Data.ProjectSettingsAccess;
using PtxUtils;
using SIL.Scripture;

namespace ParatextData.Tests
{
	/// <summary>Loading the shipped sample projects folder as the programs do, and the rules projects are read by.</summary>
	[TestFixture]
	public class ScrTextTests
	{
		internal static string SampleProjectsFolder
		{
			get
			{
				var dir = new DirectoryInfo(TestContext.CurrentContext.TestDirectory);
				// Stops at the first ancestor containing the stubs folder, or at null after the
				// root.
				while (dir != null && !Directory.Exists(Path.Combine(dir.FullName, "stubs", "ParatextData", "SampleProjects")))
					dir = dir.Parent;
				Assert.That(dir, Is.Not.Null, "the repository's stubs/ParatextData/SampleProjects");
				return Path.Combine(dir.FullName, "stubs", "ParatextData", "SampleProjects");
			}
		}

		[Test]
		public void SampleProject_LoadsThroughCollection_GivesBooksAndVerses()
		{
			ScrTextCollection.Initialize(SampleProjectsFolder, false);
			Assert.That(ScrTextCollection.ErrorMessagesFormatted, Is.Empty);

			var scrText = ScrTextCollection.Get("SMP", false, false);
			// Looking up the project by the id parsed from its settings returns the same instance
			// that the collection handed out.
			Assert.That(ScrTextCollection.FindById(HexId.FromStr(scrText.Settings.Guid.Id)), Is.SameAs(scrText));
			Assert.That(scrText.Settings.BooksPresentSet.SelectedBookIds, Is.EqualTo(new[] { "RUT", "JON", "PHM" }));
			Assert.That(scrText.Settings.Versification.Type, Is.EqualTo(ScrVersType.English));

			// Passing true for the second argument returns only the chapter of the reference: it
			// starts at \c 2 and holds no \c 1.
			string chapter = scrText.GetText(new VerseRef(Canon.BookIdToNumber("RUT"), 2, 1, scrText.Settings.Versification), true);
			Assert.That(chapter, Does.StartWith(@"\c 2"));
			Assert.That(chapter, Does.Contain(@"\v 1 Naomi had a kinsman"));
			Assert.That(chapter, Does.Not.Contain(@"\c 1"));

			var verses = UsfmToken.Tokenize(scrText, 32, scrText.GetText(new VerseRef(32, 1, 1, ScrVers.English)))
				.Where(t => t.Type == UsfmTokenType.Verse).Select(t => t.Data);
			// The verse numbers restart at 1, showing the tokenized text spans a chapter break in
			// Jonah (book 32).
			Assert.That(verses, Is.EqualTo(new[] { "1", "2", "3", "1" }));
		}

		[Test]
		public void Collection_MissingFolderOrProject_ReportsInsteadOfThrowing()
		{
			// A folder that does not exist yields no projects and an error message, not an
			// exception.
			ScrTextCollection.Initialize(Path.Combine(SampleProjectsFolder, "no such folder"), false);
			Assert.That(ScrTextCollection.ScrTexts(IncludeProjects.Everything), Is.Empty);
			Assert.That(ScrTextCollection.ErrorMessagesFormatted, Does.Contain("not found"));

			// Re-initialized on the real folder so the lookups below run against loaded projects;
			// Find gives null for an unknown name while Get throws.
			ScrTextCollection.Initialize(SampleProjectsFolder, false);
			Assert.That(ScrTextCollection.Find("NONE"), Is.Null);
			Assert.Throws<ProjectNotFoundException>(() => ScrTextCollection.Get("NONE"));
		}

		/// <summary>A copy of the sample project in a new temporary folder (returned, to be deleted).</summary>
		private static string CopyOfSample(out ScrText scrText)
		{
			// GetRandomFileName gives a unique folder; the caller owns it and must delete it.
			string folder = Path.Combine(Path.GetTempPath(), "ParatextDataTests" + Path.GetRandomFileName());
			Directory.CreateDirectory(Path.Combine(folder, "SMP"));
			// Only files directly in SMP are copied, not subfolders.
			foreach (string file in Directory.GetFiles(Path.Combine(SampleProjectsFolder, "SMP")))
				File.Copy(file, Path.Combine(folder, "SMP", Path.GetFileName(file)));
			scrText = new ScrText(Path.Combine(folder, "SMP"));
			return folder;
		}

		[Test]
		public void CheckingStatuses_CleanOnTheTextChecked_AChangedBookNeedsItsChecksAgain()
		{
			string folder = CopyOfSample(out ScrText scrText);
			try
			{
				var checks = new Dictionary<Enum<CheckType>, string> { { CheckType.ChapterVerse, "Chapter-verse check:" }, { CheckType.Marker, "Marker check:" } };
				// No messages on the unchanged sample, meaning the recorded check results are
				// still valid for the text as it is.
				Assert.That(CheckingStatuses.FormatErrors(scrText, scrText.Settings.BooksPresentSet, checks), Is.Empty);

				// Rewriting chapter 1 of Jonah invalidates its earlier results, so every listed
				// check is reported for JON in the form "label book".
				scrText.PutText(32, 1, true, "\\c 1\r\n\\p\r\n\\v 1 Changed.\r\n", null);
				Assert.That(CheckingStatuses.FormatErrors(scrText, scrText.Settings.BooksPresentSet, checks),
					Is.EqualTo(new[] { "Chapter-verse check: JON", "Marker check: JON" }));
			}
			finally
			{
				Directory.Delete(folder, true);
			}
		}

		[Test]
		public void ImportSfmText_SplitsFilesIntoBooks_SkipsABookWithChaptersOutOfOrder()
		{
			string folder = CopyOfSample(out ScrText scrText);
			try
			{
				string file = Path.Combine(folder, "export.sfm");
				// One file holding two books: RUT is well formed, while JON has \c 2 before \c 1.
				File.WriteAllText(file, "\\id RUT\r\n\\c 1\r\n\\v 1 Imported.\r\n\\id JON\r\n\\c 2\r\n\\v 1 A.\r\n\\c 1\r\n\\v 1 B.\r\n");
				var importer = new ImportSfmText(scrText);
				var books = importer.ReadAndParseFilesIntoBooks(new List<string> { file });
				// Both books are parsed (8 = RUT, 32 = JON); ordering problems are found only at
				// import.
				Assert.That(books.Select(b => b.BookNum), Is.EqualTo(new[] { 8, 32 }));

				string jonah = scrText.GetText(32);
				// ImportBooks returns false because JON is refused; RUT is still replaced and JON
				// keeps its earlier text.
				Assert.That(importer.ImportBooks(importer.GetMatchingDestFiles(books), true), Is.False);
				Assert.That(scrText.GetText(8), Is.EqualTo("\\id RUT\r\n\\c 1\r\n\\v 1 Imported.\r\n"));
				Assert.That(scrText.GetText(32), Is.EqualTo(jonah));
			}
			finally
			{
				Directory.Delete(folder, true);
			}
		}

		[Test]
		public void PutText_ReplacesOneChapterOrAddsIt_KeepingTheRest()
		{
			string folder = CopyOfSample(out ScrText scrText);
			try
			{
				// Chapter 1 exists, so it is replaced; chapter 3 does not exist, so the second
				// call appends it after the last chapter.
				scrText.PutText(8, 1, true, "\\c 1\r\n\\p\r\n\\v 1 New.\r\n", null);
				scrText.PutText(8, 3, true, "\\c 3\r\n\\p\r\n\\v 1 Added.\r\n", null);

				string book = scrText.GetText(8);
				Assert.That(book, Does.StartWith("\\id RUT"));
				Assert.That(book.IndexOf("\\v 1 New."), Is.LessThan(book.IndexOf("\\c 2")));
				// Text from the old chapter 1 is gone, while \c 2 remains after the new verse.
				Assert.That(book, Does.Not.Contain("Elimelech died"));
				Assert.That(book, Does.EndWith("\\v 1 Added.\r\n"));
			}
			finally
			{
				Directory.Delete(folder, true);
			}
		}

		[Test]
		public void BookFileName_FollowsNamingForms()
		{
			var scrText = new ScrText(Path.Combine(SampleProjectsFolder, "SMP"));
			// The default form puts a number prefix before the id and the project name; book 40
			// (MAT) gets 41 while 39 (MAL) keeps 39, so numbering skips one after the Old
			// Testament.
			Assert.That(scrText.Settings.BookFileName(40), Is.EqualTo("41MATSMP.SFM"));
			Assert.That(scrText.Settings.BookFileName(39), Is.EqualTo("39MALSMP.SFM"));
			scrText.Settings.FileNameForm = "MAT";
			// Form "MAT" drops the number and keeps the book id: GEN plus SMP.
			Assert.That(scrText.Settings.BookFileName(1), Is.EqualTo("GENSMP.SFM"));
			scrText.Settings.FileNameForm = "41";
			// Form "41" keeps only the number: book 66 maps to 67, then the project name.
			Assert.That(scrText.Settings.BookFileName(66), Is.EqualTo("67SMP.SFM"));
		}
	}
}
