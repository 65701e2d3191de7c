using System.IO;
using System.Linq;
using System.Windows.Forms;
using NUnit.Framework;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;

using static PublishingAssistant.Tests.TestHelpers;

namespace PublishingAssistant.Tests
{
	/// <summary>
	/// The page tools of the main form's toolbar on an open job document: job NT of the sample project in
	/// two columns, with gutter rules and verse numbers in the margin; Ruth (with its illustration at 1:2 from
	/// the project's figures folder, its caption shown, given a poem that runs onto a second page; a footnote at 2:1) made into a
	/// document by Create Documents, open in the InDesign stand-in. The tests follow a user's order of work on the document.
	/// </summary>
	[TestFixture]
	public class ToolbarTests : ProgramFixture
	{
		[OneTimeSetUp]
		public void CreateJobDocument() => CreateJobWithDocuments("RUT", form =>
		{
			var ruth = Path.Combine(projectsFolder, ProjectName, "08RUTSMP.SFM");
			File.WriteAllText(ruth, File.ReadAllText(ruth)
				+ string.Concat(Enumerable.Range(3, 60).Select(v => "\n\\q1 \\v " + v + " A line of the poem that runs on and on.")));
			Field<ComboBox>(form, "ppNumberOfColumns").SelectedItem = "2";
			Field<CheckBox>(form, "ppColumnGutterRule").Checked = true;
			Field<CheckBox>(form, "ppMarginalVerses").Checked = true;
			Field<CheckBox>(form, "ppHideCaptions").Checked = false;
		});

		[OneTimeTearDown]
		public void RemoveJob() => RemoveProjectsFolder();

		[TearDown]
		public void TearDown() => ThrowIfFailed();

		private static InDesign.Application Host => (InDesign.Application)PAGlobal.IDApp;
		private static InDesign.Document Ruth => Host.Documents.Cast<InDesign.Document>().Single(d => d.Name == "08RUT.indd");
		private static InDesign.Page Page(int number) => (InDesign.Page)Ruth.Pages[number];
		private static InDesign.Paragraph Paragraph(int number) =>
			(InDesign.Paragraph)Ruth.Stories.Cast<InDesign.Story>().Single(s => s.Label == "08RUT_body").Paragraphs[number];
		private static InDesign.TextFrame Frame(int page, string label) => Page(page).TextFrames.Cast<InDesign.TextFrame>().Single(f => f.Label.StartsWith(label));
		private static string Text(int page, string label) =>
			Frame(page, label).ParentStory.Paragraphs.Cast<InDesign.Paragraph>().Aggregate("", (text, p) => text + p.Contents);

		/// <summary>The illustration's caption is set in the caption paragraph style, its frame fitted to it.</summary>
		private static void AssertCaption()
		{
			var caption = Page(1).Groups.Cast<InDesign.Group>().Single().TextFrames.Cast<InDesign.TextFrame>().Single();
			Assert.That(new object[] { caption.Contents, ((InDesign.ParagraphStyle)((InDesign.Paragraph)caption.ParentStory.Paragraphs[1]).AppliedParagraphStyle).Name, caption.Overflows },
				Is.EqualTo(new object[] { "Naomi (1:2)", "caption", false }));
		}

		/// <summary>Clicks a toolbar button in Ruth, on the page or in the text selected, answering the messages (by part of their text) expected.</summary>
		private void Press(string button, object selected, string answers = "", params string[] messages)
		{
			Host.ActiveDocument = Ruth;
			Ruth.Select(selected as InDesign.Paragraph);
			(selected as InDesign.Page)?.Select();
			Expect(answers, messages);
			Field<Button>(mainForm, button).PerformClick();
			ThrowIfFailed();
			Assert.That(UI.ExpectedMessages, Is.Empty, "a message did not come");
		}

		[Test, Order(1)]
		public void IllustrationsAndNotesArePlacedOnTheirPage()
		{
			Press("uiImportIllustrationsButton", Page(1));
			Assert.That(Page(1).AllGraphics.Cast<InDesign.Graphic>().Single().ItemLink.Name, Is.EqualTo("naomi.jpg"));
			AssertCaption();

			Press("uiPlaceNotesButton", Page(1));
			Assert.That(Text(1, "note"), Does.Contain("A man of standing in the town."));
		}

