/*
 * Holds a study Bible page layout: frame definitions keyed by name, a set of categories and three
 * page-wide flags. InitializeFromFile prefers the XML file, read through the IXmlSerializable
 * ReadXml/WriteXml pair, and falls back to migrating the older line-based text file through Load.
 * Load reads that text in three passes: frames, then category lines, then flags. After a text
 * load, UpdateRestrictedCats builds each category's "frame|marker" list. SaveChanges writes only
 * XML and keeps a .bak copy of any existing file.
 */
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
using PublishingAssistant.Extensions;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;
using PublishingAssistant.Utilities.Migration;
using PtxUtils;

namespace PublishingAssistant
{
	public class SBPageDefinition60: IXmlSerializable
	{
		private const string STUDY_BIBLE_PAGE_DEFINITION_NAME = "StudyBibleLayout";
		public const string STUDY_BIBLE_CURRENT_VERSION_FILE_NAME = STUDY_BIBLE_PAGE_DEFINITION_NAME + ".xml";
		public const string STUDY_BIBLE_OLD_VERSION_FILE_NAME = STUDY_BIBLE_PAGE_DEFINITION_NAME + ".txt";

		private List<string> sbFrameDisplayOrder;

		/// <summary>
		/// The getter rebuilds or corrects the stored list on every read, so callers always get a
		/// list that matches FrameDefs. While ManualSideBars is set, the "sbar" frame is left out.
		/// </summary>
		public List<string> FrameDisplayOrder
		{
			get
			{
				// With no stored order, frames are ranked by descending GetFrameArea, so the
				// largest frame comes first. The fresh list already matches FrameDefs, so it is
				// returned without the corrections below.
				if (sbFrameDisplayOrder == null)
				{
					// First, populate the panorama view in order of what takes up the most horizontal space on the page.
					sbFrameDisplayOrder = (FrameDefs.Values.Where(x => !FrameDefIsCustomSbar(x)).OrderByDescending(x => x.GetFrameArea).Select(x => x.SbfName)).ToList();
					return sbFrameDisplayOrder;
				}

				// We have an existing display order; add and remove items as needed to restore consistency.
				foreach (string name in FrameDefs.Keys)
				{
					if (!sbFrameDisplayOrder.Contains(name) && !FrameDefIsCustomSbar(name))
						sbFrameDisplayOrder.Add(name);
				}
				// Stale names must be removed before the next line runs.
				// FrameDefIsCustomSbar(string) indexes FrameDefs[name] and would throw
				// KeyNotFoundException for a name that is no longer defined.
				sbFrameDisplayOrder.RemoveAll(x => !FrameDefs.Keys.Contains(x));
				sbFrameDisplayOrder.RemoveAll(x => FrameDefIsCustomSbar(x));

				return sbFrameDisplayOrder;
			}
			// Used by ReadXml; a stored order is corrected on the next read of the getter.
			private set { sbFrameDisplayOrder = value;}
		}

		public Dictionary<string, SBFrameProperties60> FrameDefs { get; set; }
		public HashSet<SBCategory> CategoryDefs { get; private set; }
		public bool MirroredPages { get; set; }
		public bool ComplexLayout { get; set; }
		public bool ManualSideBars { get; set; }

		/// <summary>
		/// Gives distinct marker names across all frames, in order of first appearance.
		/// </summary>
		public List<string> ReferencedMarkers
		{
			get
			{
				var toReturn = new List<string>();
				foreach (var layoutFrame in FrameDefs.Values)
				{
					foreach (var frameSfm in layoutFrame.SbfSfms)
					{
						if (!toReturn.Contains(frameSfm.SFMName))
						{
							toReturn.Add(frameSfm.SFMName);
						}
					}
				}
				return toReturn;
			}
		}

		/// <summary>
		/// Every category's list is reset first, so repeated calls do not keep stale pairs. At the
		/// first restricted category name with no definition, an InvalidPADataException is thrown;
		/// categories handled before that are left partly filled.
		/// </summary>
		public void UpdateRestrictedCats()
		{
			foreach (var cat in CategoryDefs)
			{
				cat.UseAsRestrictedToFrames = new List<string>();
			}
			foreach (var layoutFrame in FrameDefs.Values)
			{
				foreach (var frameSfm in layoutFrame.SbfSfms)
				{
					foreach (var restrictedCat in frameSfm.RestrictedToCats)
					{
						if (CategoryDefs.All(cd => cd.Name != restrictedCat))
						{
							string engMessage = string.Format("The \"{0}\" frame references the \"{1}\" category, but this category is not defined.", layoutFrame.SbfName, restrictedCat);
							string message = string.Format(Localizer.Str("The \"{0}\" frame references the \"{1}\" category, but this category is not defined."), layoutFrame.SbfName, restrictedCat);
							throw new InvalidPADataException(engMessage, message);
						}
						var catToAlterFrom = CategoryDefs.First(cd => cd.Name == restrictedCat);
						// Example: frame "notes" whose marker "f" is restricted to category "map"
						// adds "notes|f" to "map" once, even if listed twice.
						if (!catToAlterFrom.UseAsRestrictedToFrames.Contains(layoutFrame.SbfName + "|" + frameSfm.SFMName))
							catToAlterFrom.UseAsRestrictedToFrames.Add(layoutFrame.SbfName + "|" + frameSfm.SFMName);
					}
				}
			}
		}

