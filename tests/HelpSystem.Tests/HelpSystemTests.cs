/*
 * Exercises the help box control and the help rules on a real Windows Forms form, with a help
 * manager whose data file lives in the temp folder. SetUp installs process-wide defaults before
 * each test: the progress implementation, the PtxUtils settings, the localizer and
 * HelpManager.Default. The controls under test read these defaults. Tests add topics to the
 * default manager, show the form, pump the message loop with PumpUntil until delayed UI work
 * appears, and fire link clicks by reflection. TearDown disposes every open form and deletes the
 * help file. HelpRulesTests builds its own HelpManager and uses no form.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using NUnit.Framework;
using PtxUtils.Progress;
using PtxUtils.UI.Progress;
using quavitra;

namespace HelpSystem.Tests
{
	[TestFixture]
	public class HelpBoxTests
	{
		/// <summary>The settings the program hands to PtxUtils at start-up (kept in memory here).</summary>
		private class PtxUtilsSettings : PtxUtils.IPtxUtilsSettings
		{
			public bool UpgradeNeeded { get; set; }
			public bool EnableFormSnapping { get; set; }
			public PtxUtils.SerializableStringDictionary MementoData { get; set; }
			/// <summary>
			/// Does nothing, so any settings save requested through PtxUtils leaves no file behind.
			/// </summary>
			public void SafeSave() { }
		}

		private string helpFile;
		private Form form;

		[SetUp]
		public void SetUp()
		{
			ProgressUtils.Implementation = new ProgressUtilsImpl();
			PtxUtils.DataSettings<PtxUtils.IPtxUtilsSettings>.Initialize(new PtxUtilsSettings());
			NetLoc.Localizer.Default = new NetLoc.ParatextLocalizer(Path.GetTempPath(), "en", true);
			// GetTempFileName creates an empty file; deleting it keeps a unique path with no file
			// behind it for the HelpManager.
			helpFile = Path.GetTempFileName();
			File.Delete(helpFile);
			HelpManager.Default = new HelpManager("Test", helpFile, true) { GuidesEnabled = true };
			// The form's Name matches the form: and guide: tags of the topics the tests add, and
			// okButton is the control the guide step targets.
			form = new Form { Name = "GuidedForm", Width = 400, Height = 300 };
			form.Controls.Add(new Button { Name = "okButton", Text = "OK", Left = 10, Top = 10 });
		}

		[TearDown]
		public void TearDown()
		{
			// ToList copies OpenForms first, since closing a form removes it from the collection
			// being walked; this also disposes help browser and guide forms opened by clicks.
			foreach (var open in Application.OpenForms.Cast<Form>().ToList())
				open.Dispose();
			File.Delete(helpFile);
		}

		/// <summary>
		/// Runs pending messages and the idle event every 5 ms until the condition holds or 10
		/// seconds pass; the final assert then fails the test with "timed out" if the condition is
		/// still false.
		/// </summary>
		private static void PumpUntil(Func<bool> condition)
		{
			var watch = Stopwatch.StartNew();
			while (!condition() && watch.ElapsedMilliseconds < 10000)
			{
				Application.DoEvents();
				Application.RaiseIdle(EventArgs.Empty);
				Thread.Sleep(5);
			}
			Assert.That(condition(), "timed out");
		}

		/// <summary>
		/// Sets question, answer and tags before Rows.Add puts the row into its table, and returns
		/// the row so callers can read it.
		/// </summary>
		private static HelpDataSet.HelpItemsRow AddTopic(string question, string answer, string tags)
		{
			var row = HelpManager.Default.CreateHelpItem();
			row.Question = question;
			row.Answer = answer;
			row.Tags = tags;
			row.Table.Rows.Add(row);
			return row;
		}

		/// <summary>
		/// Single throws unless exactly one control with that name exists anywhere below control;
		/// invoking the protected OnLinkClicked with the first link raises LinkClicked as a user
		/// click would, with no mouse input.
		/// </summary>
		private static void Click(Control control, string name)
		{
			var link = (LinkLabel)control.Controls.Find(name, true).Single();
			typeof(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance | BindingFlags.NonPublic)
				.Invoke(link, new object[] { new LinkLabelLinkClickedEventArgs(link.Links[0]) });
		}

		[Test]
		public void HelpBox_ShowsItsTextAndMoreHelpOpensTheHelpBrowser()
		{
			AddTopic("How do I print?", "Use '''Print'''.", "form:GuidedForm");
			var helpBox = new HelpBoxControl { Top = 50, HelpText = "First line\nSecond line" };
			form.Controls.Add(helpBox);
			form.Show();
			// Child controls are inspected only once the shown form reports Visible.
			PumpUntil(() => form.Visible);

			var text = (TextBox)helpBox.Controls.Find("uiTextBox", true).Single();
			CollectionAssert.AreEqual(new[] { "First line", "Second line" }, text.Lines);
			// The test expects More help to be visible because a topic tagged form:GuidedForm
			// exists for the form hosting the help box.
			Assert.IsTrue(helpBox.Controls.Find("uiMoreHelp", true).Single().Visible);

			Click(helpBox, "uiMoreHelp");

			var browserForm = Application.OpenForms.OfType<HelpBrowserForm>().Single();
			var browser = (HtmlEditorAdaptor)browserForm.Controls.Find("uiBrowser", true).Single();
			// The browser loads its page later, so the test waits for it to be ready and hold the
			// topic; the answer's '''Print''' is then expected as <b>Print</b>.
			PumpUntil(() => browser.IsReady && browser.GetDocumentSource().Contains("How do I print?"));
			StringAssert.Contains("<b>Print</b>", browser.GetDocumentSource());
		}

		[Test]
		public void ShowGuideLink_OpensTheGuideWithItsSteps()
		{
			// The answer embeds a guidestep element aimed at okButton with label 1, and the guide:
			// tag ties the topic to GuidedForm.
			AddTopic("Guide", "Press <guidestep control=\"okButton\" label=\"1\"></guidestep> to finish.", "guide:GuidedForm");
			// With the guide marked hidden, showing the form must not open a GuideForm on its own,
			// which the IsEmpty assert checks; the click is then expected to clear the flag.
			HelpBoxControl.SetGuideHidden("GuidedForm", true);
			var helpBox = new HelpBoxControl { Top = 50 };
			form.Controls.Add(helpBox);
			form.Show();
			var showGuide = helpBox.Controls.Find("uiShowGuide", true).Single();
			PumpUntil(() => showGuide.Visible);
			Assert.IsEmpty(Application.OpenForms.OfType<GuideForm>());

			Click(helpBox, "uiShowGuide");

			var guide = Application.OpenForms.OfType<GuideForm>().Single();
			Assert.AreEqual("GuidedForm", guide.GuidedFormName);
			Assert.IsFalse(HelpBoxControl.IsGuideHidden("GuidedForm"));
			// Step controls reach the guided form later, so the test waits; the first child of the
			// step is expected to show the label text 1.
			PumpUntil(() => form.Controls.OfType<GuideStepControl>().Any());
			Assert.AreEqual("1", form.Controls.OfType<GuideStepControl>().Single().Controls[0].Text);
		}
	}

	[TestFixture]
	public class HelpRulesTests
	{
		[Test]
		public void WikiXmlConverter_ConvertsWikiMarkupBothWays()
		{
			var converter = new WikiXmlConverter();
			// One rule per case: ''' gives bold, '' italic, [[target]] or [[target|text]] a link,
			// CRLF before "* " lines a <br/> then a <ul> list; a bare & or < is escaped, while a
			// backslash keeps &lt; as written; an unclosed tag yields an error element.
			Assert.AreEqual("<Answer><b>Bold</b> and <i>italic</i></Answer>", converter.ConvertToXml("'''Bold''' and ''italic''"));
			Assert.AreEqual("<Answer><link target=\"topic\">topic</link> <link target=\"http://x\">site</link></Answer>", converter.ConvertToXml("[[topic]] [[http://x|site]]"));
			Assert.AreEqual("<Answer>Steps:<br/><ul><li>one</li><li>two</li></ul></Answer>", converter.ConvertToXml("Steps:\r\n* one\r\n* two"));
			Assert.AreEqual("<Answer>A &amp; B &lt;</Answer>", converter.ConvertToXml("A & B \\&lt;"));
			StringAssert.StartsWith("<Answer><error>", converter.ConvertToXml("<b>not closed"));

			const string wiki = "'''Bold''' [[topic]] [[http://x|site]] ''i''\r\n* one\r\n* two";
			// The round trip must give back the exact text, CRLF line breaks included.
			Assert.AreEqual(wiki, converter.ConvertToWiki(converter.ConvertToXml(wiki)));
		}

		[Test]
		public void HelpManager_SearchesTheUserLanguageWithFallbackAndBuildsTheBrowserPage()
		{
			var file = Path.GetTempFileName();
			File.Delete(file);
			// A separate manager, so this fixture needs no SetUp and leaves HelpManager.Default
			// alone.
			var manager = new HelpManager("Test", file, true);
			HelpDataSet.HelpItemsRow Add(string question, string tags, string keywords = "")
			{
				var row = manager.CreateHelpItem();
				row.Question = question;
				row.Answer = question + " answer";
				row.Tags = tags;
				row.Keywords = keywords;
				row.Table.Rows.Add(row);
				return row;
			}
			var print = Add("How to print", "form:A");
			var save = Add("How to save", "form:B", "store");
			Add("Guide of A", "guide:A");
			// Language is set to fr before CreateTranslation; the translation shares print's
			// TranslationLink and is expected to stand in for the English row in French results.
			manager.Language = "fr";
			var translation = manager.CreateTranslation(print, false);
			translation.Question = "Comment imprimer";
			translation.Table.Rows.Add(translation);

			// form:A matches only print, returned in French; STORE matches save's keyword
			// regardless of case; an empty text returns the form topics but not the guide topic,
			// with save in English since it has no French row.
			CollectionAssert.AreEqual(new[] { "Comment imprimer" }, manager.Search("", "form:A").Select(r => r.Question));
			CollectionAssert.AreEqual(new[] { "How to save" }, manager.Search("STORE").Select(r => r.Question));
			CollectionAssert.AreEqual(new[] { "Comment imprimer", "How to save" }, manager.Search("").Select(r => r.Question));
			Assert.AreEqual("Guide of A", manager.FindGuide("A").Question);
			// With fallback and no German row the English original comes back; without fallback
			// the lookup gives null.
			Assert.AreEqual("en", manager.FindHelpItemByLink(print.TranslationLink, "de", true).Language);
			Assert.IsNull(manager.FindHelpItemByLink(print.TranslationLink, "de"));

			// With save selected, the page is expected to show save's answer and link to print
			// through link:selected/other, without the French answer text.
			var html = manager.HelpXmlToBrowserHtml(manager.HelpItemsToXml(manager.Search("")), save.TranslationLink, false);
			StringAssert.Contains("How to save answer", html);
			StringAssert.Contains("href=\"link:" + save.TranslationLink + "/" + print.TranslationLink + "\"", html);
			StringAssert.DoesNotContain("Comment imprimer answer", html);

			manager.Save();
			var reloaded = new HelpManager("Test", file, true) { Language = "fr" };
			// Three English topics plus the French translation make four rows.
			Assert.AreEqual(4, reloaded.DataSet.HelpItems.Count);
			File.Delete(file);
		}
	}
}
