using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using NUnit.Framework;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;

using static PublishingAssistant.Tests.TestHelpers;

namespace PublishingAssistant.Tests
{
	/// <summary>
	/// The tools for custom layout (study Bible) jobs on an open job document: job NT of the sample project
	/// in the default custom layout (a body frame in two columns over a notes frame), with Ruth (its
	/// illustration at 1:2, given a poem that runs on past its first page; a footnote at 2:1) and Jonah (given an
	/// illustration at 1:1) made into documents by Create Documents, open in the InDesign stand-in.
	/// </summary>
	[TestFixture]
	public class CustomLayoutTests : ProgramFixture
	{
		[OneTimeSetUp]
		public void CreateJobDocument()
		{
			CreateJobWithDocuments("RUT JON", form =>
			{
				var ruth = Path.Combine(projectsFolder, ProjectName, "08RUTSMP.SFM");
				File.AppendAllText(ruth, string.Concat(Enumerable.Range(3, 70).Select(v => "\n\\q1 \\v " + v + " A line of the poem that runs on and on.")));
				var jonah = Path.Combine(projectsFolder, ProjectName, "32JONSMP.SFM");
				File.WriteAllText(jonah, File.ReadAllText(jonah).Replace("son of Amittai:", "son of Amittai:\\fig Jonah|src=\"naomi.jpg\" size=\"col\" ref=\"1:1\"\\fig*"));
				var jobTypes = Field<ComboBox>(form, "ppJobType");
				jobTypes.SelectedItem = jobTypes.Items.Cast<ListItem>().First(t => (JobTypes)t.Key == JobTypes.CustomLayoutStandard);
			});
			// The job's specifications, opened again, show the toolbar's buttons for custom layout jobs.
			WithJobSpecificationsForm(form => { });
		}

		[OneTimeTearDown]
		public void RemoveJob() => RemoveProjectsFolder();

		[TearDown]
		public void TearDown() => ThrowIfFailed();

		private static InDesign.Application Host => (InDesign.Application)PAGlobal.IDApp;
		private static InDesign.Document Ruth => Host.Documents.Cast<InDesign.Document>().Single(d => d.Name == "08RUT.indd");
		private static InDesign.Page Page(int number) => (InDesign.Page)Ruth.Pages[number];
		private static InDesign.Asset[] Assets(string library) =>
			Host.Libraries.Cast<InDesign.Library>().Single(l => l.Name.StartsWith(library)).Assets.Cast<InDesign.Asset>().ToArray();
		private static InDesign.TextFrame Frame(int page, string label) => Page(page).TextFrames.Cast<InDesign.TextFrame>().Single(f => f.Label == label);

		/// <summary>Clicks a toolbar button in Ruth with the page or text selected, answering the messages (by part of their text) expected.</summary>
		private void Press(string button, object selected, string answers = "", params string[] messages)
		{
			Host.ActiveDocument = Ruth;
			Ruth.Select(selected is InDesign.Page ? null : selected);
			(selected as InDesign.Page)?.Select();
			Expect(answers, messages);
			Field<Button>(mainForm, button).PerformClick();
			ThrowIfFailed();
			Assert.That(UI.ExpectedMessages, Is.Empty, "a message did not come: " + UI.DisplayedMessage);
		}

		[Test, Order(1)]
		public void PagesAreAddedToTheEndAndNotesPlaced()
		{
			// Create Documents took the styles of Ruth's notes by their names, though their tags are escaped in the hidden note text.
			Assert.That(UI.DisplayedMessage, Does.Contain("style \"f\" has no defaults").And.Not.Contain("\\\" has no defaults"));
			// Ruth's body runs over: pages are added until it does not, and the illustration from the book's library is placed.
			Assert.That(Frame(1, "body").Overflows, Is.True);
			Press("uiAddAllPagesButton", Page(1), "y", "Library");
			Assert.That(Ruth.Pages.Count, Is.EqualTo(3));
			Assert.That(Frame(3, "body").Overflows, Is.False);
			Assert.That(Assets("08RUT_Used").Single().Description, Does.EndWith("Placed on page 2."));

			Press("uiPlaceNotesButton", Page(1), "o", "Header/Footer is incorrect on page 1");
			Assert.That(Frame(1, "notes").Contents, Does.Contain("A man of standing in the town."));
		}