		[Test, Order(2)]
		public void HeadersShowTheVersesOfTheirPage()
		{
			// A book's first page has no header (none from Create Documents on); a left page shows its number and the verses on it, in its one line.
			Assert.That(Text(1, "header"), Is.Empty);
			Press("uiUpdateAllHeadersButton", Page(1));
			Assert.That(new[] { Text(1, "header"), Text(2, "header") }, Is.EqualTo(new[] { "", "2\tRuth\u20072:35\u200b-\u200b62\b" }));
			Assert.That(Frame(2, "header").Overflows, Is.False);
			Frame(2, "header").ParentStory.Contents = "";
			Press("uiUpdateHeaderButton", Page(2));
			Assert.That(Text(2, "header"), Is.EqualTo("2\tRuth\u20072:35\u200b-\u200b62\b"));
		}

		[Test, Order(3)]
		public void GutterRulesAndMarginalVersesAreDrawnAgain()
		{
			// A rule between the columns (on the first page below the book's title); a number in the margin beside each verse.
			Press("uiRebuildAllGuttersButton", Page(1));
			Assert.That(Page(2).GraphicLines.Cast<InDesign.GraphicLine>().Single(l => l.Label == "gutter").GeometricBounds,
				Is.EqualTo(new[] { 51.95, 191.34, 565.35, 191.34 }).Within(0.01));
			Page(2).GraphicLines.Cast<InDesign.GraphicLine>().Single().Delete();
			Press("uiRebuildGutterButton", Page(2));
			Assert.That(Page(2).GraphicLines.Count, Is.EqualTo(1));

			Press("uiRebuildAllMarginalVersesButton", Page(1));
			var verses = Page(2).AllPageItems.Cast<object>().OfType<InDesign.TextFrame>().Where(f => f.Label.StartsWith("AnchoredVerse"));
			Assert.That(verses.Select(f => int.Parse(f.Contents.ToString())), Is.EquivalentTo(Enumerable.Range(36, 27)));
		}

		[Test, Order(4)]
		public void FittingChangesTheTrackingAndLinesOfTheText()
		{
			Press("uiShrinkParagraphButton", null, "o", "click in a paragraph");
			var lines = Paragraph(2).Lines.Count;
			Press("uiShrinkParagraphButton", Paragraph(2));
			Assert.That(new[] { Paragraph(2).Lines.Count, Paragraph(2).Tracking }, Is.EqualTo(new[] { lines - 1.0, -25 }));
			Press("uiExpandParagraphButton", Paragraph(2));
			Assert.That(Paragraph(2).Lines.Count, Is.EqualTo(lines));
			Press("uiResetParagraphButton", Paragraph(2));
			Assert.That(Paragraph(2).Tracking, Is.EqualTo(0));

			// The paragraphs of the column, then of the page, where the text is clicked.
			Press("uiShrinkColumnButton", Paragraph(2));
			Assert.That(Paragraph(2).Tracking, Is.LessThan(0));
			Press("uiResetColumnButton", Paragraph(2));
			Assert.That(Paragraph(2).Tracking, Is.EqualTo(0));
			Press("uiShrinkPageButton", Paragraph(2));
			Assert.That(Paragraph(2).Tracking, Is.LessThan(0));
			Press("uiExpandPageButton", Paragraph(2));
			Assert.That(Paragraph(2).Lines.Count, Is.EqualTo(lines));
			Press("uiResetPageButton", Paragraph(2));
			Assert.That(Paragraph(2).Tracking, Is.EqualTo(0));
		}

		[Test, Order(5)]
		public void PagesAreAddedAndAdjusted()
		{
			// Create Documents left no empty page at the end; Adjust Page puts the illustration onto the baseline grid,
			// places the notes again (with no message that they do not match) and takes off the page added; full page 1 is balanced.
			var pages = Ruth.Pages.Count;
			Assert.That(pages, Is.EqualTo(2));
			Press("uiAddPageButton", Page(2));
			Assert.That(Ruth.Pages.Count, Is.EqualTo(pages + 1));
			var top = ((object[])Page(1).Groups.Cast<InDesign.Group>().Single().GeometricBounds)[0];
			Frame(1, "note").ParentStory.Contents = "";
			Press("uiAdjustPageButton", Page(1), "y", "moved a little to help align text to the baseline grid");
			Assert.That(((object[])Page(1).Groups.Cast<InDesign.Group>().Single().GeometricBounds)[0], Is.Not.EqualTo(top));
			Assert.That(Ruth.Pages.Count, Is.EqualTo(pages));
			Assert.That(Text(1, "note"), Does.Contain("A man of standing in the town."));

			// Adjust All from page 2 moves lines of the last page's first column into its second; page 2 holds an odd
			// number of lines (page 1's illustration went down onto the grid, not up above the top margin), so its
			// columns are not balanced, and Adjust All and Validate say so.
			double LastBaseline(string column) => Frame(2, column).Lines.Cast<InDesign.Line>().Last().Baseline;
			var lastBaseline = LastBaseline("body1");
			Press("uiAdjustAllPagesButton", Page(2), "o", "columns are not balanced on page \"2\"");
			Assert.That(LastBaseline("body1"), Is.LessThan(lastBaseline).And.EqualTo(LastBaseline("body2")).Within(12));
			Press("uiPlaceNotesButton", Page(1));
			AssertCaption();
		}

