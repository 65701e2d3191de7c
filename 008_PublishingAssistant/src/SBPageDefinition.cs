using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using NetLoc;
using Paratext.Data;
using Paratext.Data.Encodings;
using PtxUtils;
using PtxUtils.UI;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.StudyBible
{
	public partial class SBPageDefinition : IXmlSerializable
	{
		private const string STUDY_BIBLE_PAGE_DEFINITION_NAME = "StudyBibleLayout";
		public const string STUDY_BIBLE_CURRENT_VERSION_FILE_NAME = "StudyBibleLayout.xml"; // Global for reporting
		public const string STUDY_BIBLE_OLD_VERSION_FILE_NAME = "StudyBibleLayout.txt"; // Global for reporting
		private const int RECTANGLE_FACTOR = 1000;

		protected SBPageDefinition()
		{
		}

		private List<string> sbFrameDisplayOrder;
		public List<string> FrameDisplayOrder
		{
			get
			{
				// Built once from the frames, largest area first, leaving out the manual sidebar.
				// Later reads repair the cached list instead of rebuilding it, so any order the
				// user set is kept.
				if (sbFrameDisplayOrder == null)
				{
					sbFrameDisplayOrder = FrameDefs.Values.Where(x => !FrameDefIsCustomSbar(x)).
						OrderByDescending(x => x.GetFrameArea).Select(x => x.SbfName).ToList();
					return sbFrameDisplayOrder;
				}
				
				// Because of this silly xml serialization we can still get lots of trash in the framedisplay order
				// since the old version's XML deserialization would take the (S, get) version and then append
				// to the existing list.

				// Remove frame names if they are not an actual frame name or are named "sbar"
				// Custom sbars will be added in the person hits ok in their dialog.
				foreach (var frameDefsKey in FrameDefs.Keys)
				{
					// New frames are appended and names with no frame are dropped, so the list
					// always matches FrameDefs apart from the manual sidebar.
					// FrameDefIsCustomSbar(string) indexes FrameDefs, which holds here because
					// only keys are passed.
					if (!sbFrameDisplayOrder.Contains(frameDefsKey) && !FrameDefIsCustomSbar(frameDefsKey))
						sbFrameDisplayOrder.Add(frameDefsKey);
				}
				// Names no longer in FrameDefs are removed before the sidebar filter, because that
				// filter looks each name up in FrameDefs and would throw on a missing one.
				sbFrameDisplayOrder.RemoveAll(x => !FrameDefs.Keys.Contains(x));
				sbFrameDisplayOrder.RemoveAll(FrameDefIsCustomSbar);

				return sbFrameDisplayOrder;
			}
			private set
			{
				sbFrameDisplayOrder = value;
			}
		}
		public Dictionary<string, SBFrameProperties> FrameDefs { get; set; }
		public HashSet<SBCategory> CategoryDefs { get; private set; }
		public bool MirroredPages { get; set; }
		public bool ComplexLayout { get; set; }
		public bool ManualSideBars { get; set; }

		private const string MIRRORED_PAGES_LINE = "#MirroredPages=";
		private const string MANUAL_SIDEBARS_LINE = "#ManualSidebars=";
		private const string COMPLEX_LAYOUT_LINE = "#ComplexLayout=";

		public List<string> ReferencedMarkers
		{
			get
			{
				var referencedMarkers = new List<string>();
				foreach (var sbfd in FrameDefs.Values)
				{
					foreach (var sbf in sbfd.SbfSfms)
					{
						if (!referencedMarkers.Contains(sbf.SFMName))
							referencedMarkers.Add(sbf.SFMName);
					}
				}
				return referencedMarkers;
			}
		}

		/// <summary>
		/// Rebuilds each category's list of "frame|SFM" pairs from scratch, so stale links go away.
		/// The first reference to an undefined category throws and stops the rebuild partway.
		/// </summary>
		private void UpdateRestrictedCats()
		{
			// first clear all the restricted categories
			foreach (var cat in CategoryDefs)
			{
				cat.UseAsRestrictedToFrames = new List<string>();
			}
			foreach (var fd in FrameDefs.Values)
			{
				foreach (var sbf in fd.SbfSfms)
				{
					foreach (var restrictedCat in sbf.RestrictedToCats)
					{
						if (CategoryDefs.All(cd => cd.Name != restrictedCat))
						{
							var messageEn = string.Format("The \"{0}\" frame references the \"{1}\" category, but this" +
								" category is not defined.", fd.SbfName, restrictedCat);
							var message = string.Format(Localizer.Str("The \"{0}\" frame references the \"{1}\" category, but this" +
								" category is not defined."), fd.SbfName, restrictedCat);
							throw new InvalidPADataException(messageEn, message);
						}
						var restrictingCat = CategoryDefs.First(cd => cd.Name == restrictedCat);
						// Membership is checked first so an SFM listed twice in a frame gives only
						// one pair.
						if (!restrictingCat.UseAsRestrictedToFrames.Contains(fd.SbfName + "|" + sbf.SFMName))
							restrictingCat.UseAsRestrictedToFrames.Add(fd.SbfName + "|" + sbf.SFMName);
					}
				}
			}
		}

#if false // older copy: the old text layout is read by 011's SBPageDefinition60.Load (SBMigrationUtilities)
		/// <summary>
		/// Reads the old text format in three passes over the same text: frame lines, then
		/// #CategoryDef lines, then the flag lines. Frames are parsed first so a missing body frame
		/// stops the category pass.
		/// </summary>
		protected bool Load(string fileText)
		{
			string tmp = "";
			bool okay = true;
			FrameDefs = new Dictionary<string, SBFrameProperties>();
			try
			{
				bool bodyDefined = false;
				string rest = fileText;
				while (okay && rest != "")
				{
					tmp = StringUtilities.NextLine(ref rest);
					// Lines starting with "#" or "=", and blank lines, are skipped in the frame
					// pass; the later passes pick up the "#" lines.
					if (tmp.StartsWith("#", StringComparison.Ordinal) || tmp == "" || tmp.StartsWith("=", StringComparison.Ordinal))
						continue;

					var fd = new SBFrameProperties();
					if (fd.Parse(tmp))
					{
						// A repeated frame name overwrites the earlier definition, so the last
						// line with that name wins.
						FrameDefs[fd.SbfName] = fd;
						// Body is matched case-insensitively here, while ValidateFrameDefinitions
						// wants exactly "body".
						if (fd.SbfName.ToLowerInvariant() == "body")
							bodyDefined = true;
					}
					else
						okay = false;
				}
				if (okay && !bodyDefined)
				{
					MessageBox.Show(string.Format(Localizer.Str("One of the study bible frames must be named \"{0}\"!"), "body"));
					okay = false;
				}

				CategoryDefs = new HashSet<SBCategory>();
				rest = fileText;
				while (okay && rest != "")
				{
					tmp = StringUtilities.NextLine(ref rest);
					if (tmp.StartsWith("#CategoryDef=", StringComparison.Ordinal))
					{
						var sbCat = new SBCategory();
						if (sbCat.Parse(tmp))
						{
							// Because later versions of PA don't prepend anything to the category names (design
							// decision) we won't add them twice, but replace them with the latest info
							if (sbCat.Name != "")
							{
								if (CategoryDefs.Any(cd => cd.Name == sbCat.Name))
								{
									var cat = CategoryDefs.First(cd => cd.Name == sbCat.Name);
									cat.CategoryImageType = sbCat.CategoryImageType;
									cat.ImageFileName = sbCat.ImageFileName;
									cat.UseCatStyles = sbCat.UseCatStyles;
									cat.UseCategorySettings = sbCat.UseCategorySettings;
								}
								else
									CategoryDefs.Add(sbCat);
							}
						}
						else
							okay = false;
					}
				}

				// The flag pass consumes fileText itself. It still runs after a failed frame or
				// category parse, so the flags can be set even when false is returned.
				while (fileText != "")
				{
					tmp = StringUtilities.NextLine(ref fileText);
					if (tmp.StartsWith(MIRRORED_PAGES_LINE, StringComparison.Ordinal))
						MirroredPages = tmp.Substring(tmp.IndexOf("=", StringComparison.Ordinal) + 1).Equals("true", StringComparison.OrdinalIgnoreCase);
					else if (tmp.StartsWith(MANUAL_SIDEBARS_LINE, StringComparison.Ordinal))
						ManualSideBars = tmp.Substring(tmp.IndexOf("=", StringComparison.Ordinal) + 1).Equals("true", StringComparison.OrdinalIgnoreCase);
					else if (tmp.StartsWith(COMPLEX_LAYOUT_LINE, StringComparison.Ordinal))
						ComplexLayout = tmp.Substring(tmp.IndexOf("=", StringComparison.Ordinal) + 1).Equals("true", StringComparison.OrdinalIgnoreCase);
				}
			}
			catch
			{
				var messageEn = string.Format("Error parsing frame and category definitions in {0}. The problem line is \"{1}\".",
					STUDY_BIBLE_OLD_VERSION_FILE_NAME, tmp);
				var message = string.Format(Localizer.Str("Error parsing frame and category definitions in {0}. The problem line is \"{1}\"."),
					STUDY_BIBLE_OLD_VERSION_FILE_NAME, tmp);
				throw new InvalidPADataException(messageEn, message);
			}
			return okay;
		}
#endif

		public void UpdateCategoriesFromProject(ScrText project)
		{
			foreach (var category in ParatextUtilities.ScanCurrentProjectForCategories(project, null))
			{
				if (CategoryDefs.All(cd => cd.Name != category))
					CategoryDefs.Add(new SBCategory(category));
			}
		}

		public bool SaveChanges(string sbLayoutFilePath)
		{
			// This saves it to the xml file
			var studyBibleXmlLoc = Path.Combine(sbLayoutFilePath, STUDY_BIBLE_CURRENT_VERSION_FILE_NAME);
			if (File.Exists(studyBibleXmlLoc))
				FileUtils.CopyFile(studyBibleXmlLoc, studyBibleXmlLoc + ".bak", true);
			SerializeToXml(studyBibleXmlLoc);

			return true;
		}

		public string FormattedString()
		{
			string retStr = "";
			foreach (var fd in FrameDefs.Values)
			{
				// Frames, then categories, then the three flags, each line ending in CRLF; bools
				// print as "True"/"False", which Load reads back ignoring case.
				retStr += fd.FormattedString() + "\r\n";
			}
			foreach (var cd in CategoryDefs)
			{
				retStr += cd.FormattedString() + "\r\n";
			}
			retStr += MIRRORED_PAGES_LINE + MirroredPages + "\r\n";
			retStr += MANUAL_SIDEBARS_LINE + ManualSideBars + "\r\n";
			retStr += COMPLEX_LAYOUT_LINE + ComplexLayout + "\r\n";
			return retStr;
		}

		private void SerializeToXml(string saveLocation)
		{
			var serializer = new XmlSerializer(typeof (SBPageDefinition));
			using (TextWriter writer = new StreamWriter(saveLocation))
			{
				serializer.Serialize(writer, this);
			}
		}

		/// <summary>
		/// The XML file wins over the old text file. The text file is converted only when no XML
		/// exists, and null is returned when neither exists.
		/// </summary>
		public static SBPageDefinition InitializeFromFile(string directory)
		{
			var xmlFile = Path.Combine(directory, STUDY_BIBLE_CURRENT_VERSION_FILE_NAME);
			var txtFile = Path.Combine(directory, STUDY_BIBLE_OLD_VERSION_FILE_NAME);
			if (File.Exists(xmlFile))
			{
				try
				{
					var serializer = new XmlSerializer(typeof(SBPageDefinition));
					using (TextReader reader = new StreamReader(xmlFile))
					{
						// If the xml contains illegal substitution characters (as in the bad old "¡" upside down exclamation character)
						// then a simple loc or unloc of a project will turn it into a Mapo character which will mean this deserialization will fail.
						// (This even happens after checkin, go figure, which is especially frustrating)
						return (SBPageDefinition) serializer.Deserialize(reader);
					}
				}
				// Because PA may not be the only thing writing to this StudyBibleLayout.ext file (Pathway is too) there
				// is a chance that this file could get corrupted by the time we get here.
				catch (InvalidOperationException ix)
				{
					ErrorUtils.LogException(ix);
					// Answering Yes replaces the file with the default layout and loads again. If
					// the default copy also fails to deserialize, the user is asked again each
					// time.
					if (MessageBox.Show(string.Format(
						Localizer.Str("The custom layout file ({0}) has been corrupted and cannot be loaded." +
							" Would you like to replace it with the default?"), xmlFile),
							Localizer.Str("Corrupted File"), MessageBoxButtons.YesNo, MessageBoxIcon.Error)
							== DialogResult.Yes)
					{
						// Get the simple or complex defalt layout file
						var job = new IniFile(PathUtilities.GetJobSpecsFile(directory, false));
						job.Load();
						var simple = job.Read("TypesettingSpecs", "ppCustomLayoutSimple");
						// The job specs setting chooses between the simple and complex default;
						// bool.Parse throws if the value is missing or not "true"/"false".
						SBUtilities.CopyDefaultLayoutFile(directory, bool.Parse(simple));
						// and recurse
						return InitializeFromFile(directory);
					}
					const string messageEn = "The study Bible custom layout file ({0}) was corrupted.";
					var message = string.Format(Localizer.Str(messageEn), xmlFile);
					throw new InvalidPADataException(string.Format(messageEn, xmlFile), message);
				}
			}
			
			// if the XML version does not exist we convert an existing text version.
			if (File.Exists(txtFile))
			{
				// 011 reads the old text layout with SBPageDefinition60 (SBMigrationUtilities), which
				// writes it as the XML layout read above.
				var pieces = new PathPieces(directory);
				Utilities.Migration.SBMigrationUtilities.MigrateOldSBTextFile(pieces.Project, pieces.JobName);
				if (File.Exists(xmlFile))
					return InitializeFromFile(directory);
			}

			return null;
		}

		public string ValidateFrameDefinitions(double pageWidth, double pageHeight, MeasuringUnits horizontalUnits, MeasuringUnits verticalUnits)
		{
			var pageUnits = new PageUnits(pageWidth, pageHeight, horizontalUnits, verticalUnits);
			string retStr = "";
			if (ManualSideBars)
			{
				// Only the first frame named "sbar" is checked for width; its right bound is used
				// as the width, with percent assumed when no unit is given.
				foreach (var frameProperties in FrameDefs.Values)
				{
					if (frameProperties.SbfName == "sbar")
					{
						var width = ParseUtilities.AddDefaultUnitIfNecessary(frameProperties.SbfGeometricBounds[3],MeasuringUnits.MuPercent);
						// A sidebar wider than the page is reported only when the difference is
						// beyond PrettyDarnClose, so rounding noise at exactly page width is
						// allowed.
						if ((pageWidth < UnitUtilities.ConvertStringValueToUnits(width, horizontalUnits, pageWidth) &&
							!MathUtilities.PrettyDarnClose(pageWidth, UnitUtilities.ConvertStringValueToUnits(width, horizontalUnits, pageWidth))))
						{
							retStr += "* " + Localizer.Str("Sidebar frame cannot be wider than the page width.") + "\r\n";
						}
						break;
					}
				}
			}
			var existsBody = false;
			foreach (var frameProperties in FrameDefs.Values)
			{
				if (frameProperties.SbfName == "body")
				{
					existsBody = true;
					break;
				}
			}
			if (!existsBody)
			{
				retStr += "* " + Localizer.Str("One frame must be named \"body\".") + "\r\n";
			}
			foreach (var frameProperties in FrameDefs.Values)
			{
				// The first frame with bad bounds ends validation, because all the later geometry
				// checks would run on meaningless numbers.
				if (!ValidSBGb(ConvertStringGBToDoubleGb(frameProperties.SbfGeometricBounds, pageUnits), pageUnits))
				{
					retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" does not have valid dimensions."), frameProperties.SbfName) + "\r\n";
					return retStr;
				}

				// make sure the frame is big enough to hold some text
				//Assuming no greater than 300% font size and no thinner than 1 pt gutter still okay due to wide frame
				const string minFrameSize = "3 pt";
				var pageWidthPts = UnitUtilities.ConvertStringValueToUnits(minFrameSize, horizontalUnits, pageWidth);
				if (UnitUtilities.ConvertStringValueToUnits(frameProperties.SbfGeometricBounds[3], horizontalUnits, pageWidth) -
					UnitUtilities.ConvertStringValueToUnits(frameProperties.SbfGeometricBounds[1], horizontalUnits, pageWidth) < pageWidthPts)
				{
					retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" is not wide enough."), frameProperties.SbfName) + "\r\n";
				}
				var pageHeightPts = UnitUtilities.ConvertStringValueToUnits(minFrameSize, verticalUnits, pageHeight);
				if (UnitUtilities.ConvertStringValueToUnits(frameProperties.SbfGeometricBounds[2], verticalUnits, pageHeight) -
					UnitUtilities.ConvertStringValueToUnits(frameProperties.SbfGeometricBounds[0], verticalUnits, pageHeight) < pageHeightPts)
				{
					retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" is not tall enough."), frameProperties.SbfName) + "\r\n";
				}

				var gtef = "";
				if (frameProperties.GluePosition == GluePositionTypes.GpGlueToExistingFrameTop ||
				    frameProperties.GluePosition == GluePositionTypes.GpGlueToExistingFrameBottom)
					gtef = frameProperties.GlueToFrame;

				if (frameProperties.SbfCols != 1 && frameProperties.SbfCols != 2)
				{
					retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" has an invalid number of columns specified."), frameProperties.SbfName) + "\r\n";
				}
				if (frameProperties.SbfCols > 1)
				{
					// The gutter is read as millimetres and converted to points only to test for
					// zero, so any non-zero gutter passes whatever its unit.
					if (UnitUtilities.ConvertStringValueToUnits(frameProperties.Gutter, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints) == 0)
						retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" has 2 columns specified but it has a \"0 pt\" gutter."), frameProperties.SbfName) + "\r\n";
				}
				if (!FrameDefIsCustomSbar(frameProperties))
				{
					switch (frameProperties.GluePosition)
					{
						case GluePositionTypes.GpGlueToFrameAbove:
							if (frameProperties.GlueToFrame == null)
							{
								retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" does not have a glue-to-frame specified."), frameProperties.SbfName) + "\r\n";
							}
							else if (!FrameDefs.Keys.Contains(frameProperties.GlueToFrame))
							{
								retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" is glued to an undefined frame named \"{1}\"."), frameProperties.SbfName, frameProperties.GlueToFrame) + "\r\n";
							}
							else if (FrameDefIsCustomSbar(FrameDefs[frameProperties.GlueToFrame]))
							{
								retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" specifies custom sidebar \"{1}\" as its glue-to-frame. Custom sidebars cannot be set as glue-to-frames."), frameProperties.SbfName, frameProperties.GlueToFrame) + "\r\n";
							}
							else if (FrameDefs[frameProperties.GlueToFrame].GlueToFrame == frameProperties.SbfName)
							{
								retStr += "* " + string.Format(Localizer.Str("The frames named \"{0}\" and \"{1}\" cannot both be glued to each other. They must have some reference to a position on the page."), frameProperties.SbfName, frameProperties.GlueToFrame) + "\r\n";
							}
							else
							{
								// Make sure the given frame is indeed above this one.
								if (!GeometryUtilities.GbIsAbove(ConvertStringGBToDoubleGb(frameProperties.SbfGeometricBounds, pageUnits),
									ConvertStringGBToDoubleGb(FrameDefs[frameProperties.GlueToFrame].SbfGeometricBounds, pageUnits)))
								{
									retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" is glued to the above frame named \"{1}\". However \"{1}\" does not appear to be above \"{0}\"."), frameProperties.SbfName, frameProperties.GlueToFrame) + "\r\n";
								}
							}
							break;
						case GluePositionTypes.GpGlueToFrameBelow:
							if (frameProperties.GlueToFrame == null)
							{
								retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" does not have a glue-to-frame specified."), frameProperties.SbfName) + "\r\n";
							}
							else if (!FrameDefs.Keys.Contains(frameProperties.GlueToFrame))
							{
								retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" is glued to an undefined frame named \"{1}\"."), frameProperties.SbfName, frameProperties.GlueToFrame) + "\r\n";
							}
							else if (FrameDefIsCustomSbar(FrameDefs[frameProperties.GlueToFrame]))
							{
								retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" specifies custom sidebar \"{1}\" as its glue-to-frame. Custom sidebars cannot be set as glue-to-frames."), frameProperties.SbfName, frameProperties.GlueToFrame) + "\r\n";
							}
							else
							{
								// Make sure the given frame is indeed below this one.
								if (!GeometryUtilities.GbIsAbove(ConvertStringGBToDoubleGb(FrameDefs[frameProperties.GlueToFrame].SbfGeometricBounds, pageUnits),
									ConvertStringGBToDoubleGb(frameProperties.SbfGeometricBounds, pageUnits)))
								{
									retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" is glued to the below frame named \"{1}\". However \"{1}\" does not appear to be below \"{0}\"."), frameProperties.SbfName, frameProperties.GlueToFrame) + "\r\n";
								}
							}
							break;
						case GluePositionTypes.GpGlueToExistingFrameTop:
						case GluePositionTypes.GpGlueToExistingFrameBottom:
							// gtef is set only for glue-to-existing positions, so a frame here is
							// glued to itself exactly when its own name equals its glue target.
							if (frameProperties.GlueToFrame != "" && frameProperties.SbfName == gtef)
							{
								retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" cannot be glued to itself."), frameProperties.SbfName) + "\r\n";
							}
							else if (!FrameDefs.ContainsKey(frameProperties.GlueToFrame))
							{
								retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" specifies \"{1}\" as its glue-to-frame, but there is no frame named \"{1}\"."), frameProperties.SbfName, frameProperties.GlueToFrame) + "\r\n";
							}
							else if (FrameDefIsCustomSbar(FrameDefs[frameProperties.GlueToFrame]))
							{
								retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" specifies custom sidebar \"{1}\" as its glue-to-frame. Custom sidebars cannot be set as glue-to-frames."), frameProperties.SbfName, frameProperties.GlueToFrame) + "\r\n";
							}
							else if (frameProperties.GluePosition == GluePositionTypes.GpGlueToExistingFrameTop)
							{
								var myGb = ConvertStringGBToDoubleGb(frameProperties.SbfGeometricBounds, pageUnits);
								var gluedToGb = ConvertStringGBToDoubleGb(FrameDefs[frameProperties.GlueToFrame].SbfGeometricBounds, pageUnits);
								// Exact equality is used on the scaled whole numbers, so bounds
								// that differ by less than a thousandth of a unit count as the
								// same top edge.
								if (myGb[0] != gluedToGb[0])
								{
									retStr += "* " + string.Format(Localizer.Str("Since the frame named \"{0}\" is glued to the top of the frame named \"{1}\", they should have exactly the same top boundary."), frameProperties.SbfName, frameProperties.GlueToFrame) + "\r\n";
								}
							}
							else if (frameProperties.GluePosition == GluePositionTypes.GpGlueToExistingFrameBottom)
							{
								var myGb = ConvertStringGBToDoubleGb(frameProperties.SbfGeometricBounds, pageUnits);
								var gluedToGb = ConvertStringGBToDoubleGb(FrameDefs[frameProperties.GlueToFrame].SbfGeometricBounds, pageUnits);
								if (myGb[2] != gluedToGb[2])
								{
									retStr += "* " + string.Format(Localizer.Str("Since the frame named \"{0}\" is glued to the bottom of the frame named \"{1}\", they should have exactly the same bottom boundary."), frameProperties.SbfName, frameProperties.GlueToFrame) + "\r\n";
								}
							}
							break;
						case GluePositionTypes.GpGlueToPageTop:
						case GluePositionTypes.GpGlueToPageBottom:
							// We have an extra frame definition we build to help with this test (since FrameDefs is read only)
							var tmpfd = new SBFrameProperties {SbfName = "tmptmp"};
							tmpfd.SbfGeometricBounds = new string[4];
							tmpfd.SbfGeometricBounds[0] = "0%";
							tmpfd.SbfGeometricBounds[1] = "0%";
							tmpfd.SbfGeometricBounds[2] = "0%";
							tmpfd.SbfGeometricBounds[3] = "100%";
							if (!NothingBetweenBottomAndTopFramesVertically(frameProperties, tmpfd, FrameDefs, pageUnits, true))
							{
								// Glued to the page top, if there is something above this frame, that's not good
								if (frameProperties.GluePosition == GluePositionTypes.GpGlueToPageTop)
								{
									if (frameProperties.GrowToFrames.All(gtf => gtf.GrowToFrameName != tmpfd.SbfName))
										retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" is glued to the page top but it appears there is another frame above it."), frameProperties.SbfName) + "\r\n";
								}
							}
							// The strip is moved to the page bottom to check that nothing lies
							// below the frame. The bottom warning fires only for page-bottom glue,
							// since this case is reached only for the two page glue positions.
							tmpfd.SbfGeometricBounds[0] = "100%";
							tmpfd.SbfGeometricBounds[1] = "0%";
							tmpfd.SbfGeometricBounds[2] = "100%";
							tmpfd.SbfGeometricBounds[3] = "100%";
							if (!NothingBetweenBottomAndTopFramesVertically(tmpfd, frameProperties, FrameDefs, pageUnits, true))
							{
								//Only applies to primary frames
								if (frameProperties.GluePosition == GluePositionTypes.GpGlueToFrameBelow ||
									frameProperties.GluePosition == GluePositionTypes.GpGlueToPageBottom)
								{
									if (frameProperties.GrowToFrames.All(gtf => gtf.GrowToFrameName != tmpfd.SbfName))							
										retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" is glued to the page bottom but it appears there is another frame below it."), frameProperties.SbfName) + "\r\n";
								}
							}
							break;
					}

					if (frameProperties.GrowToFrames.Count < 1)
					{
						if (frameProperties.GrowDirection == GrowDirectionTypes.GdDown)
						{
							// Clone first so the test rectangle can be stretched from this frame's
							// bottom edge to the page bottom without changing the real definition;
							// any frame hit by it would stop downward growth.
							var tmp = frameProperties.Clone();
							tmp.SbfGeometricBounds[0] = tmp.SbfGeometricBounds[2];
							tmp.SbfGeometricBounds[2] = "100 %";
							var result = FrameIntersectsWithOtherFrames(tmp, FrameDefs, pageUnits);
							if (result.Count > 0)
							{
								// A frame in the way is not reported when it is the
								// glue-to-existing target reached through the glue chain, because
								// that frame only makes the chain taller.
								var exemptFrameName = GlueToExistingExemption(frameProperties);
								if (string.IsNullOrEmpty(exemptFrameName) || !result.ContainsKey(exemptFrameName))
								{
									retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" has no grow-to-frame specified but the frame below, named \"{1}\", is in the way."), frameProperties.SbfName, result.First().Value.SbfName) + "\r\n";
								}
							}
						}
						else
						{
							// Mirror of the downward case: the test rectangle runs from the page
							// top to this frame's top edge.
							var tmp = frameProperties.Clone();
							tmp.SbfGeometricBounds[2] = tmp.SbfGeometricBounds[0];
							tmp.SbfGeometricBounds[0] = "0 %";
							var result = FrameIntersectsWithOtherFrames(tmp, FrameDefs, pageUnits);
							if (result.Count > 0)
							{
								var exemptFrameName = GlueToExistingExemption(frameProperties);
								if (string.IsNullOrEmpty(exemptFrameName) || !result.ContainsKey(exemptFrameName))
								{
									retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" has no grow-to-frame specified but the frame above, named \"{1}\", is in the way."), frameProperties.SbfName, result.First().Value.SbfName) + "\r\n";
								}
							}
						}

					}
					foreach (var growToFrame in frameProperties.GrowToFrames)
					{
						if (!FrameDefs.Keys.Contains(growToFrame.GrowToFrameName))
						{
							retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" specifies an undefined grow-to-frame named \"{1}\"."), frameProperties.SbfName, growToFrame.GrowToFrameName) + "\r\n";
						}
						else if (growToFrame.GrowToFrameName == frameProperties.SbfName)
						{
							retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" cannot grow to itself."), frameProperties.SbfName) + "\r\n";
						}
						else if (growToFrame.GrowToFrameName == frameProperties.GlueToFrame)
						{
							retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" cannot grow to \"{1}\" because it is already glued to it."), frameProperties.SbfName, frameProperties.GlueToFrame) + "\r\n";
						}
						else if (FrameDefIsCustomSbar(FrameDefs[growToFrame.GrowToFrameName]))
						{
							retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" specifies custom sidebar \"{1}\" as its grow-to-frame. Custom sidebars cannot be set as grow-to-frames."), frameProperties.SbfName, growToFrame.GrowToFrameName) + "\r\n";
						}
						else
						{
							// There's not enough room given the grow down/up and the selected glueToFrame to make this comparison valid.
							var otherFrame = FrameDefs[growToFrame.GrowToFrameName].Clone();
							var tmpFD = frameProperties.Clone();
							// Note this comparison assume language is read left-to-right
							var otherFrameGb = ConvertStringGBToDoubleGb(otherFrame.SbfGeometricBounds, pageUnits);
							var tmpFdGB = ConvertStringGBToDoubleGb(tmpFD.SbfGeometricBounds, pageUnits);
							// When the two frames overlap horizontally at either edge, the wider
							// frame's copy is narrowed to the narrower one's left and right. Only
							// the cloned string bounds change, so the real definitions stay as
							// they were.
							if (otherFrameGb[1] <= tmpFdGB[1] && otherFrameGb[3] > tmpFdGB[1] ||
								otherFrameGb[3] >= tmpFdGB[3] && otherFrameGb[1] < tmpFdGB[3])
							{
								if (otherFrameGb[3] - otherFrameGb[1] > tmpFdGB[3] - tmpFdGB[1])
								{
									otherFrame.SbfGeometricBounds[1] = tmpFD.SbfGeometricBounds[1];
									otherFrame.SbfGeometricBounds[3] = tmpFD.SbfGeometricBounds[3];
								}
								else
								{
									tmpFD.SbfGeometricBounds[1] = otherFrame.SbfGeometricBounds[1];
									tmpFD.SbfGeometricBounds[3] = otherFrame.SbfGeometricBounds[3];
								}
							}
							if (frameProperties.GrowDirection == GrowDirectionTypes.GdDown)
							{
								// Make sure the grow-to frame is indeed below this one.
								if (otherFrameGb[0] < tmpFdGB[2])
								{
									retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" specifies the below grow-to-frame named \"{1}\". However \"{1}\" does not appear to be below \"{0}\"."), frameProperties.SbfName, growToFrame.GrowToFrameName) + "\r\n";
								}
							}
							else
							{
								// Make sure the grow-to frame is indeed above this one.
								if (tmpFdGB[0] < otherFrameGb[2])
								{
									retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" specifies the above grow-to-frame named \"{1}\". However \"{1}\" does not appear to be above \"{0}\"."), frameProperties.SbfName, growToFrame.GrowToFrameName) + "\r\n";
								}
							}

							//Exclude the body frames on a given page just for the next test, to avoid getting false positives
							//due to some stricter rules for frames directly above and below the body frame.
							if (frameProperties.GluePosition == GluePositionTypes.GpGlueToFrameAbove ||
								frameProperties.GluePosition == GluePositionTypes.GpGlueToPageTop ||
								frameProperties.GluePosition == GluePositionTypes.GpGlueToExistingFrameTop)
							{
								// Next make sure the grow-to frame does not have anything overlapping horizontally with this one.
								if (!GbsAreDirectlyOverUnder(otherFrameGb, tmpFdGB))
								{
									retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" specifies the below grow-to-frame named \"{1}\". However \"{1}\" does not appear to be below \"{0}\"."), frameProperties.SbfName, growToFrame.GrowToFrameName) + "\r\n";
								}
								// Also make sure there are no other frames between these two.
								else if (!FrameIsNextAbove(otherFrame, tmpFD, FrameDefs, pageUnits, gtef))
								{
									retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" specifies the below grow-to-frame named \"{1}\". However \"{1}\" does not appear to be the next frame below \"{0}\"."), frameProperties.SbfName, growToFrame.GrowToFrameName) + "\r\n";
								}
							}
							else
							{
								// Next make sure the grow-to frame does not have anything overlapping horizontally with this one.
								if (!GbsAreDirectlyOverUnder(otherFrameGb, tmpFdGB))
								{
									retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" specifies the above grow-to-frame named \"{1}\". However \"{1}\" does not appear to be above \"{0}\"."), frameProperties.SbfName, growToFrame.GrowToFrameName) + "\r\n";
								}
								// Also make sure there are no other frames between these two.
								else if (!FrameIsNextBelow(otherFrame, tmpFD, FrameDefs, pageUnits, gtef))
								{
									retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" specifies the above grow-to-frame named \"{1}\". However \"{1}\" does not appear to be the next frame above \"{0}\"."), frameProperties.SbfName, growToFrame.GrowToFrameName) + "\r\n";
								}
							}
						}

						if (frameProperties.GluePosition == GluePositionTypes.GpGlueToFrameAbove ||
							frameProperties.GluePosition == GluePositionTypes.GpGlueToFrameBelow)
						{
							if (frameProperties.GlueToFrame == growToFrame.GrowToFrameName)
							{
								retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" is glued to \"{1}\" and is also set to grow to frame \"{1}\". This is not possible as this is the same frame."), frameProperties.SbfName, growToFrame.GrowToFrameName) + "\r\n";
							}
						}
					}
					// Now check each other frame to see if it is between two frames on the line below...
					foreach (var tmpFd in FrameDefs.Values)
					{
						if (frameProperties.SbfName == tmpFd.SbfName)
							continue;
						// This frame sits directly above tmpFd with nothing between them. Frames
						// glued downward must then list tmpFd as a grow-to frame, and continue
						// skips the reverse test for the same pair.
						if (NothingBetweenBottomAndTopFramesVertically(frameProperties, tmpFd, FrameDefs, pageUnits, false))
						{
							//Only applies to primary frames
							if (frameProperties.GluePosition == GluePositionTypes.GpGlueToFrameBelow ||
								frameProperties.GluePosition == GluePositionTypes.GpGlueToPageBottom)
							{
								if (frameProperties.GrowToFrames.All(gtf => gtf.GrowToFrameName != tmpFd.SbfName))
								{
									retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" should be included in \"{1}'s\" grow-to-frames."),
										tmpFd.SbfName, frameProperties.SbfName) + "\r\n";
								}
								continue;
							}
						}
						if (NothingBetweenBottomAndTopFramesVertically(tmpFd, frameProperties, FrameDefs, pageUnits, false))
						{
							//Only applies to primary frames
							if (frameProperties.GluePosition == GluePositionTypes.GpGlueToFrameAbove ||
								frameProperties.GluePosition == GluePositionTypes.GpGlueToPageTop)
							{
								if (frameProperties.GrowToFrames.All(gtf => gtf.GrowToFrameName != tmpFd.SbfName))
								{
									retStr += "* " + string.Format(Localizer.Str("The frame named \"{0}\" should be included in \"{1}'s\" grow-to-frames."),
										tmpFd.SbfName, frameProperties.SbfName) + "\r\n";
								}
							}
						}
					}
					// Every frame other than body must carry note SFMs. Body's SFMs are cleared as
					// a side effect, so validating changes FrameDefs.
					if (frameProperties.SbfName != "body" && frameProperties.SbfSfms.Count == 0)
					{
						retStr += "* " + string.Format(Localizer.Str("The note frame named \"{0}\" does not have any note SFMs assigned to it."), frameProperties.SbfName) + "\r\n";
					}
					else if (frameProperties.SbfName == "body" && frameProperties.SbfSfms.Count > 0)
					{
						// get rid of SFMs in body frame
						frameProperties.SbfSfms = new List<SBSfm>();
					}
				}
			}
			return retStr;
		}

		private string GlueToExistingExemption(SBFrameProperties frameProperties)
		{
			var growDirection = frameProperties.GrowDirection;
			var currDef = frameProperties;
			var visited = new HashSet<string>();
			// Walks the glue chain while frames grow the same way. The first glue-to-existing
			// target found is returned, so that a frame blocking the growth can be ignored when it
			// is this target.
			while (growDirection == currDef.GrowDirection)
			{
				if (currDef.GluePosition == GluePositionTypes.GpGlueToExistingFrameBottom ||
				    currDef.GluePosition == GluePositionTypes.GpGlueToExistingFrameTop)
				{
					return currDef.GlueToFrame;
				}
				// If we have this situation:
				// A <--gluedTo-- B <--gluedTo-- C <--growsDownTo-- D <--gluedTo-- E
				// then we don't need to warn B as it is being covered by E which
				// is here now only to effectively make B taller, if the glue-to frame
				// isn't named, then other frame(s) can make it that tall...

				if (string.IsNullOrEmpty(currDef.GlueToFrame))
					return null;

				// A glue name that points to no defined frame ends the walk instead of throwing on
				// the dictionary lookup.
				if (!FrameDefs.ContainsKey(currDef.GlueToFrame) || !visited.Add(currDef.GlueToFrame))
					return null;

				// A loop of frames glued to each other ends the walk once a frame is seen again;
				// the validator only reports mutual glue for frames glued to the frame above.
				currDef = FrameDefs[currDef.GlueToFrame];
			}
			return null;
		}

		private static bool ValidSBGb(double[] gb, PageUnits pageUnits)
		{
			// Bounds arrive already scaled by 1000, so the page size is scaled the same way before
			// comparing; a top below minus one page height is rejected.
			if (gb[0] < -pageUnits.PageHeight * 1000)
				return false;
			// gb[1] (L) isn't required to be >= 0 as there are some rtl projects and languages
			// that require/desire a frame to extend beyond the left edge.
			if (gb[1] < -pageUnits.PageWidth * 1000)
				return false;
			// Order is top, left, bottom, right; a frame whose top lies below its bottom, or whose
			// left lies right of its right, is invalid. Equal edges (zero height or width) still
			// pass here and are caught by the minimum size checks later.
			if (gb[0] > gb[2])
				return false;
			if (gb[1] > gb[3])
				return false;
			// The bottom and right limits are rounded like the bounds were, so a frame ending
			// exactly at the page edge (for example 279.4 units becoming 279400) still passes.
			if (gb[2] > Math.Round(pageUnits.PageHeight * 1000))
				return false;
			if (gb[3] > Math.Round(pageUnits.PageWidth * 1000))
				return false;
			return true;
		}

		// Returns true if bottomFrameDef is the same as frame, or is the next frame below frame.
		// "the next frame below frame" means that no other frame (in frameDefs) has a bottom boundary between the two frames,
		// and overlaps both frames horizontally. Frames can barely overlap and we still need to
		// know which one (if any) is next.
		private static bool FrameIsNextBelow(SBFrameProperties topFrameDef, SBFrameProperties bottomFrameDef, Dictionary<string, SBFrameProperties> frameDefs,
			PageUnits pageUnits, string ignoreFrame = null)
		{
			var bottomGb = ConvertStringGBToDoubleGb(bottomFrameDef.SbfGeometricBounds, pageUnits);
			// Doing the uneffecient O(N^2) pretty darn close searching to find the bottom most
			var ret = new SBFrameProperties();
			foreach (var tmpFd in frameDefs.Values)
			{
				// The glue-to-existing frame is skipped because it shares an edge with the frame
				// glued to it and would otherwise be picked as the nearer neighbour, unless it is
				// the frame being checked.
				if (ignoreFrame != null && tmpFd.SbfName == ignoreFrame &&
				                                bottomFrameDef.SbfName != ignoreFrame)
					continue;
	
				var tmpGb = ConvertStringGBToDoubleGb(tmpFd.SbfGeometricBounds, pageUnits);
				// Only frames fully above the bottom frame that share some horizontal range are
				// candidates; the lowest of these wins, and a tie within PrettyDarnClose goes to
				// topFrameDef so touching neighbours still count as next.
				if (tmpGb[2] < bottomGb[0] && FramesInPixelsIntersectHorizontally(tmpGb, bottomGb))
				{
					if (ret.SbfGeometricBounds == null)
						ret = tmpFd;
					else if ((tmpGb[2] > ConvertStringGBToDoubleGb(ret.SbfGeometricBounds, pageUnits)[2] &&
							FramesInPixelsIntersectHorizontally(bottomGb, tmpGb)) ||
						(tmpFd.SbfName == topFrameDef.SbfName && MathUtilities.PrettyDarnClose(tmpGb[2], ConvertStringGBToDoubleGb(ret.SbfGeometricBounds, pageUnits)[2]) &&
								FramesInPixelsIntersectHorizontally(bottomGb, tmpGb)))
						ret = tmpFd;
				}
			}
			// True when no frame lies above at all, or when the nearest frame found is topFrameDef
			// itself.
			return (ret.SbfName == null || ret.SbfName == topFrameDef.SbfName);
		}

		// Returns true if topFrame is the same as frame, or is the next frame above frame.
		// "the next frame above frame" means that no other frame (in frameDefs) has a top boundary between the two frames,
		// and overlaps both frames horizontally. Frames can barely overlap and we still need to
		// know which one (if any) is next.
		private static bool FrameIsNextAbove(SBFrameProperties bottomFrameDef, SBFrameProperties topFrameDef, Dictionary<string, SBFrameProperties> frameDefs,
			PageUnits pageUnits, string ignoreFrame = null)
		{
			var bottomGb = ConvertStringGBToDoubleGb(bottomFrameDef.SbfGeometricBounds, pageUnits);
			// Doing the uneffecient O(N^2) pretty darn close searching to find the bottom most
			var ret = new SBFrameProperties();
			foreach (var tmpFd in frameDefs.Values)
			{
				if (ignoreFrame != null && tmpFd.SbfName == ignoreFrame &&
					topFrameDef.SbfName != ignoreFrame)
					continue;

				var tmpGb = ConvertStringGBToDoubleGb(tmpFd.SbfGeometricBounds, pageUnits);
				// This body matches FrameIsNextBelow line for line, so with the arguments swapped
				// at the call site both helpers answer the same adjacency question.
				if (tmpGb[2] < bottomGb[0] && FramesInPixelsIntersectHorizontally(tmpGb, bottomGb))
				{
					if (ret.SbfGeometricBounds == null)
						ret = tmpFd;
					else if ((tmpGb[2] > ConvertStringGBToDoubleGb(ret.SbfGeometricBounds, pageUnits)[2] &&
							FramesInPixelsIntersectHorizontally(bottomGb, tmpGb)) ||
						(tmpFd.SbfName == topFrameDef.SbfName && MathUtilities.PrettyDarnClose(tmpGb[2], ConvertStringGBToDoubleGb(ret.SbfGeometricBounds, pageUnits)[2]) &&
								FramesInPixelsIntersectHorizontally(bottomGb, tmpGb)))
						ret = tmpFd;
				}
			}
			return (ret.SbfName == null || ret.SbfName == topFrameDef.SbfName);
		}

		private static bool FramesInPixelsIntersectHorizontally(double[] fd1, double[] fd2)
		{
			// Set up a fake gb column that lets us test horizontal intersection only
			var dummyGb = new double[] { 0, 0, 1000, 0 };
			dummyGb[1] = fd2[1];
			dummyGb[3] = fd2[3];
			var dummyGb1 = new double[] { 0, 0, 1000, 0 };
			dummyGb1[1] = fd1[1];
			dummyGb1[3] = fd1[3];
			dummyGb1[0] = 0;
			dummyGb1[2] = 1000;
			return (GeometryUtilities.GbIntersection(dummyGb, dummyGb1) != null);
		}

		private Dictionary<string, SBFrameProperties> FrameIntersectsWithOtherFrames(SBFrameProperties frameDef, Dictionary<string, SBFrameProperties> frameDefs,
			PageUnits pageUnits)
		{
			var gb = ConvertStringGBToDoubleGb(frameDef.SbfGeometricBounds, pageUnits);
			var ret = new Dictionary<string, SBFrameProperties>();
			foreach (var tmpFd in frameDefs.Values)
			{
				// Don't add the frame if it's a manual sidebar
				if (tmpFd.SbfName == "sbar" && ManualSideBars)
					continue;
				var tmpGb = ConvertStringGBToDoubleGb(tmpFd.SbfGeometricBounds, pageUnits);
				if (tmpFd.SbfName != frameDef.SbfName)
				{
					// Only frames on the grow side count: below for downward growth, above for
					// upward. Each frame must still truly intersect the test rectangle.
					if (((frameDef.GrowDirection == GrowDirectionTypes.GdUp && tmpGb[2] >= gb[0]) ||
						(frameDef.GrowDirection == GrowDirectionTypes.GdDown && tmpGb[0] <= gb[2])))
					{
						if (GeometryUtilities.GbIntersection(tmpGb, gb) != null)
							ret.Add(tmpFd.SbfName, tmpFd);
					}
				}
			}
			return ret;
		}

		// Returns true if there are no frames between the two given frames.
		private bool NothingBetweenBottomAndTopFramesVertically(SBFrameProperties bottomFrameDef, SBFrameProperties topFrameDef, Dictionary<string, SBFrameProperties> frameDefs,
			PageUnits pageUnits, bool showIntersectionAsTrue = true)
		{
			var tmpGb = new double[4];
			var bottomGb = ConvertStringGBToDoubleGb(bottomFrameDef.SbfGeometricBounds, pageUnits);
			var topGb = ConvertStringGBToDoubleGb(topFrameDef.SbfGeometricBounds, pageUnits);

			// If the top frame is below the bottom frame then there is probably something wrong that other tests will reveal
			if (topGb[0] >= bottomGb[2])
				return false;

			// If they intersect then return false, except in the case where we want to warn that there is something wrong in that case
			if (GbsIntersect(bottomGb, topGb))
				return showIntersectionAsTrue;

			// In this case we don't perceive these two frames to even be relevant.
			if (!GbsAreDirectlyOverUnder(bottomGb, topGb))
				return false; // Same as saying frame between them is "tmp*"

			// These two frames are directly lined up with each other, now we test to see if there
			// are other frames between them...
			// Note: We take "between" here to mean an intersection of the area between the two, but
			//       that might not be the case if two frames "barely touch", or overlap by a couple of
			//       pixels at two points. In this case for sure also, the GlueToFrame = "xxx" caveat helps though
			//       for languages that have their gluetoframe after the gluetoexistingframe we sometimes get that.

			// We need a gb that is the area covered by neither frame
			tmpGb[1] = Convert.ToInt32(bottomGb[1] > topGb[1] ? bottomGb[1] : topGb[1]);   // larger of the leftmost boundaries
			tmpGb[3] = Convert.ToInt32(bottomGb[3] < topGb[3] ? bottomGb[3] : topGb[3]);   // smaller of the rightmost boundaries
			tmpGb[0] = topGb[2]; // top boundary of the bottom frame
			tmpGb[2] = bottomGb[0]; // bottom boundary of the top frame
			foreach (var tmpFd in frameDefs.Values)
			{
				// Don't include the manual sidebar frame, or it gets really difficult to run away from it!
				if (ManualSideBars && tmpFd.SbfName == "sbar")
					continue;
				if (tmpFd.SbfName == bottomFrameDef.SbfName || tmpFd.SbfName == topFrameDef.SbfName)
					continue;
				var gb2 = ConvertStringGBToDoubleGb(tmpFd.SbfGeometricBounds, pageUnits);
				if (GbsIntersect(gb2, tmpGb))
				{
					return false;
				}
			}
			return true;
		}

		// Return true iff gb1 is above gb2 and there is overlap
		private static bool GbsAreDirectlyOverUnder(double[] g1, double[] g2)
		{
			// Same trick as FramesInPixelsIntersectHorizontally: vertical bounds are forced to
			// 0..1000, so only horizontal overlap is tested, despite the comment above.
			var gb1 = new double[] {0, g1[1], 0, g1[3]};
			gb1[0] = 0;
			gb1[2] = 1000;
			var gb2 = new double[4];
			gb2[1] = g2[1];
			gb2[3] = g2[3];
			gb2[0] = 0;
			gb2[2] = 1000;
			return (GeometryUtilities.GbIntersection(gb1, gb2) != null);
		}

		private static bool GbsIntersect(double[] gb1, double[] gb2)
		{
			return (GeometryUtilities.GbIntersection(gb1, gb2) != null);
		}

		// Do conversions to points now that we understand valid gbs
		// conversions helper functions
		private static double [] ConvertStringGBToDoubleGb(string[] gb, PageUnits pageUnits)
		{
			// Each bound is scaled by 1000 and rounded to a whole number, so 12.3456 units becomes
			// 12346; every other check (ValidSBGb, the 1000-high dummy rectangles) works in these
			// scaled units.
			return new double[] {
				// There will be no negative units, and it helps to get uniform results
				Convert.ToInt32(Math.Round(UnitUtilities.ConvertStringValueToUnits(gb[0], pageUnits.VerticalUnits, pageUnits.PageHeight) * 1000)),
				Convert.ToInt32(Math.Round(UnitUtilities.ConvertStringValueToUnits(gb[1], pageUnits.HorizontalUnits, pageUnits.PageWidth) * 1000)),
				Convert.ToInt32(Math.Round(UnitUtilities.ConvertStringValueToUnits(gb[2], pageUnits.VerticalUnits, pageUnits.PageHeight) * 1000)),
				Convert.ToInt32(Math.Round(UnitUtilities.ConvertStringValueToUnits(gb[3], pageUnits.HorizontalUnits, pageUnits.PageWidth) * 1000))
			};
		}

		/// <summary>
		/// Only a frame named exactly "sbar" counts, and only while ManualSideBars is set;
		/// otherwise "sbar" is checked like any other frame.
		/// </summary>
		private bool FrameDefIsCustomSbar(SBFrameProperties frameProperties)
		{
			return (frameProperties.SbfName == "sbar" && ManualSideBars);
		}

		private bool FrameDefIsCustomSbar(string name)
		{
			var frameProperties = FrameDefs[name];
			return FrameDefIsCustomSbar(frameProperties);
		}

		private class PageUnits
		{
			public readonly double PageWidth;
			public readonly double PageHeight;
			public readonly MeasuringUnits VerticalUnits;
			public readonly MeasuringUnits HorizontalUnits;

			public PageUnits(double pageWidth, double pageHeight, MeasuringUnits horizontalUnits, MeasuringUnits verticalUnits)
			{
				PageWidth = pageWidth;
				PageHeight = pageHeight;
				HorizontalUnits = horizontalUnits;
				VerticalUnits = verticalUnits;
			}
		}

		#region XML serialization functions
		public XmlSchema GetSchema()
		{
			// We don't need to implement this
			return null;
		}

		/// <summary>
		/// Elements must appear in exactly the order WriteXml writes them; the three flags are read
		/// by name in sequence, so reordering either method breaks loading.
		/// </summary>
		public void ReadXml(XmlReader reader)
		{
			reader.ReadStartElement();
			MirroredPages = reader.ReadElementContentAsBoolean("MirroredPages", "");
			ComplexLayout = reader.ReadElementContentAsBoolean("ComplexLayout", "");
			ManualSideBars = reader.ReadElementContentAsBoolean("ManualSideBars", "");
			FrameDefs = new Dictionary<string, SBFrameProperties>();
			reader.ReadElementContentAsList("FrameDefinitions", "FrameDefinition", () =>
			{
				var fd = new SBFrameProperties(reader);
				// Add throws on a repeated frame name, which XmlSerializer reports as
				// InvalidOperationException and so sends the user to the corrupted-file prompt.
				FrameDefs.Add(fd.SbfName, fd);
			});
			CategoryDefs = new HashSet<SBCategory>(reader.ReadElementContentAsList<SBCategory>("CategoryDefinitions", "CategoryDefinition"));
			// Goes through the private setter, so the stored list is cleaned by the
			// FrameDisplayOrder getter on its next read.
			FrameDisplayOrder = reader.ReadElementContentAsStringList("FrameDisplayOrder", "Frame");
			reader.ReadEndElement();
		}

		public void WriteXml(XmlWriter writer)
		{
			writer.WriteElementString("MirroredPages", MirroredPages.ToString().ToLowerInvariant());
			writer.WriteElementString("ComplexLayout", ComplexLayout.ToString().ToLowerInvariant());
			writer.WriteElementString("ManualSideBars", ManualSideBars.ToString().ToLowerInvariant());
			writer.WriteElementList("FrameDefinitions", "FrameDefinition", FrameDefs.Values);
			writer.WriteElementList("CategoryDefinitions", "CategoryDefinition", CategoryDefs);
			// Reading FrameDisplayOrder here runs its getter, so the list written out has already
			// been synced with FrameDefs.
			writer.WriteElementStringList("FrameDisplayOrder", "Frame", FrameDisplayOrder);
		}
		#endregion
	}
}
