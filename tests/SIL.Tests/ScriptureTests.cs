/*
 * Exercises the scripture types. Canon maps book ids to numbers and back. BookSet turns id strings
 * into sorted selections and survives XML serialization. VerseRef parses, formats, compares and
 * steps references within the bounds a versification sets. A versification loaded from a temporary
 * file shows references being moved between versifications.
 */
using System.Linq;
using NUnit.Framework;
using SIL.Scripture;

namespace SIL.Tests
{
	[TestFixture]
	public class ScriptureTests
	{
		[Test]
		public void Canon_MapsIdsAndNumbersBothWays()
		{
			Assert.That(Canon.BookIdToNumber("GEN"), Is.EqualTo(1));
			// The second argument allows lowercase ids; without it, "mat" is unknown. Unknown ids
			// give 0.
			Assert.That(Canon.BookIdToNumber("mat", true), Is.EqualTo(40));
			Assert.That(Canon.BookIdToNumber("mat", false), Is.EqualTo(0));
			Assert.That(Canon.BookIdToNumber("XYZ"), Is.EqualTo(0));
			Assert.That(Canon.BookNumberToId(66), Is.EqualTo("REV"));
			// A book number with no id returns the supplied fallback.
			Assert.That(Canon.BookNumberToId(0, "***"), Is.EqualTo("***"));
			Assert.That(Canon.IsCanonical("TOB"), Is.True);
			Assert.That(Canon.IsCanonical("FRT"), Is.False);
			Assert.That(Canon.ExtraBooks, Is.EqualTo(new[] { "XXA", "XXB", "XXC", "XXD", "XXE", "XXF", "XXG" }));
			// GLO has a book number but is not part of ScriptureBooks.
			Assert.That(Canon.ScriptureBooks.IsSelected(Canon.BookIdToNumber("GLO")), Is.False);
		}

		[Test]
		public void BookSet_ReadsTheIdsItWrites()
		{
			// Ids may share a string separated by spaces and come in any order or case; the
			// numbers come back sorted.
			var set = new BookSet(new[] { "REV GEN", "mat" });
			Assert.That(set.SelectedBookNumbers, Is.EqualTo(new[] { 1, 40, 66 }));
			Assert.That(set.FirstSelectedBookNum, Is.EqualTo(1));
			// Books writes the ids in book order, so they read back as GEN, MAT, REV.
			Assert.That(new BookSet(new[] { set.Books }).SelectedBookIds, Is.EqualTo(new[] { "GEN", "MAT", "REV" }));
			// The two numbers bound an inclusive range: books 41 to 43.
			Assert.That(new BookSet(41, 43).AllIds(), Is.EqualTo("MRK LUK JHN"));
			Assert.That(new BookSet().FirstSelectedBookNum, Is.EqualTo(0));
			Assert.That(set.NextSelected(40), Is.EqualTo(66));
			// At the last selected book, NextSelected returns that book again.
			Assert.That(set.NextSelected(66), Is.EqualTo(66));

			// A job's permissions file keeps the books through XmlSerializer.
			var serializer = new System.Xml.Serialization.XmlSerializer(typeof(BookSet));
			var text = new System.IO.StringWriter();
			serializer.Serialize(text, set);
			var read = (BookSet)serializer.Deserialize(new System.IO.StringReader(text.ToString()));
			Assert.That(read.SelectedBookNumbers, Is.EqualTo(new[] { 1, 40, 66 }));
		}

		[Test]
		public void VerseRef_ParsesAndFormatsReferences()
		{
			var vref = new VerseRef("MAT 5:3", ScrVers.English);
			Assert.That((vref.BookNum, vref.ChapterNum, vref.VerseNum), Is.EqualTo((40, 5, 3)));
			Assert.That(vref.ToString(), Is.EqualTo("MAT 5:3"));
			// Book × 1,000,000 + chapter × 1,000 + verse: 40,000,000 + 5,000 + 3 = 40005003.
			Assert.That(vref.BBBCCCVVV, Is.EqualTo(40005003));
			Assert.That(new VerseRef(40005003).Equals(vref), Is.True);

			// For the bridge 3-5a, VerseNum is the first verse and LastVerse is 5 with the segment
			// letter dropped. AllVerses yields each whole verse from 3 to 5.
			var bridge = new VerseRef("GEN 1:3-5a");
			Assert.That(bridge.VerseNum, Is.EqualTo(3));
			Assert.That(bridge.LastVerse, Is.EqualTo(5));
			Assert.That(bridge.AllVerses().Select(v => v.VerseNum), Is.EqualTo(new[] { 3, 4, 5 }));
			// Book, chapter and verse are each padded to three digits, and the segment letter is
			// kept.
			Assert.That(new VerseRef("GEN 1:4b").BBBCCCVVVS, Is.EqualTo("001001004b"));
			Assert.That(new VerseRef("FRT 1").Verse, Is.EqualTo("0"));

			// Only book ids are accepted, not full names or unknown ids.
			Assert.Throws<System.ArgumentException>(() => new VerseRef("Matthew 5:3"));
			Assert.Throws<System.ArgumentException>(() => new VerseRef("XYZ 5:3"));
		}

