/*
 * Hosts each HTML control on a fresh form. It pumps the message loop until the control reports
 * ready, then inspects the rendered document. Nested subclasses expose the ready flags and
 * elements the controls keep protected. The form is built in SetUp and disposed in TearDown.
 */
using System;
using System.Diagnostics;
using System.Threading;
using System.Windows.Forms;
using Adaptor;
using NUnit.Framework;
using PtxUtils.Progress;
using PtxUtils.UI.Progress;

namespace quavitra.Tests
{
	[TestFixture]
	public class HtmlControlsTests
	{
		private Form form;

		/// <summary>A label that lets the test read the element its text went into.</summary>
		private class InspectableLabel : HtmlLabel
		{
			/// <summary>
			/// The label counts as ready only once both its own flag and its embedded editor report
			/// ready.
			/// </summary>
			public bool Ready => IsLabelReady && _htmlEditor.IsReady;

			public IHTMLElement Container => _htmlEditor.DocumentHTML.GetElementByID("textContainer");
		}

		private class InspectableTextArea : HtmlHighlightableReadonlyTextArea
		{
			public bool Ready => ControlReady;

			public string BodyHtml => GetBodyElement().innerHTML;
		}

		private class InspectableComboBox : HtmlComboBox
		{
			public bool Ready => ControlReady;
		}

		[SetUp]
		public void SetUp()
		{
			// A progress implementation is installed before any control in the test is built.
			ProgressUtils.Implementation = new ProgressUtilsImpl();
			form = new Form();
		}

		[TearDown]
		public void TearDown()
		{
			form.Dispose();
		}

		/// <summary>Shows the form and runs the message loop, idle included, until the condition holds.</summary>
		private void ShowUntil(Func<bool> condition)
		{
			form.Show();
			var watch = Stopwatch.StartNew();
			while (!condition() && watch.ElapsedMilliseconds < 10000)
			{
				Application.DoEvents();
				Application.RaiseIdle(EventArgs.Empty);
				Thread.Sleep(5);
			}
			Assert.That(condition(), "the control did not become ready");
		}

		[Test]
		public void HtmlLabel_RendersTheGivenHtml()
		{
			var label = new InspectableLabel { Width = 200, Height = 20 };
			// Text set before the control loads is applied once it is ready. The container shows
			// the tags as formatting, while Text and the title keep the raw HTML. The width of 200
			// becomes "200px".
			label.Text = "<b>Bold</b> and plain";
			form.Controls.Add(label);

			ShowUntil(() => label.Ready);

			Assert.AreEqual("Bold and plain", label.Container.innerTextLegacy);
			Assert.AreEqual("<b>Bold</b> and plain", label.Text);
			Assert.AreEqual("<b>Bold</b> and plain", label.Container.GetAttribute("title"));
			Assert.AreEqual("200px", label.Container.style.GetAttribute("width"));

			// Once the label is ready, setting Text rewrites the container at once.
			label.Text = "<i>new</i>";
			Assert.AreEqual("<i>new</i>", label.Container.innerHTML);
		}

		[Test]
		public void HighlightableTextArea_EscapesTextAndHighlightsByCharacterOffsets()
		{
			var area = new InspectableTextArea { Multiline = true };
			area.Text = "a<b & c";
			// Offsets count characters of the plain text: a=0, <=1, b=2, so (2, 1) wraps only "b".
			// The < and & are escaped in the body.
			area.HighlightText(2, 1, "yellow");
			form.Controls.Add(area);

			ShowUntil(() => area.Ready);

			Assert.AreEqual("a<b & c", area.Text);
			Assert.AreEqual("a&lt;<span style=\"background-color: yellow;\">b</span> &amp; c", area.BodyHtml);

			// Characters 4 to 6 are "& c"; the selection gets its own span beside the highlight,
			// and Text stays unchanged.
			area.Select(4, 3);
			Assert.AreEqual("a&lt;<span style=\"background-color: yellow;\">b</span> <span style=\"background-color: LightBlue;\">&amp; c</span>", area.BodyHtml);
			Assert.AreEqual("a<b & c", area.Text);
		}

		[Test]
		public void HtmlComboBox_AddsItemsAndSelectsByValue()
		{
			var combo = new InspectableComboBox();
			combo.Items.Add("one");
			combo.Items.Add("two & three");
			form.Controls.Add(combo);

			ShowUntil(() => combo.Ready);

			// With no selection made, the first item shows; setting Text to an item's value
			// selects that item.
			Assert.AreEqual("one", combo.Text);
			combo.Text = "two & three";
			Assert.AreEqual("two & three", combo.Text);
			Assert.AreEqual("two & three", combo.Items[1]);
		}

		[Test]
		public void TextRange_MovesAndPastesOverTheBodyText()
		{
			var editor = new HtmlEditorAdaptor { Dock = DockStyle.Fill };
			editor.LoadDocument("<html><body><p>one <b>two</b> three</p></body></html>");
			form.Controls.Add(editor);

			ShowUntil(() => editor.IsReady);

			var body = (IHTMLBodyElement)editor.HtmlDocument2.GetBody();
			var range = body.createTextRange();
			Assert.AreEqual("one two three", range.text);

			// move collapses the range and shifts it past "one "; moveEnd then takes 5 characters
			// across the bold tag. The tag shows in htmlText, and the parent is the enclosing P.
			range.move("character", 4);
			range.moveEnd("character", 5);
			Assert.AreEqual("two t", range.text);
			Assert.AreEqual("<b>two</b> t", range.htmlText);
			Assert.AreEqual("P", range.parentElement().tagName);

			// The pasted HTML replaces "two t", leaving "one 2hree".
			range.pasteHTML("<i>2</i>");
			Assert.AreEqual("<p>one <i>2</i>hree</p>", editor.HtmlDocument2.GetBody().innerHTML);

			var all = body.createTextRange();
			Assert.AreEqual("one 2hree", all.text);
			// Each move returns the distance actually moved: 0 at the start, -5 shrinks 9
			// characters to "one ", and only 5 more are left of the asked-for 100.
			Assert.AreEqual(0, all.moveStart("character", -20));
			Assert.AreEqual(-5, all.moveEnd("character", -5));
			Assert.AreEqual("one ", all.text);
			Assert.AreEqual(5, all.moveEnd("character", 100));
			Assert.AreEqual(9, all.Length());
		}
	}
}
