/*
 * Checks filling a combo box with projects loaded from the repository's sample projects folder.
 * The items are the ScrText objects themselves, while the display text combines short name and
 * full name. The short name can then be parsed back out of that text, and the project can be read
 * back from the combo. ScrTextCollection is static, so Initialize must run before Find, and it
 * replaces whatever an earlier test loaded.
 */
using System.IO;
using System.Windows.Forms;
using NUnit.Framework;
using Paratext.Base;
using Paratext.Data;

namespace ParatextBase.Tests
{
	/// <summary>The project boxes of the program's job forms (011 FormUtilities.FillPAProjectCombo).</summary>
	[TestFixture]
	[Apartment(System.Threading.ApartmentState.STA)]
	public class ProjectComboTests
	{
		/// <summary>
		/// Walks up from the test output directory towards the root until a
		/// stubs/ParatextData/SampleProjects folder exists, so the tests work from any build output
		/// depth.
		/// </summary>
		private static string SampleProjectsFolder()
		{
			for (var folder = new DirectoryInfo(TestContext.CurrentContext.TestDirectory); folder != null; folder = folder.Parent)
			{
				var samples = Path.Combine(folder.FullName, "stubs", "ParatextData", "SampleProjects");
				if (Directory.Exists(samples))
					return samples;
			}
			// Reached only when no ancestor, up to the filesystem root, has the folder.
			throw new DirectoryNotFoundException("stubs/ParatextData/SampleProjects");
		}

		[Test]
		public void FillProjectCombo_ListsTheProjectsThemselves_ShowingTheirFullNames()
		{
			ScrTextCollection.Initialize(SampleProjectsFolder(), false);
			var smp = ScrTextCollection.Find("SMP");
			using (var combo = new ComboBox())
			{
				// SMP is passed as the project to select, which is why it becomes SelectedItem
				// below.
				ParatextUtils.FillProjectCombo(combo, smp, true, IncludeProjects.None, ParatextUtils.IsPublishable);

				Assert.That(combo.Items, Does.Contain(smp));
				Assert.That(combo.SelectedItem, Is.SameAs(smp));
				Assert.That(combo.GetItemText(smp), Is.EqualTo("SMP (Sample Project)"));
				Assert.That(combo.GetProjectFromProjectCombo(), Is.SameAs(smp));
				// Parsing the display text "SMP (Sample Project)" yields only the short name
				// before the parenthesised full name.
				Assert.That(ParatextUtils.GetNameFromProjectCombo(combo.GetItemText(smp)), Is.EqualTo("SMP"));
			}
		}
	}
}
