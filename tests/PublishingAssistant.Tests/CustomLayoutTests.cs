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
	/// The tools for custom layout (study Bible) jobs on an open job document: job NT of the sample project
	/// in the default custom layout (a body frame in two columns over a notes frame), with Ruth (given an
	/// illustration at 1:2 and a poem that runs on past its first page; a footnote at 2:1) and Jonah made into
	/// documents by Create Documents, open in the InDesign stand-in.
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
				File.WriteAllText(ruth, File.ReadAllText(ruth).Replace("called Naomi.", "called Naomi.\\fig Naomi|src=\"naomi.jpg\" size=\"col\" ref=\"1:2\"\\fig*")
					+ string.Concat(Enumerable.Range(3, 60).Select(v => "\n\\q1 \\v " + v + " A line of the poem that runs on and on.")));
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
			// Ruth's body runs over: pages are added until it does not, and the illustration from the book's library is placed.
			Assert.That(Frame(1, "body").Overflows, Is.True);
			Press("uiAddAllPagesButton", Page(1), "y", "Library");
			Assert.That(Ruth.Pages.Count, Is.EqualTo(2));
			Assert.That(Frame(2, "body").Overflows, Is.False);
			Assert.That(Host.Libraries.Cast<InDesign.Library>().SelectMany(l => l.Assets.Cast<InDesign.Asset>()).Single().Description, Does.EndWith("Placed on page 2."));

			Press("uiPlaceNotesButton", Page(1), "o", "Header/Footer is incorrect on page 1");
			Assert.That(Frame(1, "notes").Contents, Does.Contain("A man of standing in the town."));
		}
	}
}
