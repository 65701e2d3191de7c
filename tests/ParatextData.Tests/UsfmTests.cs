/*
 * Checks the USFM tokenizer, normalization, parser state and stylesheet parsing against one small
 * stylesheet. The stylesheet is built from stylesheet-format lines: a marker line opens each style
 * and the following property lines apply to it. Markers missing from it (zz, and v, c, id, qt-s
 * and qt-e) still have to be classified by the code under test, which makes their handling part of
 * what is checked.
 */
using System.Linq;
using NUnit.Framework;
using Paratext.Data;
using SIL.Scripture;

namespace ParatextData.Tests
{
	/// <summary>The USFM tokenizer, normalization and parser state, and the stylesheet parser they rest on.</summary>
	[TestFixture]
	public class UsfmTests
	{
		/// <summary>
		/// Defines only p, s1, f, ft, w and nd; w carries attributes, a colour and bold so the
		/// stylesheet test can read them back.
		/// </summary>
		private static readonly ScrStylesheet stylesheet = new ScrStylesheet(new[]
		{
			@"\Marker p", @"\StyleType Paragraph", @"\TextType VerseText", @"\TextProperties paragraph publishable vernacular",
			@"\Marker s1", @"\StyleType Paragraph", @"\TextType Section", @"\TextProperties paragraph level_1",
			@"\Marker f", @"\Endmarker f*", @"\StyleType Note", @"\TextType NoteText",
			@"\Marker ft", @"\StyleType Character",
			@"\Marker w", @"\Endmarker w*", @"\StyleType Character", @"\Attributes ?lemma ?strong", @"\Color x0000FF", @"\Bold",
			@"\Marker nd", @"\Endmarker nd*", @"\StyleType Character",
		});

		[Test]
		public void Tokenize_MarkersDataNotesAttributesAndMilestones()
		{
			var tokens = UsfmToken.Tokenize(stylesheet,
				"\\id JON x\r\n\\c 1\r\n\\p\r\n\\v 2 The \\w word|lemma=\"logos\"\\w* of\\f + \\ft a note\\f*   the \\+nd Lord\\+nd* \\qt-s |who=\"J\"\\*go\\qt-e\\*\\zz odd");

			// Token positions used below: 0 book, 4 verse, 6 and 8 open and close \w, 10 the note,
			// 14 the text before \+nd, 15 the nested \+nd, 19 the qt-s milestone, 22 the unknown
			// \zz.
			Assert.That(tokens.Select(t => t.Type), Is.EqualTo(new[]
			{
				UsfmTokenType.Book, UsfmTokenType.Text, UsfmTokenType.Chapter, UsfmTokenType.Paragraph, UsfmTokenType.Verse,
				UsfmTokenType.Text, UsfmTokenType.Character, UsfmTokenType.Text, UsfmTokenType.End, UsfmTokenType.Text,
				UsfmTokenType.Note, UsfmTokenType.Character, UsfmTokenType.Text, UsfmTokenType.End, UsfmTokenType.Text,
				UsfmTokenType.Character, UsfmTokenType.Text, UsfmTokenType.End, UsfmTokenType.Text, UsfmTokenType.Milestone,
				UsfmTokenType.Text, UsfmTokenType.MilestoneEnd, UsfmTokenType.Unknown, UsfmTokenType.Text,
			}));
			Assert.That(tokens[0].Data, Is.EqualTo("JON"));
			Assert.That(tokens[4].Data, Is.EqualTo("2"));
			Assert.That(tokens[6].EndMarker, Is.EqualTo("w*"));
			// Attributes belong to the closing token of \w, so ToUsfm on it writes the attribute
			// before the end marker.
			Assert.That(tokens[8].Attributes.Single().ToString(), Is.EqualTo("lemma=\"logos\""));
			Assert.That(tokens[8].ToUsfm(), Is.EqualTo("|lemma=\"logos\"\\w*"));
			Assert.That(tokens[10].Data, Is.EqualTo("+"));
			Assert.That(tokens[14].Text, Is.EqualTo(" the "), "white space runs become one space");
			// The leading + of a nested character marker is kept in both Marker and EndMarker.
			Assert.That(tokens[15].Marker, Is.EqualTo("+nd"));
			Assert.That(tokens[15].EndMarker, Is.EqualTo("+nd*"));
			Assert.That(tokens[19].Attributes.Single().Value, Is.EqualTo("J"));
			Assert.That(tokens[19].ToUsfm(), Is.EqualTo("\\qt-s |who=\"J\"\\*"));
		}

