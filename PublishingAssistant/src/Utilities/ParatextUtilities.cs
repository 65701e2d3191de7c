using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using Paratext.Data.Users;
using SIL.Extensions;
using SIL.IO;
using SIL.Scripture;
using PublishingAssistant.PAForms;
using System;
using System.IO;
using System.Text.RegularExpressions;

namespace PublishingAssistant.Utilities
{
	public class ParatextUtilities
	{
		/// <summary>
		/// See https://ubsicap.github.io/usx/notemarkers.html for explanation of note markers and
		/// discussion of "valid" ones.
		/// </summary>
		/// <remarks>
		/// THE FIRST CHARACTER OF A MARKER SHOULD NOT BE AN "X" UNLESS IT WILL BE FOR A
		/// CROSS REFERENCE, because the Study Bible Add-in will always use "x" or "ex" for
		/// a cross-reference, regardless of what followed the x. Special interpretive rules
		/// are applied here to handle the fact that when stripping out "\x ... \x*" sections
		/// from the base text, Paratext will actually check to see if "ex" was used and
		/// match that as well.
		///
		/// Notes:
		/// 1.  I've ignored the specialized ones: vp, fp, sem, lik as supposedly deprecated anyway.
		/// It would be simpler to use a negative look-ahead to assume everything except specified note
		/// markers and footnote markers and specialized ones ignored. But the value of my method is that
		/// it identifies any markers that we'll ignore if they exist in the project that are not, in fact,
		/// deprecated or specialized.
		///
		/// 2.  It might be worthwhile to add ex_seealso or ex_ss depending on what the guideline becomes.
		/// </remarks>
		public static readonly string[] POTENTIAL_STUDY_BIBLE_MARKERS = { "ef", "erq", "esb", "f", "x", "ex" };

		/// <summary>
		/// Scan results per project GUID plus job name; entries are never removed, so later edits
		/// to the project text are not seen until the process restarts.
		/// </summary>
		private static readonly Dictionary<string, HashSet<Tuple<string, string>>> cachedCategories
			= new Dictionary<string, HashSet<Tuple<string, string>>>();
		public static HashSet<Tuple<string, string>> CurrentCategories(ScrText project, Job job = null)
		{
			// A null job adds nothing to the key, so a scan without a job is cached apart from any
			// job of the same project.
			var projectJobKey = project.Guid + job?.JobName;
			if (!cachedCategories.ContainsKey(projectJobKey))
				cachedCategories[projectJobKey] = ScanProjectForSBNoteMarkersAndCats(
					ScrTextCollection.GetById(project.Guid, null, PtxUtils.PADeveloper.IsDeveloper), job);
			return cachedCategories[projectJobKey];
		}

		/// <summary>
		/// Shows the progress form for the whole scan and always closes it, even when a category is
		/// rejected or the user cancels.
		/// </summary>
		private static HashSet<Tuple<string, string>> ScanProjectForSBNoteMarkersAndCats(ScrText project, Job job)
		{
			ProgressForm.Reinitialize();
			PAGlobal.ProgressForm.Show();

			var scanResults = new HashSet<Tuple<string, string>>();
			try
			{
				var projectBookSet = project.Settings.BooksPresentSet;
				var numBooks = projectBookSet.SelectedBookNumbers.Count();
				PAGlobal.ProgressForm.ProgressSetMax(numBooks,
					string.Format("Scanning \"{0}\" for markers.", job == null ? project.Name : job.FriendlyName),
					string.Format(Localizer.Str("Scanning \"{0}\" for markers."),
						job == null ? project.Name : job.FriendlyName));
				// Only the book number changes in the loop; chapter and verse stay 1 and GetText
				// is called once per book with the project's versification.
				var verseRef = new VerseRef(1, 1, 1) {Versification = project.Settings.Versification};
				// Scan each book of the project
				var i = 0;
				foreach (var bookNum in projectBookSet.SelectedBookNumbers)
				{
					verseRef.BookNum = bookNum;
					var text = project.GetText(verseRef);
					// With a job, the job's "Changes" table is applied first, so markers and
					// categories are read from the text as that job will output it.
					if (job != null)
						text = ChangesTables.MapText(text, "Changes", job, "Text");
					scanResults.AddRange(ScanStringForSBNoteMarkersAndCategories(text));
					PAGlobal.ProgressForm.ProgressSetValue(++i, false);
					// Checked after each book, so a cancel takes effect between books, not during
					// one.
					PublishingAssistant.Utilities.CancelUtilities.CheckCancel();
				}
			}
			finally
			{
				PAGlobal.ProgressForm.Close();
			}

			return scanResults;
		}

