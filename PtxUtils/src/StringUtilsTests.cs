/*
 * Tests the static StringUtils string helpers, plus a few extension methods on StringBuilder and
 * string, with NUnit. Each test calls a helper on fixed inputs and compares the result with
 * literal expected values. The areas covered are trimming and whitespace normalization, reversible
 * encodings whose round trips must give back the exact input, and conversion of Greek, Hebrew and
 * Syriac text to other notations. Edit distances, finding a selection in changed text from its
 * surrounding context, and hashing and encryption are also tested. The only shared field is a
 * read-only compiled regex, and in InnerTestMatchContexts a later call starts from the position an
 * earlier call left behind.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Text.RegularExpressions;
using NUnit.Framework;
using System.Text;
using SIL.WritingSystems;
using System.Collections.Generic;
using System.Linq;
using SIL.Reporting;

namespace PtxUtils
{
	/// <summary>
	/// Tests for the StringUtils class.
	/// </summary>
	[TestFixture]
	[SuppressMessage("Gendarme.Rules.Performance", "AvoidRepetitiveCallsToPropertiesRule",
		Justification = "Easier to read if we repeat things like BCV.Compare(...) instead of " +
		"copying the object to a local variable.")]
	[SuppressMessage("Gendarme.Rules.Correctness", "MissingDisposeAttributeOnTestFixtureRule",
		Justification = "Annotation unnecessary on test case")]
	public class StringUtilsTests
	{
		/// <summary>
		/// Allowed characters for a safe name: ASCII letters, digits, underscore, parentheses,
		/// hyphen, hash and dot. It is anchored at both ends with '+', so the whole string must
		/// consist of them and an empty string does not match. It is compiled once because every
		/// TestCase of the round-trip test reuses it.
		/// </summary>
		private static readonly Regex okRE = new Regex(@"^[a-zA-Z0-9_()\-#\.]+$", RegexOptions.Compiled);

		/// <summary>
		/// Test the TrimWhiteSpaceAndPunctuation function.
		/// </summary>
		[Test]
		public void TrimWhiteSpaceAndPunctuation()
		{
			// The second argument is null in every call of this test. An empty input stays empty
			// rather than failing.
			Assert.AreEqual("", StringUtils.TrimWhiteSpaceAndPunctuation("", null));
			Assert.AreEqual("", StringUtils.TrimWhiteSpaceAndPunctuation("  ", null));
			// A string made only of punctuation trims to nothing, so punctuation is stripped from
			// the ends just like whitespace.
			Assert.AreEqual("", StringUtils.TrimWhiteSpaceAndPunctuation(".?!", null));
			Assert.AreEqual("a", StringUtils.TrimWhiteSpaceAndPunctuation("a", null));
			Assert.AreEqual("text", StringUtils.TrimWhiteSpaceAndPunctuation("text", null));
			// The leading mix of spaces and a period is removed together as one run.
			Assert.AreEqual("text", StringUtils.TrimWhiteSpaceAndPunctuation("  .text", null));
			Assert.AreEqual("text", StringUtils.TrimWhiteSpaceAndPunctuation("text ?  .", null));
			// Only the ends are trimmed: the double spaces and the period inside "This  is.a
			// test" survive, while both the leading "  ." and the trailing "?  " go.
			Assert.AreEqual("This  is.a  test", StringUtils.TrimWhiteSpaceAndPunctuation("  .This  is.a  test?  ", null));
		}

		/// <summary>
		/// Test round trip encoding / decoding of ToSafeText and ToUnsafeText function.
		/// </summary>
		[Test]
		[TestCase("Tåve L. Frøsund")]
		[TestCase("amy")]
		[TestCase("amy smith")]
		[TestCase("Amy Smith Jones")]
		[TestCase("Amy Smith-Jones")]
		[TestCase("_%20Raul%5F_Smith___  __ %%%%")]
		[TestCase("Punctuation Underscore: _")]
		[TestCase("Amy_Smith Jones")]
		[TestCase("Punctuation Top: `-=~@#$%^&*()+")]
		[TestCase("Punctuation Other: []\\{}|;':\",./<>?")]
		[TestCase("มีแนวโน้มที่เป็นมิตร")]
		[TestCase("圣诞节”这个名称是“基督彌撒”的缩写。彌撒是教会的")]
		[TestCase("att försöka göra er jul så alliansfri")]
		public void ToSafeText_RoundTrip(string text)
		{
			// The cases include non-Latin scripts, every ASCII punctuation mark and text that
			// already looks percent-encoded ("%20", "%5F"). The last kind checks that literal
			// escape-like input survives the round trip unchanged.
			string safe = StringUtils.ToSafeText(text);
			Assert.IsTrue(okRE.Match(safe) != null, "Encoded string won't look safe to server.");
			// The "Punctuation Other" case contains ",./", which puts a dot next to other
			// punctuation, so this guards the encoder against producing two dots in a row.
			Assert.IsFalse(safe.Contains(@".."), "The server won't allow '..' in a path. It can compromise the server.");
			// Decoding must restore the exact original, including underscores and runs of '%' that
			// the encoder itself may use.
			Assert.AreEqual(text, StringUtils.ToUnsafeText(safe));
		}

		[Test]
		[TestCase("קִיר־חֶרֶשׂ", true)]
		[TestCase("This is קִיר־חֶרֶשׂ so there!", true)]
		[TestCase("קֶסֶם-1", true)]
		[TestCase("βίος-1", false)]
		[TestCase("δικαιόω", false)]
		public void ContainsHebrewText(string text, bool expected)
		{
			// Hebrew anywhere in the string is enough, as in the mixed English sentence and the
			// case with a trailing "-1". The two Greek words give false.
			Assert.AreEqual(expected, StringUtils.ContainsHebrewText(text));
		}

		/// <summary>
		/// Test the TrimEnd function.
		/// </summary>
		[Test]
		public void TrimEnd()
		{
			// Only trailing characters that satisfy the predicate are removed; the leading '!'
			// stays.
			Assert.AreEqual("!hello", StringUtils.TrimEnd("!hello!", c => c == '!'));
			// A predicate that matches nothing returns the input unchanged.
			Assert.AreEqual("!hello!", StringUtils.TrimEnd("!hello!", c => c == '*'));
		}

		/// <summary>
		/// Test the TrimStart function.
		/// </summary>
		[Test]
		public void TrimStart()
		{
			// The mirror of TrimEnd: the leading '!' goes and the trailing one stays.
			Assert.AreEqual("hello!", StringUtils.TrimStart("!hello!", c => c == '!'));
			Assert.AreEqual("!hello!", StringUtils.TrimStart("!hello!", c => c == '*'));
		}

		/// <summary>
		/// Test the FastIndexOf(string, string) function.
		/// </summary>
		/// <param name="text">full test to search in</param>
		/// <param name="textToSearchFor">text to look for</param>
		/// <param name="expected">the index, if found, or -1</param>
		[Test]
		[TestCase("This is a test", " ", 4)]
		[TestCase("This is a test", "test", 10)]
		[TestCase("This is a test", "This", 0)]
		[TestCase("This is a test", "This is a test", 0)]
		[TestCase("This", "This", 0)]
		[TestCase("This", "T", 0)]
		[TestCase("This", "s", 3)]
		[TestCase("This", "These", -1)]
		[TestCase("test", "tesi", -1)]
		[TestCase("test", "q", -1)]
		public void FastIndexOf(string text, string textToSearchFor, int expected)
		{
			// The result is the index of the first occurrence, e.g. 4 for the first of several
			// spaces. A search string longer than the text ("These") gives -1, and so does one
			// that matches all but its last character ("tesi").
			Assert.AreEqual(expected, StringUtils.FastIndexOf(text, textToSearchFor));
		}

		/// <summary>
		/// Tests ConvertGrkHeb2Number function.
		/// </summary>
		[Test]
		public void ConvertGrkHeb2NumberTests()
		{
			// The result is an int array compared element by element. A lone alef gives the two
			// values 0x10002, 0.
			int[] result = StringUtils.ConvertGrkHeb2Number("\x05D0");
			Assert.AreEqual(new[] { 0x10002, 0 }, result);

			result = StringUtils.ConvertGrkHeb2Number("\x05D0\x05B0\x05D0");
			// Compared with the lone alef, the second alef adds another 0x10002 before the first
			// 0. The point between the two alefs adds 0x50008 and a final 0.
			Assert.AreEqual(new[] { 0x10002, 0x10002, 0, 0x50008, 0 }, result);

			result = StringUtils.ConvertGrkHeb2Number("\x05D0\x05B0\x05D0-\x05D0");
			// The hyphen comes through as 45, its own character code. The alef after it adds the
			// same 0x10002, 0 pair a lone alef produces.
			Assert.AreEqual(new[] { 0x10002, 0x10002, 0, 0x50008, 0, 45, 0x10002, 0 }, result);

			// Converting a Hebrew letter with dagesh and shin dot drops the marks
			result = StringUtils.ConvertGrkHeb2Number("\x05E9\x05BC\x05C1");
			Assert.AreEqual(new[] { 0x10017, 0 }, result);

			// Converting a combining character without its consonant
			// should place it on top of a space character
			result = StringUtils.ConvertGrkHeb2Number("\x05BC\x05D0");
			// The result is identical to that of a lone alef: the leading dagesh adds no entries.
			Assert.AreEqual(new[] { 0x10002, 0 }, result);
			// Also should work with an accent
			result = StringUtils.ConvertGrkHeb2Number("\x05BC\x05D0\x0591");
			// Adding a cantillation accent after the alef still leaves the output equal to the
			// lone-alef result.
			Assert.AreEqual(new[] { 0x10002, 0 }, result);

			// Converting Latin with a grave accent should work
			result = StringUtils.ConvertGrkHeb2Number("\x00C0");
			// In Unicode, 0x61 is lowercase 'a' and 0x300 is the combining grave accent. The
			// precomposed capital therefore comes out as a lowercased base letter followed by its
			// mark, then the 0 terminator.
			Assert.AreEqual(new[] { 0x61, 0x300, 0 }, result);

			// Converting Greek with a grave accent should work
			result = StringUtils.ConvertGrkHeb2Number("α");
			// A single Greek letter yields five values here, with zeros in the second and fifth
			// places.
			Assert.AreEqual(new[] { 0x20001, 0, 0x40001, 0x40000, 0 }, result);
		}

		/// <summary>
		/// Tests the SubsequenceLength fucntion.
		/// </summary>
		[Test]
		public void T00_TestSubsequenceLength()
		{
			// Either string empty gives 0. Across the cases below, the counts equal the length of
			// the longest common subsequence, so matched characters need not be adjacent.
			Assert.AreEqual(0, StringUtils.SubsequenceLength("", ""));
			Assert.AreEqual(0, StringUtils.SubsequenceLength("1", ""));
			Assert.AreEqual(0, StringUtils.SubsequenceLength("", "1"));

			Assert.AreEqual(1, StringUtils.SubsequenceLength("A", "A"));
			Assert.AreEqual(2, StringUtils.SubsequenceLength("AB", "AB"));
			Assert.AreEqual(3, StringUtils.SubsequenceLength("ABC", "ABC"));
			Assert.AreEqual(4, StringUtils.SubsequenceLength("ABCD", "ABCD"));

			// One extra character before or after, in either string or in both, never lowers the
			// count below the shared "A".
			Assert.AreEqual(1, StringUtils.SubsequenceLength("1A", "A"));
			Assert.AreEqual(1, StringUtils.SubsequenceLength("A1", "A"));
			Assert.AreEqual(1, StringUtils.SubsequenceLength("A", "2A"));
			Assert.AreEqual(1, StringUtils.SubsequenceLength("A", "A2"));
			Assert.AreEqual(1, StringUtils.SubsequenceLength("1A", "2A"));
			Assert.AreEqual(1, StringUtils.SubsequenceLength("1A", "A2"));
			Assert.AreEqual(1, StringUtils.SubsequenceLength("A1", "2A"));
			Assert.AreEqual(1, StringUtils.SubsequenceLength("A1", "A2"));

			// A noise character inserted at the start, middle or end of either string leaves "A"
			// and "B" in order in both, so all fifteen combinations give 2.
			Assert.AreEqual(2, StringUtils.SubsequenceLength("1AB", "AB"));
			Assert.AreEqual(2, StringUtils.SubsequenceLength("A1B", "AB"));
			Assert.AreEqual(2, StringUtils.SubsequenceLength("AB1", "AB"));
			Assert.AreEqual(2, StringUtils.SubsequenceLength("AB", "2AB"));
			Assert.AreEqual(2, StringUtils.SubsequenceLength("AB", "A2B"));
			Assert.AreEqual(2, StringUtils.SubsequenceLength("AB", "AB2"));
			Assert.AreEqual(2, StringUtils.SubsequenceLength("1AB", "2AB"));
			Assert.AreEqual(2, StringUtils.SubsequenceLength("1AB", "A2B"));
			Assert.AreEqual(2, StringUtils.SubsequenceLength("1AB", "AB2"));
			Assert.AreEqual(2, StringUtils.SubsequenceLength("A1B", "2AB"));
			Assert.AreEqual(2, StringUtils.SubsequenceLength("A1B", "A2B"));
			Assert.AreEqual(2, StringUtils.SubsequenceLength("A1B", "AB2"));
			Assert.AreEqual(2, StringUtils.SubsequenceLength("AB1", "2AB"));
			Assert.AreEqual(2, StringUtils.SubsequenceLength("AB1", "A2B"));
			Assert.AreEqual(2, StringUtils.SubsequenceLength("AB1", "AB2"));
		}

		/// <summary>
		/// Tests the test LevenshteinDistance function.
		/// </summary>
		[Test]
		public void T01_TestLevenshteinDistance()
		{
			// Distance counts single-character insertions, deletions and substitutions. Going from
			// empty to "1" takes one insertion.
			Assert.AreEqual(0, StringUtils.LevenshteinDistance("", ""));
			Assert.AreEqual(1, StringUtils.LevenshteinDistance("1", ""));
			Assert.AreEqual(1, StringUtils.LevenshteinDistance("", "1"));

			Assert.AreEqual(0, StringUtils.LevenshteinDistance("A", "A"));
			Assert.AreEqual(0, StringUtils.LevenshteinDistance("AB", "AB"));
			Assert.AreEqual(0, StringUtils.LevenshteinDistance("ABC", "ABC"));
			Assert.AreEqual(0, StringUtils.LevenshteinDistance("ABCD", "ABCD"));

			Assert.AreEqual(1, StringUtils.LevenshteinDistance("1A", "A"));
			Assert.AreEqual(1, StringUtils.LevenshteinDistance("A1", "A"));
			Assert.AreEqual(1, StringUtils.LevenshteinDistance("A", "2A"));
			Assert.AreEqual(1, StringUtils.LevenshteinDistance("A", "A2"));
			// The strings differ only in the first character, so one substitution suffices.
			Assert.AreEqual(1, StringUtils.LevenshteinDistance("1A", "2A"));
			// "1A" to "A2" needs two edits, for example deleting '1' and appending '2'.
			// SubsequenceLength gives 1 for the same pair.
			Assert.AreEqual(2, StringUtils.LevenshteinDistance("1A", "A2"));
			Assert.AreEqual(2, StringUtils.LevenshteinDistance("A1", "2A"));
			Assert.AreEqual(1, StringUtils.LevenshteinDistance("A1", "A2"));

			Assert.AreEqual(1, StringUtils.LevenshteinDistance("1AB", "AB"));
			Assert.AreEqual(1, StringUtils.LevenshteinDistance("A1B", "AB"));
			Assert.AreEqual(1, StringUtils.LevenshteinDistance("AB1", "AB"));
			Assert.AreEqual(1, StringUtils.LevenshteinDistance("AB", "2AB"));
			Assert.AreEqual(1, StringUtils.LevenshteinDistance("AB", "A2B"));
			Assert.AreEqual(1, StringUtils.LevenshteinDistance("AB", "AB2"));
			Assert.AreEqual(1, StringUtils.LevenshteinDistance("1AB", "2AB"));
			// Two edits: substitute '1'→'A' and 'A'→'2', keeping 'B'. Deleting '1' and inserting
			// '2' also costs 2.
			Assert.AreEqual(2, StringUtils.LevenshteinDistance("1AB", "A2B"));
			Assert.AreEqual(2, StringUtils.LevenshteinDistance("1AB", "AB2"));
			Assert.AreEqual(2, StringUtils.LevenshteinDistance("A1B", "2AB"));
			// Only the middle character differs, so the distance is one substitution.
			Assert.AreEqual(1, StringUtils.LevenshteinDistance("A1B", "A2B"));
			Assert.AreEqual(2, StringUtils.LevenshteinDistance("A1B", "AB2"));
			Assert.AreEqual(2, StringUtils.LevenshteinDistance("AB1", "2AB"));
			Assert.AreEqual(2, StringUtils.LevenshteinDistance("AB1", "A2B"));
			Assert.AreEqual(1, StringUtils.LevenshteinDistance("AB1", "AB2"));
		}

		/// <summary>
		/// Runs MatchContexts five ways for one text. answer1 is where an empty selection sits
		/// between contextBefore and contextAfter. answer2 is where contextBefore ends when it is
		/// used as the selection, and answer3 is where contextAfter starts when it is used as the
		/// selection. target1 is the starting guess and is overwritten with the selection start,
		/// while matchPoint is set to the selection end. For example, "ABCDE" with "A" and "B"
		/// gives 1 for all three answers, with matchPoint 2 in the last call.
		/// </summary>
		static private void InnerTestMatchContexts(string current, string contextBefore, string contextAfter,
			int answer1, int answer2, int answer3)
		{
			// Starting two characters early tests recovery from a near-miss guess. Math.Max keeps
			// the guess at 0 or above when answer1 is below 2.
			int target1 = Math.Max(0, answer1 - 2);
			int matchPoint;
			// Standard call to MatchContexts: use the revision as starting point
			StringUtils.MatchContexts(current, contextBefore, string.Empty, contextAfter, null, ref target1, out matchPoint);
			Assert.AreEqual(answer1, target1);
			Assert.AreEqual(answer1, matchPoint);

			// Standard call to MatchContexts: use the revision as starting point (different offset)
			target1 = Math.Max(0, current.Length - 2);
			StringUtils.MatchContexts(current, contextBefore, string.Empty, contextAfter, null, ref target1, out matchPoint);
			// A starting guess near the end of the text must lead to the same answer, so the
			// result cannot depend on being close already.
			Assert.AreEqual(answer1, target1);
			Assert.AreEqual(answer1, matchPoint);

			// Inexact call of MatchContexts() with padding text at the beginning to move things along.
			// The answer position should just shift a little.
			string pChapterBefore = current.PadLeft(current.Length + 100, '-');
			if (!contextBefore.Contains("\0")) // Skip this if we are intentionally making a mis-match.
			{
				// target1 still holds answer1 from the previous call, so the guess is 100
				// characters short of the shifted location and the search has to move past the
				// padding.
				StringUtils.MatchContexts(pChapterBefore, contextBefore, string.Empty, contextAfter, null, ref target1, out matchPoint);
				Assert.AreEqual(answer1 + 100, target1);
				Assert.AreEqual(answer1 + 100, matchPoint);
			}

			// A run of '=' as long as contextAfter is used as a before-context. None of the texts
			// tested contain '=', so only the selection and after-context can match.
			string pContextAfter = string.Empty.PadLeft(contextAfter.Length, '=');

			// Inexact call of MatchContexts() with padding text after the ending ref to miss that match.
			// We should get exactly one match: contextBefore
			target1 = Math.Max(0, answer1 - 2);
			StringUtils.MatchContexts(current, pContextAfter, contextBefore, contextAfter, null, ref target1, out matchPoint);
			// With contextBefore passed as the selection, the expected start is answer2 minus its
			// length, clamped at 0. For "ABC" with "A" and "C", answer2 is 1, so target1 is 0.
			Assert.AreEqual(Math.Max(0, answer2 - contextBefore.Length), target1);
			Assert.AreEqual(answer2, matchPoint);

			// The same padding idea, sized to contextBefore, which now fills the after-context
			// slot so that it cannot match.
			string pContextBefore = string.Empty.PadLeft(contextBefore.Length, '=');

			// Inexact call of MatchContexts() with padding text 'before the beginning ref' to miss that match.
			// Now try again. We should get all the matches this time.
			target1 = Math.Max(0, answer1 - 2);
			StringUtils.MatchContexts(current, contextBefore, contextAfter, pContextBefore, null, ref target1, out matchPoint);
			Assert.AreEqual(answer3, target1);
			// contextAfter is now the selection, which may run past the end of the text. For
			// "ABCDEFGHI" with after "FGHIJ", answer3 is 5 and 5 + 5 = 10 is clamped to the length
			// 9.
			Assert.AreEqual(Math.Min(current.Length, answer3 + contextAfter.Length), matchPoint);
		}

		/// <summary>
		/// Tests the MatchContexts method
		/// </summary>
		[Test]
		public void T02_TestMatchContexts()
		{
			// Empty strings. Result should be a perfect match with the requested "0" position.
			int target1 = 4;
			int matchPoint;
			// With every context empty there is nothing to match, so the starting position 4 is
			// kept as both start and end.
			StringUtils.MatchContexts("ABCDEFGHI",
				string.Empty, string.Empty, string.Empty, null, ref target1, out matchPoint);
			Assert.AreEqual(4, target1);
			Assert.AreEqual(4, matchPoint);

			// Empty strings. Error: Should have no matches.
			StringUtils.MatchContexts("ABCDEFGHIJKLMNOPQRSTUVWXYZ",
				"THIS", "BE", "MESS", null, ref target1, out matchPoint);
			// No context is found, and both outputs are reset to 0 instead of keeping the previous
			// 4.
			Assert.AreEqual(0, target1);
			Assert.AreEqual(0, matchPoint);

			// Single cahracter perfect match.
			target1 = 1;
			// The whole text is the selection, so target1 is its start 0 and matchPoint its end 1.
			StringUtils.MatchContexts("A",
				string.Empty, "A", string.Empty, null, ref target1, out matchPoint);
			Assert.AreEqual(0, target1);
			Assert.AreEqual(1, matchPoint);

			// Two character after match (1,1 adjustment)
			target1 = 52;
			StringUtils.MatchContexts(
				"ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz123ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz",
				string.Empty, "123", string.Empty, null, ref target1, out matchPoint);
			// 26 capitals and 26 lowercase letters come first, so "123" starts at 52 and ends at
			// 55. The guess already equals the answer.
			Assert.AreEqual(52, target1);
			Assert.AreEqual(55, matchPoint);

			// Try 2,1 adjustment
			target1 = 3;
			StringUtils.MatchContexts(
				"ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz123ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz",
				string.Empty, "123", string.Empty, null, ref target1, out matchPoint);
			// A guess of 3, far from the only occurrence, still finds it at 52.
			Assert.AreEqual(52, target1);
			Assert.AreEqual(55, matchPoint);

			// Two character before match (1,1 adjustment) (offset 1)
			target1 = 1;
			StringUtils.MatchContexts(
				"ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz123ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz",
				"z1", string.Empty, "23", null, ref target1, out matchPoint);
			// "z1" occupies indexes 51–52 and "23" starts at 53. The empty selection therefore
			// sits at 53 for both start and end.
			Assert.AreEqual(53, target1);
			Assert.AreEqual(53, matchPoint);

			// One character before match and one after (2,1 adjustment) (one match)
			target1 = 1;
			StringUtils.MatchContexts(
				"ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz123Az123ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz",
				"z1", "2", "3A", null, ref target1, out matchPoint);
			// "z123A" appears at 51 and again at 56, where it is followed by capitals. The first
			// occurrence puts selection "2" at 53 and the second at 58. A guess of 1 is nearer 53.
			Assert.AreEqual(53, target1);
			Assert.AreEqual(54, matchPoint);

			// One character before match and one after (2,1 adjustment) (two matches) (The second match is closer)
			target1 = 100;
			StringUtils.MatchContexts(
				"ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz123Az123ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz",
				"z1", "2", "3A", null, ref target1, out matchPoint);
			// A guess of 100 is nearer the second occurrence, so its selection at 58–59 is chosen.
			Assert.AreEqual(58, target1);
			Assert.AreEqual(59, matchPoint);

			// One character before match and one after (2,1 adjustment) (two matches) (The first match is closer)
			target1 = 55;
			StringUtils.MatchContexts(
				"ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz123Az123ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz",
				"z1", "2", "3A", null, ref target1, out matchPoint);
			// From 55 the distances are 2 to 53 and 3 to 58, so the first occurrence wins.
			Assert.AreEqual(53, target1);
			Assert.AreEqual(54, matchPoint);

			// One character before match and one after (2,1 adjustment) (two matches) (The second match is closer)
			target1 = 56;
			StringUtils.MatchContexts(
				"ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz123Az123ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz",
				"z1", "2", "3A", null, ref target1, out matchPoint);
			// From 56 the distances are 3 to 53 and 2 to 58, so the second wins. Proximity of the
			// selection start to the guess decides between equal matches.
			Assert.AreEqual(58, target1);
			Assert.AreEqual(59, matchPoint);

			// 3 character contexts
			InnerTestMatchContexts("ABCDE", "A", "B", 1, 1, 1);

			// 3 character contexts (Should reject this bogus location.)
			InnerTestMatchContexts("ZABCDA", "A", "B", 2, 2, 2);

			// 3 character contexts (Should reject this bogus location.)
			InnerTestMatchContexts("ZBACDAB", "A", "B", 6, 6, 6);

			// 5 character contexts
			InnerTestMatchContexts("ABCDEFGHIJ", "ABCDE", "FGHIJ", 5, 5, 5);

			// Slightly unusual context
			InnerTestMatchContexts("AABCDEFGHIJ", "ABCDE", "FGHIJ", 6, 6, 6);

			// Slightly unusual context
			InnerTestMatchContexts("ABCDEFGHIJJ", "ABCDE", "FGHIJ", 5, 5, 5);

			// Slightly unusual context
			InnerTestMatchContexts("BCDEFGHIJ", "ABCDE", "FGHIJ", 4, 4, 4);

			// Slightly unusual context (includes ellipsis)
			InnerTestMatchContexts("ABCDEFGHI", "ABCDE", "FGHIJ", 5, 5, 5);

			// Includes space before and after (should get through on the second try)
			InnerTestMatchContexts("ABC", "A", "C", 2, 1, 2);

			// Weakness of MatchContexts that we don't currently resolve.
			InnerTestMatchContexts("12A BDAB", "A ", " B", 4, 4, 3);

			// With a doubled space, "A " ends and " B" starts at the same index 4, and all three
			// answers agree.
			InnerTestMatchContexts("12A  BDAB", "A ", " B", 4, 4, 4);

			// Skip section (punctuation) values
			InnerTestMatchContexts("\0BCDE", "\0", "B", 1, 1, 1);
			//Unusual/unexpected: Hits on the first "\r\nS" it finds, and stops there.
			InnerTestMatchContexts("987654123A\0\0\0", "3A", "\0\0", 10, 10, 10);
			// Inserting a space after "3A" changes only answer3: the "\0\0" text used as the
			// selection now starts at 11 instead of 10.
			InnerTestMatchContexts("987654123A \0\0\0", "3A", "\0\0", 10, 10, 11);
			//Unusual/unexpected: Hits on the first "\r\nS" it finds, and stops there.
			InnerTestMatchContexts("987654123A\rS\0", "3A", "\rS", 10, 10, 10);
			// The same shift as the "\0" case, using "\r" and "S" as the after-context.
			InnerTestMatchContexts("987654123A \rS\0", "3A", "\rS", 10, 10, 11);

			// An empty text has no position other than 0. In each of the next three calls, one
			// long context is supplied in a different slot, and start and end both become 0.
			target1 = 15;
			// Inexact call of MatchContexts() with padding text after the ending ref to miss that match.
			// We should get exactly one match: contextBefore
			StringUtils.MatchContexts("", "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmn",
				string.Empty, string.Empty, null, ref target1, out matchPoint);
			Assert.AreEqual(0, target1);
			Assert.AreEqual(0, matchPoint);

			target1 = 15;
			// Inexact call of MatchContexts() with padding text after the ending ref to miss that match.
			// We should get exactly one match: contextBefore
			StringUtils.MatchContexts("", string.Empty, "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmn",
				string.Empty, null, ref target1, out matchPoint);
			Assert.AreEqual(0, target1);
			Assert.AreEqual(0, matchPoint);

			target1 = 15;
			// Inexact call of MatchContexts() with padding text after the ending ref to miss that match.
			// We should get exactly one match: contextBefore
			StringUtils.MatchContexts(
				"", string.Empty, string.Empty, "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmn",
				null, ref target1, out matchPoint);
			Assert.AreEqual(0, target1);
			Assert.AreEqual(0, matchPoint);
		}

		/// <summary>
		/// Test test the MatchContexts method (with a long selection)
		/// </summary>
		[Test]
		public void T03_TestMatchContextsWithLongSelection()
		{
			// This test case was found to fail in actual use. It is now verified to pass.
			int target1 = 4;
			int matchPoint;
			// The selection contains "pariatur#." while the text has "pariatur.", so no exact copy
			// of the selection exists and the match must tolerate the difference. The passage also
			// sits between repeated sentences.
			StringUtils.MatchContexts(
				"can help you save time, money, and Hawaii. To take a trivial example, want to hear from you. No products to list in this category will be sent to the item below. There is no product, you are going to electronic typesetting, remaining essentially unchanged. Lorem ipsum dolor sit amet, consectetur adipisicing elit, sed do eiusmod tempor incididunt ut labore et dolore magna aliqua. Ut enim ad minim veniam, quis nostrud exercitation ullamco laboris nisi ut aliquip ex ea commodo consequat. Duis aute irure dolor in reprehenderit in voluptate velit esse cillum dolore eu fugiat nulla pariatur. Excepteur sint occaecat cupidatat non proident, sunt in culpa qui officia deserunt mollit anim id est laborum. can help you save time, money, and Hawaii. To take a trivial example, want to hear from you. No products to list in this category will be sent to the item below. There is no product, you are going to electronic typesetting, remaining essentially unchanged.",
				"Lorem ipsum dolor", " sit amet, consectetur adipisicing elit, sed do eiusmod tempor incididunt ut labore et dolore magna aliqua. Ut enim ad minim veniam, quis nostrud exercitation ullamco laboris nisi ut aliquip ex ea commodo consequat. Duis aute irure dolor in reprehenderit in voluptate velit esse cillum dolore eu fugiat nulla pariatur#. Excepteur sint occaecat cupidatat non proident, sunt in culpa qui officia deserunt mollit anim ", "id est laborum.", null, ref target1, out matchPoint);
			// target1 is where the selection begins after "Lorem ipsum dolor", and matchPoint is
			// where the matched selection ends.
			Assert.AreEqual(274, target1);
			Assert.AreEqual(688, matchPoint);
		}

		/// <summary>
		/// Test trying to match contexts that result from "Basic" view (20130719.txt, dev_tests\IntegrationTests\EditTests)
		/// </summary>
		[Test]
		public void T04_TestMatchContextsFromBasicView()
		{
			int target = 26;
			int matchPoint;
			// The after-context starts with five spaces before "\v 6", but the text has only one,
			// so the after-context cannot match exactly.
			StringUtils.MatchContexts("\\v 5 1 1 1 1 1 1 1 1 1 1 1 1 1 \\v 6     \\v 7     \\v 8",
				"1 1 1 1 1 1 1 1", string.Empty, "     \\v 6     ", null, ref target, out matchPoint);
			// Index 30 is directly after the last "1 " run element, just before "\v 6". This
			// places the empty selection at the end of the before-context match.
			Assert.AreEqual(30, target);
			Assert.AreEqual(30, matchPoint);
		}

		/// <summary>
		/// Test the MatchAndReviseContexts() method.
		/// </summary>
		[Test]
		public void T05_TestMatchAndReviseContexts()
		{
			// Here we use the same before, selection, and after contexts and only adjust the start.
			string before = "ABCDEFGHIJKLM";
			string selection = "NOP";
			string after = "QRSTUVWXYZ";
			// The three context strings, laid end to end, match the text exactly at 13.
			int start = 13;
			int matchPoint;
			// Note that MatchAndReviseContexts no longer tries to match strings if the start point is accurate.
			Assert.False(StringUtils.MatchAndReviseContexts("ABCDEFGHIJKLMNOPQRSTUVWXYZ", "ABC", "DEF", "GHI",
				3, null, false, ref before, ref selection, ref after, ref start, out matchPoint));
			// Because the contexts already fit at start 13, false is returned and nothing is
			// changed. matchPoint is 13 + 3, the end of "NOP".
			Assert.AreEqual(13, start);
			Assert.AreEqual(16, matchPoint);
			Assert.AreEqual("ABCDEFGHIJKLM", before);
			Assert.AreEqual("NOP", selection);
			Assert.AreEqual("QRSTUVWXYZ", after);

			before = "ABCDEFGHIJKLM";
			selection = "NOP";
			after = "QRSTUVWXYZ";
			// The same contexts, but the start is three characters too early.
			start = 10;
			// So, if we change its starting position so that it gets fixed, the result can be confusing.
			// The result is true because start does not match exactly,
			// and the expected values we have been passed are in the input strings, and they have changed
			Assert.True(StringUtils.MatchAndReviseContexts("ABCDEFGHIJKLMNOPQRSTUVWXYZ", "ABC", "DEF", "GHI",
				3, null, false, ref before, ref selection, ref after, ref start, out matchPoint));
			// The contexts are found at 13, so start is corrected and true is returned.
			Assert.AreEqual(13, start);
			Assert.AreEqual(16, matchPoint);
			// The revised before holds the 10 characters ending at the new start, not the original
			// 13.
			Assert.AreEqual("DEFGHIJKLM", before);
			Assert.AreEqual("NOP", selection);
			Assert.AreEqual("QRSTUVWXYZ", after);

			before = "A";
			selection = "BCDEF";
			after = "GHIJKLMNOP";
			// "A", "BCDEF" and "GHIJKLMNOP" fit the text at 1 as given.
			start = 1;
			// Note. The first position that has whole values for the context strings is position 6.
			Assert.False(StringUtils.MatchAndReviseContexts("ABCDEFGHIJKLMNOPQRSTUVWXYZ", "ABC", "DEF", "GHI",
				3, null, false, ref before, ref selection, ref after, ref start, out matchPoint));
			// An exact fit returns false, and matchPoint 6 is 1 plus the five-character selection.
			Assert.AreEqual(1, start);
			Assert.AreEqual(6, matchPoint);
			Assert.AreEqual("A", before);
			Assert.AreEqual("BCDEF", selection);
			Assert.AreEqual("GHIJKLMNOP", after);

			before = "A";
			selection = "BCDEF";
			after = "GHIJKLMNOP";
			// One character early, at the very start of the text.
			start = 0;
			// Note. The result is true which seems odd (although we do change things).
			Assert.True(StringUtils.MatchAndReviseContexts("ABCDEFGHIJKLMNOPQRSTUVWXYZ", "ABC", "DEF", "GHI",
				3, null, false, ref before, ref selection, ref after, ref start, out matchPoint));
			// Start moves to 1 and the strings stay as passed, while the return value reports the
			// change.
			Assert.AreEqual(1, start);
			Assert.AreEqual(6, matchPoint);
			Assert.AreEqual("A", before);
			Assert.AreEqual("BCDEF", selection);
			Assert.AreEqual("GHIJKLMNOP", after);

			before = "ABCDEFGHIJKL";
			selection = "MNOPQRSTUVWXY";
			after = "Z";
			// This fits the text exactly: twelve characters, then thirteen, then "Z" at the end.
			start = 12;
			// The result is false because start matches exactly
			Assert.False(StringUtils.MatchAndReviseContexts("ABCDEFGHIJKLMNOPQRSTUVWXYZ", "ABC", "DEF", "GHI",
				3, null, false, ref before, ref selection, ref after, ref start, out matchPoint));
			Assert.AreEqual(12, start);
			Assert.AreEqual(25, matchPoint);
			Assert.AreEqual("ABCDEFGHIJKL", before);
			Assert.AreEqual("MNOPQRSTUVWXY", selection);
			Assert.AreEqual("Z", after);

			before = "ABCDEFGHIJKL";
			selection = "MNOPQRSTUVWXY";
			after = "Z";
			// Two characters early.
			start = 10;
			// Note that the last argument has changed.
			// The result is true which seems odd (although we do change things).
			Assert.True(StringUtils.MatchAndReviseContexts("ABCDEFGHIJKLMNOPQRSTUVWXYZ", "ABC", "DEF", "GHI",
				3, null, false, ref before, ref selection, ref after, ref start, out matchPoint));
			Assert.AreEqual(12, start);
			Assert.AreEqual(25, matchPoint);
			// As in the earlier start-10 case, before comes back as the 10 characters ending at
			// the corrected start 12.
			Assert.AreEqual("CDEFGHIJKL", before);
			Assert.AreEqual("MNOPQRSTUVWXY", selection);
			Assert.AreEqual("Z", after);

			before = "ABCDEFGHIJKLM";
			selection = "NOP";
			after = "QRSTUVWXYZ";
			// The long contexts are passed with start 0.
			start = 0;
			// Note that the last argument has changed.
			// The result is true which seems odd (although we do change things).
			Assert.True(StringUtils.MatchAndReviseContexts("ABCDEFGHIJKLMNOPQRSTUVWXYZ", "ABC", "DEF", "GHI",
				3, null, false, ref before, ref selection, ref after, ref start, out matchPoint));
			// The result follows the expected-context arguments: start 3 just after "ABC", and
			// matchPoint 6 at the end of "DEF".
			Assert.AreEqual(3, start);
			Assert.AreEqual(6, matchPoint);
			Assert.AreEqual("ABC", before);
			Assert.AreEqual("DEF", selection);
			// The after-context is rebuilt as the 10 characters following "DEF".
			Assert.AreEqual("GHIJKLMNOP", after);

			before = "ABCDEFGHIJKLM";
			selection = "NOP";
			after = "QRZSTUVWXYZ";
			// The stray 'Z' in "QRZSTUVWXYZ" means the supplied after-context does not occur in
			// the text.
			start = 10;
			// Note that both after arguments has changed .
			// The result is true which seems odd (although we do change things).
			Assert.True(StringUtils.MatchAndReviseContexts("ABCDEFGHIJKLMNOPQRSTUVWXYZ", "ABC", "DEF", "GHI",
				3, null, false, ref before, ref selection, ref after, ref start, out matchPoint));
			Assert.AreEqual(3, start);
			Assert.AreEqual(6, matchPoint);
			Assert.AreEqual("ABC", before);
			Assert.AreEqual("DEF", selection);
			Assert.AreEqual("GHIJKLMNOP", after);

			before = "ABCDEFGHIJKLM";
			selection = "NOP";
			// A shortened after-context that does occur in the text still yields the
			// expected-context result below.
			after = "QRSTUVWXY";
			start = 10;
			// Note that both after arguments has changed .
			// The result is true which seems odd (although we do change things).
			Assert.True(StringUtils.MatchAndReviseContexts("ABCDEFGHIJKLMNOPQRSTUVWXYZ", "ABC", "DEF", "GHI",
				3, null, false, ref before, ref selection, ref after, ref start, out matchPoint));
			Assert.AreEqual(3, start);
			Assert.AreEqual(6, matchPoint);
			Assert.AreEqual("ABC", before);
			Assert.AreEqual("DEF", selection);
			Assert.AreEqual("GHIJKLMNOP", after);

			// Try a null argument
			before = null;
			selection = null;
			after = null;
			// Null passed-in contexts and null expected before and after are accepted. Only the
			// expected selection "DEF" is supplied.
			start = 10;
			// The result is true which seems odd (although we do change things).
			Assert.True(StringUtils.MatchAndReviseContexts("ABCDEFGHIJKLMNOPQRSTUVWXYZ", null, "DEF", null,
				3, null, false, ref before, ref selection, ref after, ref start, out matchPoint));
			Assert.AreEqual(3, start);
			Assert.AreEqual(6, matchPoint);
			// Before is filled with everything preceding "DEF", which here is only three
			// characters. After again gets the following 10 characters.
			Assert.AreEqual("ABC", before);
			Assert.AreEqual("DEF", selection);
			Assert.AreEqual("GHIJKLMNOP", after);

			//testing the skipItems to not include one \v number having to match exactly
			before = " uYoonamu akhandi muswamuve wa Eliyakimu. ";
			selection = "UEliyakimu akhandi muswamuve wa Meleya.";
			after = "";
			// The skip map below marks positions in testChapterText, one bool per character.
			start = 194;
			//\v 30 ULawi akhandi muswamuve wa Simeoni, \li uSimeoni akhandi muswamuve wa Yuuda, \li uYuuda akhandi muswamuve wa Yusufu, \li uYusufu akhandi muswamuve wa Yoonamu, \li uYoonamu akhandi muswamuve wa Eliyakimu. \li

			string testChapterText = "\\v 30 ULawi akhandi muswamuve wa Simeoni, \\li uSimeoni akhandi muswamuve wa Yuuda, \\li uYuuda akhandi muswamuve wa Yusufu, \\li uYusufu akhandi muswamuve wa Yoonamu, \\li uYoonamu akhandi muswamuve wa Eliyakimu. \\li ";
			// Each letter becomes one bool in skipItems: 'T' gives true, and any other letter
			// gives false.
			string skipItemsString = "FFFFFFTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTFFFTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTFFFTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTFFFTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTFFFTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTFFFF";
			bool[] skipItems = new bool[skipItemsString.Length];
			// The loop bound comes from the map string, so the array length always equals the
			// number of letters.
			for (int i = 0; i < skipItemsString.Length; i++)
			{
				skipItems[i] = (skipItemsString[i] == 'T');
			}
			// The same variables go in both as the by-value expected contexts and as the ref
			// outputs. C# copies the by-value arguments at the call, so the method sees the
			// originals even if it writes through the refs.
			StringUtils.MatchAndReviseContexts(testChapterText, before, selection, after, start, skipItems, false,
				ref before, ref selection, ref after, ref start, out matchPoint);

			//testing the skipItems to include all \v and \f and to have a zero length match so you need to use the pcChapterText to move it forward
			before = " awrej yi atowuan elen. \\fig ";
			selection = "|LB00250B.tif|col||Bass|Tempel long Jerusalem long taim bilong Jisas|ACT 3.3";
			after = @"\fig* ";
			start = 121;
			testChapterText = "\\v 3 Ke tem pene yi keniaw Pita ro Jon ono toro arparꞌos tempel olonma ke yi kerna ro iyn ro awrej yi atowuan elen. \\fig |LB00250B.tif|col||Bass|Tempel long Jerusalem long taim bilong Jisas|ACT 3.3\\fig* ";
			skipItemsString = "TFFFFTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTFFFFFFFFFFFFFFFFFFFFFFFFFFFFTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTTFFFFFFFFFFFFTT";
			skipItems = new bool[skipItemsString.Length];
			for (int i = 0; i < skipItemsString.Length; i++)
			{
				skipItems[i] = (skipItemsString[i] == 'T');
			}
			StringUtils.MatchAndReviseContexts(testChapterText, before, selection, after, start, skipItems, false,
				ref before, ref selection, ref after, ref start, out matchPoint);
			// The start is moved back from 121 to 116. The map marks the figure markup region as
			// skippable, so it need not match exactly.
			Assert.AreEqual(116, start);

			//testing an internal verse reference not having to match

			before = "vinahichi lyehi";
			selection = @"\add*";
			after = ". \\p ";
			// The start is one past the end of the before-context, and the selection "\add*" does
			// not occur in the text.
			start = 16;
			testChapterText = "vinahichi lyehi. \\p ";
			skipItemsString = "TTTTTTTTTTTTTTTTTFFFF";
			skipItems = new bool[skipItemsString.Length];
			for (int i = 0; i < skipItemsString.Length; i++)
			{
				skipItems[i] = (skipItemsString[i] == 'T');
			}
			StringUtils.MatchAndReviseContexts(testChapterText, before, selection, after, start, skipItems, false,
				ref before, ref selection, ref after, ref start, out matchPoint);
			// The start is revised from 16 to 0.
			Assert.AreEqual(0, start);

			//test true if all are null because we have no info to match to
			before = " 1 sdfsdf \\v 2 ";
			selection = "";
			after = " \\v 3  ";
			// The selection is empty and skipItems is null.
			start = 22;
			testChapterText = "\\c 2 \\v 1 sdfsdf \\v 2  \\v 3 ";
			skipItems = null;
			StringUtils.MatchAndReviseContexts(testChapterText, before, selection, after, start, skipItems, false,
				ref before, ref selection, ref after, ref start, out matchPoint);
			// With an empty selection and no skip map, the start 22 is left as it was.
			Assert.AreEqual(22, start);
		}

		/// <summary>
		/// Builds the input from the special characters, then 50 copies of the first one, then the
		/// characters again. For ":%/ " that is 4 + 50 + 4 = 58 characters, which the chunk size 20
		/// splits into several pieces.
		/// </summary>
		private static void InnerTestEscapeLongDataString(string nastyCharacters)
		{
			string original = nastyCharacters + "".PadRight(50, nastyCharacters[0]) + nastyCharacters;
			string encoded = StringUtils.EscapeLongDataString(original, 20);
			// '%' is left out of the check because the escaped output itself uses '%'.
			foreach (char c in nastyCharacters.Where(c => c != '%'))
				Assert.False(encoded.Contains(c.ToString()));
			Assert.AreEqual(original, StringUtils.UnescapeLongDataString(encoded, 20));
			// Test with strings of varying length
			for (int i = 0; i < 12; i++)
			{
				// Prepending one character per pass moves every chunk boundary by one. Over 12
				// passes, boundaries land at different offsets within escapes and multi-byte
				// characters.
				original = "0" + original;
				Assert.AreEqual(original, StringUtils.UnescapeLongDataString(StringUtils.EscapeLongDataString(original, 20), 20));
			}

			// Test with a large chunkSize
			original = nastyCharacters + "".PadRight(50000, nastyCharacters[0]) + nastyCharacters;
			// 50,008 characters with a chunk size of 32,777 gives one full chunk and one partial
			// chunk.
			encoded = StringUtils.EscapeLongDataString(original, 32777);
			Assert.AreEqual(original, StringUtils.UnescapeLongDataString(encoded, 32777));
		}

		/// <summary>
		/// Tests the EscapeLongDataString, UnescapeLongDataString methods
		/// </summary>
		[Test]
		public void T06_TestEscapeLongDataString_ASCIICharacters()
		{
			// ASCII punctuation, the escape character '%' itself, and a space.
			InnerTestEscapeLongDataString(":%/ ");
		}

		/// <summary>
		/// Tests the EscapeLongDataString, UnescapeLongDataString methods
		/// </summary>
		[Test]
		public void T07_TestEscapeLongDataString_UTF8Characters()
		{
			// Non-ASCII characters. Here 'é' is repeated 50 times.
			InnerTestEscapeLongDataString("éĀȀꞌ");
			// The same characters rotated, so the long run is 'ꞌ' and the string starts with it
			// instead.
			InnerTestEscapeLongDataString("ꞌéĀȀ");
		}

		/// <summary>
		/// Tests the EscapeText, UnescapeText methods
		/// </summary>
		[Test]
		public void T08_TestEscapeText()
		{
			// Some ordinary text should remain the same when round-tripping.
			Assert.AreEqual("Abc", StringUtils.UnescapeText(StringUtils.EscapeText("Abc")));
			// Carriage return and newline characters should be preserved.
			Assert.AreEqual("\\\r\n", StringUtils.UnescapeText(StringUtils.EscapeText("\\\r\n")));
			// Escape sequences that are typed in should round trip to their literal representation.
			Assert.AreEqual("\\n", StringUtils.UnescapeText(StringUtils.EscapeText("\\n")));
		}

		[Test]
		public void RemoveBidiFormattingChars_StringContainsMixtureOfBidiFormattingCharsAndOtherChars_ReturnStringDoesNotContainBidiFormattingChars()
		{
			// U+200E, U+200F and U+202A–U+202E are all removed. The ordinary space between the
			// words survives.
			Assert.AreEqual(
				"hello world",
				StringUtils.RemoveBidiFormattingChars("\x200Ehello\x200F world\x202A\x202B\x202C\x202D\x202E"));
		}

		[Test]
		public void RemoveBidiFormattingChars_StringContainsNoBidiChars_IdenticalStringIsReturned()
		{
			Assert.AreEqual("hello world", StringUtils.RemoveBidiFormattingChars("hello world"));
		}

		[Test]
		public void ConvertGreek2Beta()
		{
			// Latin text passes through unchanged, and capital lambda becomes "L".
			Assert.AreEqual("hello", StringUtils.ConvertGreek2Beta("hello"));
			Assert.AreEqual("helloL", StringUtils.ConvertGreek2Beta("helloΛ"));
		}

		[Test]
		[TestCase(0x391, "A")]
		[TestCase(0x1F80, "AI")]
		[TestCase(0x1FC9, "E")]
		[TestCase(0x1FCB, "H")]
		[TestCase(0x1FFC, "WI")]
		public void ConvertGreek2Beta_ForADifferentRangeOfChars_ReturnsExpectedResult(object testChar, string expectedResult)
		{
			// NUnit supplies the int literals as boxed objects. A char would be converted
			// directly, and an int becomes a string with char.ConvertFromUtf32.
			Assert.AreEqual(
				expectedResult,
				StringUtils.ConvertGreek2Beta(testChar is char ? ((char)testChar).ToString() : char.ConvertFromUtf32((int)testChar)));
		}

		[Test]
		public void ConvertGreek2Number()
		{
			// Latin letters pass through, and the Greek capital alpha adds "01000". The second
			// argument is 10.
			Assert.AreEqual("hello01000", StringUtils.ConvertGreek2Number("helloΑ", 10));
		}

		[Test]
		[TestCase('Α', "0")]
		[TestCase('ᾀ', "0")]
		[TestCase('Β', "0")]
		[TestCase(0x393, "0")]
		[TestCase(0x394, "0")]
		[TestCase(0x395, "0")]
		[TestCase(0x3B6, "0")]
		[TestCase(0x3B7, "0")]
		[TestCase(0x1F90, "0")]
		[TestCase(0x398, "0")]
		[TestCase(0x1FD9, "0")]
		[TestCase(0x39A, "1")]
		[TestCase(0x39B, "1")]
		[TestCase(0x3BC, "1")]
		[TestCase(0x3BD, "1")]
		[TestCase(0x3BE, "1")]
		[TestCase(0x1FF8, "1")]
		[TestCase(0x3C0, "1")]
		[TestCase(0x3A1, "1")]
		[TestCase(0x3A3, "1")]
		[TestCase(0x3A4, "1")]
		[TestCase(0x3A5, "2")]
		[TestCase(0x3A6, "2")]
		[TestCase(0x3A7, "2")]
		[TestCase(0x3A8, "2")]
		[TestCase(0x3A9, "2")]
		[TestCase(0x1FA0, "2")]
		[TestCase('?', "?")]
		[TestCase(',', ",")]
		[TestCase('_', "0")]
		[TestCase("[ξ]", "[ξ]")]
		public void ConvertGreek2Number_ForADifferentRangeOfChars_ReturnsExpectedResult(object testChar, string expectedResult)
		{
			// char and string inputs are passed as themselves with their own length, and int code
			// points are converted to a one-character string with length 1. In these cases Alpha
			// through Iota (0x391–0x398, including the accented forms) give "0", Kappa through Tau
			// give "1" and Upsilon through Omega give "2". '?' and ',' pass through and '_' gives
			// "0". A bracketed ξ stays as written, while a bare ξ (0x3BE) gives "1".
			Assert.AreEqual(
				expectedResult,
				StringUtils.ConvertGreek2Number(
					testChar is char || testChar is string ? testChar.ToString() : char.ConvertFromUtf32((int)testChar),
					testChar is char || testChar is string ? testChar.ToString().Length : 1));
		}

		[Test]
		public void ConvertHEBWEB2Unicode()
		{
			// Each input character maps to one output character. A–Z map in order to the
			// consecutive letters U+05D0–U+05E9, lowercase letters map to points and marks, and
			// both '~' and space give a space.
			Assert.AreEqual("אבגדהוזחטיךכלםמןנסעףפץצקרשׁׂתְֱֲֳִֵֶַָֹֻּ־  ",
				StringUtils.ConvertHEBWEB2Unicode("ABCDEFGHIJKLMNOPQRSTUVWXYZtsaijhgfkmbdcenp~ "));
		}

		[Test]
		[TestCase("A", 0x05D0)]
		[TestCase("B", 0x05D1)]
		[TestCase("C", 0x05D2)]
		[TestCase("D", 0x05D3)]
		[TestCase("D", 0x05D3)]
		[TestCase("E", 0x05D4)]
		[TestCase("F", 0x05D5)]
		[TestCase("G", 0x05D6)]
		[TestCase("H", 0x05D7)]
		[TestCase("I", 0x05D8)]
		[TestCase("J", 0x05D9)]
		[TestCase("K", 0x05DA)]
		[TestCase("L", 0x05DB)]
		[TestCase("M", 0x05DC)]
		[TestCase("N", 0x05DD)]
		[TestCase("O", 0x05DE)]
		[TestCase("P", 0x05DF)]
		[TestCase("Q", 0x05E0)]
		[TestCase("R", 0x05E1)]
		[TestCase("S", 0x05E2)]
		[TestCase("T", 0x05E3)]
		[TestCase("U", 0x05E4)]
		[TestCase("V", 0x05E5)]
		[TestCase("W", 0x05E6)]
		[TestCase("X", 0x05E7)]
		[TestCase("Y", 0x05E8)]
		[TestCase("Z", 0x05E9)]
		[TestCase("s", 0x05C1)]
		[TestCase("t", 0x05C2)]
		[TestCase("a", 0x05EA)]
		[TestCase("i", 0x05B7)]
		[TestCase("j", 0x05B8)]
		[TestCase("~", ' ')]
		[TestCase(" ", ' ')]
		public void ConvertHEBWEB2Unicode_ForADifferentRangeOfChars_ReturnsExpectedResult(string testChar, object expectedResult)
		{
			// Expected values are code points, except the char ' ', which is boxed as a char and
			// turned into a string directly.
			Assert.AreEqual(
				expectedResult is char ? ((char)expectedResult).ToString() : char.ConvertFromUtf32((int)expectedResult),
				StringUtils.ConvertHEBWEB2Unicode(testChar));
		}

		[Test]
		public void ConvertHEBWEB2Unicode_UnexpectedChar_ThrowsArgumentException()
		{
			// A character with no mapping, such as '&', throws instead of passing through.
			Assert.Throws<ArgumentException>(() => StringUtils.ConvertHEBWEB2Unicode("&"));
		}

		[Test]
		public void ConvertHebrew2Beta()
		{
			// Each consonant becomes one symbol; alef becomes ")".
			Assert.AreEqual(")BGDH", StringUtils.ConvertHebrew2Beta("אבגדה"));
		}

		[Test]
		[TestCase(0x5BD, "-")]
		[TestCase(0x5D0, ")")]
		[TestCase(0x5D1, "B")]
		[TestCase(0x5D8, "+")]
		[TestCase(0x5DE, "M")]
		[TestCase(0x5E9, "#")]
		[TestCase(0x5B2, ":A")]
		[TestCase(0x5BC, ".")]
		[TestCase(12345, " ")]
		public void ConvertHebrew2Beta_ForADifferentRangeOfChars_ReturnsExpectedResult(object testChar, string expectedResult)
		{
			// Hataf patah (0x5B2) gives two characters, ":A". A value outside the Hebrew block,
			// such as 12345, gives a space rather than an exception, unlike ConvertHEBWEB2Unicode.
			Assert.AreEqual(
				expectedResult,
				StringUtils.ConvertHebrew2Beta(testChar is char ? ((char)testChar).ToString() : char.ConvertFromUtf32((int)testChar)));
		}

		[Test]
		[TestCase("ש", "#")]
		[TestCase("שׂ", "&")]
		[TestCase("שׁ", "$")]
		[TestCase("ש" + "\u05BC", "#")]
		[TestCase("ש" + "\u05BC\u05C2", "&")]
		[TestCase("ש" + "\u05BC\u05C1", "$")]
		public void ConvertHebrew2Beta_ForADifferentRangeOfStrings_ReturnsExpectedResult(string testString, string expectedResult)
		{
			// Shin alone gives "#", with sin dot "&" and with shin dot "$". A dagesh between the
			// letter and the dot does not stop the dot from being recognised. The dagesh produces
			// no "." here, although on its own it converts to ".".
			Assert.AreEqual(expectedResult, StringUtils.ConvertHebrew2Beta(testString));
		}

		[Test]
		public void ConvertSyriac2Beta()
		{
			// The Latin prefix passes through. Both of the first two Syriac characters become "A"
			// and the third becomes "B".
			Assert.AreEqual("helloAAB", StringUtils.ConvertSyriac2Beta("helloܐܑܒ"));
		}

		[Test]
		[TestCase(0x0710, "A")]
		[TestCase(0x071C, ";")]
		[TestCase(0x072C, "T")]
		public void ConvertSyriac2Beta_ForADifferentRangeOfChars_ReturnsExpectedResult(object testChar, string expectedResult)
		{
			Assert.AreEqual(
				expectedResult,
				StringUtils.ConvertSyriac2Beta(testChar is char ? ((char)testChar).ToString() : char.ConvertFromUtf32((int)testChar)));
		}

		[Test]
		[TestCase("   With starting spaces", "With starting spaces")]
		[TestCase("With ending spaces   ", "With ending spaces")]
		[TestCase("With  internal      spaces", "With internal spaces")]
		[TestCase("   With  spaces    in many      places      ", "With spaces in many places")]
		public void NormalizeSpaces(string testString, string expectedResult)
		{
			// Leading and trailing spaces are removed and every internal run collapses to one
			// space.
			Assert.AreEqual(expectedResult, StringUtils.NormalizeSpaces(testString));
		}

		[Test]
		[TestCase("   With starting spaces", " With starting spaces")] // Starting spaces should be converted to one space.
		[TestCase("With ending spaces   ", "With ending spaces ")] // Ending spaces should be converted to one space.
		[TestCase("With  internal      spaces", "With internal spaces")] //Internal spaces should be converted to one.
		[TestCase("   With  spaces    in many      places      ", " With spaces in many places ")]
		[TestCase("the cat sat on the mat and he was very happy. the cat sat on the mat and he was very happy.  the cat sat on the mat and he was very happy. ",
			"the cat sat on the mat and he was very happy. the cat sat on the mat and he was very happy. the cat sat on the mat and he was very happy. ")]
		public void NormalizeSpacesWithoutTrim(string testString, string expectedResult)
		{
			// Runs at the ends are kept as a single space rather than removed. The long case
			// collapses the double space after the second sentence.
			Assert.AreEqual(expectedResult, StringUtils.NormalizeSpacesWithoutTrim(testString));
			// The fast variant, called with true, must give the same result for every case.
			Assert.AreEqual(expectedResult, StringUtils.FastNormalizeSpacesWithoutTrim(testString, true));
		}

		[Test]
		[TestCase("", "", "")]
		[TestCase("abc", "bc", "abc")]
		[TestCase("abc", "ab", "c")]
		[TestCase("aabbccdd", "abc", "aabbccdd")]
		[TestCase("abababcde", "ab", "cde")]
		public void TrimStringStart(string testString, string testTrim, string expectedResult)
		{
			// Whole copies of the trim string are removed from the start as many times as they
			// occur. "abababcde" loses three "ab"s. "aabbccdd" with "abc" is unchanged because
			// only the exact string counts, not its characters.
			Assert.AreEqual(expectedResult, StringUtils.TrimStringStart(testString, testTrim));
		}

		[Test]
		[TestCase("", "", "")]
		[TestCase("abc", "ab", "abc")]
		[TestCase("abc", "bc", "a")]
		[TestCase("aabbccdd", "abc", "aabbccdd")]
		[TestCase("abcdedede", "de", "abc")]
		public void TrimStringEnd(string testString, string testTrim, string expectedResult)
		{
			// The same rule applied at the end: "abcdedede" loses three "de"s, and "abc" with "ab"
			// is unchanged because "ab" is not a suffix.
			Assert.AreEqual(expectedResult, StringUtils.TrimStringEnd(testString, testTrim));
		}

		[Test]
		[TestCase("ababcdef", "ab", "c", "def")]
		[TestCase("cababcabdef", "ab", "c", "def")]
		public void TrimStringStart(string testString, string testTrimA, string testTrimB, string expectedResult)
		{
			// Either string may be removed at each step in any order. "cababcabdef" loses "c",
			// "ab", "ab", "c" and "ab" to leave "def".
			Assert.AreEqual(expectedResult, StringUtils.TrimStringStart(testString, testTrimA, testTrimB));
		}

		[Test]
		[TestCase("abcefef", "ef", "c", "ab")]
		[TestCase("abefcefefc", "ef", "c", "ab")]
		public void TrimStringEnd(string testString, string testTrimA, string testTrimB, string expectedResult)
		{
			// From the end, "abefcefefc" loses "c", "ef", "ef", "c" and "ef" to leave "ab".
			Assert.AreEqual(expectedResult, StringUtils.TrimStringEnd(testString, testTrimA, testTrimB));
		}

		[Test]
		public void RemoveUnmatchedUTF16SurrogatePairs_NoSurrogatges_ReturnsIdenticalString()
		{
			// Text with no surrogates comes back identical.
			Assert.AreEqual("abc", StringUtils.RemoveUnmatchedUTF16SurrogatePairs("abc"));
		}

		[Test]
		public void RemoveUnmatchedUTF16SurrogatePairs_NoUnmatchedPairs_ReturnsIdenticalString()
		{
			// A correctly paired supplementary character is kept as is.
			Assert.AreEqual("a\U00016F5Cbc", StringUtils.RemoveUnmatchedUTF16SurrogatePairs("a\U00016F5Cbc"));
		}

		[Test]
		[Platform(Exclude = "Linux")]
		public void RemoveUnmatchedUTF16SurrogatePairs_UnmatchedHighSurrogate_ReplacedByUnicodeReplacementChar()
		{
			// A high surrogate not followed by a low one is replaced by U+FFFD, and the
			// surrounding text is kept.
			Assert.AreEqual("a\xFFFDbc", StringUtils.RemoveUnmatchedUTF16SurrogatePairs("a\xD81B" + "bc"));
		}

		[Test]
		[Platform(Exclude = "Linux")]
		public void RemoveUnmatchedUTF16SurrogatePairs_UnmatchedLowSurrogate_ReplacedByUnicodeReplacementChar()
		{
			// A low surrogate with no preceding high one is handled the same way.
			Assert.AreEqual("a\xFFFDbc", StringUtils.RemoveUnmatchedUTF16SurrogatePairs("a\xDF5C" + "bc"));
		}

		[Test]
		public void EscapeString_NoSafeCharsSpecifiedAndStringContainsASpace_SpaceIsEscaped()
		{
			// With '\0' as the escape character and no safe characters listed, the space comes out
			// as an underscore.
			Assert.AreEqual("hello_world", StringUtils.EscapeString("hello world", '\0', Array.Empty<char>()));
		}

		[Test]
		public void EscapeString_Apostrophe_ApostropheIsEscaped()
		{
			// With '%' the apostrophe is percent-encoded as its hex code 27.
			Assert.AreEqual("don%27t", StringUtils.EscapeString("don't", '%', Array.Empty<char>()));
			// The standard Uri.UnescapeDataString reverses it, so this output is compatible with
			// ordinary percent-decoding.
			Assert.AreEqual("don't", Uri.UnescapeDataString(StringUtils.EscapeString("don't", '%', Array.Empty<char>())));
		}

		[Test]
		public void RemoveDiacritics_DoesNotContainDiacritic_StringIsNotChanged()
		{
			// Text without marks is returned unchanged.
			Assert.AreEqual("hello world", StringUtils.RemoveDiacritics("hello world"));
		}

		[Test]
		public void RemoveDiacritics_ContainDiacritic_DiacriticIsRemovedFromString()
		{
			// The grave accent on 'ò' is removed, leaving the base letter.
			Assert.AreEqual("hello world", StringUtils.RemoveDiacritics("hellò world"));
		}

		[Test]
		public void ParseUrl_ValidStringContainingArgs_ReturnsTrueAndExceptedArgs()
		{
			string args;
			// The file name is located in the URL, and everything after the '?' is returned as
			// args.
			Assert.IsTrue(StringUtils.ParseUrl("http://www.somewebsite.com/somefile.php?tom=2&hello=cat", "somefile.php",
				out args));
			Assert.AreEqual("tom=2&hello=cat", args);
		}

		[Test]
		public void ParseUrl_ValidStringNotContainingArgs_ReturnsTrueAndArgsAreEmpty()
		{
			string args;
			// A '?' with nothing after it still counts as found, and args is empty.
			Assert.IsTrue(StringUtils.ParseUrl("http://www.somewebsite.com/somefile.php?", "somefile.php", out args));
			Assert.AreEqual(string.Empty, args);
		}

		[Test]
		public void ParseUrl_UrlDoesNotContainId_ReturnsFalse()
		{
			string args;
			// When the file name is absent, the result is false and args is still set, to an empty
			// string.
			Assert.IsFalse(StringUtils.ParseUrl("http://www.somewebsite.com/somefile.php?", "anotherfile.php", out args));
			Assert.AreEqual(string.Empty, args);
		}

		[Test]
		[TestCase("", "", true)]
		[TestCase(" ", "", true)]
		[TestCase("    ", "", true)]
		[TestCase("", " ", true)]
		[TestCase("abc", "abc", true)]
		[TestCase(" abc", "abc", true)]
		[TestCase("abc ", "abc", true)]
		[TestCase(" abc ", "abc", true)]
		[TestCase("  a  b  c  ", "abc", true)]
		[TestCase("abc", " a b c    ", true)]
		[TestCase("a\nb\rc", "abc", true)]
		[TestCase("abc", "aabc", false)]
		[TestCase("abc", "bbc", false)]
		public void CompareWithoutWhitespace(string str1, string str2, bool result)
		{
			// All whitespace, including \r and \n and spaces between letters, is ignored.
			// Whitespace-only strings equal the empty string, but any difference in the letters
			// gives false.
			Assert.AreEqual(result, StringUtils.CompareWithoutWhitespace(str1, str2));
		}

		[Test]
		[TestCase("", "", true)]
		[TestCase("abc def", "abc  def", true)]
		[TestCase("abc\r\ndef", "abc\ndef", true)]
		[TestCase("abc   def", "abc def", true)]
		[TestCase("abcdef", "abc def", false)]
		[TestCase("abc def", "abcdef", false)]
		[TestCase("abc", "abcd", false)]
		[TestCase("abcd", "abc", false)]
		public void CompareWithoutExtraWhitespace(string str1, string str2, bool result)
		{
			// Runs of whitespace count as one, and "\r\n" equals "\n". Whether any whitespace is
			// present still matters, so "abcdef" differs from "abc def".
			Assert.AreEqual(result, StringUtils.CompareWithoutExtraWhitespace(str1, str2));
		}

		[Test]
		[TestCase("", "", true)]
		[TestCase("\u200F", "", true)]
		[TestCase("", "\u200E", true)]
		[TestCase("a\u200Fbc", "abc\u200E", true)]
		[TestCase("\u200Fabc", "abc", true)]
		[TestCase("abc def", "abc       def", true)]
		[TestCase("abc   def", "abc def", true)]
		[TestCase("abcdef", "abc def", false)]
		[TestCase("abc def", "abcdef", false)]
		[TestCase("abc", "abcd", false)]
		[TestCase("abcd", "abc", false)]
		public void CompareWithoutRtlMarkersAndExtraSpace(string str1, string str2, bool result)
		{
			// On top of the extra-whitespace rule, U+200F and U+200E are ignored wherever they
			// appear, even alone.
			Assert.AreEqual(result, StringUtils.SameIgnoringDirectionMarkersAndExtraWhiteSpace(str1, str2));
		}

		[Test]
		public void EncryptStringToBase64()
		{
			// The output is deterministic for a given text and password, so it can be asserted as
			// a literal. These same strings are the inputs of the decryption test below, so the
			// two tests together cover a round trip.
			Assert.AreEqual("maafzmWjcoTQVbiB9SwTWM+9p3cGgm7B", StringUtils.EncryptStringToBase64("String to encode", "secret password"));
			Assert.AreEqual("UA/Ga/+ut5b5wWu6H/KOFLRQ8/z6uFtI", StringUtils.EncryptStringToBase64("StringToEncodeNoSpaces", "secretPassword"));
			Assert.AreEqual("hNxZH0GQOguJFAPmf4KQR5U8SpDG9PJ32xROAe76H2YKqaQPu6tYr1pFBEkynVbR", StringUtils.EncryptStringToBase64("String to encode with punctuation, and number5!", "Mypa55word!"));
		}

		[Test]
		public void DecryptStringFromBase64()
		{
			// Each ciphertext and password from the encryption test must give back the original
			// text exactly.
			Assert.AreEqual("String to encode", StringUtils.DecryptStringFromBase64("maafzmWjcoTQVbiB9SwTWM+9p3cGgm7B", "secret password"));
			Assert.AreEqual("StringToEncodeNoSpaces", StringUtils.DecryptStringFromBase64("UA/Ga/+ut5b5wWu6H/KOFLRQ8/z6uFtI", "secretPassword"));
			Assert.AreEqual("String to encode with punctuation, and number5!", StringUtils.DecryptStringFromBase64("hNxZH0GQOguJFAPmf4KQR5U8SpDG9PJ32xROAe76H2YKqaQPu6tYr1pFBEkynVbR", "Mypa55word!"));
		}

		[Test]
		[TestCase("Monkey Soup", 16, "52d710a577de6182")]
		[TestCase("Monkey Soup", 64, "52d710a577de6182b7e82d314562bcf58714121f813bdedd95b94ccf7da83ca5")]
		public void GetSha256(string str, int length, string expectedResult)
		{
			// The full lowercase hex digest is 64 characters. A length of 16 returns its first 16
			// characters.
			Assert.AreEqual(expectedResult, StringUtils.GetSha256(str, length));
		}

		[Test]
		[TestCase("hello world", 0, 5, "hello")]
		[TestCase("hello world", 0, 5000, "hello world")]
		[TestCase("hello world", 10, 2, "d")]
		public void SubStringSafe(string str, int start, int length, string expectedResult)
		{
			// A length past the end is clamped: from index 10 of an 11-character string only "d"
			// remains.
			Assert.AreEqual(expectedResult, StringUtils.SubstringSafe(str, start, length));
		}

		[Test]
		[TestCase("hello world", "hello world")]
		[TestCase("hello \0world", "hello world")]
		[TestCase("hello \u000Fworld", "hello world")]
		[TestCase("hello \t\r\nworld", "hello \t\r\nworld")]
		public void RemoveInvalidCharacters(string str, string newStr)
		{
			// NUL and U+000F are dropped, while tab, CR and LF are kept.
			Assert.AreEqual(newStr, StringUtils.RemoveInvalidCharacters(str));
		}

		[Test]
		[TestCase("7.5.2.3", "7.5.2.3")]
		[TestCase("7.3.0.10027-Linux package [paratext, 7.3-precise-beta-18]", "7.3.0.10027")]
		public void RemoveTrailingVersionString(string versionString, string expectedResult)
		{
			// A plain dotted version is returned unchanged. Anything after the dotted number,
			// starting at the hyphen, is cut off.
			Assert.AreEqual(expectedResult, StringUtils.RemoveTrailingVersionString(versionString));
		}

		[Test]
		[TestCase("A", 0, 0, "")]
		[TestCase("AB", 0, 0, "")]
		[TestCase("AB", 0, 1, "A")]
		[TestCase("AB", 1, 1, "B")]
		[TestCase("", 0, 0, "")]
		public void SubstringWithSurrogates_NonSurrogateTests(string str, int start, int len,
			string expectedResult)
		{
			var origStart = start;
			var origLen = len;
			// For strings without surrogates, the result must match the framework's Substring.
			Assert.AreEqual(expectedResult, str.Substring(start, len));
			// Without surrogates, start and len are neither widened nor moved.
			Assert.AreEqual(expectedResult, StringUtils.SubstringWithSurrogates(str, ref start, ref len));
			Assert.AreEqual(origStart, start);
			Assert.AreEqual(origLen, len);
		}

		[Test]
		public void SubstringWithSurrogates()
		{
			// Lengths: 3 + 2 + 2 + 3
			var testString = "abc\U00016F00\U00016F00def";

			// Substring(0, 5)
			var start = 0;
			// Index 3 starts the first surrogate pair, so a length of 4 would end between its two
			// halves. len is widened to 5 to include the low surrogate.
			var len = 4;
			Assert.AreEqual(testString.Substring(0, 5), StringUtils.SubstringWithSurrogates(testString, ref start, ref len));
			Assert.AreEqual(0, start);
			Assert.AreEqual(5, len);

			// Substring(5, 2)
			start = 6;
			// Index 6 is the low half of the pair at 5–6. start moves back to 5 and len grows to
			// 2.
			len = 1;
			Assert.AreEqual(testString.Substring(5, 2), StringUtils.SubstringWithSurrogates(testString, ref start, ref len));
			Assert.AreEqual(5, start);
			Assert.AreEqual(2, len);

			// testString.Substring(3, 4)
			testString = testString.Substring(3, 4);

			// Substring(0, 2)
			start = 0;
			// The string now holds only the two pairs, and a length of 1 from 0 would split the
			// first pair.
			len = 1;
			Assert.AreEqual(testString.Substring(0, 2), StringUtils.SubstringWithSurrogates(testString, ref start, ref len));
			Assert.AreEqual(0, start);
			Assert.AreEqual(2, len);

			// Empty substring
			start = 0;
			// A zero-length request stays empty and unchanged.
			len = 0;
			Assert.AreEqual(string.Empty, StringUtils.SubstringWithSurrogates(testString, ref start, ref len));
			Assert.AreEqual(0, start);
			Assert.AreEqual(0, len);

			// Substring(2, 2)
			start = 3;
			// Index 3 is the low half of the second pair, so the range becomes 2–3.
			len = 1;
			Assert.AreEqual(testString.Substring(2, 2), StringUtils.SubstringWithSurrogates(testString, ref start, ref len));
			Assert.AreEqual(2, start);
			Assert.AreEqual(2, len);
		}

		[Test]
		[TestCase("hello world", "hello world", false)]
		[TestCase("he said \"hi\"", "he said &quot;hi&quot;", false)]
		[TestCase("a & < > \" '", "a &amp; &lt; &gt; &quot; '", false)]
		[TestCase("hello world", "hello world", true)]
		[TestCase("he said \"hi\"", "he said &quot;hi&quot;", true)]
		[TestCase("a & < > \" '", "a &amp; &lt; &gt; &quot; &#39;", true)]
		public void EscapeHtml_UnescapeBack(string str, string expected, bool includeAPOS)
		{
			// &, <, > and " are always escaped, while the apostrophe becomes &#39; only when
			// includeAPOS is true.
			var escStr = StringUtils.EscapeHtml(str, includeAPOS);
			Assert.AreEqual(expected, escStr);
			// UnescapeHtml has to be given the same includeAPOS flag that was used to escape.
			// Without it, "&#39;" would not be turned back into an apostrophe.
			Assert.AreEqual(str, StringUtils.UnescapeHtml(escStr, includeAPOS, false));
		}

		[Test]
		[TestCase("<body>\xA0</body>", @"<body>&nbsp;</body>")]
		public void SanitizeHtml(string html, string expectedSanitizedHtml)
		{
			// The non-breaking space U+00A0 is written as the named entity &nbsp;.
			Assert.AreEqual(expectedSanitizedHtml, StringUtils.SanitizeHtml(html));
		}

		[Test]
		[TestCase(@"<body>hello</body>", "hello")]
		[TestCase(@"hello</div>", "hello")]
		public void StripHtml(string html, string expectedText)
		{
			// Tags are removed even when unbalanced, as with a lone closing </div>.
			Assert.AreEqual(expectedText, StringUtils.StripHtml(html));
		}

		[Test]
		[TestCase("a", "a", true)]
		[TestCase("a", "b", false)]
		[TestCase("a", "A", false)]
		[TestCase("כְּ", "כְּ", true)]
		public void Equals(string a, string b, bool expectedResult)
		{
			// Equality is case-sensitive, and the pointed Hebrew pair compares equal.
			Assert.AreEqual(expectedResult, new StringUtils.NormalizingStringComparer().Equals(a, b));
		}

		[Test]
		[TestCase("a", "a", 0)]
		[TestCase("a", "b", -1)]
		[TestCase("a", "A", 32)]
		public void Compare(string a, string b, int expectedResult)
		{
			// The results match the difference of the first code units: 'a' (97) minus 'b' (98) is
			// -1, and 'a' minus 'A' (65) is 32.
			Assert.AreEqual(expectedResult, new StringUtils.NormalizingStringComparer(NormalizationForm.FormC).Compare(a, b));
		}

		[Test]
		[TestCase("a", "a", true)]
		[TestCase("a", "b", false)]
		[TestCase("a", "A", false)]
		[TestCase("כְּ", "כְּ", true)]
		public void GetHashCode(string a, string b, bool shouldHashCodesBeTheSame)
		{
			// Strings the comparer treats as equal must hash alike. Here "a" with "b", and "a"
			// with "A", hash differently.
			Assert.AreEqual(shouldHashCodesBeTheSame,
				new StringUtils.NormalizingStringComparer().GetHashCode(b) == new StringUtils.NormalizingStringComparer().GetHashCode(a));
		}

		[Test]
		[TestCase("hello world")]
		[TestCase("כְּכְּᴅ")]
		public void ConvertToByteArray_ConvertToString_RoundtripTesting(string data)
		{
			// Pointed Hebrew and a small-capital letter must survive the byte conversion and back.
			Assert.AreEqual(data, StringUtils.ConvertToString(StringUtils.ConvertToByteArray(data)));
		}
		[Test]
		[TestCase("a", "a", 0)]
		[TestCase("a", "b", -1)]
		[TestCase("a", "A", -1)]
		public void CultureStringComparer_Equals(string a, string b, int expectedResult)
		{
			// Unlike the ordinal comparer above, "a" versus "A" gives -1 here, so lowercase sorts
			// first.
			Assert.AreEqual(expectedResult, StringUtils.CreateStringComparer().Compare(a, b));
		}

		[Test]
		public void BreakTextIntoLines()
		{
			string str = "this is a short string";
			Assert.AreEqual(str, StringUtils.BreakIntoLines(str, 80));
			// Lines break at spaces, and each space used for a break is replaced by "\n".
			Assert.AreEqual("this is a longer\nstring that should\nbe broken into four\nlines when width is 20",
				StringUtils.BreakIntoLines("this is a longer string that should be broken into four lines when width is 20", 20));
			// An existing newline is kept and restarts the line. "with a line break so" is exactly
			// 20 characters and fits.
			Assert.AreEqual("this is text\nwith a line break so\nthat should affect\nthe second line.",
				StringUtils.BreakIntoLines("this is text\nwith a line break so that should affect the second line.", 20));
			// A space right after an existing newline is dropped, giving the same output as the
			// previous case.
			Assert.AreEqual("this is text\nwith a line break so\nthat should affect\nthe second line.",
				StringUtils.BreakIntoLines("this is text\n with a line break so that should affect the second line.", 20));
		}

		[Test]
		[TestCase("test", new[] { "test" })]
		[TestCase("test1 test2", new[] { "test1", "test2" })]
		[TestCase("test1 \"a b\"", new[] { "test1", "a b" })]
		[TestCase(" --repository \"\" init ", new[] { "--repository", "", "init" })]
		[TestCase("S \"\" E", new[] { "S", "", "E" })]
		[TestCase("-a -b \"c\" --repository \"\" init \"d\"", new [] { "-a", "-b", "c", "--repository", "", "init", "d" })]
		[TestCase("-y --encoding utf-8 --traceback --config format.dotencode=0 --config \"extensions.changedChapter=/Users/pelnetra/Library/Developer/CoreSimulator/Devices/50477B20-3446-4E4A-984F" +
							 "-89FE5E9A76DB/data/Containers/Bundle/Application/76D6CAE9-65FB-48E0-B81C-272336066370/App6.iOS.app/paratext/Mercurial/changedChapter.py\"  " +
							 "--repository \"\" init \"/Users/pelnetra/Library/Developer/CoreSimulator/Devices/50477B20-3446-4E4A-984F-89FE5E9A76DB/data/Containers/" +
							 "Bundle/Application/76D6CAE9-65FB-48E0-B81C-272336066370/App6.iOS.app/Paratext8Projects/Test1606\" --config \"merge-tools.ParatextMerge." +
							 "executable=/Users/pelnetra/Library/Developer/CoreSimulator/Devices/50477B20-3446-4E4A-984F-89FE5E9A76DB/data/Containers/Bundle/" +
							 "Application/76D6CAE9-65FB-48E0-B81C-272336066370/App6.iOS.app/paratext/Mercurial/ParatextMerge.sh\" --config \"merge-tools.ParatextMerge.premerge=False\" " +
							 "--config \"merge-tools.ParatextMerge.priority=100\" --config \"merge-tools.ParatextMerge.binary=True\"",
			new[] { "-y", "--encoding", "utf-8", "--traceback", "--config", "format.dotencode=0", "--config",
				"extensions.changedChapter=/Users/pelnetra/Library/Developer/CoreSimulator/Devices/50477B20-3446-4E4A-984F-89FE5E9A76DB/data/Containers/Bundle/Application/" +
				"76D6CAE9-65FB-48E0-B81C-272336066370/App6.iOS.app/paratext/Mercurial/changedChapter.py", "--repository", "", "init",
				"/Users/pelnetra/Library/Developer/CoreSimulator/Devices/50477B20-3446-4E4A-984F-89FE5E9A76DB/data/Containers/Bundle/Application/" +
				"76D6CAE9-65FB-48E0-B81C-272336066370/App6.iOS.app/Paratext8Projects/Test1606", "--config", "merge-tools.ParatextMerge.executable=" +
				"/Users/pelnetra/Library/Developer/CoreSimulator/Devices/50477B20-3446-4E4A-984F-89FE5E9A76DB/data/Containers/Bundle/Application/" +
				"76D6CAE9-65FB-48E0-B81C-272336066370/App6.iOS.app/paratext/Mercurial/ParatextMerge.sh", "--config", "merge-tools.ParatextMerge.premerge=False",
				"--config", "merge-tools.ParatextMerge.priority=100", "--config", "merge-tools.ParatextMerge.binary=True"})]
		public void Split(string toSplit, string[] expectedResults)
		{
			// Splits on runs of spaces, and double quotes group text containing spaces, with the
			// quotes removed. A pair of empty quotes yields an empty element. In the long command
			// line, quoted paths with '/' and '=' each stay one element, and the double space
			// after a quoted argument adds no empty element.
			Assert.AreEqual(expectedResults, StringUtils.Split(toSplit));
		}

		[Test]
		[TestCase("abc", "b", 0, 1)]
		[TestCase("abc", "d", 0, -1)]
		[TestCase("abc", "", 0, 0)]
		public void IndexOf(string searchInString, string searchString, int startIndex, int expectedOutput)
		{
			var builder = new StringBuilder(searchInString);
			// An empty search string is found at the start index, 0.
			Assert.AreEqual(expectedOutput, builder.IndexOf(searchString, startIndex));
		}

		[Test]
		[TestCase("abc", "b", 0, 1, 1)]
		[TestCase("abc", "d", 0, -1, 0)]
		[TestCase("abc", "", 0, 0, 0)]
		[TestCase("a\u200Fb\u200Fc", "b", 0, 1, 2)]
		[TestCase("abc", "\u200Fb\u200F", 0, 1, 1)]
		[TestCase("a\u200Eb\u200Ec", "b", 0, 1, 2)]
		[TestCase("abc", "\u200Eb\u200E", 0, 1, 1)]
		public void IndexOfIgnoringDirectionMarks(string searchInString, string searchString, int startIndex,
			int expectedOutput, int expectedMatchLength)
		{
			var builder = new StringBuilder(searchInString);
			int matchLen;
			// Marks in the search string are ignored. In the text, the match at index 1 begins on
			// the mark before "b" and matchLen 2 covers the mark and the letter. Not found gives
			// -1 with matchLen 0.
			Assert.AreEqual(expectedOutput, builder.IndexOfIgnoringDirectionMarks(searchString, startIndex, out matchLen));
			Assert.AreEqual(expectedMatchLength, matchLen);
		}

		[Test]
		[TestCase("a,b,c,d", 20, "a,b,c,d")]
		[TestCase("a,b,c,d", 4, "...")]
		[TestCase("a,b,c,d", 6, "a...")]
		[TestCase("abcd,bbcd,cbcd,dbcd", 3, "...")]
		[TestCase("abcd,bbcd,cbcd,dbcd", 15, "abcd,bbcd...")]
		public void ElipseCommaSeparatedValues(string commaList, int maxLength, string expectedResult)
		{
			// Only whole values are kept, and in these cases the kept values plus "..." stay
			// shorter than maxLength. For 6, "a,b..." would be exactly 6, so only "a..." is
			// returned. For 15, "abcd,bbcd..." is 12 while adding "cbcd" would make 17. When no
			// value fits, "..." alone is returned.
			Assert.AreEqual(expectedResult, StringUtils.ElipseCommaSeparatedValues(commaList, maxLength));
		}

		[Test]
		[TestCase("abc ABC aݱ ", "ABCABCA")]
		public void GetRomanLetters(string str, string expectedResult)
		{
			// ASCII letters are kept and uppercased, while spaces and the Arabic-script letter are
			// dropped.
			Assert.AreEqual(expectedResult, StringUtils.GetRomanLetters(str));
		}

		[Test]
		[TestCase("abc", true, true, 0)]
		[TestCase("123", true, true, 123)]
		[TestCase("1a23", true, true, 1)]
		[TestCase("1a23", false, false, 0)]
		public void TryParseVernacularNumber(string stringToParse, bool stopOnNonDigit, bool expectedResult,
			int expectedOutValue)
		{
			int outValue;
			// With stopOnNonDigit, "1a23" parses as 1 and "abc" still returns true with 0. Without
			// it, "1a23" fails and leaves 0.
			Assert.AreEqual(expectedResult, StringUtils.TryParseVernacularNumber(stringToParse, stopOnNonDigit, out outValue));
			Assert.AreEqual(expectedOutValue, outValue);
		}

		[Test]
		[TestCase("aBc", "Abc")]
		[TestCase("the cat sat on the MAT", "The Cat Sat On The Mat")]
		[TestCase("a (b) c", "A (B) C")]
		public void ConvertToTitleCase(string str, string expectedResult)
		{
			// Each word is capitalized and the rest lowercased, so "MAT" becomes "Mat". A letter
			// after '(' also counts as a word start.
			Assert.AreEqual(expectedResult, StringUtils.ConvertToTitleCase(str));
		}

		[Test]
		[TestCase("abc", new[] { 'b', 'c' }, 'z', "azz")]
		public void ReplaceAll(string str, char[] replaceStrings, char replaceWith, string expectedOutput)
		{
			// Every character in the set is replaced, each by the same single character.
			Assert.AreEqual(expectedOutput, StringUtils.ReplaceAll(str, replaceStrings, replaceWith));
		}

		[Test]
		[TestCase(new byte[] { 87, 88, 89 }, true, "575859")]
		[TestCase(new byte[] { 64, 88, 62 }, true, "40583e")]
		[TestCase(new byte[] { 64, 88, 62 }, false, "40583E")]
		public void ByteArrToHex(byte[] bytes, bool lowercase, string expectedResults)
		{
			// Two hex digits per byte: 87 is 0x57 and 62 is 0x3e, in lowercase or uppercase as
			// requested.
			Assert.AreEqual(expectedResults, StringUtils.ByteArrToHex(bytes, lowercase));
		}

		[Test]
		[TestCase("'", true, StringUtils.HexStringFormat._Named_, ExpectedResult = "0027")]
		[TestCase("'", false, StringUtils.HexStringFormat.U_N_, ExpectedResult = "' U+0027")]
		[TestCase("'", true, StringUtils.HexStringFormat.U_N_, ExpectedResult = "' U+0027")]
		[TestCase(">>", true, StringUtils.HexStringFormat.U_N_, ExpectedResult = ">> U+003E U+003E")]
		[TestCase(">_>", true, StringUtils.HexStringFormat.U_N_, ExpectedResult = ">> U+003E U+003E")]
		[TestCase("\U00010123", true, StringUtils.HexStringFormat.U_N_, ExpectedResult = "𐄣 U+00010123")]
		[TestCase("\U00010123", true, StringUtils.HexStringFormat._Named_, ExpectedResult = "00010123")]
		[TestCase(" ", true, StringUtils.HexStringFormat._Named_, ExpectedResult = "0020")]
		[TestCase("\x2009", true, StringUtils.HexStringFormat.U_N_, ExpectedResult = "U+2009")]
		[TestCase("\x2009 \x200F", true, StringUtils.HexStringFormat.U_N_, ExpectedResult = "U+2009 U+0020 U+200F")]
		public string ToHexString(string input, bool omitUnderscore, StringUtils.HexStringFormat fmt)
		{
			// NUnit compares the return value with ExpectedResult. _Named_ gives bare hex, with
			// eight digits for U+10123 because it is treated as one code point. U_N_ echoes the
			// text and then a "U+" code per character. When omitUnderscore is true, '_' is left
			// out of both parts. For U+2009 and U+200F the text itself is not echoed.
			return StringUtils.ToHexString(input, fmt, omitUnderscore);
		}

		[Test]
		[TestCase("abc", "abc")]
		[TestCase("۰۱۹", "019")]
		public void ConvertVernacularNumbers(string str, string expectedResult)
		{
			// The Extended Arabic-Indic digits become ASCII digits with the same values, and
			// letters pass through.
			Assert.AreEqual(expectedResult, StringUtils.ConvertVernacularNumbers(str));
		}

		[Test]
		[TestCase("not a guild", false)]
		[TestCase("a1537baf-9242-4595-857d-c-98647bb6bb", false)]
		[TestCase("a1537baf-9242-4595-857d-ce98647bb6bb", true)]
		public void IsGuid(string str, bool expectedResult)
		{
			// The hyphenated 8-4-4-4-12 hex form is accepted. An extra hyphen inside the last
			// group makes it invalid.
			Assert.AreEqual(expectedResult, StringUtils.IsGuid(str));
		}

		[Test]
		[TestCase("abc", false)]
		[TestCase("🀜", true)]
		public void ContainsSurrogatePair(string str, bool expectedResult)
		{
			// The test character lies outside the Basic Multilingual Plane, so UTF-16 stores it as
			// two code units.
			Assert.AreEqual(expectedResult, StringUtils.ContainsSurrogatePair(str));
		}

		[Test]
		[TestCase("abc", "abc")]
		[TestCase(@"\u0090", "\u0090")]
		public void ReplaceUnicodeEscapeCharacters(string str, string expectedResult)
		{
			Assert.AreEqual(expectedResult, StringUtils.ReplaceUnicodeEscapeCharacters(str));
		}

		[Test]
		[TestCase("", "")]
		[TestCase("1234", "1234")]
		[TestCase("<0090>", "\u0090")]
		[TestCase("a<003F>b<004f>c", "a?bOc")]
		public void ReplaceAngleBracketCharacters(string str, string expectedResult)
		{
			// Four hex digits in angle brackets become that character. Lowercase hex is accepted,
			// since "<004f>" gives 'O'.
			Assert.AreEqual(expectedResult, StringUtils.ReplaceAngleBracketCharacters(str));
		}

		[Test]
		[TestCase("abc", 6, "CE1473")]
		[TestCase("abc", int.MaxValue, "CE1473CF80C6B3FDA8E3DFC006ADC315")]
		public void FindHashHex(string str, int maxLen, string expectedResult)
		{
			// maxLen cuts the uppercase hex string to its first characters: 6 gives "CE1473", and
			// int.MaxValue returns the full 32.
			Assert.AreEqual(expectedResult, StringUtils.FindHashHex(str, maxLen));
		}

		[Test]
		[TestCase("abc", "CE1473CF")]
		public void FindHash(string str, string expectedResult)
		{
			// The result is the first eight characters of the full FindHashHex string for the same
			// input.
			Assert.AreEqual(expectedResult, StringUtils.FindHash(str));
		}

		[Test]
		[TestCase("abc", 6, "zhRzz4")]
		[TestCase("abc", int.MaxValue, "zhRzz4DGs/2o49/ABq3DFQ==")]
		public void FindHashBase64(string str, int maxLen, string expectedResult)
		{
			// The same prefix rule as FindHashHex, applied to the Base64 form.
			Assert.AreEqual(expectedResult, StringUtils.FindHashBase64(str, maxLen));
		}

		[Test]
		[TestCase("", ProjectNormalization.NFC, false, "")]
		[TestCase("abc", ProjectNormalization.NFC, false, "abc")]
		[TestCase("abc", ProjectNormalization.NFD, false, "abc")]
		[TestCase("abc", 0, false, "abc")]
		[TestCase("abc", 0, true, "abc")]
		public void Normalize(string str, ProjectNormalization form, bool forceUndefinedAsNFC, string expectedResult)
		{
			// The literal 0 is converted to the enum. ASCII text is unchanged under every form and
			// flag shown.
			Assert.AreEqual(expectedResult, StringUtils.Normalize(str, form, forceUndefinedAsNFC));
		}

		[Test]
		[TestCase("abc", "abc")]
		[TestCase("\\\r\n", "\\\\\\r\\n")]
		public void EscapeText(string str, string expectedResult)
		{
			// Backslash, CR and LF each become a two-character escape, so the three-character
			// input yields six characters.
			Assert.AreEqual(expectedResult, StringUtils.EscapeText(str));
		}

		[Test]
		[TestCase("abc", "abc")]
		[TestCase(@"\\\r\n", "\\\r\n")]
		public void UnescapeText(string str, string expectedResult)
		{
			// The verbatim six-character input is reduced back to backslash, CR and LF.
			Assert.AreEqual(expectedResult, StringUtils.UnescapeText(str));
		}

		[Test]
		[TestCase("abc", 3, "abc")]
		[TestCase("abcdef", 4, "a...")]
		public void LimitLength(string str, int maxLength, string expectedResult)
		{
			// The "..." counts toward maxLength: "abcdef" limited to 4 keeps only "a".
			Assert.AreEqual(expectedResult, StringUtils.LimitLength(str, maxLength));
		}

		[Test]
		[TestCase("abc", "abc")]
		[TestCase("abc ", "abc")]
		[TestCase("", "")]
		[TestCase(null, "")]
		public void SafeTrim(string str, string expectedResult)
		{
			// Trailing space is removed, and null gives an empty string rather than an exception.
			Assert.AreEqual(expectedResult, StringUtils.SafeTrim(str));
		}

		[Test]
		[TestCase("abc", 2, "ab")]
		public void Truncate(string str, int maxLength, string expectedResult)
		{
			// This keeps the first maxLength characters with no ellipsis, unlike LimitLength.
			Assert.AreEqual(expectedResult, str.Truncate(maxLength));
		}

		[Test]
		[TestCase("abc", "abc")]
		[TestCase("the cat sat on the http://mat", "the%20cat%20sat%20on%20the%20http%3A%2F%2Fmat")]
		public void EscapeLongDataString(string str, string expectedResult)
		{
			// Space, ':' and '/' are percent-encoded with uppercase hex, and plain letters pass
			// through.
			Assert.AreEqual(expectedResult, StringUtils.EscapeLongDataString(str));
		}
		[Test]
		[TestCase("abc", "abc")]
		[TestCase("the%20cat%20sat%20on%20the%20http%3A%2F%2Fmat", "the cat sat on the http://mat")]
		public void UnescapeLongDataString(string str, string expectedResult)
		{
			// The exact reverse of the previous case.
			Assert.AreEqual(expectedResult, StringUtils.UnescapeLongDataString(str));
		}

		[Test]
		[TestCase("abc", 0)]
		[TestCase("23", 23)]
		public void ParseDecimalString(string str, int expectedResult)
		{
			// Non-numeric text gives 0 instead of throwing.
			Assert.AreEqual(expectedResult, StringUtils.ParseDecimalString(str));
		}

		[Test]
		[TestCase("hello world", true, false)]
		[TestCase("helloworld", false, false)]
		[TestCase("hello world", false, true)]
		[TestCase("ሴ", false, true)]
		public void ContainsNonSimpleASCII(string str, bool allowSpace, bool expectedResult)
		{
			// A space is allowed only when allowSpace is true. Any non-ASCII letter, such as the
			// Ethiopic one, counts as non-simple.
			Assert.AreEqual(expectedResult, StringUtils.ContainsNonSimpleASCII(str, allowSpace));
		}

		[Test]
		[TestCase("hello", 'h', true)]
		[TestCase("hello", 'o', false)]
		[TestCase(null, 'o', false)]
		public void StartsWith(string str, char c, bool expectedResult)
		{
			// A null string gives false rather than throwing.
			Assert.AreEqual(expectedResult, StringUtils.StartsWith(str, c));
		}

		[Test]
		[TestCase("hello", 'h', false)]
		[TestCase("hello", 'o', true)]
		[TestCase(null, 'o', false)]
		public void EndsWith(string str, char c, bool expectedResult)
		{
			// The same null handling as StartsWith.
			Assert.AreEqual(expectedResult, StringUtils.EndsWith(str, c));
		}

		[Test]
		[TestCase("\uFEFFhello\u200B", "hello")]
		[TestCase(" hello ", "hello")]
		[TestCase(" \uFEFFhello\u200B ", "hello")]
		[TestCase("\uFEFF hello \u200B", "hello")]
		public void TrimOld(string str, string expectedResult)
		{
			// U+FEFF and U+200B are trimmed together with ordinary spaces, in any mix at either
			// end.
			Assert.AreEqual(expectedResult, StringUtils.TrimOld(str));
		}

		/// <summary>
		/// Yields lazily every UTF-16 code unit for which char.IsWhiteSpace is true.
		/// </summary>
		private IEnumerable<char> GetAllWhiteSpaceChars()
		{
			for (char c = '\0'; c < '\uFFFF'; c++)
			{
				if (char.IsWhiteSpace(c))
				{
					yield return c;
				}
			}
		}

		[Test]
		public void TrimOld_TestingAllCharIsWhitespaceChars()
		{
			// Source for whitespace characters: https://en.wikipedia.org/wiki/Whitespace_character#C#
			var str = string.Join("", GetAllWhiteSpaceChars());
			// Every whitespace character the framework knows is placed at both ends, and all of
			// them must be trimmed.
			Assert.AreEqual("hello", StringUtils.TrimOld(str + "hello" + str));
		}

		[Test]
		[TestCase("hello", "hello")]
		[TestCase(@"a\*+?{[()^$.# /-]}z", @"a\\\*\+\?\{\[\(\)\^\$\.\#\ \/\-\]\}z")]
		public void FullRegexEscape(string str, string expectedResult)
		{
			// Backslash, the regex metacharacters, '#', space, '/', '-', ']' and '}' are each
			// preceded by a backslash. Letters are left alone.
			Assert.AreEqual(expectedResult, StringUtils.FullRegexEscape(str));
		}

		[Test]
		[TestCase("abc", true)]
		[TestCase("\u1e09\u00be", false)]
		public void HasConsistentNormalization(string str, bool expectedResult)
		{
			// Plain ASCII is consistent, while this pair of characters is reported as not
			// consistent.
			Assert.AreEqual(expectedResult, StringUtils.HasConsistentNormalization(str));
		}

		[Test]
		[TestCase("abc", "abc")]
		[TestCase(@"a b c", @"a\0020b\0020c")]
		public void QuoteSpaces(string str, string expectedResult)
		{
			// Each space becomes a backslash followed by its four-digit hex code, 0020.
			Assert.AreEqual(expectedResult, StringUtils.QuoteSpaces(str));
		}

		[Test]
		[TestCase("abc", "abc")]
		[TestCase(@"a\0020b\0020c", "a b c")]
		public void UnquoteSpaces(string str, string expectedResult)
		{
			// The reverse: each backslash-0020 sequence becomes a space again.
			Assert.AreEqual(expectedResult, StringUtils.UnquoteSpaces(str));
		}

		[Test]
		[TestCase("abcd", "z", "", "abcd")]
		[TestCase("abcd", "z", "z", "abcd")]
		[TestCase("abc", "b", "d", "adc")]
		[TestCase("abc", "b", "B", "aBc")]
		[TestCase("abc", "B", "b", "abc")]
		[TestCase("aAaA", "a", "z", "zzzz")]
		[TestCase("AaAa", "a", "z", "zzzz")]
		[TestCase("aAaA", "A", "z", "zzzz")]
		[TestCase("AaAa", "A", "z", "zzzz")]
		[TestCase("AaAa", "AAAA", "ZZZZZ", "ZZZZZ")]
		[TestCase("AaAa", "AAAAA", "z", "AaAa")]
		public void ReplaceInsensitive(string str, string from, string to, string expectedResult)
		{
			// The search is case-insensitive, and the replacement is inserted exactly as given. A
			// search string longer than the input, such as "AAAAA", changes nothing.
			Assert.AreEqual(expectedResult, StringUtils.ReplaceInsensitive(str, from, to));
			// Doing the same replacement with everything lowercased must give the lowercased
			// expected result, which cross-checks each case.
			Assert.AreEqual(expectedResult.ToLowerInvariant(), str.ToLowerInvariant().Replace(from.ToLowerInvariant(), to.ToLowerInvariant()));
		}

		[Test]
		// backslash followed by non-white-space characters were treated as a punctuation token
		// the first character was skipped
		[TestCase(@"\1", @"\1")]
		[TestCase(@"\\", @"\\")] // already escaped ... is ignored
		// single back slashes are converted to a double backslash
		[TestCase(@"\", @"\\")]
		[TestCase(@"test\*", @"test\\*")]
		// new line characters are not converted
		[TestCase(@"Line1\nLine2", @"Line1\nLine2")]
		// unicode sequences are not converted 
		[TestCase(@"\uFFFF", @"\uFFFF")]
		// forced carriage returns are not escaped
		[TestCase(@"\r\n", @"\r\n")]
		public void QuoteNonArgumentBackSlashes(string text, string expectedResult)
		{
			// A lone backslash, or one before '*', is doubled. One followed by a digit, another
			// backslash, 'n', 'r' or 'u' is left as is.
			Assert.AreEqual(expectedResult, StringUtils.QuoteNonArgumentBackSlashes(text));
		}

		[Test]
		[TestCase("abc", "abc")]
		[TestCase("abc\ndef", "abc\r\ndef")]
		[TestCase("abc\r\ndef", "abc\r\ndef")]
		[TestCase("a\nbc\ndef", "a\r\nbc\r\ndef")]
		[TestCase("a\r\nbc\r\ndef", "a\r\nbc\r\ndef")]
		[TestCase("a\r\nbc\ndef", "a\r\nbc\r\ndef")]
		[TestCase("abc\rdef", "abc\rdef")]
		public void Unix2Dos(string str, string expectedResult)
		{
			// A bare "\n" becomes "\r\n", an existing "\r\n" is not doubled, and a lone "\r" is
			// left alone.
			Assert.AreEqual(expectedResult, StringUtils.Unix2Dos(str));
		}

		[Test]
		[TestCase("", 4, "")]
		[TestCase("cd", 4, "cd")]
		[TestCase("abcd", 4, "abcd")]
		[TestCase("abcd", 3, "bcd")]
		[TestCase("abcd", 2, "cd")]
		[TestCase("abcd", 0, "")]
		public void Right(string str, int length, string newStr)
		{
			// Returns the last length characters. A length of 4 on the two-character "cd" returns
			// the whole string rather than failing.
			Assert.AreEqual(newStr, StringUtils.Right(str, length));
		}

		[Test]
		[TestCase("", false)]
		[TestCase("1234", true)]
		[TestCase("1234 ", true)]
		[TestCase("1234a", false)]
		[TestCase("123.45", true)]
		[TestCase("abcd", false)]
		public void IsNumeric(string str, bool expectedResult)
		{
			// A decimal point and trailing space are accepted, while a letter or empty input gives
			// false.
			Assert.AreEqual(StringUtils.IsNumeric(str), expectedResult);
		}

		[Test]
		[TestCase("", "")]
		[TestCase("1234", "")]
		[TestCase("abcd", "")]
		[TestCase("<node attr=\"value\"", "value")]
		[TestCase("<node attr='value'", "value")]
		public void ValueBetweenQuotes(string str, string expectedResult)
		{
			// Returns the text between the first pair of double or single quotes, and an empty
			// string when there are none.
			Assert.AreEqual(StringUtils.ValueBetweenQuotes(str), expectedResult);
		}

		[Test]
		[TestCase("hello", false)]
		[TestCase("[hello", false)]
		[TestCase("hello]", false)]
		[TestCase("[hello]", true)]
		public void IsEnclosedInBrackets(string str, bool expectedResult)
		{
			// True only when the string both starts with '[' and ends with ']'.
			Assert.AreEqual(expectedResult, StringUtils.IsEnclosedInBrackets(str));
		}
	}
}
