/*
 * Each test gets a fresh temporary folder holding a French language file with two entries. The
 * tests set Localizer.Default, so the static Localizer.Str and ParatextLocalizer.Ctrl go through
 * the localizer under test. TearDown restores the earlier default and deletes the folder, so no
 * test sees another's language or files.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using NUnit.Framework;

namespace PtxUtils.NetLoc
{
	/// <summary>
	/// The program's localizer: texts come from the language file of the current language and
	/// fall back to the English text the code hands in.
	/// </summary>
	[TestFixture]
	public class ParatextLocalizerTests
	{
		private string folder;
		/// <summary>
		/// Kept because the tests replace the process-wide Localizer.Default.
		/// </summary>
		private Localizer previous;

		[SetUp]
		public void Setup()
		{
			previous = Localizer.Default;
			folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
			Directory.CreateDirectory(folder);
			var french = new LocLanguage { Id = "fr", Name = "français" };
			// Entries are keyed by a type's full name, a dot, then the English text or control
			// name. These are the ids that Str("Save") from this class and Ctrl on LocalizedForm's
			// button look up.
			french[typeof(ParatextLocalizerTests).FullName + ".Save"] = "Enregistrer";
			french[typeof(LocalizedForm).FullName + ".uiButton"] = "Fermer";
			french.Save(Path.Combine(folder, "fr.xml"));
		}

		[TearDown]
		public void TearDown()
		{
			Localizer.Default = previous;
			Directory.Delete(folder, true);
		}

		[Test]
		public void Str_FollowsTheLanguage_AndFallsBackToEnglish()
		{
			var missing = new List<string>();
			// recordMissingLocalization collects each text that the current language lacks.
			var localizer = new ParatextLocalizer(folder, "en") { recordMissingLocalization = (id, path, text) => missing.Add(text) };
			Localizer.Default = localizer;
			int changes = 0;
			localizer.LanguageChanged += (s, e) => changes++;
			Assert.AreEqual("Save", Localizer.Str("Save"));

			localizer.LanguageId = "fr";
			// Switching the language raises LanguageChanged exactly once.
			Assert.AreEqual(1, changes);
			Assert.AreEqual("Enregistrer", Localizer.Str("Save"));
			Assert.AreEqual("Open", Localizer.Str("Open"));
			// Only "Open" under French is recorded; the lookup made while English was current is
			// not.
			Assert.AreEqual(new[] { "Open" }, missing);
			// English comes first, then the languages found in the folder.
			CollectionAssert.AreEqual(new[] { "en", "fr" }, new List<LocLanguage>(localizer.Languages).ConvertAll(l => l.Id));
		}

		[Test]
		public void Ctrl_LocalizesTheControls_AgainWhenTheLanguageChanges()
		{
			var localizer = new ParatextLocalizer(folder, "fr");
			Localizer.Default = localizer;
			using (var form = new LocalizedForm())
			{
				ParatextLocalizer.Ctrl(form);
				Assert.AreEqual("Fermer", form.Button.Text);
				localizer.LanguageId = "en";
				// Changing the language re-localizes controls already passed to Ctrl, so the
				// button returns to its English text.
				Assert.AreEqual("Close", form.Button.Text);
			}
		}

		[Test]
		public void LocDataEditorForm_SavesTheEditedTranslations_KeepingTheOthers()
		{
			string savePath = typeof(ParatextLocalizerTests).FullName + ".Save";
			string openPath = typeof(ParatextLocalizerTests).FullName + ".Open";
			using (var editor = new LocDataEditorForm(new ParatextLocalizer(folder, "fr"), new[] { "PtxUtils" }))
			{
				// Cell 0 of each row holds the id and cell 2 the translation.
				var rows = editor.Controls.OfType<DataGridView>().Single().Rows.Cast<DataGridViewRow>().ToList();
				var save = rows.Single(r => (string)r.Cells[0].Value == savePath);
				Assert.AreEqual("Enregistrer", save.Cells[2].Value);
				// An emptied cell removes the translation, which is why the saved file has null
				// for this id.
				save.Cells[2].Value = "";
				rows.Single(r => (string)r.Cells[0].Value == openPath).Cells[2].Value = "Ouvrir";
				editor.Save();
			}
			var saved = LocLanguage.Load(Path.Combine(folder, "fr.xml"));
			Assert.IsNull(saved[savePath]);
			Assert.AreEqual("Ouvrir", saved[openPath]);
			// An entry the editor left alone survives the save.
			Assert.AreEqual("Fermer", saved[typeof(LocalizedForm).FullName + ".uiButton"]);
		}

		private class LocalizedForm : Form
		{
			public readonly Button Button = new Button { Name = "uiButton", Text = "Close" };

			public LocalizedForm()
			{
				Controls.Add(Button);
			}
		}
	}
}