		[Test]
		public void VerseRef_OverlapsBySharedVerseButNotByOtherSegment()
		{
			// 3-5 contains 5; 3-6 holds neither 1 nor 7; segments a and b differ, but the whole
			// verse 4 contains 4a.
			Assert.That(VerseRef.AreOverlappingVersesRanges("3-5", "5"), Is.True);
			Assert.That(VerseRef.AreOverlappingVersesRanges("1,7", "3-6"), Is.False);
			Assert.That(VerseRef.AreOverlappingVersesRanges("4a", "4b"), Is.False);
			Assert.That(VerseRef.AreOverlappingVersesRanges("4a", "4"), Is.True);
			Assert.That(new VerseRef("JHN 3:16").OverlapsAny(new VerseRef("JHN 4:16")), Is.False);
		}

		[Test]
		public void Versification_BoundsReferencesAndSteps()
		{
			Assert.That(ScrVers.English.GetLastChapter(Canon.BookIdToNumber("PSA")), Is.EqualTo(150));
			Assert.That(ScrVers.English.GetLastVerse(Canon.BookIdToNumber("3JN"), 1), Is.EqualTo(14));
			Assert.That(new VerseRef("MAT 28:20").Valid, Is.True);
			Assert.That(new VerseRef("MAT 28:21").Valid, Is.False);
			Assert.That(new VerseRef("MAT 29:1").Valid, Is.False);
			Assert.That(new VerseRef("OBA 1:1").LastChapter, Is.EqualTo(1));

			// GEN 1 ends at verse 31, so stepping past the bridge's last verse rolls over to the
			// next chapter; past MAL 4:6 it rolls over to the next book.
			var vref = new VerseRef("GEN 1:30-31");
			vref.NextVerse();
			Assert.That(vref.ToString(), Is.EqualTo("GEN 2:1"));
			vref = new VerseRef("MAL 4:6");
			vref.NextVerse();
			Assert.That(vref.ToString(), Is.EqualTo("MAT 1:1"));
		}

		[Test]
		public void ChangeVersification_MapsThroughTheStandardVerses()
		{
			string file = System.IO.Path.GetTempFileName();
			// Each "=" line pairs a verse of this versification with another verse. The traces
			// below show English GEN 32:1 becoming 31:55 here, and this versification's 32:1
			// becoming 32:2.
			System.IO.File.WriteAllText(file, "# test\nGEN 32 25\nGEN 31:55 = GEN 32:1\nGEN 32:1 = GEN 32:2\n");
			var other = new ScrVers(Versification.Table.Implementation.Load(file, "Test"));
			Assert.That(other.FullPath, Is.EqualTo(file));

			var vref = new VerseRef("GEN 32:1", ScrVers.English);
			vref.ChangeVersification(other);
			Assert.That(vref.ToString(), Is.EqualTo("GEN 31:55"));
			Assert.That(vref.Versification, Is.EqualTo(other));

			var range = new VerseRef("GEN 32:1-3", other);
			// In the range, the first verse maps 1 → 2 and verse 3 has no mapping, so the range
			// becomes "2-3".
			range.ChangeVersificationWithRanges(ScrVers.English);
			Assert.That(range.Verse, Is.EqualTo("2-3"));

			var original = new VerseRef("GEN 32:1", ScrVers.English);
			var changed = original;
			// The by-ref overload changes only the variable passed, so original still reads GEN
			// 32:1.
			other.ChangeVersification(ref changed);
			Assert.That(original.ToString(), Is.EqualTo("GEN 32:1"));
			Assert.That(changed.ToString(), Is.EqualTo("GEN 31:55"));

			// A layout's hidden chapter may carry a negative chapter: it is kept as it is.
			var hidden = new VerseRef("GEN -1:5", ScrVers.English);
			hidden.ChangeVersificationWithRanges(other);
			Assert.That((hidden.ChapterNum, hidden.VerseNum), Is.EqualTo((-1, 5)));
		}
	}
}
