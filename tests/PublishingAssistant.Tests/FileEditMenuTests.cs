using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using Ionic.Zip;
using NUnit.Framework;
using Paratext.Data;
using PublishingAssistant.Extensions;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;

using static PublishingAssistant.Tests.TestHelpers;

namespace PublishingAssistant.Tests
{
	/// <summary>
	/// The main form's File, Edit and Go To menu items on an open job document: job NT of the sample
	/// project, its books Ruth, Jonah and Philemon made into documents by Create Documents, open in the InDesign
	/// stand-in.
	/// </summary>
	[TestFixture]
	public class FileEditMenuTests : ProgramFixture
	{
		private string jobFolder;

		[OneTimeSetUp]
		public void CreateJobDocuments()
		{
			// Philemon's word with an attribute at 1:2 is followed by a footnote that ends with an \xt attribute.
			CreateJobWithDocuments("RUT JON PHM", form =>
			{
				var philemon = Path.Combine(projectsFolder, ProjectName, "58PHMSMP.SFM");
				File.WriteAllText(philemon, File.ReadAllText(philemon).Replace("\\w* ", "\\w*\\f + \\fr 1:2 \\ft See \\xt Ruth 1:1|link-href=\"RUT 1:1\"\\xt*\\f* "));
			});
			jobFolder = PathUtilities.GetJobDirectory(Project, "NT");
		}

		[OneTimeTearDown]
		public void RemoveJob() => RemoveProjectsFolder();

		[TearDown]
		public void TearDown() => ThrowIfFailed();

		/// <summary>The job's document of that name comes to the front in InDesign.</summary>
		private InDesign.Document Activate(string documentName) =>
			PAGlobal.IDApp.ActiveDocument = (InDesign.Document)PAGlobal.IDApp.Open(Path.Combine(jobFolder, documentName));

		/// <summary>The steps run with no document open in InDesign (the job's book stays open); then the documents open again.</summary>
		private static void WithoutDocuments(Action steps)
		{
			var documents = new List<string>();
			while (PAGlobal.IDApp.Documents.Count > 0)
			{
				documents.Insert(0, PAGlobal.IDApp.Documents[1].FullName);
				PAGlobal.IDApp.Documents[1].Close(InDesign.idSaveOptions.idYes);
			}
			steps();
			documents.ForEach(document => PAGlobal.IDApp.Open(document));
		}

		/// <summary>The main menu and its submenu open, as before a user chooses one of its items.</summary>
		private void OpenMenu(string submenu)
		{
			Field<Button>(mainForm, "uiMenuButton").PerformClick();
			Field<ToolStripMenuItem>(mainForm, submenu).ShowDropDown();
			Field<ContextMenuStrip>(mainForm, "uiMenuStrip").Close();
		}

		[Test]
		public void CopyJob()
		{
			// The copy may not take the open job's own name.
			WhenShown<CopyJobForm>(form =>
			{
				Assert.That(Field<ComboBox>(form, "JobComboBox").Text, Is.EqualTo("NT"));
				Field<TextBox>(form, "NewJobTextBox").Text = "NT";
				Field<Button>(form, "CopyButton").PerformClick();
			});
			Expect("o", "The source and destination are the same");
			Click(mainForm, "CopyJobToolStripMenuItem");
			ThrowIfFailed();

			// A book's exported styles (<book>_current.txt) are named current_<book>.txt in the copy.
			var current = Path.Combine(PathUtilities.GetJobDirectory(Project, "NT"), "08RUT_current.txt");
			File.WriteAllText(current, "");
			WhenShown<CopyJobForm>(form => Field<Button>(form, "CopyButton").PerformClick());
			Expect("oo", "Please close InDesign", "Copy Successful");
			Click(mainForm, "CopyJobToolStripMenuItem");
			File.Delete(current);
			var copy = PathUtilities.GetJobDirectory(Project, "NT_Copy1");
			Assert.That(new[] { "08RUT.indd", "32JON.indd", "NT_Copy1.indb", "current_08RUT.txt" }.Select(file => Path.Combine(copy, file)), Has.All.Exist);
			Assert.That(new JobSpecs("NT_Copy1", Project).GetValue("ppJobName"), Is.EqualTo("NT_Copy1"));
		}

