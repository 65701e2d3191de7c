using System;
using System.IO;
using System.Linq;
using System.Collections.Generic;
using SIL.Scripture;
using Paratext.Data;
using InDesign;
using PtxUtils;
using PublishingAssistant.Extensions;
using PublishingAssistant.Interfaces;
using NetLoc;
using System.Diagnostics;

namespace PublishingAssistant.Utilities
{
	public static class SBUtilities
	{

        const string STUDY_BIBLE_PAGE_DEFINITION_NAME = "StudyBibleLayout";
        const string STUDY_BIBLE_CURRENT_VERSION_FILE_NAME = "StudyBibleLayout.xml";
        const string STUDY_BIBLE_OLD_VERSION_FILE_NAME = "StudyBibleLayout.txt";

		#region File utilities
		/// <summary>
		/// Returns the full path of the study Bible definition file (supports old name and new name).
		/// If neither file is present, returns null.
		/// </summary>
		/// <param name="directory">The folder in which the file is expected to be found.</param>
		public static string DeserializableFilePath(string directory)
        {
            // The current XML name is checked first, so if both files exist the XML one wins and
            // the old text file is ignored.
            string filePath = Path.Combine(directory, STUDY_BIBLE_CURRENT_VERSION_FILE_NAME);
            if (File.Exists(filePath))
                return filePath;
            string oldVersionFilePath = Path.Combine(directory, STUDY_BIBLE_OLD_VERSION_FILE_NAME);
            if (File.Exists(oldVersionFilePath))
                return oldVersionFilePath;
            // Callers treat null as "no layout file"; DeserializableFileExists relies on this.
            return (null);
        }

		/// <summary>
		/// Returns whether or not the study Bible definition file (supports old name and new name) is present.
		/// </summary>
		/// <param name="directory">The folder in which the file is expected to be found.</param>
        /// <returns>true if one of the supported files is fouond, false otherwise</returns>
        public static bool DeserializableFileExists(string directory)
		{
			return DeserializableFilePath(directory) != null;
		}

		/// <summary>
		/// Replaces the job's layout file with the simple or complex default, first keeping a
		/// cyclic backup of any existing copy.
		/// </summary>
		public static void CopyDefaultLayoutFile(string jobPath, bool simple)
		{
			// Decide source file & report if it is missing:
            string layoutFileName = Convert.ToString(simple ? "StudyBibleLayoutSimple.xml" : "StudyBibleLayoutComplex.xml");
			string sourceFilePath = Path.Combine(PathUtilities.DefaultFilesFolder, layoutFileName);
			// Fails before touching the job folder, so a missing default never leaves the job
			// without its current layout file.
			if (!File.Exists(sourceFilePath))
			{
				string msg1 = String.Format("Missing file: {0}", sourceFilePath);
				string msg2 = String.Format(Localizer.Str("Missing file: {0}"), sourceFilePath);
				// The first message is the untranslated text and the second the localized one.
				throw new InvalidPADataException(msg1, msg2);
			}
			
			// Save the old copy if it exists:
			string sOldFilePath = PathUtils.GetCyclicFileName(Path.Combine(jobPath, STUDY_BIBLE_CURRENT_VERSION_FILE_NAME.Replace(".xml", "")), ".xml");
			string destFilePath = Path.Combine(jobPath, STUDY_BIBLE_CURRENT_VERSION_FILE_NAME);
			// The backup must be taken before the copy below overwrites destFilePath.
			FileUtils.CopyFile(destFilePath, sOldFilePath, true);

			// Copy the layout file to the new version
			FileUtils.CopyFile(sourceFilePath, destFilePath, true);
		}
		#endregion

		#region Splitting utilities
		/// <summary>
		/// Split a scripture book into layout text and notes text,
		/// but don't do any other formatting yet.
		/// </summary>
		public static Tuple<string, string> SplitBook(int bookNum, ScrText scrBase, Job job, bool includeFnotes, bool includeXrefs)
		{
			// Starting at chapter 1 verse 1 with the project's versification, so GetText returns
			// the book from the project's own text.
			VerseRef verseRef = new VerseRef(bookNum, 1, 1);
			verseRef.Versification = scrBase.Settings.Versification;
			
			SBSplitter splitter = new SBSplitter();

			string scripBookText = UsfmToken.NormalizeUsfm(scrBase, bookNum, scrBase.GetText(verseRef, false, true));
			// The user's "Changes" table is applied before splitting, so its replacements reach
			// both the text and the notes.
			scripBookText = ChangesTables.MapText(scripBookText, "Changes", job, "Text");
			
			splitter.Split(scripBookText, includeFnotes, includeXrefs);
			// Item1 is the layout text and Item2 the notes text.
			return new Tuple<string, string>(splitter.SplitterText, splitter.SplitterNotes);
		}
		#endregion

		#region Frame / Style / Layer utilities

		/// <summary>
		/// True when some other frame definition is glued to the top or bottom of the named frame
		/// as an existing frame.
		/// </summary>
		static bool SbFramesAreGluedToMeAsExistingFrame(string sbframeName, Dictionary<string, SBFrameProperties> fdefs)
		{
			foreach (SBFrameProperties f in fdefs.Values)
			{
				if (f.GluePosition == SBFrameProperties.GluePositionTypes.GpGlueToExistingFrameTop || f.GluePosition == SBFrameProperties.GluePositionTypes.GpGlueToExistingFrameBottom)
				{
					if (f.GlueToFrame == sbframeName)
					{
						return (true);
					}
				}
			}
			return (false);
		}

