/*
 * Parses a \fig entry into its fields and finds the picture file on disk. A constructor builds
 * FigText, and Parse splits it into a link ID, a caption and attributes. When a job is present,
 * Parse then searches the illustration folders for the file. The search prefers any non-.jpg match
 * and then the .jpg with the highest horizontal resolution; it byte-compares tied files and throws
 * InvalidPADataException when they differ. CalculateCaptionText, ToUsfm2String and ToString read
 * the parsed fields, so Parse has to run first.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using SIL.Extensions;
using SIL.IO;
using NetLoc;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Illustrations
{
	public class Illustration
	{
		public string LinkID;
		public string Description;
		public string FilePath;
		public string Size;
		public string Location;
		public string Copy;
		public string Caption;
		public string Reference;
		public readonly string FigText;
		public readonly TextMetadata illustrationTextMetadata;
		private readonly Job job;
		private BreakingChanges breakingChanges;

		public string ParatextFileName { get; private set; }

		/// <summary>
		/// An empty id becomes a fixed placeholder chosen by the AppendedBookIllustrations breaking
		/// change. The id is then prefixed so FigText has the id|caption|attributes shape Parse
		/// expects, with right-to-left marks removed.
		/// </summary>
		public Illustration(string id, string figText, Job job)  // constructor for standard Paratext (de-facto USFM2 format at this point).
		{
			breakingChanges = new BreakingChanges(job.JobSpecs.GetSavedSpecs());
			illustrationTextMetadata = null;
			if (string.IsNullOrEmpty(id))
			{
				// fig without identifier is used a lot in old scripture texts. It then has identifier fig9999. Let's never complain about it.
				if (breakingChanges[BreakingChangesEnum.AppendedBookIllustrations])
					id = "iXXX9999";
				else
					id = "fig9999";
			}

			FigText = id + "|" + figText.Replace("\u200F", "");
			this.job = job;
		}

		/// <summary>
		/// FigText starts with an empty first field, and with job left null Parse never searches
		/// for the file. breakingChanges may be null; CalculateCaptionText then treats the
		/// reference-only-with-caption rule as off.
		/// </summary>
		public Illustration(string figText, BreakingChanges breakingChanges)  // constructor for generic InDesign document without figure marker for scripture illustration.
		{
			this.breakingChanges = breakingChanges;
			illustrationTextMetadata = null;
			FigText = "|" + figText.Replace("\u200F", "");
			job = null;
		}

		/// <summary>
		/// FigText is taken unchanged from the metadata contents, so it must already hold the three
		/// pipe-separated fields.
		/// </summary>
		public Illustration(TextMetadata illustrationTextMetadata, Job job)  // constructor for USFM3 illustration parsing.
		{
			breakingChanges = new BreakingChanges(job.JobSpecs.GetSavedSpecs());
			this.illustrationTextMetadata = illustrationTextMetadata;
			FigText = illustrationTextMetadata.Contents;
			this.job = job;
		}

		/// <summary>
		/// Shows an error and returns false when FigText does not split into exactly three fields.
		/// Throws InvalidPADataException when src holds a character invalid in file names.
		/// Otherwise it fills the fields and returns true.
		/// </summary>
		public bool Parse()
		{
			var parts = FigText.Split('|');
			if (parts.Length != 3)
			{
				var logMessage = $@"Invalid \fig formatting: {FigText}";
				var userMessage = string.Format(Localizer.Str("Invalid \\fig formatting: {0}"), FigText);
				UI.TestableMessageBox(logMessage,
					userMessage, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}

			if (breakingChanges == null && UI.TestMode)
			{
				LinkID = null;
			}
			else if (breakingChanges[BreakingChangesEnum.AppendedBookIllustrations])
			{
				// A leading "Illustration::" and then a leading "i" go through EnsureNotStartsWith
				// before the rest becomes the link ID.
				var figLinkID = parts[0].EnsureNotStartsWith("Illustration::").EnsureNotStartsWith("i");
				LinkID = figLinkID;
			}
			else LinkID = parts[0].Right(4);// take the last four characters only.
			Caption = parts[1].Trim();

			// Each attribute is read from a name="value" pair in the third field, and an absent
			// attribute leaves an empty string. E.g. src="a.jpg" size="col" gives ParatextFileName
			// "a.jpg" and Size "col".
			Description = Regex.Match(parts[2], "alt=\"([^\"]*)\"").Groups[1].Value.Trim();
			ParatextFileName = Regex.Match(parts[2], "src=\"([^\"]*)\"").Groups[1].Value.Trim();
			Size = Regex.Match(parts[2], "size=\"([^\"]*)\"").Groups[1].Value.Trim();
			Location = Regex.Match(parts[2], "loc=\"([^\"]*)\"").Groups[1].Value.Trim();
			Copy = Regex.Match(parts[2], "copy=\"([^\"]*)\"").Groups[1].Value.Trim();
			Reference = Regex.Match(parts[2], "ref=\"([^\"]*)\"").Groups[1].Value.Trim();

			// Splitting on invalid file-name characters and joining the pieces drops those
			// characters, so any difference means the name held one.
			if (ParatextFileName != string.Concat(ParatextFileName.Split(Path.GetInvalidFileNameChars())))
			{
				var logMessage = string.Format(
					"There is an invalid character in the file name, \"{0}\", which comes from the illustration " +
					"description, \"{1}\". Fix the description and try again.", ParatextFileName, FigText);
				var userMessage = string.Format(Localizer.Str(
					"There is an invalid character in the file name, \"{0}\", which comes from the illustration " +
					"description, \"{1}\". Fix the description and try again."), ParatextFileName, FigText);
				throw new InvalidPADataException(logMessage, userMessage);
			}

			if (job != null)
				FindFilePath();
			return true;
		}

		/// <summary>
		/// Tries the name as written first. A second search runs only if nothing was found and the
		/// character clean-up below changes the name. FilePath stays null when neither search finds
		/// a file.
		/// </summary>
		private void FindFilePath()
		{
			var scrTextFolder = job.ScrText.Directory;
			FilePath = FindFilePath(scrTextFolder, ParatextFileName);
			if (FilePath == null)
			{
				var cleanFileName = ParatextFileName.Replace('‑', '-').Replace('\u00A0', ' ').Replace("\u00AD", ""); // non-breaking hyphen -> -, non-breaking space -> regular space, soft hyphen (U+00AD) -> <empty>
				if (cleanFileName != ParatextFileName)
				{
					FilePath = FindFilePath(scrTextFolder, cleanFileName);
				}
			}
		}

		/// <summary>
		/// Returns the chosen full path, or null when no folder holds a candidate. For "map.jpg" it
		/// tries map.jpg, map.pdf, map.indd, map.ai, map.tiff and map.tif; any other name is tried
		/// only as written.
		/// </summary>
		private string FindFilePath(string scrTextFolder, string attemptedName)
		{
			var nameCandidates = new List<string>{ attemptedName };
			// Add basename with different extensions to list of names to try if we have a .jpg file to find
			if (attemptedName.EndsWith(".jpg", StringComparison.InvariantCultureIgnoreCase))
			{
				// Check from the end for .jpg since extra properties may have been added after the name
				var baseName = attemptedName.Substring(0, attemptedName.Length - ".jpg".Length);
				nameCandidates.AddRange(new[] {".pdf", ".indd", ".ai", ".tiff", ".tif"}.Select(suffix => baseName + suffix));
			}

			// Process basename with different extensions in each of possible illustration folders in order of priority (so
			//	that candidate paths get loaded in that order):
			//	1.	Optional illustrations folder from the application settings
			//	2.	Job specific illustrations folder
			//	3.	Local figures folder of the project
			//	4.	Figures folder of the project
			var candidatePaths = new Dictionary<string, double>();
			// Holds folder paths in lower case so a folder named by more than one setting is
			// scanned only once.
			var consideredPaths = new List<string>();
			if (PAGlobal.AppSettings.UseOptionalIllustrationsFolder)
				AddCandidates(consideredPaths, candidatePaths, nameCandidates, PAGlobal.AppSettings.OptionalIllustrationsFolder);
			AddCandidates(consideredPaths, candidatePaths, nameCandidates, job.AdjustmentProps.OptionalIllustrationsFolder);
			AddCandidates(consideredPaths, candidatePaths, nameCandidates, Path.Combine(scrTextFolder, "Local", "figures"));
			AddCandidates(consideredPaths, candidatePaths, nameCandidates, Path.Combine(scrTextFolder, "figures"));

			// Any non-.jpg match wins over every .jpg. A single one is returned directly, and
			// several go to the byte comparison regardless of resolution.
			var nonJpgCandidatesCount = candidatePaths.Keys.Count(s => !s.EndsWith(".jpg", StringComparison.InvariantCultureIgnoreCase));
			if (nonJpgCandidatesCount == 1)
				return candidatePaths.Keys.First(s => !s.EndsWith(".jpg", StringComparison.InvariantCultureIgnoreCase));
			else if (nonJpgCandidatesCount > 0)
			{
				var duplicateCandidates = candidatePaths.Keys
					.Where(s => !s.EndsWith(".jpg", StringComparison.InvariantCultureIgnoreCase)).ToList();
				return ConsiderMultipleCandidatePaths(attemptedName, duplicateCandidates);
			}

			if (candidatePaths.Keys.Count == 1)
				return candidatePaths.Keys.First();
			else if (candidatePaths.Keys.Count > 0)
			{
				// Among .jpg files the highest horizontal resolution wins; e.g. one at 72 in
				// figures and one at 300 in Local/figures returns the Local/figures path. Tied
				// files are compared, and a best value under 300 selects the low-resolution error
				// text.
				var bestResolution = candidatePaths.Values.Max();
				if (candidatePaths.Values.Count(d => d == bestResolution) == 1)
					return candidatePaths.First(t => t.Value == bestResolution).Key;

				var highestResCandidates = candidatePaths.Where(t => t.Value == bestResolution)
					.Select(t => t.Key).ToList();
				return ConsiderMultipleCandidatePaths(attemptedName, highestResCandidates, bestResolution < 300);
			}

			return null;
		}

		/// <summary>
		/// Adds the files found in sourceFolder, keyed by full path with their resolution as value,
		/// unless this search already handled that folder.
		/// </summary>
		private static void AddCandidates(
			List<string> consideredPaths, Dictionary<string, double> pathCandidates, List<string> nameCandidates,
			string sourceFolder)
		{
			if (!consideredPaths.Contains(sourceFolder.ToLowerInvariant()))
			{
				pathCandidates.AddRange(ObtainCandidates(nameCandidates, sourceFolder));
				consideredPaths.Add(sourceFolder.ToLowerInvariant());
			}
		}

		/// <summary>
		/// Relies on Parse having set Caption and Reference. The localized reference is added in
		/// parentheses when ShowFigReference is on and either the caption is not blank or the
		/// IllustrationReferenceOnlyWithCaption breaking change is off. With a job, that flag comes
		/// from the saved job specs; otherwise it comes from the stored breaking changes, where
		/// null counts as off. E.g. an empty caption with the flag off gives the reference alone,
		/// with a leading space.
		/// </summary>
		public string CalculateCaptionText(PADocPreferences preferences)
		{
			var captionText = "";
			if (Caption.Length > 0)
				captionText = Caption;
			if (Reference.Length > 0 && preferences.ShowFigReference && (captionText.Trim().Length > 0 ||
				!(job != null
					? BreakingChanges.GetValue(job.JobSpecs.GetSavedSpecs(),
						BreakingChangesEnum.IllustrationReferenceOnlyWithCaption)
					: breakingChanges != null &&
						breakingChanges[BreakingChangesEnum.IllustrationReferenceOnlyWithCaption])))
			{
				captionText += " (" + ReferenceUtilities.LocalizeReference(Reference, preferences) + ")";
			}

			return captionText;
		}

		/// <summary>
		/// Reads every candidate fully and compares its bytes with the first; identical copies
		/// count as one and the first path is returned. Otherwise it throws, listing the first path
		/// and those that differ from it.
		/// </summary>
		private static string ConsiderMultipleCandidatePaths(
			string attemptedName, List<string> candidates, bool lowResolution = false)
		{
			// If they are all the same, it's ok.
			var imageToMatch = RobustFile.ReadAllBytes(candidates.First());
			var different = false;
			var listOfFiles = "";
			foreach (var candidate in candidates.Skip(1))
			{
				var image = RobustFile.ReadAllBytes(candidate);
				if (!imageToMatch.SequenceEqual(image))
				{
					different = true;
					listOfFiles = listOfFiles + Environment.NewLine + candidate;
				}
			}

			if (!different)
				return candidates.First();

			string error;
			string userError;
			if (lowResolution)
			{
				error = string.Format(Localizer.Str(
					"A Paratext illustration requested this file: {0}. The files listed below are placement candidates, but they are all low resolution. Please supply a high resolution alternative."),
					attemptedName) + Environment.NewLine + Environment.NewLine + candidates.First() + listOfFiles;
				userError = string.Format(
					"A Paratext illustration requested this file: {0}. The files listed below are placement candidates, but they are all low resolution. Please supply a high resolution alternative.",
					attemptedName) + Environment.NewLine + Environment.NewLine + candidates.First() + listOfFiles;
			}
			else
			{
				error = string.Format(Localizer.Str(
					"A Paratext illustration requested this file: {0}. The files listed below are placement candidates. Please delete all but one of them."),
					attemptedName) + Environment.NewLine + Environment.NewLine + candidates.First() + listOfFiles;
				userError = string.Format(
					"A Paratext illustration requested this file: {0}. The files listed below are placement candidates. Please delete all but one of them.",
					attemptedName) + Environment.NewLine + Environment.NewLine + candidates.First() + listOfFiles;
			}
			throw new InvalidPADataException(userError, error);
		}

		/// <summary>
		/// Maps each name found under basePath to its resolution and skips the rest, so the result
		/// may be empty.
		/// </summary>
		private static Dictionary<string, double> ObtainCandidates(List<string> nameCandidates, string basePath)
		{
			var candidates = new Dictionary<string, double>();
			foreach (var candidateName in nameCandidates)
			{
				var candidatePath = Path.Combine(basePath, candidateName);
				if (File.Exists(candidatePath))
					candidates.Add(candidatePath, DetermineResolution(candidatePath));
			}

			return candidates;
		}

		// .indd, .ai, .pdf and .idml graphics are treated as very high resolution, as they are vector drawings and are potentially scalable to poster size.
		// Other images report their horizontal resolution.
		private static float DetermineResolution(string attemptedPath)
		{
			if (attemptedPath.EndsWith(".indd", StringComparison.OrdinalIgnoreCase) ||
				attemptedPath.EndsWith(".ai", StringComparison.OrdinalIgnoreCase) ||
				attemptedPath.EndsWith(".pdf", StringComparison.OrdinalIgnoreCase) ||
				attemptedPath.EndsWith(".idml", StringComparison.OrdinalIgnoreCase))
				return 1000f;

			// System.Drawing reports files it cannot decode as OutOfMemoryException, which becomes
			// a data error naming the file.
			try
			{
				using (var image = Image.FromFile(attemptedPath))
					return image.HorizontalResolution;
			}
			catch (OutOfMemoryException)
			{
				var message = string.Format(
					"There was a problem reading the illustration file: {0}. " +
					"It might be corrupted or it might be in a format that .Net " +
					"doesn't understand. You could try getting another copy from the illustration repository.",
					attemptedPath);
				var messageL10n = string.Format(Localizer.Str(
						"There was a problem reading the illustration file: {0}. " +
						"It might be corrupted or it might be in a format that .Net " +
						"doesn't understand. You could try getting another copy from the illustration repository."),
					attemptedPath);
				throw new InvalidPADataException(message, messageL10n);
			}
		}

		/// <summary>
		/// Seven pipe-separated fields; unlike ToString it includes Size and leaves out LinkID.
		/// </summary>
		public string ToUsfm2String()
		{
			return Description + "|" + ParatextFileName + "|" + Size + "|" + Location + "|" + Copy + "|" + Caption + "|" + Reference;
		}

		public override string ToString()
		{
			return LinkID + "|" + Description + "|" + ParatextFileName + "|" + Location + "|" + Copy + "|" + Caption + "|" + Reference;
		}
	}
}