		[Test]
		public void CopyJobChecksAJobChosenAfterTheNewName()
		{
			// A job with no InDesign version chosen cannot be copied, also when the new name was typed first.
			var draft = PathUtilities.GetJobDirectory(Project, "Draft");
			Directory.CreateDirectory(draft);
			File.Copy(PathUtilities.GetJobSpecsPath(jobFolder), PathUtilities.GetJobSpecsPath(draft));
			var specs = new JobSpecs("Draft", Project);
			specs.SetValue("ppIDVersion", "");
			specs.SaveIni();
			WhenShown<CopyJobForm>(form =>
			{
				Field<TextBox>(form, "NewJobTextBox").Text = "Draft2";
				Field<ComboBox>(form, "JobComboBox").SelectedItem = "Draft";
				Assert.That(Field<ComboBox>(form, "JobComboBox").SelectedIndex, Is.EqualTo(-1));
				Assert.That(Field<Button>(form, "CopyButton").Enabled, Is.False);
			});
			Expect("o", "You need to open the \"Draft\" job and choose the InDesign version");
			Click(mainForm, "CopyJobToolStripMenuItem");
			Directory.Delete(draft, true);
			Assert.That(UI.ExpectedMessages, Is.Empty, "a message did not come: " + UI.DisplayedMessage);
		}

		[Test]
		public void CreateJobArchive()
		{
			var archive = Path.Combine(projectsFolder, "NT.zip");
			WhenShown<BackupJobForm>(form =>
			{
				var file = Field<TextBox>(form, "uiZipFileTextBox");
				file.Text = Path.Combine(projectsFolder, "missing", "NT.zip");
				form.AcceptButton.PerformClick();
				file.Text = archive;
				form.AcceptButton.PerformClick();
			});
			Expect("oo", "in a folder that exists", "The backup");
			Click(mainForm, "createJobArchiveToolStripMenuItem");
			using (var zip = ZipFile.Read(archive))
				Assert.That(new[] { "08RUT.indd", "32JON.indd", "JobSpecs.ini" }, Has.All.Matches<string>(file => zip.EntryFileNames.Any(entry => entry.EndsWith(file))));
		}

		[Test]
		public void EditChangesFiles()
		{
			// Without a document the job is not known, so no file is handed on.
			WithoutDocuments(() => Click(mainForm, "EditChangestxtToolStripMenuItem"));

			// Each changes file of the job, made from the default one, is handed to the Windows shell
			// (which is not to be had here: the program tells that it found no application for it).
			var items = new Dictionary<string, string>
			{
				["EditChangestxtToolStripMenuItem"] = "changes.txt",
				["EditUndoChangestxtToolStripMenuItem"] = "undoChanges.txt",
				["EditFinalChangestxtToolStripMenuItem"] = "finalChanges.txt",
				["EditHeaderChangestxtToolStripMenuItem"] = "headerChanges.txt",
				["EditCaptionChangestxtToolStripMenuItem"] = "captionChanges.txt",
			};
			Expect("ooooo", items.Values.Select(file => "open file: " + file).ToArray());
			Click(mainForm, "EditAllChangesFilesToolStripMenuItem");
			Assert.That(items.Values.Select(file => Path.Combine(jobFolder, file)), Has.All.Exist);
			foreach (var item in items)
			{
				Expect("o", "open file: " + item.Value);
				Click(mainForm, item.Key);
			}
		}

