using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using NetLoc;
using SIL.Extensions;
using SIL.IO;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>
	/// A simple container that makes it easier to work with the data extracted from the \fig string
	/// </summary>
	public class Figure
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
		public readonly InDesign.TextStyleRange FigTextObject;
		readonly Job _job;
		public string ParatextFileName { get; private set; }

		/// <summary>
		/// This is used to parse a \fig from a Paratext book (this.PicInfo).
		/// </summary>
		/// <param name="id">The id portion of \fig</param>
		/// <param name="figText">The \fig string, excluding the id portion</param>
		public Figure(string id, string figText, Job job)
		{
			FigTextObject = null;
			if (String.IsNullOrEmpty(id))
			{
				// A missing id gets a placeholder so LinkID can still take the last four
				// characters.
				id = "fig9999";
			}
			// The id becomes field 0 so Parse splits it out with the other fields.
			FigText =  id + "|" + figText.Replace("\x200F", ""); // remove any right-to-left marks (U+200F)
			_job = job;
		}

		public Figure(InDesign.TextStyleRange figTextObject, Job job)
		{
			FigTextObject = figTextObject;
			FigText = figTextObject.IDContents();
			_job = job;
		}

		/// <summary>
		/// This will break down the \fig string into its constituent parts.
		/// </summary>
		/// <exception cref="InvalidPADataException"></exception>
		/// <returns>false if there was an error parsing the data.</returns>
		public bool Parse()
		{
			var parts= FigText.Split('|');
			// Three fields is the USFM 3 form (id|caption|attributes); eight is the older form
			// with the caption near the end.
			if (parts.Length != 3 && parts.Length != 8)
			{
				Trace.TraceInformation("~~~ Invalid \\fig formatting: {0}", FigText);
				MessageBox.Show(String.Format(Localizer.Str("Invalid \\fig formatting: {0}"), FigText),
					Localizer.Str("Publishing Assistant"));
				return false;
			}
			// Only the last four characters of the id are kept; "fig0012" gives "0012".
			LinkID = parts[0].Right(4);
			if (parts.Length == 3)
			{
				// new method, not used in PA line formatting - usfm2 everything.
				Caption = parts[1].Trim();
				// A missing attribute gives an empty string, because an unmatched group's Value is
				// "".
				Description = Regex.Match(parts[2], "alt=\"([^\"]*)\"").Groups[1].Value.Trim();
				ParatextFileName = Regex.Match(parts[2], "src=\"([^\"]*)\"").Groups[1].Value.Trim();
				Size = Regex.Match(parts[2], "size=\"([^\"]*)\"").Groups[1].Value.Trim();
				Location = Regex.Match(parts[2], "loc=\"([^\"]*)\"").Groups[1].Value.Trim();
				Copy = Regex.Match(parts[2], "copy=\"([^\"]*)\"").Groups[1].Value.Trim();
				Reference = Regex.Match(parts[2], "ref=\"([^\"]*)\"").Groups[1].Value.Trim();
			}
			else
			{
				// this is the old PA way with the captioning at the end.
				Description = parts[1].Trim();
				// In the older form the file name and size are lower-cased; in the three-field
				// form they keep their case.
				ParatextFileName = parts[2].ToLowerInvariant().Trim();
				Size = parts[3].ToLowerInvariant().Trim();
				Location = parts[4].Trim();
				Copy = parts[5].Trim();
				Caption = parts[6].Trim();
				Reference = parts[7].Trim();
			}
			// UGLY ugly hack that ought to be fixed somewhere else. Sometimes they screw up and don't separate the name from der ref.
			// with a "|". Fix it here...
			// NOTE: do in detail. Subsequent checks will find the error if they "only" squished it together.
			if (ParatextFileName.Contains("ref="))
			{
				var i = ParatextFileName.IndexOf("ref=", StringComparison.Ordinal);
				// Also drops the character just before "ref=", normally a separating space. If
				// "ref=" is at the start, i - 1 is -1 and Substring throws.
				ParatextFileName = ParatextFileName.Substring(0,i-1);
			}
			// Removing invalid characters and comparing reveals any such character without listing
			// them.
			if (ParatextFileName != String.Concat(ParatextFileName.Split(Path.GetInvalidFileNameChars()))) // in case someone mistyped?
			{
				var engMsg = String.Format(
					@"There is an invalid character in the file name, ""{0}"", which comes from the figure description, ""{1}"". Fix the description and try again.",
					ParatextFileName, FigText);
				var locMsg = String.Format(
					Localizer.Str(
						@"There is an invalid character in the file name, ""{0}"", which comes from the figure description, ""{1}"". Fix the description and try again."),
					ParatextFileName, FigText);
				throw new InvalidPADataException(engMsg, locMsg);
			}
			// Without a job there is no project folder, so FilePath stays unset.
			if (_job!=null)
				FindFilePath();
			return true;
		}
		/// <summary>
		/// Using the attempted filename, this method will try to determine the actual path. This
		/// method will throw an exception if it discovers multiple candidates for the given
		/// filename, so that the user can sort out the "correct" one.
		/// </summary>
		void FindFilePath()
		{
			var scrTextFolder = _job.ScrText.Directory;
			FilePath = FindFilePath(scrTextFolder, ParatextFileName);
			if (FilePath != null)
				return;

			// PT8 new file name checker: '-' (non-break) and no-break space
			var filename2 = ParatextFileName.Replace('‑', '-').Replace('\xA0',' ');
			if (filename2 != ParatextFileName)
			{
				FilePath = FindFilePath(scrTextFolder, filename2);
			}
		}

		/// <summary>
		/// Using the attempted filename, this method will try to determine the actual path. This
		/// method will throw an exception if it discovers multiple candidates for the given
		/// filename, so that the user can sort out the "correct" one.
		/// Works with one filename from the picinfo.
		/// </summary>
		/// <param name="scrTextFolder">the path of the scrText folder, to serve as a base path</param>
		/// <param name="attemptedName">the filename to find a candidate for</param>
		string FindFilePath(string scrTextFolder, string attemptedName)
		{
			var nameCandidates = new List<string>() { attemptedName };
			// A ".jpg" request also matches laid-out or vector files with the same base name,
			// which win over the JPEG below.
			if (attemptedName.EndsWith(".jpg", StringComparison.InvariantCultureIgnoreCase))
			{
				var baseName = attemptedName.Substring(0, attemptedName.Length - ".jpg".Length);
				nameCandidates.AddRange(new[] { ".pdf", ".indd", ".ai", ".idml", ".tiff", ".tif"}.Select(suffix => baseName + suffix));
			}
			// Use a dictionary of key+resolution to check for duplicate files across the search paths
			// which may have different cases but are the same file in Windows.
			var candidatesAndResolutions = new Dictionary<string, double>();
			// but to check for still-to-be-considered paths we have to adjust for case sensitive linux
			var pathsConsideredAlready = new List<string>();
			// if the user has checked our debug setting and given a folder for debugging images, put that image in.
			if (PAGlobal.AppSettings.UseOptionalIllustrationsFolder)
				AddCandidates(pathsConsideredAlready, candidatesAndResolutions, nameCandidates, PAGlobal.AppSettings.OptionalIllustrationsFolder);
			// also do it for job-specified options, which can be set under the TOOLS menu.
			AddCandidates(pathsConsideredAlready, candidatesAndResolutions, nameCandidates, _job.AdjustmentProps.OptionalIllustrationsFolder);
			// these locations are hard-coded, case insensitive because, hey, it's Windows...(?)
			AddCandidates(pathsConsideredAlready, candidatesAndResolutions, nameCandidates, Path.Combine(scrTextFolder, "Local", "figures"));
			AddCandidates(pathsConsideredAlready, candidatesAndResolutions, nameCandidates, Path.Combine(scrTextFolder, "figures"));

			// Now find our (possibly only or "best") match in the files.
			// now, first look for an InDesign document
			var indCandidates = candidatesAndResolutions.Keys.Where(s => !s.EndsWith(".jpg", StringComparison.InvariantCultureIgnoreCase));
			var indDocCount = indCandidates.Count();
			// exactly one match?
			if (indDocCount == 1) // exactly one of the options is not a JPEG? Doesn't matter what resolution it "has"...
				return indCandidates.First();
			// is more than one InDesign (or equivalent) document possible
			if (indDocCount > 0)
			{
				var consideredCandidates = indCandidates.ToList();
				return ConsiderMultipleCandidatePaths(attemptedName, consideredCandidates, false);
			}
			// nope, IS it always a jpeg?
			var imageCandidates = candidatesAndResolutions.Keys.ToList();
			if (imageCandidates.Count == 1)
				return imageCandidates.First();
			// sigh...it's a jpeg (& perhaps others). We can't determine a sort except by resolution...
			if (imageCandidates.Count > 0)
			{
				// check to make sure the user hasn't accidentally put in a bunch of possibilities
				// in the above folders, making it ambiguous. The resolution should differ for low and high
				// but I suppose with a smart algorithm they could be the same...
				var bestResolution = candidatesAndResolutions.Values.Max();
				// exactly one of the options is the 'best resolution'? I.E. use it, but choose
				// "ClosestPaths" for what to do with other conflicts...
				if (candidatesAndResolutions.Values.Count(d => d==bestResolution)==1)
					return candidatesAndResolutions.First(t => t.Value == bestResolution).Key;
				// nope, multiple files are determined to have the "best resolution" so sort out anyone's pretender "candidates"
				// (unfortunately it is still possible that two files with different names could have the same resolution. Just assume
				// the user has sorted this problem already...
				var jpgCandidates = candidatesAndResolutions.Where(t => t.Value == bestResolution).Select(t => t.Key).ToList();
				return ConsiderMultipleCandidatePaths(attemptedName, jpgCandidates, bestResolution<300);
			}
			return null;
		}

		private static void AddCandidates(List<string> consideredPaths, Dictionary<string, double> pathCandidates, List<string> nameCandidates,	string sourceFolder)
		{
			if (!consideredPaths.Contains(sourceFolder.ToLowerInvariant()))
			{
				// A full path already present would make AddRange throw, but every path here is
				// built from a folder not yet searched.
				pathCandidates.AddRange(ObtainCandidates(nameCandidates, sourceFolder));
				consideredPaths.Add(sourceFolder.ToLowerInvariant());
			}
		}

		private static string ConsiderMultipleCandidatePaths(string attemptedName, List<string> candidates,
			bool lowResolution)
		{
			// check to make sure the user hasn't accidentally put in a bunch of possibilities
			// in the above folders, making it ambiguous. I.E. the fig requests A.jpg but the user
			// has put A.jpg, A.tiff, A.png in the folder - remind the user to get rid
			// of all but one (so the other candidates won't be "confused" for the selected)
			// file.
			var firstCandidate = candidates.First();
			// Each file is read whole, so large candidates cost memory and time.
			var firstBytes = RobustFile.ReadAllBytes(firstCandidate);
			// also check to make sure they aren't equal...
			var differentContent = false;
			var differentPaths = "";
			foreach (var s in candidates.Skip(1)) // skip the very first one since we've already determined all all "good" names and are to consider "ambiguity"
			{
				var otherBytes = RobustFile.ReadAllBytes(s);
				if (!firstBytes.SequenceEqual(otherBytes))
				{
					differentContent = true;
					differentPaths += "\r\n" + s;
				}
			}
			// Identical copies are not ambiguous, so the first candidate in search order is used.
			if (!differentContent) // duplications were found, BUT they were all duplicates. I.E. they are the same content
			{
				// so use the "best known path". (whatever that means.
				return firstCandidate;
			}
			string engMsg;
			string locMsg;
			if (lowResolution)
			{
				locMsg = String.Format(Localizer.Str(
					@"A Paratext figure requested this file: {0}. The files listed below are placement candidates, but they are all low resolution. Please supply a high resolution alternative."),
					attemptedName) + "\r\n\r\n" + firstCandidate + differentPaths;
				engMsg = String.Format(
					@"A Paratext figure requested this file: {0}. The files listed below are placement candidates, but they are all low resolution. Please supply a high resolution alternative.",
					attemptedName) + "\r\n\r\n" + firstCandidate + differentPaths;
			}
			else
			{
				locMsg = String.Format(Localizer.Str(
					@"A Paratext figure requested this file: {0}. The files listed below are placement candidates. Please delete all but one of them."),
					attemptedName) + "\r\n\r\n" + firstCandidate + differentPaths;
				engMsg = String.Format(
					@"A Paratext figure requested this file: {0}. The files listed below are placement candidates. Please delete all but one of them.",
					attemptedName) + "\r\n\r\n" + firstCandidate + differentPaths;
			}
			// Different contents cannot be settled automatically, so the user is asked to remove
			// extras or supply a better file.
			throw new InvalidPADataException(engMsg, locMsg);
		}

		/// <summary>
		/// This routine looks at each candidates in turn, looking in all of our candidateFolders, appending it to the original candidate, and
		/// if that file really exists, adds it to our pathCandidates collection.
		/// </summary>
		/// <param name="nameCandidates"></param>
		/// <param name="basePath"></param>
		/// <returns></returns>
		private static Dictionary<string, double> ObtainCandidates(List<string> nameCandidates, string basePath)
		{
			var result = new Dictionary<string, double>();
			foreach (var name in nameCandidates)
			{
				var attemptedPath = Path.Combine(basePath, name);
				if (File.Exists(attemptedPath))
				{
					result.Add(attemptedPath, DetermineResolution(attemptedPath));
				}
			}
			return result;
		}

		private static float DetermineResolution(string attemptedPath)
		{
			// Layout and vector formats get a fixed high value so they beat any raster file, and
			// are never opened as images.
			if (attemptedPath.EndsWith(".indd", StringComparison.CurrentCultureIgnoreCase) ||
			    attemptedPath.EndsWith(".ai", StringComparison.CurrentCultureIgnoreCase) ||
			    attemptedPath.EndsWith(".pdf", StringComparison.CurrentCultureIgnoreCase) ||
			    attemptedPath.EndsWith(".idml", StringComparison.CurrentCultureIgnoreCase))
				return 1000f; // do not try to pull down a .indd file. This does not mean there are not valid issues with such a file, such as bad
							  // image array links for illustrator, or missing indd link files.
			try
			{
				using (var img = System.Drawing.Image.FromFile(attemptedPath))
					return img.HorizontalResolution;
			}
			catch (OutOfMemoryException)
			{
				throw new InvalidPADataException(
					String.Format(
						@"There was a problem reading the figure file: {0}. It might be corrupted or it might be in a format that .Net doesn't understand. You could try getting another copy from the figure repository.",
						attemptedPath),
					String.Format(
						Localizer.Str(
							@"There was a problem reading the figure file: {0}. It might be corrupted or it might be in a format that .Net doesn't understand. You could try getting another copy from the figure repository."),
						attemptedPath));
			}
		}

		/// <summary>
		/// This is non-butchered output.
		/// </summary>
		/// <returns></returns>
		public string ToUsfm2String()
		{
			// Leaves out LinkID and keeps Size, the order the eight-field form expects after the
			// id.
			return Description + "|" +  ParatextFileName + "|" + Size + "|" + Location + "|" + Copy + "|" + Caption + "|" + Reference;
		}

		/// <summary>
		/// this is PA butchered usfm2 text as used on the figTextWarning form.
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			// Unlike ToUsfm2String, this has LinkID but no Size, so it cannot be parsed back as a
			// \fig.
			return LinkID + "|" + Description + "|" +  ParatextFileName + "|" + Location + "|" + Copy + "|" + Caption + "|" + Reference;
		}
	}
}
