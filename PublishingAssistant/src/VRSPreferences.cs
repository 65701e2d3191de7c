/*
 * Reads running-header separators, single-chapter-book chapter-number rules, breaking-change flags
 * and book names from a string dictionary of specification values. The same object answers both
 * preference interfaces. It has no document behind it, so it has no job and its ruler-unit sizes
 * throw. A missing key leaves the matching separator null.
 */
using System;
using System.Collections.Generic;
using PublishingAssistant.Interfaces;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;
using Paratext.Data;
using PublishingAssistant;
using SIL.Scripture;

namespace PublishingAssistant
{
public class VRSPreferences : IDocumentHeaderPreferences, IDocPreferences
{
	private readonly bool singleChapterBookHideChapterNumber;
	private readonly Paratext.Data.ScrText project;
  private readonly BreakingChanges breakingChanges = new BreakingChanges();
  public VRSPreferences(Dictionary<string,string> vrs, Paratext.Data.ScrText scr)
	{
		    HeaderNonConsecutiveSeparator = vrs.GetFromDictionaryOrNull("ppRunningHeaderNonConsecutiveSeparator");
      HeaderConsecutiveSeparator = vrs.GetFromDictionaryOrNull("ppRunningHeaderConsecutiveSeparator");
      HeaderNonConsecutiveSeparatorVerseOnly = vrs.GetFromDictionaryOrNull("ppRunningHeaderNonConsecutiveSeparatorVerseOnly");
      HeaderChapVerseSeparator = vrs.GetFromDictionaryOrNull("ppRunningHeaderChapVerseSeparator");
      HeaderBookChapterSeparator = vrs.GetFromDictionaryOrNull("ppRunningHeaderBookNameChapterSeparator");
      // Only a value that starts with "yes" in any case turns hiding on. "Yes" and "yesterday"
      // both count. A missing key gives false.
      singleChapterBookHideChapterNumber = vrs.GetFromDictionaryOrNull("ppSingleChapterBookHideChapterNum")?.StartsWith("yes", StringComparison.InvariantCultureIgnoreCase) == true;
			breakingChanges.LoadValues(vrs);
      // A missing key is passed on as an empty string instead of null.
      bookNameInfos = new DocBookNameData(vrs.GetFromDictionaryOrNull("ppBookNameInfos") ?? "");
      project = scr;
  }

  public string HeaderConsecutiveSeparator { get; set; }
  public string HeaderNonConsecutiveSeparator { get; set; }
  public string HeaderNonConsecutiveSeparatorVerseOnly { get; set; }
  public string HeaderChapVerseSeparator { get; set; }
  public string HeaderBookChapterSeparator { get; set; }
  /// <summary>
  /// Looks the flag up in the values that LoadValues took from the same dictionary.
  /// </summary>
  public bool BreakingChangeValue(BreakingChangesEnum breakingChange) => breakingChanges[breakingChange];
  // IDocPreferences members: the specifications' book names; no document, so no job and no sizes in ruler units.
  private DocBookNameData bookNameInfos;
  DocBookNameData IDocPreferences.BookNameInfos { get => bookNameInfos; set => bookNameInfos = value; }
  Job IDocPreferences.Job => null;
  double IDocPreferences.BodyLineSize => throw new NotSupportedException("Specifications without a document have no sizes in ruler units.");
  double IDocPreferences.ImageToCaptionSpace => throw new NotSupportedException("Specifications without a document have no sizes in ruler units.");
	public bool ShowSingleChapterNumber(string id)
	{
		// While hiding is off, every book shows its chapter number.
		if (!singleChapterBookHideChapterNumber)
			return true;
		// A book id the canon does not know never shows a number.
		if (SIL.Scripture.Canon.BookIdToNumber(id) <= 0)
			return false;
		// Tests without a project use a fixed list of one-chapter books. For example, "JUD" gives
		// false and "GEN" gives true.
		if (project == null && UI.TestMode)
			return !(id =="OBA" || id == "PHM" || id == "2JN" || id=="3JN" || id=="JUD");
		VerseRef src = new VerseRef(id, "1", "1", project?.Settings.Versification);
		// A book whose last chapter in the project's versification is 1 hides its number.
		return src.LastChapter != 1;
	}
}
}