		/// <summary>
		/// Flag-line prefixes of the text format. FormattedString writes "True"/"False", and Load
		/// compares case-insensitively, so those values read back correctly.
		/// </summary>
		private const string MIRRORED_PAGES_LINE = "#MirroredPages=";

		private const string MANUAL_SIDEBARS_LINE = "#ManualSidebars=";

		private const string COMPLEX_LAYOUT_LINE = "#ComplexLayout=";

		/// <summary>
		/// foundProblem stays true while parsing succeeds and turns false at the first failure; it
		/// is the return value, so true means success.
		/// </summary>
		public bool Load(string fileText, ScrText project)
		{
			string line = "";
			bool foundProblem = true;

			FrameDefs = new Dictionary<string, SBFrameProperties60>();
			try
			{
				bool bodyFound = false;
				var textRemaining = fileText;
				// First pass: every non-empty line not starting with '#' or '=' is a frame
				// definition. The pass stops at the first line that fails to parse.
				while (foundProblem && textRemaining != "")
				{
					line = StringUtilities.NextLine(ref textRemaining);
					if (!(line.StartsWith("#", StringComparison.Ordinal) || line == "" || line.StartsWith("=", StringComparison.Ordinal)))
					{
						var frameProperties = new SBFrameProperties60(project);
						if (frameProperties.Parse(line))
						{
							// A repeated frame name overwrites the earlier definition.
							FrameDefs[frameProperties.SbfName] = frameProperties;
							if (frameProperties.SbfName.ToLowerInvariant() == "body")
								bodyFound = true;
						}
						else
						{
							foundProblem = false;
						}
					}
				}
				// A missing "body" frame (matched case-insensitively) shows a stop box and fails
				// the load. This is checked only if every frame parsed.
				if (foundProblem && !bodyFound)
				{
					string engMessage = string.Format("One of the study bible frames must be named \"{0}\"!", "body");
					string str = string.Format(Localizer.Str("One of the study bible frames must be named \"{0}\"!"), "body");
					UI.TestableMessageBox(engMessage, str, Localizer.Str("Publishing Assistant"),
						MessageBoxButtons.OK, MessageBoxIcon.Stop);
					foundProblem = false;
				}

				// CategoryDefs is created even when the category pass is skipped, so it is not
				// null after Load returns normally.
				CategoryDefs = new HashSet<SBCategory>();
				textRemaining = fileText;
				while (foundProblem && textRemaining != "")
				{
					line = StringUtilities.NextLine(ref textRemaining);
					if (line.StartsWith("#CategoryDef=", StringComparison.Ordinal))
					{
						var sbCat = new SBCategory();
						if (sbCat.Parse(line))
						{
							// Nameless categories are dropped. A repeated name copies image type,
							// image file, style and settings flags onto the first object, so the
							// last line's values win.
							if (sbCat.Name != "")
							{
								if (CategoryDefs.Any(cd => cd.Name == sbCat.Name))
								{
									var matchingCategory = CategoryDefs.First(cd => cd.Name == sbCat.Name);
									matchingCategory.CategoryImageType = sbCat.CategoryImageType;
									matchingCategory.ImageFileName = sbCat.ImageFileName;
									matchingCategory.UseCatStyles = sbCat.UseCatStyles;
									matchingCategory.UseCategorySettings = sbCat.UseCategorySettings;
								}
								else
								{
									CategoryDefs.Add(sbCat);
								}
							}
						}
						else
						{
							foundProblem = false;
						}
					}
				}

				// The third pass consumes fileText itself and runs even after a failure. For a
				// repeated flag the last line wins; any value other than "true" in any case gives
				// false.
				while (fileText != "")
				{
					line = StringUtilities.NextLine(ref fileText);

					if (line.StartsWith(MIRRORED_PAGES_LINE, StringComparison.Ordinal))
						MirroredPages = line.Substring(line.IndexOf("=", StringComparison.Ordinal) + 1).Equals("true", StringComparison.OrdinalIgnoreCase);
					else if (line.StartsWith(MANUAL_SIDEBARS_LINE, StringComparison.Ordinal))
						ManualSideBars = line.Substring(line.IndexOf("=", StringComparison.Ordinal) + 1).Equals("true", StringComparison.OrdinalIgnoreCase);
					else if (line.StartsWith(COMPLEX_LAYOUT_LINE, StringComparison.Ordinal))
						ComplexLayout = line.Substring(line.IndexOf("=", StringComparison.Ordinal) + 1).Equals("true", StringComparison.OrdinalIgnoreCase);
				}
			}
			catch
			{
				// Any exception becomes InvalidPADataException quoting the last line read, which
				// may come from any of the passes.
				string msg = $@"Error parsing frame and category definitions in {STUDY_BIBLE_OLD_VERSION_FILE_NAME}. The problem line is ""{line}"".";
				string localizedMsg = string.Format(
					Localizer.Str("Error parsing frame and category definitions in {0}. The problem line is \"{1}\"."),
					STUDY_BIBLE_OLD_VERSION_FILE_NAME, line);
				throw new InvalidPADataException(msg, localizedMsg);
			}
			return foundProblem;
		}

