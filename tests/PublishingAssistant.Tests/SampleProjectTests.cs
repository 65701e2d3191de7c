using NUnit.Framework;
using Paratext.Data;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Tests
{
	/// <summary>
	/// The sample project as the program meets it: the projects folder where the host's installer records it
	/// (stubs/ParatextData/set-projects-folder.sh does that part; here the run's Installation), the project found
	/// in it and its books read by the program's own code.
	/// </summary>
	[TestFixture]
	public class SampleProjectTests
	{
		[Test]
		public void TheProgramFindsTheSampleProjectWhereTheInstallerSaysAndReadsItsBooksAndVerses()
		{
			// As the main form starts: the folder from the registry, the projects loaded from it.
			Assert.That(RegistryWOW6432.GetSettingsFolder(), Is.EqualTo(Installation.ProjectsFolder));
			ScrTextCollection.Initialize(RegistryWOW6432.GetSettingsFolder(), false);

			var project = ParatextUtilities.ProjectBySubdirectory("SMP");
			Assert.That(project.Settings.BooksPresentSet.SelectedBookIds, Is.EqualTo(new[] { "RUT", "JON", "PHM" }));

			// The book's text as a job lays it out: its verses, each note taken out and a numbered mark left for it.
			var book = SBUtilities.SplitBook(8, project, new Job("Sample", project), true, true);
			Assert.That(book.Item1, Does.Contain(@"\v 1 In the days when judges led the land"));
			Assert.That(book.Item1, Does.Contain(@"\c 2").And.Contain(@"named Boaz.\f f1\f*").And.Contain(@"\v 2 Ruth said to Naomi"));
			Assert.That(book.Item1, Does.Not.Contain("A man of standing"));
			Assert.That(book.Item2, Does.StartWith(@"f1 \f + \fr 2:1 \ft A man of standing in the town.\f*"));
		}
	}
}
