/*
 * Checks that documents built through the host's automation object model survive a save and
 * reopen, and that placing a tagged text file builds a story with its styles. SetUp gives each
 * test a fresh temp folder, which TearDown deletes with its contents. Each test creates its own
 * Application through CreateHost. Collections are indexed from 1, and -1 picks the last item.
 */
using System.IO;
using InDesign;
using NUnit.Framework;

namespace InDesign.Tests
{
	/// <summary>The stand-in host keeps what the program builds: a saved document opens again with it.</summary>
	[TestFixture]
	public class DocumentTests
	{
		private string folder;

		[SetUp]
		public void SetUp()
		{
			folder = Path.Combine(Path.GetTempPath(), "InDesign.Tests." + Path.GetRandomFileName());
			Directory.CreateDirectory(folder);
		}

		[TearDown]
		public void TearDown() => Directory.Delete(folder, true);

		/// <summary>The program creates the host by its ProgId (under Mono through CreateObject).</summary>
		private static Application CreateHost() =>
			(Application)Microsoft.VisualBasic.Interaction.CreateObject("Indesign.Application.2024", "");

		[Test]
		public void SavedDocumentOpensAgainWithItsPagesFramesAndText()
		{
			var app = CreateHost();
			var document = app.Documents.Add(false);
			// The new document is expected to start with one page, so the page added at the end is
			// the second and last.
			var page = document.Pages.Add(idLocationOptions.idAtEnd);
			var frame = page.TextFrames.Add();
			frame.GeometricBounds = new double[] { 36, 36, 400, 300 };
			frame.Label = "body";
			// \r separates paragraphs, giving the two paragraphs checked after reopening.
			frame.Contents = "In the beginning\rwas the Word.";
			var path = Path.Combine(folder, "book.indd");
			document.Save(path);
			// idNo closes without saving again; the file written just before holds the content.
			document.Close(idSaveOptions.idNo);

			var opened = (Document)app.Open(path, false);

			Assert.That(opened.Pages.Count, Is.EqualTo(2));
			var openedFrame = (TextFrame)((Page)opened.Pages[-1]).TextFrames[1];
			Assert.That(openedFrame.Label, Is.EqualTo("body"));
			Assert.That(openedFrame.GeometricBounds, Is.EqualTo(new double[] { 36, 36, 400, 300 }));
			Assert.That(openedFrame.Paragraphs.Count, Is.EqualTo(2));
			Assert.That(((Paragraph)openedFrame.Paragraphs[2]).Contents, Is.EqualTo("was the Word."));
			Assert.That(opened.Stories.Count, Is.EqualTo(1));
			// Opening the file is also expected to make it the active document.
			Assert.That(app.ActiveDocument, Is.SameAs(opened));
		}

		[Test]
		public void PlacedTaggedTextBecomesTheStoryWithItsStyles()
		{
			var app = CreateHost();
			var document = app.Documents.Add(false);
			var frame = ((Page)document.Pages[1]).TextFrames.Add();
			var file = Path.Combine(folder, "gen.txt");
			// ParaStyle and CharStyle tags set styles, an empty CharStyle: tag ends the character
			// style (read back as [None]), \< and \> put literal angle brackets in the text, and
			// CRLF between paragraphs is expected as \r in Contents.
			File.WriteAllText(file, "<UNICODE-WIN>\r\n<ParaStyle:s>Genesis\r\n<ParaStyle:p><CharStyle:v>1<CharStyle:>In the beginning \\<God\\> created.");

			frame.Place(file);

			var story = frame.ParentStory;
			Assert.That(story.Contents, Is.EqualTo("Genesis\r1In the beginning <God> created."));
			var verse = (Paragraph)story.Paragraphs[2];
			Assert.That(verse.AppliedParagraphStyle.Name, Is.EqualTo("p"));
			Assert.That(((CharacterStyle)((Character)verse.Characters[1]).AppliedCharacterStyle).Name, Is.EqualTo("v"));
			Assert.That(((CharacterStyle)((Character)verse.Characters[2]).AppliedCharacterStyle).Name, Is.EqualTo("[None]"));
			// Placing is also expected to add style s to the document.
			Assert.That(document.ParagraphStyles.ItemByName("s"), Is.Not.Null);
		}
	}
}