		[Test]
		public void ExportStylesToCurrentTxtAndEditIt()
		{
			// Before any export the job has no current.txt to edit.
			OpenMenu("EditToolStripMenuItem");
			Assert.That(Field<ToolStripMenuItem>(mainForm, "uiEditCurrentTxtToolStripMenuItem").Enabled, Is.False);

			// A style changed in the layout is written as it differs from the job's stylesheet; an object style added there
			// goes into ObjectStylesMasterDoc.idml.
			((InDesign.ParagraphStyle)Activate("32JON.indd").ParagraphStyles["s1"]).PointSize = 14;
			var boxed = Activate("32JON.indd").ObjectStyles.Add();
			boxed.Name = "Boxed";
			boxed.StrokeWeight = 2;
			Expect("o", "Finished exporting stylesheet");
			Click(mainForm, "ExportStylesToCurrentStylesheetToolStripMenuItem");
			var current = Path.Combine(jobFolder, "current.txt");
			Assert.That(File.ReadAllText(current), Does.Contain("[DefineParaStyle:s1]\r\n\tcSize:\tcurrent=14\t"));
			Assert.That(Path.Combine(jobFolder, "ObjectStylesMasterDoc.idml"), Does.Exist);

			// Current.txt, its children (current*.txt) and both are handed to the text editor of the
			// program's options: here a script that notes the files it is given.
			var child = Path.Combine(jobFolder, "current_intro.txt");
			File.WriteAllText(child, "");
			var editor = Path.Combine(projectsFolder, "editor");
			File.WriteAllText(editor, "#!/bin/sh\necho \"$1\" >> \"$0.log\"\n");
			Process.Start("chmod", "+x " + editor).WaitForExit();
			PAGlobal.AppSettings.TextEditorPath = editor;
			OpenMenu("EditToolStripMenuItem");
			foreach (var item in new[] { "uiEditCurrentTxtToolStripMenuItem", "uiEditCurrentTxtChildrenToolStripMenuItem", "uiEditCurrentTxtAndChildrenToolStripMenuItem" })
				Click(mainForm, item);
			for (int wait = 0; wait < 50 && (!File.Exists(editor + ".log") || File.ReadAllLines(editor + ".log").Length < 4); wait++)
				Thread.Sleep(100);
			Assert.That(File.ReadAllLines(editor + ".log"), Is.EquivalentTo(new[] { current, child, current, child }));

			// The unchanged default style is no change; set to apply Current.txt, the job makes its documents again with the
			// change, its own size and leading, and the object style.
			Assert.That(File.ReadAllText(current), Does.Not.Contain("[DefineParaStyle:default]"));
			WithJobSpecificationsForm(form =>
			{
				Field<RadioButton>(form, "radioButtonCurrentTxt").Checked = true;
				CreateDocuments(form, "RUT JON PHM");
			});
			var styles = Activate("32JON.indd").ParagraphStyles;
			InDesign.ParagraphStyle Style(string name) => (InDesign.ParagraphStyle)styles[name];
			Assert.That(new[] { Style("s1").PointSize, Style("default").PointSize, Style("default").Leading }, Is.EqualTo(new object[] { 14.0, 9.0, 11.0 }));
			Assert.That(((InDesign.ObjectStyle)Activate("32JON.indd").ObjectStyles["Boxed"]).StrokeWeight, Is.EqualTo(2.0));
		}

		[Test]
		public void ExportToUSFMWritesTheBooksToAProject()
		{
			WithoutDocuments(() =>
			{
				Expect("o", "You must have a document open in order to export");
				Click(mainForm, "ExportToUSFMToolStripMenuItem");
			});

			// The books go into a new project of the given short and full name, Ruth with a word added in
			// InDesign and not saved (Jonah in front). The job's documents hold the book's names (the
			// project's BookNames.xml: long, short, abbreviation), which come back as \toc1, \toc2, \toc3;
			// Ruth's illustration comes back in USFM 2 form (the book names no \usfm 3). Philemon (one chapter, its
			// number not shown) comes back with its \c 1, the attribute of its word at 1:2 (its \w* before the footnote there) and
			// those of the \xt in its cross reference and at the footnote's end (the footnote, on a new line, ends with no space).
			Activate("08RUT.indd").Stories.Cast<InDesign.Story>().SelectMany(s => s.Words.Cast<InDesign.Word>()).First(w => ((string)w.Contents).StartsWith("hunger")).InsertionPoints[1].Contents = "great ";
			Activate("32JON.indd");
			UI.InputBoxResponses = new[] { "SMP2", "Sample Project 2" };
			Expect("o", "have been exported to the \"SMP2\" project");
			Click(mainForm, "ExportToUSFMToolStripMenuItem");
			AssertExportedAsTheProjectHasThem("SMP2", original => original.Replace("a hunger", "a great hunger"));

			// Ruth's file, opened again, holds its frames with the text as exported.
			Activate("08RUT.indd").Close(InDesign.idSaveOptions.idNo);
			Assert.That(Activate("08RUT.indd").TextFrames.Cast<InDesign.TextFrame>().Select(f => (string)f.ParentStory.Contents), Has.Some.Contains("a great hunger came"));
		}

		/// <summary>
		/// Ruth, Jonah and Philemon exported into that project are as the sample project has them (with the edits), the book's
		/// names added as \toc2, \toc3 and Ruth's illustration in USFM 2 form.
		/// </summary>
		internal static void AssertExportedAsTheProjectHasThem(string project, Func<string, string> edits)
		{
			foreach (var (book, shortName, abbreviation) in new[] { ("08RUTSMP.SFM", "Ruth", "Ru"), ("32JONSMP.SFM", "Jonah", "Jon"), ("58PHMSMP.SFM", "Philemon", "Phm") })
			{
				var original = edits(Regex.Replace(File.ReadAllText(Path.Combine(Project.Directory, book)), @"\\toc1 .*\n", "$0\\toc2 " + shortName + "\r\n\\toc3 " + abbreviation + "\r\n")
					.Replace("\\fig Naomi|src=\"naomi.jpg\" size=\"col\" ref=\"1:2\"", "\\fig |naomi.jpg|col|||Naomi|1:2"));
				Assert.That(File.ReadAllText(Path.Combine(ScrTextCollection.Find(project).Directory, book)).TrimEnd(), Is.EqualTo(original.TrimEnd()), book);
			}
		}