		/// <summary>
		/// Adds a default SBCategory for each category tag used in the project but not defined by
		/// name. Existing categories are untouched and none are removed.
		/// </summary>
		public void UpdateCategoriesFromProject(ScrText project)
		{
			HashSet<string> usedCategoryTags = ParatextUtilities.ScanCurrentProjectForCategories(project, null);
			foreach (var category in from category in usedCategoryTags let skip =
				CategoryDefs.Select(cd => cd.Name).Contains(category) where !skip select category)
			{
				CategoryDefs.Add(new SBCategory(category));
			}
		}

		/// <summary>
		/// sbLayoutFilePath is a directory. Any earlier .bak is overwritten before the new XML is
		/// written. The method returns true or throws.
		/// </summary>
		public bool SaveChanges(string sbLayoutFilePath)
		{
			var filePath = Path.Combine(sbLayoutFilePath, STUDY_BIBLE_CURRENT_VERSION_FILE_NAME);

			if (File.Exists(filePath))
				FileUtils.CopyFile(filePath, filePath + ".bak", true);

			SerializeToXml(filePath);
			return true;
		}

		/// <summary>
		/// Produces the text-format lines, each ending in CRLF: frames, then categories, then the
		/// three flags.
		/// </summary>
		public string FormattedString()
		{
			string returnString = "";

			foreach (SBFrameProperties60 frame in FrameDefs.Values)
			{
				returnString += frame.FormattedString() + "\r\n";
			}

			foreach (var category in CategoryDefs)
			{
				returnString += category.FormattedString() + "\r\n";
			}

			returnString += MIRRORED_PAGES_LINE + MirroredPages + "\r\n";
			returnString += MANUAL_SIDEBARS_LINE + ManualSideBars + "\r\n";
			returnString += COMPLEX_LAYOUT_LINE + ComplexLayout + "\r\n";

			return returnString;
		}

		/// <summary>
		/// XmlSerializer calls WriteXml because the class implements IXmlSerializable. StreamWriter
		/// replaces any existing file.
		/// </summary>
		public void SerializeToXml(string saveLocation)
		{
			var writer = new XmlSerializer(typeof(SBPageDefinition60));
			using (TextWriter textWriter = new StreamWriter(saveLocation))
			{
				writer.Serialize(textWriter, this);
			}
		}

