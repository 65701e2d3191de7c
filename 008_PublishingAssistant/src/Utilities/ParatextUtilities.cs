/*
 * Finds which study Bible note markers a Paratext project uses and which category each note
 * carries. The pairs are cached by project name. CurrentCategories triggers the book-by-book scan
 * under a progress form, and the two Scan wrappers reduce the cached pairs to distinct markers or
 * non-blank categories. UpdateRegistrationEmailIfChanged is separate: it re-registers the Paratext
 * user with a new email.
 */
using Paratext.Data;
using Paratext.Data.Users;
using PublishingAssistant.PAForms;
using SIL.Extensions;
using NetLoc;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using SIL.Scripture;

namespace PublishingAssistant.Utilities
{
	public class ParatextUtilities
	{
		/// <summary>
		/// These entries are joined unescaped into a regex alternation, so they must not contain
		/// regex metacharacters.
		/// </summary>
		public static readonly string[] POTENTIAL_STUDY_BIBLE_MARKERS =
		{
			"ef",
			"erq",
			"esb",
			"f", // Footnote
			"x",
			"ex", // Cross-Reference
		};

		// Cache categories in dictionary so we don't scan the whole project every time we need the categories
		static readonly Dictionary<string, HashSet<Tuple<string, string>>> cachedCategories = new Dictionary<string, HashSet<Tuple<string, string>>>();
		/// <summary>
		/// The first read for a project name runs the full scan. Later reads for the same name
		/// reuse the stored set without rescanning.
		/// </summary>
		public static HashSet<Tuple<string, string>> CurrentCategories
		{
			get
			{
				if (!cachedCategories.ContainsKey(PAGlobal.CurrentProjectName))
				{
					cachedCategories[PAGlobal.CurrentProjectName] = ScanProjectForSBNoteMarkersAndCats(ScrTextCollection.Get(PAGlobal.CurrentProjectName));
				}
				return cachedCategories[PAGlobal.CurrentProjectName];
			}
		}

		static HashSet<Tuple<string, string>> ScanProjectForSBNoteMarkersAndCats(ScrText scr)
		{
			ProgressForm.Reinitialize();
			PAGlobal.ProgressForm.Show();
			var categories = new HashSet<Tuple<string, string>>();
			try
			{
				var version = scr;

				var books = version.Settings.BooksPresentSet;
				var bookCount = books.SelectedBookNumbers.Count();
				PAGlobal.ProgressForm.ProgressSetMax(bookCount, string.Format(Localizer.Str("Scanning {0} for markers."), version.Name));
				// One VerseRef is reused for all books. Only its book number changes per
				// iteration, and GetText returns that whole book.
				var verseRef = new VerseRef(1, 1, 1, version.Settings.Versification);

				int currentProgress = 0;
				foreach (var bookNum in books.SelectedBookNumbers)
				{
					verseRef.BookNum = bookNum;
					var bookText = version.GetText(verseRef, false /* includeAttributes */, false /* includeFootnotes */);
					categories.AddRange(ScanStringForSBNoteMarkersAndCategories(bookText));
					PAGlobal.ProgressForm.ProgressSetValue(++currentProgress);
					PAGlobal.CheckCancel();
				}
			}
			finally
			{
				// Runs even if a scan or CheckCancel throws, so the progress form is closed.
				PAGlobal.ProgressForm.Close();
			}
			return categories;
		}

		/// <summary>Scans a bookText string for specific Study Bible markers and returns a HashSet of Tuples of markers and cat names</summary>
		static protected HashSet<Tuple<string, string>> ScanStringForSBNoteMarkersAndCategories(string text)
		{
			//Match Alphanumeric Chars
			var alphanumericRegex = new Regex(@"[A-Za-z0-9]+");
			// Scan for paired markers surrounding each reference
			var pairedSBMarkers = new HashSet<Tuple<string, string>>();
			string joinedMarkers = string.Join("|", POTENTIAL_STUDY_BIBLE_MARKERS);

			// The capturing group keeps each matched opener at an odd index, with the text that
			// follows it at the next even index. For example, "a \f + \cat Names\cat* b\f*" splits
			// into "a ", "\f " and "+ \cat Names\cat* b\f*".
			var versions = Regex.Split(text, string.Format(@"(\\(?:{0})\s)", joinedMarkers));

			for (int i = 1; i < versions.Length - 1; i += 2)
			{
				// Drops the leading backslash and the trailing whitespace character, leaving, for
				// example, f or esb.
				var marker = versions[i].Substring(1, versions[i].Length - 2);
				// Three-letter markers close with the marker plus e (\esb becomes \esbe). Shorter
				// markers close with an asterisk (\f becomes \f*). A category only counts if this
				// closer follows it within the same segment.
				var closeMarker = marker.Length == 3 ? string.Format(@"\\{0}e", marker) : string.Format(@"\\{0}\*", marker);
				var possibleCatMatchObj = Regex.Match(versions[i + 1], string.Format(@"\\cat ([^\\]+)\\cat\*.*?{0}", closeMarker), RegexOptions.Singleline);

				if (possibleCatMatchObj.Success)
				{
					var catString = possibleCatMatchObj.Groups[1].Value.Trim();
					// The first alphanumeric run must equal the whole category. A category such as
					// "Key Terms", which contains a space, therefore throws.
					if (alphanumericRegex.Match(catString).Groups[0].Value != catString)
					{
						var msg = string.Format("One of the note categories (\"{0}\") contains non alphanumeric characters.", catString);
						var locMsg = string.Format(Localizer.Str("One of the note categories (\"{0}\") contains non alphanumeric characters."), catString);
						throw new InvalidPADataException(msg, locMsg);
					}
					// ex is recorded as x, so both cross-reference forms share one marker entry.
					// Notes without a category are stored with an empty category, which
					// GetCategoriesFromScanResults filters out.
					pairedSBMarkers.Add(new Tuple<string, string>(marker == "ex" ? "x" : marker, catString));
				}
				else
				{
					pairedSBMarkers.Add(new Tuple<string, string>(marker == "ex" ? "x" : marker, ""));
				}
			}
			return pairedSBMarkers;
		}
		public static HashSet<string> ScanCurrentProjectForSBNoteMarkers()
		{
			return GetSBNoteMarkersFromScanResults(CurrentCategories);
		}
		public static HashSet<string> GetSBNoteMarkersFromScanResults(HashSet<Tuple<string, string>> scanResults)
		{
			var sbNoteMarkers = new HashSet<string>();
			sbNoteMarkers.AddRange(scanResults.Select(x => x.Item1));
			return sbNoteMarkers;
		}
		public static HashSet<string> ScanCurrentProjectForCategories()
		{
			return GetCategoriesFromScanResults(CurrentCategories);
		}
		public static HashSet<string> GetCategoriesFromScanResults(HashSet<Tuple<string, string>> scanResults)
		{
			var categories = new HashSet<string>();
			categories.AddRange(scanResults.Select(x => x.Item2).Where(x => !String.IsNullOrWhiteSpace(x)));
			return categories;
		}

		/// <summary>The email registration changed in settings: update Paratext.</summary>
		public static void UpdateRegistrationEmailIfChanged(string newEmail)
		{
			if (newEmail == RegistrationInfo.EmailAddress) return;
			RegistrationInfo.ChangeRegistrationData(
				new RegistrationData(RegistrationInfo.UserName, RegistrationInfo.RegistrationCode)
				{
					Email = newEmail.Trim(),
					SupporterName = RegistrationInfo.SupportPerson
				});
		}
	}
}
