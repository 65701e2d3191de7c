/*
 * Upgrades a job's legacy study-bible data. MigrateOldSBTextFile loads the job's
 * StudyBibleLayout.txt through SBPageDefinition60, writes it out as the XML layout file and
 * renames the root type. UpdatePA40SBGroupNames, used only for study-bible jobs created before
 * PA4, gathers figure data from the first body story's "fig" character ranges and from the job's
 * "_notes.txt". It then renames the InDesign group around each matching graphic.
 */
using InDesign;
using NetLoc;
using Paratext.Data;
using PublishingAssistant.Extensions;
using PublishingAssistant.StudyBible;
using PtxUtils;
using SIL.Scripture;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace PublishingAssistant.Utilities.Migration
{
	internal class SBMigrationUtilities
	{
		private const string OLD_STUDY_BIBLE_FILE = "StudyBibleLayout.txt";

		/// <summary>
		/// Nothing happens when there is no old text file or when the new layout file already
		/// exists.
		/// </summary>
		public static void MigrateOldSBTextFile(ScrText project, string jobName)
		{
			var oldDefinition = OpenOldSBTextFile(project, jobName);
			if (oldDefinition == null)
				return;

			var newFile = PathUtilities.GetStudyBibleLayoutFilePath(project, jobName);
			if (File.Exists(newFile))
				return;
			oldDefinition.UpdateRestrictedCats();
			oldDefinition.SerializeToXml(newFile);
			// The serializer names the root after the SBPageDefinition60 class; every occurrence
			// of that name is rewritten so the file uses SBPageDefinition.
			File.WriteAllText(newFile, File.ReadAllText(newFile).Replace("SBPageDefinition60", "SBPageDefinition"));
		}

		private static SBPageDefinition60 OpenOldSBTextFile(ScrText project, string jobName)
		{
			var filesToOpen = Path.Combine(PathUtilities.GetJobDirectory(project, jobName), OLD_STUDY_BIBLE_FILE);
			if (!File.Exists(filesToOpen))
				return null;
			var sbPageDef = new SBPageDefinition60();
			// A failed Load is raised as a corrupted-file exception naming the path.
			if (!sbPageDef.Load(File.ReadAllText(filesToOpen), project))
				throw SBPageDefinition60.CorruptedFileException(filesToOpen);
			return sbPageDef;
		}

		public static void UpdatePA40SBGroupNames(MigrationJob sourceJob, Document idDoc, ScrText project, string jobName, PADocPreferences docPreferences)
		{
			if (sourceJob.JobCreatedVersion >= JobCreatedTypes.PA4)
				return;

			if (!sourceJob.IsStudyBible)
				return;

			var usfm2Illustrations = GetPA61Illustrations(idDoc, project, jobName, docPreferences);

			if (usfm2Illustrations.Count > 0)
				ErrorUtils.FirstTimeTraceFail("Data!!");

			var allChildrenCollection = idDoc.AllGraphics;
			foreach (var graphic in allChildrenCollection.IDToList())
			{
				foreach (var usfm2Image in usfm2Illustrations)
				{
					// A graphic matches when its label is "fig" plus the LinkID, or when its
					// linked file name equals the Paratext file name. The renamed group is the
					// parent of the graphic's parent rectangle, and the casts throw if the
					// hierarchy differs.
					if ("fig" + usfm2Image.LinkID == IDO.Label(graphic))
					{
						var grp = (Group)((Rectangle)IDO.Parent(graphic)).Parent;
						var nameToUse = usfm2Image.ParatextFileName;
						// Keeps only the part after the last backslash, so "C:\figs\a.jpg" becomes
						// "a.jpg".
						if (nameToUse.Contains("\\"))
							nameToUse = nameToUse.Substring(nameToUse.LastIndexOf("\\", StringComparison.Ordinal) + 1);
						grp.Name = nameToUse;
					}
					else if (usfm2Image.ParatextFileName == IDO.ItemLink(graphic).Name)
					{
						var grp = (Group)((Rectangle)IDO.Parent(graphic)).Parent;
						grp.Name = usfm2Image.ParatextFileName;
					}
				}
			}
		}

		/// <summary>
		/// Throws InvalidPADataException when the first page has no body frame, or when a canonical
		/// book has no hiddenChapter ranges. Otherwise it returns the story figures, then the
		/// sb-prefixed figures from the notes file, then the other figures from it.
		/// </summary>
		private static List<Usfm2Illustration> GetPA61Illustrations(Document idDoc, ScrText project, string jobName, PADocPreferences docPreferences)
		{
			var usfm2Illustrations = new List<Usfm2Illustration>();
			var firstPage = idDoc.Pages.IDFirst();

			var firstBodyFrame = IDUtilities.GetFrameByLabel("body", firstPage, true);
			if (firstBodyFrame == null)
			{
				var reportMessage = $"There are no body frames on page {firstPage.Name}. You should close the open document. You may need to create it again.";
				var userMessage = string.Format(Localizer.Str("There are no body frames on page {0}. You should close the open document. You may need to create it again."), firstPage.Name);
				throw new InvalidPADataException(reportMessage, userMessage);
			}

			var firstStory = firstBodyFrame.ParentStory;
			var hiddenChapterChars =
				IDUtilities.MyInDesignSearchForTextStyleRanges(
					firstStory, "hiddenChapter", idDoc);

			var sbFigs = GatherFigsInPA61Object(firstStory);
			var sbExtFigs = new Dictionary<string, Usfm2Illustration>();
			var efFigs = new Dictionary<string, Usfm2Illustration>();
			GatherFigsInPA61File(Path.Combine(PathUtilities.GetImportDirectory(project, jobName), idDoc.Name + "_notes.txt"), sbExtFigs, efFigs);

			if (!hiddenChapterChars.Any() && Canon.IsCanonical(docPreferences.GuessBookNum))
			{
				throw new InvalidPADataException(
					"This book does not seem to have any hidden chapter markers.",
					Localizer.Str("This book does not seem to have any hidden chapter markers."));
			}

			foreach (var dict in new object[] { sbFigs, sbExtFigs, efFigs })
				usfm2Illustrations.AddRange(((Dictionary<string, Usfm2Illustration>)dict).Select(kvp => kvp.Value));
			return usfm2Illustrations;
	    }

		/// <summary>
		/// Splits on CR and LF separately, so CRLF leaves empty entries, which fail the fig test.
		/// Lines where the fig tag appears after the start are used: the text before "|" is the
		/// target mark and the text between the fig tags is parsed. Entries starting with "sb" are
		/// keyed by target mark and the rest by "fig" plus LinkID; Dictionary.Add throws on a
		/// duplicate key.
		/// </summary>
		private static void GatherFigsInPA61File(string sFileSpec, Dictionary<string, Usfm2Illustration> sbFigs, Dictionary<string, Usfm2Illustration> efFigs)
		{
			if (File.Exists(sFileSpec) == true)
			{
				string[] aryOriginal = File.ReadAllText(sFileSpec).Split("\r\n".ToCharArray());
				for (var innx = 0; innx < aryOriginal.Length; innx++)
				{
					if (aryOriginal[innx].IndexOf("<CharStyle:fig\\>", StringComparison.Ordinal) > 0)
					{

						var test = aryOriginal[innx];
						var strTargetMark = StringUtilities.TextToNextDelimiter(ref test, "|");
						StringUtilities.TextToNextDelimiter(ref test, @"\<CharStyle:fig\>");
						var strLinkFileSes = StringUtilities.TextToNextDelimiter(ref test, @"\<CharStyle:\>");
						var imageNode = new Usfm2Illustration(strLinkFileSes);
						if (imageNode.Parse())
						{
							if (strLinkFileSes.StartsWith("sb", StringComparison.Ordinal))
								sbFigs.Add(strTargetMark, imageNode);
							else
								efFigs.Add("fig" + imageNode.LinkID, imageNode);
						}
					}
				}
			}
		}

		/// <summary>
		/// Climbs through ParentStory or Parent until it reaches a Story, stopping at the
		/// Application. It returns an empty dictionary for null or empty input, or when the
		/// document has no "fig" character style. Each parsed fig range is keyed by "fig" plus
		/// LinkID, so duplicates throw.
		/// </summary>
		private static Dictionary<string, Usfm2Illustration> GatherFigsInPA61Object(object obj)
		{
			var usfm2Imgs = new Dictionary<string, Usfm2Illustration>();

			if (obj == null || IDO.Contents(obj).Length == 0)
				return usfm2Imgs;

			object runner = obj;
			while (!(runner is Story)) // if IDO.ParentStory isn't null, by golly we're going to use it!
			{
				var theUltimateParent = IDO.ParentStory(runner) ?? IDO.Parent(runner);
				runner = theUltimateParent;

				if (runner is Application)
					break;
			}

			var myStory = (Story)runner;

			// There might not be a fig character style yet.
			if (myStory.IDParent().CharacterStyles.IDItemOrNull("fig") == null)
				return usfm2Imgs;

			// dictionarize all of the figs
			foreach (var figCharStyleRange in
				IDUtilities.MyInDesignSearchForTextStyleRanges(obj, "fig", myStory.IDParent()))
			{
				var imgNode = new Usfm2Illustration(figCharStyleRange.IDContents());
				if (imgNode.Parse())
					usfm2Imgs.Add("fig" + imgNode.LinkID, imgNode);

			}
			return usfm2Imgs;
		}
	}
}