		[Test, Order(2)]
		public void ANoteIsMovedItsFramesThreadedAndItsPageAdjusted()
		{
			// Clicked in Ruth's footnote and then (at the program's question) in the body on page 2, the note goes to page 2's notes frame.
			// Adjust Page on page 1 then fills its body from page 2 without the note's old copy (a place at the top of page 2 would come
			// to page 1 with its text, and the note with it).
			UI.suppliedActions = new List<System.Action> { () => Ruth.Select(Frame(2, "body").InsertionPoints[1000]) };
			Press("uiMoveNoteButton", Frame(1, "notes").InsertionPoints[3], "o", "Click with the InDesign text cursor in the body frame");
			Press("uiAdjustPageButton", Page(1));
			Assert.That(Frame(1, "notes").Contents, Is.Empty);
			Assert.That(Frame(2, "notes").Contents, Does.Contain("A man of standing in the town."));

			// Page 2's notes frame is threaded on to that of its facing page 3, and (with Control held) unthreaded.
			Press("uiThreadNoteFramesButton", Frame(2, "notes").InsertionPoints[3]);
			var next = (InDesign.TextFrame)Frame(2, "notes").NextTextFrame;
			Assert.That(new[] { next.Label, next.ParentPage.Name }, Is.EqualTo(new[] { "notes", "3" }));
			var withControl = typeof(PublishingAssistantForm).GetMethods(BindingFlags.NonPublic | BindingFlags.Instance).Single(m => m.Name == "PageToolsExecute" && m.GetParameters().Length == 4);
			var threadNoteFrames = typeof(PublishingAssistantForm).GetMethod("ClickThreadNoteFrames", BindingFlags.NonPublic | BindingFlags.Static);
			withControl.Invoke(mainForm, new object[] { System.Delegate.CreateDelegate(withControl.GetParameters()[0].ParameterType, threadNoteFrames), false, true, false });
			Assert.That(Frame(2, "notes").NextTextFrame, Is.Null);

			// Adjust Page fits page 2's body frame up to its last line.
			var bottom = ((object[])Frame(2, "body").GeometricBounds)[2];
			Press("uiAdjustPageButton", Page(2));
			Assert.That(((object[])Frame(2, "body").GeometricBounds)[2], Is.LessThan(bottom));
		}

		[Test, Order(3)]
		public void TheLibraryManagerFindsAnItemAndSetsItsStatus()
		{
			// Ruth's Library Manager: the illustration chosen in the used items library is selected on its page.
			OpenLibraryManager("08RUT.indd", manager =>
			{
				Assets("08RUT_Used").Single().Select();
				Field<Button>(manager, "ButtonGotoItemLocation").PerformClick();
				Assert.That(((InDesign.Group)((InDesign.Objects)Host.ActiveDocument.Selection).FirstItem()).ParentPage.Name, Is.EqualTo("2"));
			});
			// Jonah's illustration, not placed yet, is set as not to be used (it goes to the used items) and back.
			OpenLibraryManager("32JON.indd", manager =>
			{
				Assets("32JON_Available").Single().Select();
				Field<Button>(manager, "ButtonSetUsingStatus").PerformClick();
				Assert.That(Assets("32JON_Used").Single().Description, Does.EndWith("Not Using Item"));
				Assets("32JON_Used").Single().Select();
				Field<Button>(manager, "ButtonResetNotUsingStatus").PerformClick();
				Assert.That(Assets("32JON_Used"), Is.Empty);
				Assert.That(Assets("32JON_Available").Single().Description, Does.EndWith("item available"));
			});
		}

		[Test]
		public void FramesGluedToEachOtherAreReportedWithoutHanging()
		{
			// Below the body, frame "a" is glued to "b" above it and "b" to "a", both growing down, "a" with no
			// grow-to frame and "b" in its way: the check of "a" walks their glue and comes back.
			var layout = StudyBible.SBPageDefinition.InitializeFromFile(PathUtilities.GetJobDirectory(Project, "NT"));
			StudyBible.SBFrameProperties Frame(string name, string top, string bottom, string glueTo) => new StudyBible.SBFrameProperties
			{
				SbfName = name, SbfGeometricBounds = new[] { top, "0%", bottom, "100%" }, SbfCols = 1, GlueToFrame = glueTo,
				GluePosition = glueTo == null ? GluePositionTypes.GpGlueToPageTop : GluePositionTypes.GpGlueToFrameAbove,
				GrowToFrames = new List<StudyBible.SBGrowToFrameItem>(), SbfSfms = new List<SBSfm>(),
			};
			layout.FrameDefs = new Dictionary<string, StudyBible.SBFrameProperties>
			{
				["body"] = Frame("body", "0%", "40%", null), ["a"] = Frame("a", "50%", "60%", "b"), ["b"] = Frame("b", "70%", "80%", "a"),
			};
			var validation = System.Threading.Tasks.Task.Run(() => layout.ValidateFrameDefinitions(150, 200, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters));
			Assert.That(validation.Wait(System.TimeSpan.FromSeconds(30)), "the validation does not end");
			Assert.That(validation.Result, Does.Contain("The frame named \"a\" has no grow-to-frame specified but the frame below, named \"b\", is in the way."));
		}

		/// <summary>Opens Tools › Library Manager on the document, runs the steps on it and closes it.</summary>
		private void OpenLibraryManager(string document, System.Action<LibraryManagerForm> steps)
		{
			Host.ActiveDocument = Host.Documents.Cast<InDesign.Document>().Single(d => d.Name == document);
			Click(mainForm, "LibraryManagerToolStripMenuItem");
			var manager = Application.OpenForms.OfType<LibraryManagerForm>().Single(f => f.Visible);
			steps(manager);
			ThrowIfFailed();
			manager.Close();
		}
	}
}