		[Test, Order(6)]
		public void ValidateTellsOfTheProblemsOnThePages()
		{
			Press("uiValidatePageButton", Page(2), "o", "columns are not balanced on page \"2\"");
			Press("uiValidateAllPagesButton", Page(1), "o", "columns are not balanced on page \"2\"");
		}

		[Test, Order(7)]
		public void TheNextBooksDocumentIsMadeAndAToolNeedsADocument()
		{
			Press("uiCreateNextBookButton", Page(1), "oo", "problem with the font", "has no defaults");
			Assert.That(Host.ActiveDocument.Name, Is.EqualTo("32JON.indd"));

			// With no document open a tool says so.
			foreach (var document in Host.Documents.Cast<InDesign.Document>().ToList())
				document.Close(InDesign.idSaveOptions.idNo);
			Expect("o", "must have an InDesign document open");
			Field<Button>(mainForm, "uiPlaceNotesButton").PerformClick();
			Assert.That(UI.ExpectedMessages, Is.Empty);
		}

		[Test, Order(7)]
		public void AddPageDoesNothingInADocumentOfNoJob()
		{
			// A new document, never saved, is of no job: Add Page and Add All Pages leave it as it is, with no error.
			var untitled = Host.Documents.Add();
			Host.ActiveDocument = untitled;
			Field<Button>(mainForm, "uiAddPageButton").PerformClick();
			Field<Button>(mainForm, "uiAddAllPagesButton").PerformClick();
			ThrowIfFailed();
			Assert.That(untitled.Pages.Count, Is.EqualTo(1));
			untitled.Close(InDesign.idSaveOptions.idNo);
		}

		[Order(8)]
		[TestCase(66, 2, "columns are not balanced on page \"2\"")]
		[TestCase(72, 3, "The text on page \"2\" does not fit in its frames")]
		public void AdjustAllLeavesAParagraphShrunkFromThePageBeforeAsItIs(int verses, int clicks, string message)
		{
			// A new job: Ruth's chapter 2 is one paragraph, begun on page 1. Shrink Paragraph on page 2 takes lines of it back to
			// page 1. Of 66 verses, two clicks leave one line there: Adjust All cannot balance that line, and leaves the paragraph
			// as the user shrank it (back at its style's settings it would run into the balance frame made for it shrunk,
			// overset) and says so. Of 72, balancing widens the paragraph past the balance frame, and Adjust All says so.
			RemoveProjectsFolder();
			CreateJobWithDocuments("RUT", form =>
			{
				File.AppendAllText(Path.Combine(projectsFolder, ProjectName, "08RUTSMP.SFM"),
					string.Concat(Enumerable.Range(3, verses).Select(v => "\n\\v " + v + " A line of the poem that runs on and on.")));
				Field<ComboBox>(form, "ppNumberOfColumns").SelectedItem = "2";
				Field<CheckBox>(form, "ppHideCaptions").Checked = false;
			});
			Press("uiImportIllustrationsButton", Page(1));
			Press("uiPlaceNotesButton", Page(1));
			Press("uiAdjustPageButton", Page(1), "y", "moved a little to help align text to the baseline grid");
			var paragraph = (InDesign.Paragraph)Frame(2, "body1").Paragraphs[1];
			for (var click = 0; click < clicks; click++)
				Press("uiShrinkParagraphButton", paragraph);
			var lines = paragraph.Lines.Count;
			Press("uiAdjustAllPagesButton", Page(2), "o", message);
			Assert.That(new object[] { paragraph.Lines.Count == lines, paragraph.ParentStory.Overflows }, Is.EqualTo(new object[] { clicks == 2, clicks == 3 }));
		}
	}
}