		/// <summary>
		/// This is based on code from the Study Bible Add-in, but returns tuples of markers and
		/// subcategories (subcategory can be null) rather than delimited strings.
		/// </summary>
		/// <param name="text">The string to scan for markers and subcategories</param>
		/// <returns>A hashset of tuples (Marker, Subcategory) found in the provided text</returns>
		protected static HashSet<Tuple<string, string>> ScanStringForSBNoteMarkersAndCategories(string text)
		{
			// The category must match this pattern in full; for example "notes" passes, while
			// "my-notes" matches only "my" and is rejected.
			var catRegex = new Regex(@"[A-Za-z0-9]+");
			var results = new HashSet<Tuple<string, string>>();
			var alternation = string.Join("|", POTENTIAL_STUDY_BIBLE_MARKERS);
			// The capture group keeps each matched marker in the split output, so odd indexes hold
			// "\marker " and the following even index holds the text up to the next marker. A
			// marker only counts when followed by whitespace, so "\f*" or "\xo" do not match.
			var strings = Regex.Split(text, @"(\\(?:" + alternation + @")\s)");
			// Stops one short of the end, so a marker at the very end of the text, with no text
			// after it, is not counted.
			for (var i = 1; i < strings.Length - 1; i += 2)
			{
				// Drops the leading backslash and the trailing whitespace, so "\esb " becomes
				// "esb".
				var marker = strings[i].Substring(1, strings[i].Length - 2);
				// The three-letter markers (erq, esb) end with "\erqe" or "\esbe"; the others end
				// with "\f*", "\ex*" and so on.
				var endMarker = marker.Length == 3 ? @"\\" + marker + "e" : @"\\" + marker + @"\*";
				var match = Regex.Match(strings[i + 1],
					@"\\cat ([^\\]+)\\cat\*.*?" + endMarker, RegexOptions.Singleline);
				if (match.Success)
				{
					// An "invisible" mark might appear at the beginning or end of the category.
					// Since that mark is never expected to be part of a meaningful category name,
					// just discard it...
					var category = match.Groups[1].Value.Trim().Replace("\u200F", "").Replace("\u200E", "");
					// Throws on the first bad category, so the whole scan stops and nothing is
					// cached for that project and job.
					if (catRegex.Match(category).Groups[0].Value != category)
					{
						var msg = $"One of the note categories (\"{category}\") contains non alphanumeric characters.";
						var msgLoc = string.Format(Localizer.Str(
							"One of the note categories (\"{0}\") contains non alphanumeric characters."), category);
						throw new InvalidPADataException(msg, msgLoc);
					}
					// "ex" is folded into "x" so both cross-reference forms give one marker entry.
					results.Add(new Tuple<string, string>(marker == "ex" ? "x" : marker, category));
				}
				else
				{
					// A note without a category is stored with "", which
					// GetCategoriesFromScanResults leaves out.
					results.Add(new Tuple<string, string>(marker == "ex" ? "x" : marker, ""));
				}
			}

			return results;
		}

		public static HashSet<string> ScanCurrentProjectForSBNoteMarkers(ScrText project, Job job)
		{
			var currentCats = CurrentCategories(project, job);
			return GetSBNoteMarkersFromScanResults(currentCats);
		}

		public static HashSet<string> GetSBNoteMarkersFromScanResults(HashSet<Tuple<string, string>> scanResults)
		{
			var allNoteMarkersFound = new HashSet<string>();
			allNoteMarkersFound.AddRange(scanResults.Select(x => x.Item1));
			return allNoteMarkersFound;
		}

		public static HashSet<string> ScanCurrentProjectForCategories(ScrText project, Job job)
		{
			var currentCats = CurrentCategories(project, job);
			return GetCategoriesFromScanResults(currentCats);
		}

		public static HashSet<string> GetCategoriesFromScanResults(HashSet<Tuple<string, string>> scanResults)
		{
			var allCategoriesFound = new HashSet<string>();
			allCategoriesFound.AddRange(scanResults.Select(x => x.Item2).Where(x => !string.IsNullOrWhiteSpace(x)));
			return allCategoriesFound;
		}

		/// <summary>
		/// Change the Registration Information if the e-mail address has changed
		/// </summary>
		public static void UpdateRegistrationEmailIfChanged(string newEmail)
		{
			// Compared before trimming, so an address that differs only by spaces is still written
			// again, trimmed.
			if (newEmail == RegistrationInfo.DefaultUser.EmailAddress)
				return;
			var data = new RegistrationData(RegistrationInfo.DefaultUser.Name, RegistrationInfo.DefaultUser.RegistrationCode)
				{Email = newEmail.Trim(), SupporterName = RegistrationInfo.DefaultUser.SupportPerson};
			RegistrationInfo.ChangeRegistrationData(data);
		}

		/// <summary>
		/// Returns the project matching the specified subdirectory.
		/// </summary>
		public static ScrText ProjectBySubdirectory(string projectSubdirectory)
		{
			var settingsPath = Path.Combine(ScrTextCollection.SettingsDirectory, projectSubdirectory, "Settings.xml");
			if (File.Exists(settingsPath))
			{
				var xml = File.ReadAllText(settingsPath, System.Text.Encoding.UTF8);
				// Only the first <Guid> element is read, and no XML parsing is done.
				var guid = Regex.Match(xml, @"<Guid>(.*)</Guid>");
				return ScrTextCollection.GetById(HexId.FromStr(guid.Groups[1].Value), null, false);
			}

			// Thrown only when Settings.xml is missing from the project folder.
			throw new ArgumentException("Project not found.");
		}
	}
}