		[Test]
		public void GoToChapterVerse()
		{
			// From Jonah's second page, chapter 1 verse 3 brings its first page, where the verse is (page 3, after Ruth's two in the book).
			var document = Activate("32JON.indd");
			IDUtilities.MySetActivePage(document.Pages[2]);
			WhenShown<ChapterVerseForm>(form =>
			{
				form.TextBoxChapter.Text = "1";
				form.TextBoxVerse.Text = "3";
				Field<Button>(form, "ButtonGoTo").PerformClick();
			});
			Click(mainForm, "ChapterVerseToolStripMenuItem");
			Assert.That(PAGlobal.IDApp.IDActiveLayoutWindow().ActivePage.Name, Is.EqualTo("3"));
			ThrowIfFailed();

			// A chapter the book does not have is not found.
			WhenShown<ChapterVerseForm>(form =>
			{
				form.TextBoxChapter.Text = "9";
				form.TextBoxVerse.Text = "1";
				Field<Button>(form, "ButtonGoTo").PerformClick();
			});
			Expect("o", "reference was not found");
			Click(mainForm, "ChapterVerseToolStripMenuItem");
		}

		[Test]
		public void SaveNoteFrameEdits()
		{
			WithoutDocuments(() =>
			{
				Expect("o", "You must have an InDesign document open in order to save the note edits");
				Click(mainForm, "SaveNoteFrameEditsSelectedPageToolStripMenuItem");
			});

			// Ruth's notes are not placed in its note frames yet, so its notes stay as they were made.
			Activate("08RUT.indd");
			var notes = Path.Combine(jobFolder, "Import", "08RUT_notes.txt");
			var made = File.ReadAllText(notes);
			Click(mainForm, "SaveNoteFrameEditsSelectedPageToolStripMenuItem");
			Click(mainForm, "SaveNoteFrameEditsAllPagesToolStripMenuItem");
			Assert.That(File.ReadAllText(notes), Is.EqualTo(made));

			// Placed by the toolbar's Place Notes and corrected by the user in their frame, the edit is saved.
			var page = (InDesign.Page)Activate("08RUT.indd").Pages[1];
			page.Select();
			Expect("o", "is missing the illustration");
			Field<Button>(mainForm, "uiPlaceNotesButton").PerformClick();
			var note = page.TextFrames.Cast<InDesign.TextFrame>().Single(f => f.Label.StartsWith("note")).ParentStory;
			note.Words.Cast<InDesign.Word>().First(w => ((string)w.Contents).StartsWith("town")).Contents = "city.";
			Click(mainForm, "SaveNoteFrameEditsSelectedPageToolStripMenuItem");
			Assert.That(File.ReadAllText(notes), Does.Contain("A man of standing in the city."));
		}
	}

	/// <summary>
	/// File > Export to USFM of a job whose chapter numbers are headings or inline with the text (Philemon's one
	/// chapter number shown too): the books come back as the sample project has them, each \c with its paragraph.
	/// </summary>
	[TestFixture]
	public class ChapterNumberExportTests : ProgramFixture
	{
		[TearDown]
		public void RemoveJob()
		{
			RemoveProjectsFolder();
			ThrowIfFailed();
		}

		[TestCase("Heading"), TestCase("Inline")]
		public void ExportToUSFMGivesTheChaptersBack(string chapterNumber)
		{
			CreateJobWithDocuments("RUT JON PHM", form =>
			{
				Field<ComboBox>(form, "ppChapterNumber").SelectedItem = chapterNumber;
				Field<CheckBox>(form, "ppSingleChapterBookHideChapterNum").Checked = false;
			});
			UI.InputBoxResponses = new[] { "SMP2", "Sample Project 2" };
			Expect("o", "have been exported to the \"SMP2\" project");
			Click(mainForm, "ExportToUSFMToolStripMenuItem");
			FileEditMenuTests.AssertExportedAsTheProjectHasThem("SMP2", original => original);
		}
	}
}
