/*
 * Parses a \fig record of the form id|caption|attributes into illustration fields and, when a job
 * is present, finds the matching image file on disk. The constructors build FigText. Parse splits
 * it, fills the public fields from the quoted alt, src, size, loc, copy and ref attributes, and
 * checks the file name. FindFilePath then searches several figure folders. A single non-.jpg
 * candidate beats .jpg files, and among .jpg files the highest horizontal resolution wins; ties
 * between files with different contents raise InvalidPADataException. ToUsfm2String and ToString
 * rejoin the parsed fields with pipes.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using PtxUtils;
using PublishingAssistant.Utilities;
using SIL.Extensions;
using SIL.IO;

namespace PublishingAssistant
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

		/// <summary>
		/// Null when the FigText-only constructor is used, in which case Parse skips the file
		/// search.
		/// </summary>
		private readonly Job job;
		/// <summary>
		/// Flags from the job's saved specs. AppendedBookIllustrations chooses both the fallback id
		/// format and the way Parse derives LinkID.
		/// </summary>
		private BreakingChanges breakingChanges;

		/// <summary>
		/// The src attribute exactly as written in the record; FilePath holds where the file was
		/// actually found, or null.
		/// </summary>
		public string ParatextFileName { get; private set; }

		#region Construction
		/// <summary>
		/// Prefixes the id so FigText becomes id|figText, so figText must contain exactly one pipe
		/// for Parse to accept it. Right-to-left marks (U+200F) are removed.
		/// </summary>
		public Illustration(string id, string figText, Job job)
		{
			breakingChanges = new BreakingChanges(job.JobSpecs.GetSavedSpecs());
			illustrationTextMetadata = null;

			// A null or empty id gets a fallback in the format Parse expects under the current
			// AppendedBookIllustrations setting.
			if (String.IsNullOrEmpty(id))
			{
				if (breakingChanges[BreakingChangesEnum.AppendedBookIllustrations])
				{
					id = "iXXX9999";
				}
				else
				{
					id = "fig9999";
				}
			}
			FigText = id + "|" + figText.Replace("\u200F", "");
			this.job = job;
		}

		/// <summary>
		/// FigText starts with an empty id field, and with no job Parse never searches for the
		/// file. A null breakingChanges works only in UI test mode, where LinkID is left null.
		/// </summary>
		public Illustration(string figText, BreakingChanges breakingChanges)
		{
			this.breakingChanges = breakingChanges;
			illustrationTextMetadata = null;
			FigText = "|" + figText.Replace("\u200F", "");
			job = null;
		}


		/// <summary>
		/// Contents are used as-is, so they must already carry the id field and both pipes.
		/// </summary>
		public Illustration(TextMetadata illustrationTextMetadata, Job job)
		{
			breakingChanges = new BreakingChanges(job.JobSpecs.GetSavedSpecs());
			this.illustrationTextMetadata = illustrationTextMetadata;
			FigText = illustrationTextMetadata.Contents;
			this.job = job;
		}
		#endregion

		/// <summary>
		/// Returns false after a message box when the record does not split into exactly three
		/// pipe-separated fields. Throws InvalidPADataException when the file name is invalid.
		/// Example: "fig0012|A river|src=\"r.jpg\" size=\"col\"" gives Caption "A river",
		/// ParatextFileName "r.jpg" and Size "col".
		/// </summary>
		public bool Parse()
		{
			string[] parts = FigText.Split(new[] { '|' });
			if (parts.Length != 3)
			{
				string simpleMessage = string.Format("~~~ Invalid \\fig formatting: {0}", FigText);
				string loc_msg = string.Format(NetLoc.Localizer.Str("~~~ Invalid \\fig formatting: {0}"), FigText);
				UI.TestableMessageBox(simpleMessage, loc_msg,
					NetLoc.Localizer.Str("Publishing Assistant"), System.Windows.Forms.MessageBoxButtons.OK,
					System.Windows.Forms.MessageBoxIcon.Hand);
				return false;
			}

			if (breakingChanges == null && UI.TestMode)
			{
				LinkID = null; // For testing purposes
			}
			else
			{
				if (breakingChanges[BreakingChangesEnum.AppendedBookIllustrations])
				{
					LinkID = parts[0].EnsureNotStartsWith("Illustration::", StringComparison.Ordinal).EnsureNotStartsWith("i", StringComparison.Ordinal);
				}
				else
				{
					LinkID = parts[0].Right(4);
				}
			}

			Caption = parts[1].Trim();

			// Each attribute is matched on its own, in any order, and only its first occurrence
			// counts. A missing attribute gives an empty string, because a failed match's group
			// value is empty.
			Description = Regex.Match(parts[2], "alt=\"([^\"]*)\"").Groups[1].Value.Trim();

			ParatextFileName = Regex.Match(parts[2], "src=\"([^\"]*)\"").Groups[1].Value.Trim();

			Size = Regex.Match(parts[2], "size=\"([^\"]*)\"").Groups[1].Value.Trim();

			Location = Regex.Match(parts[2], "loc=\"([^\"]*)\"").Groups[1].Value.Trim();

			Copy = Regex.Match(parts[2], "copy=\"([^\"]*)\"").Groups[1].Value.Trim();

			Reference = Regex.Match(parts[2], "ref=\"([^\"]*)\"").Groups[1].Value.Trim();

			// Splitting on invalid file-name characters and rejoining drops them, so any
			// difference means the name held at least one. This case throws rather than returning
			// false.
			if (ParatextFileName != String.Concat(ParatextFileName.Split(Path.GetInvalidFileNameChars())))
			{
				var badRecord = $"There is an invalid character in the file name, \"{ParatextFileName}\""+
								$", which comes from the illustration description, \"{FigText}\"."+
								" Fix the description and try again.";
				var badRecordLocalized = string.Format(NetLoc.Localizer.Str("There is an invalid character in the file name, \"{0}\""+
					", which comes from the illustration description, \"{1}\"." +
					" Fix the description and try again."), ParatextFileName, FigText);
				throw new InvalidPADataException(badRecord, badRecordLocalized);
			}

			if (job != null)
			{
				FindFilePath();
			}

			return true;
		}

		/// <summary>
		/// Tries the name as given first. Only if nothing is found and the name contains
		/// non-breaking hyphens, no-break spaces or soft hyphens does it retry with those
		/// characters normalized. FilePath stays null when neither attempt matches.
		/// </summary>
		private void FindFilePath()
		{
			var scrTextFolder = job.ScrText.Directory;
			FilePath = FindFilePath(scrTextFolder, ParatextFileName);
			if (FilePath != null)
				return;

			// See Paratext's AppNameToFileName
			var altName = ParatextFileName.Replace('‑', '-').Replace('\u00A0', ' ').Replace("\u00AD", "");
			if (altName != ParatextFileName)
				FilePath = FindFilePath(scrTextFolder, altName);
		}

		/// <summary>
		/// Returns the chosen full path, or null when no candidate exists. Throws when several
		/// equally preferred candidates differ in content.
		/// </summary>
		private string FindFilePath(string scrTextFolder, string attemptedName)
		{
			// Try file extensions in different places. Different image file extensions are considered unique names here.
			var nameCandidates = new List<string> { attemptedName };
			// A requested .jpg may be replaced by a same-named .pdf, .indd, .ai, .tiff or .tif
			// file. Other extensions are looked up only under their own name.
			if (attemptedName.EndsWith(".jpg", StringComparison.InvariantCultureIgnoreCase))
			{
				var baseName = attemptedName.Substring(0, attemptedName.Length - ".jpg".Length);
				nameCandidates.AddRange((new[] { ".pdf", ".indd", ".ai", ".tiff", ".tif" }).Select(suffix => baseName + suffix));
			}

			var resolutionByPath = new Dictionary<string, double>();
			List<string> consideredPaths = new List<string>();

			// Every file found enters the dictionary keyed by full path. The folder order decides
			// which file comes first, and that is the file returned when several candidates are
			// byte-identical.
			if (PAGlobal.AppSettings.UseOptionalIllustrationsFolder)
				AddCandidates(consideredPaths, resolutionByPath,nameCandidates, PAGlobal.AppSettings.OptionalIllustrationsFolder);

			AddCandidates(consideredPaths, resolutionByPath, nameCandidates, job.AdjustmentProps.OptionalIllustrationsFolder);
			AddCandidates(consideredPaths, resolutionByPath, nameCandidates, Path.Combine(scrTextFolder, "Local", "figures"));
			AddCandidates(consideredPaths, resolutionByPath, nameCandidates, Path.Combine(scrTextFolder, "figures"));

			// Prefer non-image if it exists at all.
			var nonImageFileCount = resolutionByPath.Keys.Count(s => !s.EndsWith(".jpg", StringComparison.InvariantCultureIgnoreCase));
			// Non-.jpg candidates, including .tif and .tiff, are preferred whenever at least one
			// exists, whatever their resolution.
			switch (nonImageFileCount)
			{
				case 1:
					return resolutionByPath.Keys.First(s => !s.EndsWith(".jpg", StringComparison.InvariantCultureIgnoreCase));
				case > 1:
					List<string> candidates = resolutionByPath.Keys.Where(s => !s.EndsWith(".jpg", StringComparison.InvariantCultureIgnoreCase)).ToList();
					return ConsiderMultipleCandidatePaths(attemptedName, candidates);
			}

			// Which image file to use.
			switch (resolutionByPath.Keys.Count)
			{
				case 1:
					return resolutionByPath.Keys.First();
				case > 0:
				{
					// Prefer higher image resolution.
					double bestResolution = resolutionByPath.Values.Max();
					if (resolutionByPath.Values.Count(d => d == bestResolution) == 1)
						return resolutionByPath.First(t => t.Value == bestResolution).Key;
					List<string> candidates = resolutionByPath.Where(t => t.Value == bestResolution).Select(t => t.Key).ToList();
					return ConsiderMultipleCandidatePaths(attemptedName, candidates, bestResolution < 300);
				}
				default:
					return null;
			}
		}

		/// <summary>
		/// Folders are compared case-insensitively, so the same folder given twice, for example as
		/// both optional folders, is scanned only once.
		/// </summary>
		private static void AddCandidates(List<string> consideredPaths, Dictionary<string, double> pathCandidates,
			List<string> nameCandidates, string sourceFolder)
		{
			if (!consideredPaths.Contains(sourceFolder.ToLowerInvariant()))
			{
				pathCandidates.AddRange(ObtainCandidates(nameCandidates, sourceFolder));
				consideredPaths.Add(sourceFolder.ToLowerInvariant());
			}
		}

		/// <summary>
		/// Compares every candidate's bytes with the first, so identical copies are not a conflict.
		/// The thrown message, in English and localized form, lists the first path plus only the
		/// paths whose content differs from it.
		/// </summary>
		private static string ConsiderMultipleCandidatePaths(string attemptedName, List<string> candidates, bool lowResolution = false)
		{
			string first = candidates.First();
			byte[] firstContent = RobustFile.ReadAllBytes(first);
			var allSame = true;
			var duplicates = "";

			foreach (var candidate in candidates.Skip(1))
			{
				if (!firstContent.SequenceEqual(RobustFile.ReadAllBytes(candidate)))
				{
					allSame = false;
					duplicates = duplicates + "\r\n" + candidate;
				}
			}

			if (allSame)
				return first; // Arbitrary selection from equal contents.

			string loc_message;
			if (lowResolution)
			{
				loc_message = string.Format(NetLoc.Localizer.Str("A Paratext illustration requested this file: {0}. "+
					"The files listed below are placement candidates, but they are all low resolution. Please supply a high resolution alternative."), attemptedName) + "\r\n\r\n" + first + duplicates;
				
				duplicates = $"A Paratext illustration requested this file: {attemptedName}. The files listed below"+
							$" are placement candidates, but they are all low resolution. Please supply a high resolution alternative."+
							"\r\n\r\n" + first + duplicates;
			}
			else
			{
				loc_message = string.Format(NetLoc.Localizer.Str("A Paratext illustration requested this file: {0}. The files listed below are placement candidates."+
					" Please delete all but one of them."), attemptedName) + "\r\n\r\n" + first + duplicates;
				
				duplicates = $"A Paratext illustration requested this file: {attemptedName}. The files listed below are placement candidates."+
							$" Please delete all but one of them."+
							"\r\n\r\n" + first + duplicates;
			}

			throw new InvalidPADataException(duplicates, loc_message);
		}

		/// <summary>
		/// Checks each name candidate in one folder and records its resolution; reading an image
		/// can throw through DetermineResolution.
		/// </summary>
		private static Dictionary<string, double> ObtainCandidates(List<string> nameCandidates, string basePath)
		{
			var candidateResolutionByPath = new Dictionary<string, double>();
			foreach(var nameCandidate in nameCandidates)
			{
				var attemptedPath = Path.Combine(basePath, nameCandidate);
				if (File.Exists(attemptedPath))
				{
					candidateResolutionByPath.Add(attemptedPath, DetermineResolution(attemptedPath));
				}
			}
			return candidateResolutionByPath;
		}

		/// <summary>
		/// Raster files return the horizontal resolution stored in the image. The listed layout and
		/// vector extensions get a fixed 1000, so they beat ordinary raster images in the
		/// highest-resolution comparison.
		/// </summary>
		private static float DetermineResolution(string attemptedPath)
		{
			var extension = Path.GetExtension(attemptedPath);
			if (extension.EndsWith(".indd", StringComparison.OrdinalIgnoreCase))
				return 1000f; // InDesign files are resolution independent, assume a high resolution

			if (extension.EndsWith(".ai", StringComparison.OrdinalIgnoreCase))
				return 1000f; // Adobe Illustrator files are resolution independent, assume a high resolution

			if (extension.EndsWith(".pdf", StringComparison.OrdinalIgnoreCase))
				return 1000f; // Treated as resolution independent, assume a high resolution

			if (extension.EndsWith(".idml", StringComparison.OrdinalIgnoreCase))
				return 1000f; // InDesign in XML format.

			try
			{
				// Image.FromFile reports unreadable or unsupported image data with
				// OutOfMemoryException, which is turned into a user-facing data error here.
				using (var image = Image.FromFile(attemptedPath))
					return image.HorizontalResolution;
			}
			catch (OutOfMemoryException)
			{
				var badFilePath = $"There was a problem reading the illustration file: {attemptedPath}."+
				                  " It might be corrupted or it might be in a format that .Net doesn't understand."+
				                  " You could try getting another copy from the illustration repository.";
				var badFilePathLocalized = string.Format(NetLoc.Localizer.Str("There was a problem reading the illustration file: {0}. "+
					"It might be corrupted or it might be in a format that .Net doesn't understand. "+
					"You could try getting another copy from the illustration repository."), attemptedPath);
				throw new InvalidPADataException(badFilePath, badFilePathLocalized);
			}
		}

		public string ToUsfm2String()
		{
			// Seven fields in USFM 2 \fig order: description, file, size, location, copy, caption,
			// reference.
			return Description + "|" + ParatextFileName + "|" + Size + "|" + Location + "|" + Copy + "|" + Caption + "|" + Reference;
		}

		public override string ToString()
		{
			// Unlike ToUsfm2String, this starts with LinkID and leaves out Size.
			return LinkID + "|" + Description + "|" + ParatextFileName + "|" + Location + "|" + Copy + "|" + Caption + "|" + Reference;
		}
	}
}