		/// <summary>
		/// The XML file wins when both exist. A migrated text layout is returned without being
		/// saved. The method returns null when neither file exists.
		/// </summary>
		public static SBPageDefinition60 InitializeFromFile(string directory, ScrText project)
		{
			string xmlFile = Path.Combine(directory, STUDY_BIBLE_CURRENT_VERSION_FILE_NAME);
			string textFile = Path.Combine(directory, STUDY_BIBLE_OLD_VERSION_FILE_NAME);

			if (File.Exists(xmlFile))
			{
				try
				{
					var reader = new XmlSerializer(typeof(SBPageDefinition60));
					using (TextReader textReader = new StreamReader(xmlFile))
					{
						return (SBPageDefinition60)reader.Deserialize(textReader);
					}
				}
				catch(InvalidOperationException ex)
				{
					// XmlSerializer reports malformed content as InvalidOperationException. On
					// Yes, the ppCustomLayoutSimple setting chooses which default is copied, and
					// loading recurses. bool.Parse throws unless that value is "True" or "False".
					ErrorUtils.LogException(ex);

					string engMessage = string.Format("The custom layout file ({0}) has been corrupted and cannot be loaded. Would you like to replace it with the default?", xmlFile);
					string str = string.Format(Localizer.Str("The custom layout file ({0}) has been corrupted and cannot be loaded. Would you like to replace it with the default?"), xmlFile);
					if (UI.TestableMessageBox(engMessage, str, Localizer.Str("Corrupted File"),
						MessageBoxButtons.YesNo, MessageBoxIcon.Stop) == DialogResult.Yes)
					{
						string jobSpecsFile = PathUtilities.GetJobSpecsPath(directory);
						var jobSpecsIni = new IniFile(jobSpecsFile);
						jobSpecsIni.Load();
						string simpleCL = jobSpecsIni.Read("TypesettingSpecs", "ppCustomLayoutSimple");
						SBUtilities.CopyDefaultLayoutFile(directory, bool.Parse(simpleCL));
						return InitializeFromFile(directory, project);
					}

					throw CorruptedFileException(xmlFile);
				}
			}
			else if (File.Exists(textFile))
			{
				// This is an old file that we need to migrate
				FileUtilities.MyReadFile(textFile, out var fileString, StringEncoders.UTF8);
				var pageDefs = new SBPageDefinition60();
				// A failed Load is reported as a corrupted file. UpdateRestrictedCats then throws if any
				// frame names an undefined category.
				if (!pageDefs.Load(fileString, project))
					throw CorruptedFileException(textFile);

				pageDefs.UpdateRestrictedCats();
				return pageDefs;
			}
			return null;
		}

		/// <summary>
		/// Returns the exception instead of throwing it, so callers write "throw
		/// CorruptedFileException(...)".
		/// </summary>
		internal static InvalidPADataException CorruptedFileException(string file)
		{
			string msg = $"The study Bible custom layout file ({file}) was corrupted.";
			string localizedMsg = string.Format(
				Localizer.Str("The study Bible custom layout file ({0}) was corrupted."),
				file);
			return new InvalidPADataException(msg, localizedMsg);
		}

		/// <summary>
		/// Matches "sbar" exactly and case-sensitively, and only while ManualSideBars is true.
		/// </summary>
		private bool FrameDefIsCustomSbar(SBFrameProperties60 frameProperties)
		{
			return frameProperties.SbfName == "sbar" && ManualSideBars;
		}

		private bool FrameDefIsCustomSbar(string name)
		{
			return FrameDefIsCustomSbar(FrameDefs[name]);
		}

		#region Serialization

		public XmlSchema GetSchema()
		{
			return null;
		}

		/// <summary>
		/// Elements must be read in the exact order WriteXml writes them; ReadStartElement consumes
		/// the root element written by the serializer. A repeated frame name throws
		/// ArgumentException from Dictionary.Add, unlike Load, which overwrites.
		/// </summary>
		public void ReadXml(XmlReader reader)
		{
			reader.ReadStartElement();

			MirroredPages = reader.ReadElementContentAsBoolean("MirroredPages", "");
			ComplexLayout = reader.ReadElementContentAsBoolean("ComplexLayout", "");
			ManualSideBars = reader.ReadElementContentAsBoolean("ManualSideBars", "");

			FrameDefs = new Dictionary<string, SBFrameProperties60>();
			reader.ReadElementContentAsList("FrameDefinitions", "FrameDefinition", () =>
			{
				var sbFrame = new SBFrameProperties60(reader);
				FrameDefs.Add(sbFrame.SbfName, sbFrame);
			});

			CategoryDefs = new HashSet<SBCategory>(reader.ReadElementContentAsList<SBCategory>("CategoryDefinitions", "CategoryDefinition"));
			FrameDisplayOrder = reader.ReadElementContentAsStringList("FrameDisplayOrder", "Frame");
			
			reader.ReadEndElement();
		}

		public void WriteXml(XmlWriter writer)
		{
			// Lowercasing is needed because bool.ToString gives "True", and
			// ReadElementContentAsBoolean expects XML Schema booleans such as "true".
			writer.WriteElementString("MirroredPages", MirroredPages.ToString().ToLowerInvariant());
			writer.WriteElementString("ComplexLayout", ComplexLayout.ToString().ToLowerInvariant());
			writer.WriteElementString("ManualSideBars", ManualSideBars.ToString().ToLowerInvariant());

			writer.WriteElementList("FrameDefinitions", "FrameDefinition", FrameDefs.Values);
			writer.WriteElementList("CategoryDefinitions", "CategoryDefinition", CategoryDefs);
			// Reading FrameDisplayOrder runs its getter, so the saved order is computed if absent
			// and already matches FrameDefs.
			writer.WriteElementStringList("FrameDisplayOrder", "Frame", FrameDisplayOrder);
		}
		#endregion
	}
}
