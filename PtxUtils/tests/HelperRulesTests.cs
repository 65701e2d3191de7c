/*
 * NUnit tests that call one helper each with small fixed inputs and check its output. The form
 * tests show real forms and read back control state. The dialog-place test initializes
 * DataSettings with dummy settings before DialogRestorer is used.
 */
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NUnit.Framework;
using PtxUtils.UI;

namespace PtxUtils
{
	/// <summary>
	/// Verse numbers on one line become a range string; a text's script gives its language; a
	/// combo box's items are found by the value they stand for; settings kept as XML text; CSS of
	/// a language; the hint of an empty text box; the place of each open copy of a form; a menu
	/// image as a PNG data text.
	/// </summary>
	[TestFixture]
	public class HelperRulesTests
	{
		[Test]
		public void CreateRangeString_SortsAndJoinsRunsOfConsecutiveNumbers()
		{
			// Sorted, the input is 1,2,2,3,5,7,8: the repeated 2 does not break the run 1-3, 5
			// stands alone, 7 and 8 join, and runs are separated by ", ".
			Assert.AreEqual("1-3, 5, 7-8", ListUtils.CreateRangeString(new[] { 8, 5, 3, 2, 1, 7, 2 }, n => n.ToString()));
			// A lone number passes through the formatter unchanged, with no dash.
			Assert.AreEqual("<4>", ListUtils.CreateRangeString(new[] { 4 }, n => "<" + n + ">"));
		}

		[Test]
		public void GetLangID_TakesTheScriptOfMostLetters()
		{
			// The six Arabic letters outnumber the three Latin ones, so the result is "ar".
			Assert.AreEqual("ar", TTFScriptNameFinder.GetLangID("abc \u0627\u0644\u0639\u0631\u0628\u064A\u0629 1:2"));
			Assert.AreEqual("ja", TTFScriptNameFinder.GetLangID("\u65E5\u672C\u8A9E\u306E\u6587"));
			// Text in Latin letters and digits only gives an empty id.
			Assert.AreEqual("", TTFScriptNameFinder.GetLangID("In the beginning 1:1"));
		}

		[Test]
		public void DisplayValueList_IndexesMatchTheSortedComboBox()
		{
			var list = new DisplayValueList { new DisplayValue("français", "fr"), new DisplayValue("English", "en") };
			using (var combo = new System.Windows.Forms.ComboBox())
			{
				// Sorting by current culture puts "English" before "français", so "fr" is at index
				// 1 in both the list and the combo box; that only holds because sorting happens
				// before AddRange.
				list.AddToComboBox(combo, true);
				int index = list.LookupValueIndex("fr");
				Assert.AreEqual("français", combo.Items[index].ToString());
				// FindIndex returns -1 when no item's Value equals the one asked for.
				Assert.AreEqual(-1, list.LookupValueIndex("de"));
			}
		}
	

		[Test]
		public void FromXmlString_GivesANewObjectForEmptyText_AndReadsWhatToXmlStringWrote()
		{
			// Empty text gives a new empty dictionary, not null.
			Assert.AreEqual(0, "".FromXmlString<SerializableDictionary<string, string>>().Count);
			var keyboards = new SerializableDictionary<string, string> { ["guid:Notes"] = "fr-azerty" };
			var read = keyboards.ToXmlString().FromXmlString<SerializableDictionary<string, string>>();
			Assert.AreEqual("fr-azerty", read["guid:Notes"]);
		}

		[Test]
		public void CreateCssForLanguage_GivesTheLanguageItsFontSizeAndDirection()
		{
			string css = CSSCreator.CreateCssForLanguage("he", "Ezra", 14, true, new string[0], false, false);
			StringAssert.Contains("font-family: \"Ezra\";", css);
			// A right-to-left language gets both direction:rtl and right alignment in its rule.
			StringAssert.Contains("[lang='he'] { font-family:\"Ezra\"; font-size:14pt; direction:rtl; text-align:right; }", css);
			css = CSSCreator.CreateCssForLanguage("en", "Charis", 11.5f, false, new string[0], true, true);
			// With the last two flags true, the rule also targets body and marks font and size
			// !important.
			StringAssert.Contains("body, [lang='en'] { font-family:\"Charis\" !important; font-size:11.5pt !important; }", css);
		}

		[Test]
		public void CreatePrompt_ShowsTheHintOnlyWhileTheBoxIsEmpty()
		{
			using (var form = new Form())
			{
				var box = new TextBox();
				form.Controls.Add(box);
				PromptHelper.CreatePrompt(box, "Text filter", Color.Gray, false);
				// The form must be shown, since a label in a hidden parent reports Visible as
				// false.
				form.Show();
				var hint = box.Controls.OfType<Label>().Single();
				Assert.IsTrue(hint.Visible);
				// Setting Text raises TextChanged, which reruns the hint's visibility check.
				box.Text = "abc";
				Assert.IsFalse(hint.Visible);
				box.Text = "";
				Assert.IsTrue(hint.Visible);
			}
		}
	

		[Test]
		public void DialogRestorer_KeepsAPlaceForEachInstanceNumber()
		{
			DataSettings<IPtxUtilsSettings>.Initialize(new DummyPtxUtilsSettings());
			var places = new[] { new Rectangle(10, 20, 300, 200), new Rectangle(60, 70, 320, 210) };
			// Pass 0 places instances 0 and 1 at different bounds; pass 1 reopens them and expects
			// each instance number to get its own place back.
			for (int pass = 0; pass < 2; pass++)
			{
				for (int i = 0; i < 2; i++)
				{
					using (var form = new NoteForm(i))
					{
						DialogRestorer.Register(form);
						form.Show();
						if (pass == 0)
							form.Bounds = places[i];
						else
							Assert.AreEqual(places[i], form.Bounds);
						form.Close();
					}
				}
			}
		}

		private class NoteForm : Form, DialogRestorerInstance
		{
			public NoteForm(int instanceNbr)
			{
				InstanceNbr = instanceNbr;
				// A manual start position keeps the default placement from overriding the restored
				// bounds.
				StartPosition = FormStartPosition.Manual;
			}

			public int InstanceNbr { get; }
		}
	

		[Test]
		public void ConvertImageToPngBase64StringCached_EncodesAPngOncePerImage()
		{
			using (var image = new Bitmap(2, 2))
			{
				string text = ImageUtils.ConvertImageToPngBase64StringCached(image);
				// Decoding the base64 and loading the bytes proves the text holds a PNG.
				using (var read = Image.FromStream(new System.IO.MemoryStream(System.Convert.FromBase64String(text))))
					Assert.AreEqual(System.Drawing.Imaging.ImageFormat.Png, read.RawFormat);
				// AreSame checks reference identity, so this proves the cached string is returned
				// rather than re-encoded.
				Assert.AreSame(text, ImageUtils.ConvertImageToPngBase64StringCached(image));
				using (var other = new Bitmap(2, 2))
					Assert.AreNotSame(text, ImageUtils.ConvertImageToPngBase64StringCached(other));
			}
		}
	}
}