		[Test]
		public void Tokenize_AttributeWithoutName_IsTheDefaultAttribute()
		{
			var tokens = UsfmToken.Tokenize(stylesheet, "\\w gracious|grace\\w*");
			// With no name before the value, the value is assigned to lemma, the default attribute
			// of \w in the stylesheet; index 2 is the closing \w* token.
			Assert.That(tokens[2].Attributes.Single().ToString(), Is.EqualTo("lemma=\"grace\""));
		}

		[Test]
		public void NormalizeUsfm_ParagraphLevelMarkersStartLines()
		{
			string usfm = "\\c 1 \\p \\v 1 In   the\r\n beginning. \\v 2 Then\\f + \\ft note\\f* more.";
			// \c, \p and \v each start a new line; the space run and line break inside the verse
			// text become one space; the note stays inline within verse 2.
			Assert.That(UsfmToken.NormalizeUsfm(stylesheet, usfm, false),
				Is.EqualTo("\\c 1\r\n\\p\r\n\\v 1 In the beginning.\r\n\\v 2 Then\\f + \\ft note\\f* more."));
		}

		[Test]
		public void NormalizeUsfm_RightToLeft_MarksVerseNumbersAndPunctuationBeforeMarkers()
		{
			string normalized = UsfmToken.NormalizeUsfm(stylesheet, "\\p \\v 1 abc. \\v 2 d", true);
			// U+200F (right-to-left mark) is put after each verse number and after punctuation
			// that ends text before a marker.
			Assert.That(normalized, Is.EqualTo("\\p\r\n\\v 1 \u200Fabc.\u200F\r\n\\v 2 \u200Fd"));
			Assert.That(UsfmToken.AddDirectionMarksAsNeeded(normalized, true), Is.EqualTo(normalized), "marks are not doubled");
		}

		[Test]
		public void ParserState_FollowsVerseParagraphAndCharacterStyles()
		{
			var tokens = UsfmToken.Tokenize(stylesheet, "\\c 3 \\s1 Head \\p \\v 4-5 text \\w word|x\\w* \\nd Lord");
			var state = new ScrParserState(stylesheet, new VerseRef(32, 1, 1, ScrVers.English));
			// State is advanced token by token; each call looks at tokens[i] within the whole
			// list.
			for (int i = 0; i < tokens.Count; i++)
				state.UpdateState(tokens, i);
			Assert.That(state.VerseRef.ChapterNum, Is.EqualTo(3));
			// A verse range is kept as its text "4-5".
			Assert.That(state.VerseRef.Verse, Is.EqualTo("4-5"));
			Assert.That(state.ParaTag.Marker, Is.EqualTo("p"));
			Assert.That(state.CharTags.Select(t => t.Marker), Is.EqualTo(new[] { "nd" }), "the closed \\w is gone");

			// Started from a fresh state at the first token, it finds the verse that follows the
			// \s1 heading, which is 4-5.
			var afterSection = ScrParserState.GetVerseAfterSection(
				new ScrParserState(stylesheet, new VerseRef(32, 1, 1, ScrVers.English)), tokens, 0);
			Assert.That(afterSection.Verse, Is.EqualTo("4-5"));
		}

		[Test]
		public void Stylesheet_ParsesStyleProperties()
		{
			var w = stylesheet.GetTag("w");
			Assert.That(w.StyleType, Is.EqualTo(ScrStyleType.scCharacterStyle));
			Assert.That(w.Endmarker, Is.EqualTo("w*"));
			Assert.That(w.Bold, Is.True);
			Assert.That(w.Color, Is.EqualTo(0xFF0000), "x0000FF (blue, RRGGBB) is kept as BBGGRR");
			Assert.That(w.DefaultAttribute, Is.EqualTo("lemma"));
			Assert.That(stylesheet.GetTag("s1").TextType, Is.EqualTo(ScrTextType.scSection));
			Assert.That(stylesheet.GetTag("s1").HasTextProperty(TextProperties.scLevel_1), Is.True);
			Assert.That(stylesheet.GetTag("p").HasTextProperty(TextProperties.scPoetic), Is.False);
			Assert.That(stylesheet.GetTag("f").StyleType, Is.EqualTo(ScrStyleType.Note));
			// The end marker f* maps back to its start marker f.
			Assert.That(stylesheet.RangeMarker("f*"), Is.EqualTo("f"));
			// An unknown marker gives index -1 and a null tag rather than throwing.
			Assert.That(stylesheet.GetTagIndex("zz"), Is.EqualTo(-1));
			Assert.That(stylesheet.GetTag("zz"), Is.Null);
		}
	}
}