		/// <summary>
		/// Creates a new InDesign object style for a study Bible frame.
		/// </summary>
		/// <param name="styleName">StyleName that must exist in the fdefs dictionary</param>
		/// <param name="iddoc">The IDDoc as PubAssistant knows it</param>
		/// <param name="graphicsStyle">true for graphical appearance</param>
		/// <param name="tf">The frame to be copied (or null)</param>
		/// <param name="fdefs">The frame definitions dictionary (where frame parameters are stored).
		/// If something's missing, then it is just not set, but all other user actions are performed anyway.</param>
		/// <returns></returns>
		public static ObjectStyle CreateNewSBFrameObjectStyle(string styleName, Document iddoc, bool graphicsStyle, IDTextFrame tf, Dictionary<string, SBFrameProperties> fdefs, IDocPreferences docprefs)
		{
			// The new style starts with most option groups disabled, so it only overrides what
			// this method turns on below.
			ObjectStyle objst = iddoc.ObjectStyles.Add();
			objst.Name = styleName;
			objst.EnableAnchoredObjectOptions = false;	// anchored object settings

			// Get frame parameters from database if specified
			SBFrameProperties fdef = null;
			// A missing or null fdefs leaves fdef null; the style is still created, just without
			// definition-based settings.
			if (fdefs != null && fdefs.Keys.ToList().Contains(styleName))
			{
				fdef = fdefs[styleName];
			}

			// These effect and transparency switches are only set when IDScriptVersion is below 2.
			if (IDUtilities.IDScriptVersion < 2)
				IDO.SetEnableDropShadowAndFeather(objst, false);
			objst.EnableFill = false;
			objst.EnableParagraphStyle = false;		// set applied paragraph style
			objst.EnableStoryOptions = false;		// set story options
			objst.EnableStroke = false;				// set stroke and corner options
			if (IDUtilities.IDScriptVersion < 2)
				IDO.SetEnableStrokeAndCornerEffects(objst, false);
			objst.OverprintStroke = false;

			// Set Properties based on tab:
			if (!graphicsStyle)
			{
				// set story options
				objst.EnableStoryOptions = true;

				// set Text direction
				idStoryDirectionOptions dirOption = docprefs.RTL ? idStoryDirectionOptions.idRightToLeftDirection : idStoryDirectionOptions.idLeftToRightDirection;
				objst.StoryPreferences.StoryDirection = dirOption;

				// set optical margin alignment
				if (docprefs.OMA)
				{
					objst.StoryPreferences.OpticalMarginAlignment = true;
					double size = UnitUtilities.ConvertUnits(docprefs.BodyLineSize, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, doc: iddoc);
					objst.StoryPreferences.OpticalMarginSize = size;
				}

				objst.TextFramePreferences.FirstBaselineOffset = idFirstBaseline.idLeadingOffset;
				objst.EnableTextFrameBaselineOptions = true;
				objst.EnableTextFrameGeneralOptions = true;

				// Text wrap is turned on only for a defined frame that is neither glued to another
				// frame nor has frames glued to it.
				if	( fdef != null && !new List<SBFrameProperties.GluePositionTypes>
					() {SBFrameProperties.GluePositionTypes.GpGlueToExistingFrameBottom, 
						SBFrameProperties.GluePositionTypes.GpGlueToExistingFrameTop}.Contains(fdef.GluePosition)
					&& !SbFramesAreGluedToMeAsExistingFrame(fdef.SbfName, fdefs))
				{
					objst.TextWrapPreferences.TextWrapMode = idTextWrapModes.idBoundingBoxTextWrap;
					objst.EnableTextWrapAndOthers = true;
				}
				else
					objst.EnableTextWrapAndOthers = false;

				if (IDUtilities.IDScriptVersion < 2)
					objst.TextFramePreferences.VerticalBalanceColumns = false;

				// A given frame takes priority over the frame definition for column count and
				// gutter.
				if (tf != null)
				{
					#region Use Text Frame options of the selected frame
					if (ErrorUtils.IsFirstTime())
						Trace.Fail("SB Utilities");	// untested if this ever happens in real world
					objst.TextFramePreferences.TextColumnCount = tf.TextFramePreferences.TextColumnCount;
					objst.TextFramePreferences.TextColumnGutter = tf.TextFramePreferences.TextColumnGutter;
					objst.EnableTextFrameGeneralOptions = true;
					#endregion
				}
				else if (fdef != null)
				{
					//	Column settings must be copied, even for a new style, otherwise
					//	SBLib will fail and will assume defaultcolumns.

					#region Set preferences according to PubAssistant's Study Bible Frame Definitions
					// Set columns
					objst.TextFramePreferences.TextColumnCount = fdef.SbfCols;

					// Get the page width
					var pageWidth = iddoc.DocumentPreferences.IDPageWidth();

					// The gutter string is read in the document's horizontal ruler units, with the
					// page width passed in as a reference value.
					double gutter = UnitUtilities.ConvertStringValueToUnits(fdef.Gutter, UnitUtilities.IDUnitsToMeasuringUnits(iddoc.ViewPreferences.HorizontalMeasurementUnits), pageWidth);
					objst.TextFramePreferences.TextColumnGutter = gutter;
					objst.EnableTextFrameGeneralOptions = true;
					#endregion
				}
			}
			else
			{
				objst.EnableTextWrapAndOthers = false;
			}

			if (IDUtilities.IDScriptVersion < 2)
				IDO.SetEnableTransparency(objst, false);

			return (objst);
		}
		#endregion
	}
}
