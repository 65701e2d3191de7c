using System.Linq;
using System.Windows.Forms;
using NUnit.Framework;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;

using static PublishingAssistant.Tests.TestHelpers;

namespace PublishingAssistant.Tests
{
	/// <summary>
	/// The jobs that start from an open job document: job NT of the sample project, its books Ruth and
	/// Jonah made into documents by the program's Create Documents, open in the InDesign stand-in.
	/// </summary>
	[TestFixture]
	public class JobDocumentTests : ProgramFixture
	{
		[OneTimeSetUp]
		public void CreateJobDocuments() => CreateJobWithDocuments();

		[OneTimeTearDown]
		public void RemoveJob() => RemoveProjectsFolder();

		[TearDown]
		public void TearDown() => ThrowIfFailed();

		[Test]
		public void TheOpenDocumentsJobIsFound()
		{
			// Open / Edit Job and Job Settings open on the job of the open document.
			WithJobSpecificationsForm(form => Assert.That(form.Job?.JobName, Is.EqualTo("NT")));
			WhenShown<JobSettingsForm>(settings => settings.Close());
			Click(mainForm, "JobSettingsandAdjustmentOverridesToolStripMenuItem");
			ThrowIfFailed();

			// Open Job, the book closed in InDesign: it opens (the active book) and the form shows the buttons of its job.
			PAGlobal.IDApp.ActiveBook.Close();
			OpenJob();
			Assert.That(PAGlobal.IDApp.ActiveBook.Name, Is.EqualTo("NT.indb"));

			// A toolbar button reaches its work on the active document's job (what the page tool tells then is the toolbar's).
			Expect("oo", "", "");
			Field<Button>(mainForm, "uiValidatePageButton").PerformClick();
			Assert.That(ActiveCacheUtilities.ActiveJob?.JobName, Is.EqualTo("NT"));
		}
	}
}
