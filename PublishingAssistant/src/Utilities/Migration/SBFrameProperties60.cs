/*
 * Holds one study-bible frame's layout settings and moves them between three forms: a legacy
 * one-line text description, a similar line written back out, and XML. Parse splits the line on
 * "!" into fields, then splits each field further on "|", "[", "]" and "<<...>>". It fills the
 * bounds, columns, glue position, grow-to frames, SFM list and per-SFM note groups. Measurement
 * strings get a default unit both when set and when read back. ReadXml and WriteXml must keep the
 * same element order, and Parse needs the ScrText passed to the first constructor to look up
 * categories.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using NetLoc;
using Paratext.Data;
using PublishingAssistant.Extensions;
using PublishingAssistant.StudyBible;

namespace PublishingAssistant.Utilities.Migration
{
	public class SBFrameProperties60 : IXmlSerializable
	{
		/// <summary>
		/// Used by Parse to look up the project's current categories and handed on to clones; it
		/// stays null when the object is built from an XmlReader.
		/// </summary>
		private readonly ScrText project;

		public string SbfName;
		/// <summary>
		/// Four strings in the order top, left, bottom, right, matching the XML element names, each
		/// normally carrying a unit.
		/// </summary>
		public string[] SbfGeometricBounds;
		public int SbfCols;
		/// <summary>
		/// Pairs of SFM name and category; Parse adds them only when the line's new-line field is
		/// yes or true.
		/// </summary>
		public List<Tuple<string, string>> SbfSfmNewLines;
		public List<SBSfm> SbfSfms;
		public bool SbfRuleAbove;
		public bool SbfBalanceColumns;
		public GluePositionTypes GluePosition;
		public string GlueToFrame;
		public List<SBGrowToFrameItem> GrowToFrames;
		/// <summary>
		/// One inner list of (SFM name, category) pairs per entry of SbfSfms, in the same order.
		/// </summary>
		public List<List<Tuple<string, string>>> NoteConfiguration;
		public const MeasuringUnits DefaultMeasurementUnits_Gutter = MeasuringUnits.MuPoints;
		private const MeasuringUnits DefaultMeasurementUnits_RuleWeight = MeasuringUnits.MuPoints;
		private const MeasuringUnits DefaultMeasurementUnits_GrowToFrameSpace = MeasuringUnits.MuPoints;
		public const MeasuringUnits DefaultMeasurementUnits_GlueToFrameSpace = MeasuringUnits.MuPoints;
		public const MeasuringUnits DefaultMeasurementUnits_GeometricBounds = MeasuringUnits.MuPercent;

		public SBFrameProperties60(ScrText project)
		{
			this.project = project;
		}

		public SBFrameProperties60(XmlReader reader)
		{
			ReadXml(reader);
		}

		/// <summary>
		/// Down for the three glue-to-top-or-above positions, up for their bottom-or-below
		/// counterparts; any other GluePosition throws NotSupportedException.
		/// </summary>
		public GrowDirectionTypes GrowDirection
		{
			get
			{
				if (GROW_DOWN_POSITIONS.Contains(GluePosition))
				{
					return GrowDirectionTypes.GdDown;
				}
				else if (GROW_UP_POSITIONS.Contains(GluePosition))
				{
					return GrowDirectionTypes.GdUp;
				}
				else
				{
					throw new System.NotSupportedException();
				}
			}
		}

		public bool NoNoteConfiguration
		{
			get { return NoteConfiguration == null || NoteConfiguration.Count == 0; }
		}

		/// <summary>
		/// Backing stores hold the text as given; FormattedString writes them raw, while the public
		/// properties add the default unit on both get and set.
		/// </summary>
		private string m_GlueToFrameSpace = "";

		private string m_SbfGutter = "";
		private string m_SbfRuleWeight = "0.5 pt";

		private static readonly GluePositionTypes[] GROW_DOWN_POSITIONS = new[]
		{ GluePositionTypes.GpGlueToFrameAbove, GluePositionTypes.GpGlueToPageTop, GluePositionTypes.GpGlueToExistingFrameTop };
		private static readonly GluePositionTypes[] GROW_UP_POSITIONS = new[]
		{ GluePositionTypes.GpGlueToFrameBelow, GluePositionTypes.GpGlueToPageBottom, GluePositionTypes.GpGlueToExistingFrameBottom };
		/// <summary>
		/// Glue position names used in the text format; Parse compares them lowercased.
		/// </summary>
		private const string GluePositions_GlueToPageTop = "GlueToPageTop";
		private const string GluePositions_GlueToPageBottom = "GlueToPageBottom";
		private const string GluePositions_GlueToFrameAbove = "GlueToFrameAbove";
		private const string GluePositions_GlueToFrameBelow = "GlueToFrameBelow";
		private const string GluePositions_GlueToExistingFrameTop = "GlueToExistingFrameTop";
		private const string GluePositions_GlueToExistingFrameBottom = "GlueToExistingFrameBottom";

		/// <summary>
		/// Deep-copies the bounds array, each SFM and each grow-to item. SbfSfmNewLines is shared
		/// with the source, and NoteConfiguration gets a new outer list whose inner lists are still
		/// shared. SbfGeometricBounds must be set before calling.
		/// </summary>
		public SBFrameProperties60 Clone()
		{
			var clone = new SBFrameProperties60(project);
			clone.SbfName = SbfName;
			clone.SbfGeometricBounds = (string[])SbfGeometricBounds.Clone();
			clone.SbfCols = SbfCols;
			clone.SbfBalanceColumns = SbfBalanceColumns;
			clone.SbfSfmNewLines = SbfSfmNewLines;
			clone.SbfSfms = new List<SBSfm>();
			if (SbfSfms != null)
				foreach (SBSfm item in SbfSfms)
					clone.SbfSfms.Add(item.Clone());
			clone.SbfRuleAbove = SbfRuleAbove;
			clone.m_SbfRuleWeight = this.m_SbfRuleWeight;
			clone.GluePosition = GluePosition;
			if (GlueToFrame != null)
				clone.GlueToFrame = GlueToFrame;
			clone.GrowToFrames = new List<SBGrowToFrameItem>();
			if (GrowToFrames != null)
				foreach (SBGrowToFrameItem item in GrowToFrames)
					clone.GrowToFrames.Add(item.Clone());
			if (this.m_GlueToFrameSpace != null)
				clone.m_GlueToFrameSpace = this.m_GlueToFrameSpace;
			clone.m_SbfGutter = this.m_SbfGutter;
			// A null or empty configuration is copied as the same reference.
			if (NoNoteConfiguration)
				clone.NoteConfiguration = NoteConfiguration;
			else
				clone.NoteConfiguration = new List<List<Tuple<string, string>>>(NoteConfiguration);

			return clone;
		}

		/// <summary>
		/// Normalising on both get and set means a value stored without going through the setter
		/// still comes back with the default points unit.
		/// </summary>
		public string RuleWeight
		{
			get => ParseUtilities.AddDefaultUnitIfNecessary(m_SbfRuleWeight, DefaultMeasurementUnits_RuleWeight);
			set => m_SbfRuleWeight = ParseUtilities.AddDefaultUnitIfNecessary(value, DefaultMeasurementUnits_RuleWeight);
		}

		public string Gutter
		{
			get => ParseUtilities.AddDefaultUnitIfNecessary(m_SbfGutter, DefaultMeasurementUnits_Gutter);
			set => m_SbfGutter = ParseUtilities.AddDefaultUnitIfNecessary(value, DefaultMeasurementUnits_Gutter);
		}

		/// <summary>
		/// Matches the name exactly (Parse stores names lowercased); First throws
		/// InvalidOperationException when no grow-to item has that name.
		/// </summary>
		public string GrowToFrameSpace(string frameName)
		{
			return ParseUtilities.AddDefaultUnitIfNecessary(GrowToFrames.First(gtf => gtf.GrowToFrameName == frameName).GrowToSpace, DefaultMeasurementUnits_GrowToFrameSpace);
		}

		public double GrowToFrameSpaceInPoints(string frameName)
		{
			// Turns the unit-bearing spacing string from GrowToFrameSpace into a number of points
			// through UnitUtilities.
			return UnitUtilities.ConvertStringValueToUnits(GrowToFrameSpace(frameName), MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints);
		}

		public string GlueToFrameSpace
		{
			get => ParseUtilities.AddDefaultUnitIfNecessary(m_GlueToFrameSpace, DefaultMeasurementUnits_GlueToFrameSpace);
			set => m_GlueToFrameSpace = ParseUtilities.AddDefaultUnitIfNecessary(value, DefaultMeasurementUnits_GlueToFrameSpace);
		}

		public double GetFrameArea
		{
			get
			{
				// Height times width from the bounds as read by SafeParseDouble: top 10, left 5,
				// bottom 60, right 45 gives |10-60| * |5-45| = 50 * 40 = 2000.
				return Math.Abs(ParseUtilities.SafeParseDouble(SbfGeometricBounds[0]) - ParseUtilities.SafeParseDouble(SbfGeometricBounds[2])) *
				            Math.Abs(ParseUtilities.SafeParseDouble(SbfGeometricBounds[1]) - ParseUtilities.SafeParseDouble(SbfGeometricBounds[3]));
			}
		}

		/// <summary>
		/// Builds a "!"-separated line: name, the four bounds joined by "|",
		/// "cols[gutter][balance]", a new-line flag that is true when SbfSfmNewLines has entries,
		/// rule above, "position|frame[space]", the grow-to items, then the SFMs. Booleans come out
		/// as True/False, which Parse accepts because it compares lowercased.
		/// </summary>
		public string FormattedString()
		{
			var retval = "";

			retval += SbfName;
			retval += field_Delimiter + Convert.ToString(SbfGeometricBounds[0]);
			retval += "|" + Convert.ToString(SbfGeometricBounds[1]);
			retval += "|" + Convert.ToString(SbfGeometricBounds[2]);
			retval += "|" + Convert.ToString(SbfGeometricBounds[3]);

			retval += field_Delimiter + Convert.ToString(SbfCols) + "[" + m_SbfGutter + "][" + SbfBalanceColumns + "]";

			retval += field_Delimiter + Convert.ToString((SbfSfmNewLines.Count > 0));

			retval += field_Delimiter + Convert.ToString(SbfRuleAbove);

			// If GluePosition is none of the six values, no name is written and the "|" below
			// follows the delimiter directly.
			switch (GluePosition)
			{
				case GluePositionTypes.GpGlueToFrameAbove:
					retval += field_Delimiter + GluePositions_GlueToFrameAbove;
					break;

				case GluePositionTypes.GpGlueToFrameBelow:
					retval += field_Delimiter + GluePositions_GlueToFrameBelow;
					break;

				case GluePositionTypes.GpGlueToPageBottom:
					retval += field_Delimiter + GluePositions_GlueToPageBottom;
					break;

				case GluePositionTypes.GpGlueToPageTop:
					retval += field_Delimiter + GluePositions_GlueToPageTop;
					break;

				case GluePositionTypes.GpGlueToExistingFrameTop:
					retval += field_Delimiter + GluePositions_GlueToExistingFrameTop;
					break;

				case GluePositionTypes.GpGlueToExistingFrameBottom:
					retval += field_Delimiter + GluePositions_GlueToExistingFrameBottom;
					break;

			}

			retval += "|" + GlueToFrame;
			retval += "[" + m_GlueToFrameSpace + "]";

			// The counter puts "|" between grow-to items but not before the first.
			var first = 1;
			retval += field_Delimiter;
			foreach (var gtfi in GrowToFrames)
			{
				if (first > 1)
					retval += "|";
				retval += gtfi.GrowToFrameName + "[" + gtfi.GrowToSpace + "]";
				first += 1;
			}

			// Only the first SFM starts a new "!" field; later ones join it with "|". An empty
			// SbfSfms writes no SFM field at all.
			var firstFrame = 1;
			foreach (var sfmItem in SbfSfms)
			{
				if (firstFrame == 1)
					retval += field_Delimiter + @"\" + sfmItem.SFMName;
				else
					retval += "|" + @"\" + sfmItem.SFMName;
				foreach (var category in sfmItem.RestrictedToCats)
					retval += "<<" + category + ">>";
				firstFrame += 1;
			}

			return retval;
		}

		public override string ToString()
		{
			return FormattedString();
		}

		private const string field_Delimiter = "!";

		/// <summary>
		/// Returns true when the whole line is read. A PAException is reported to the user and any
		/// other exception shows a message box naming StudyBibleLayout.txt; both return false, and
		/// fields assigned before the failure keep their new values.
		/// </summary>
		public bool Parse(string originalDesc)
		{
			var desc = originalDesc;

            // A line without "!" is taken as comma-separated. Commas become "!" and dots become
            // the current culture's decimal separator, so "a,1.5|2" becomes "a!1,5|2" under a
            // comma-decimal culture.
            if (!desc.Contains(field_Delimiter))
			{
				desc = desc.Replace(",", field_Delimiter);
				var numberDecimalSeparator = Application.CurrentCulture.NumberFormat.NumberDecimalSeparator;
				desc = desc.Replace(".", numberDecimalSeparator);
			}

			try
			{
				SbfGeometricBounds = new string[4];

				// Each TextToNextDelimiter call returns the text before the delimiter and consumes
				// it from the ref string, so the fields must be read in this order.
				SbfName = StringUtilities.TextToNextDelimiter(ref desc, field_Delimiter).ToLowerInvariant();
				var moreInfo = StringUtilities.TextToNextDelimiter(ref desc, field_Delimiter);

				// Each bound is trimmed, and a bound with no unit gets percent as its default.
				SbfGeometricBounds[0] = ParseUtilities.AddDefaultUnitIfNecessary(StringUtilities.TextToNextDelimiter(ref moreInfo, "|").Trim(), DefaultMeasurementUnits_GeometricBounds);
				SbfGeometricBounds[1] = ParseUtilities.AddDefaultUnitIfNecessary(StringUtilities.TextToNextDelimiter(ref moreInfo, "|").Trim(), DefaultMeasurementUnits_GeometricBounds);
				SbfGeometricBounds[2] = ParseUtilities.AddDefaultUnitIfNecessary(StringUtilities.TextToNextDelimiter(ref moreInfo, "|").Trim(), DefaultMeasurementUnits_GeometricBounds);
				SbfGeometricBounds[3] = ParseUtilities.AddDefaultUnitIfNecessary(StringUtilities.TextToNextDelimiter(ref moreInfo, "|").Trim(), DefaultMeasurementUnits_GeometricBounds);

				var columnInfo = StringUtilities.TextToNextDelimiter(ref desc, field_Delimiter).Trim();
				// Only the exact text "1" means one column with a zero gutter. Otherwise the field
				// reads "n[gutter][balance]": "2[12pt][True]" gives 2 columns and gutter "12pt",
				// leaves "[True]", which yields "[True" up to "]", and Substring(1) then gives
				// "True", so balance is on.
				if (columnInfo == "1")
				{
					SbfCols = 1;
					m_SbfGutter = $"0 {DefaultMeasurementUnits_Gutter}";
				}
				else
				{
					SbfCols = Convert.ToInt32(StringUtilities.TextToNextDelimiter(ref columnInfo, "["));
					var gutter = StringUtilities.TextToNextDelimiter(ref columnInfo, "]");
					if (gutter.Length > 0)
						m_SbfGutter = ParseUtilities.AddDefaultUnitIfNecessary(gutter, DefaultMeasurementUnits_Gutter);
					else
						m_SbfGutter = $"0 {DefaultMeasurementUnits_Gutter}";

					if (columnInfo.Length > 0)
					{
						var sbfBalanceColumns = StringUtilities.TextToNextDelimiter(ref columnInfo, "]");
						SbfBalanceColumns = sbfBalanceColumns.Substring(1).Equals("true", StringComparison.OrdinalIgnoreCase);
					}
				}

				// The field after the columns is the new-line flag, kept in newLine for the SFM
				// loop; the next field is rule above. Both accept yes or true in any case.
				var ruleAbove = StringUtilities.TextToNextDelimiter(ref desc, field_Delimiter);
				SbfSfmNewLines = new List<Tuple<string, string>>();
				var newLine = ruleAbove.Trim().ToLowerInvariant() == "yes" || ruleAbove.Trim().ToLowerInvariant() == "true";
				ruleAbove = StringUtilities.TextToNextDelimiter(ref desc, field_Delimiter);
				SbfRuleAbove = ruleAbove.Trim().ToLowerInvariant() == "yes" || ruleAbove.Trim().ToLowerInvariant() == "true";
				// The glue field has the form "position|frame[space]", lowercased; the trailing
				// "]" is dropped with Left. "GlueToFrameAbove|notes[6pt]" gives position
				// "gluetoframeabove", frame "notes" and space "6pt".
				var glueToFrame = StringUtilities.TextToNextDelimiter(ref desc, field_Delimiter).Trim().ToLowerInvariant();
				var posInfo = StringUtilities.TextToNextDelimiter(ref glueToFrame, "|").ToLowerInvariant();
				var frameInfo = StringUtilities.TextToNextDelimiter(ref glueToFrame, "[").ToLowerInvariant();
				if (glueToFrame != "")
					m_GlueToFrameSpace = ParseUtilities.AddDefaultUnitIfNecessary(StringUtilities.Left(glueToFrame, glueToFrame.Length - 1), DefaultMeasurementUnits_GlueToFrameSpace);
				else
					m_GlueToFrameSpace = $"0 {DefaultMeasurementUnits_GlueToFrameSpace}";

				// The page-top and page-bottom positions clear GlueToFrame; an unknown position
				// throws NotSupportedException, which the general catch reports as a parse error.
				if (posInfo == GluePositions_GlueToFrameAbove.ToLowerInvariant())
				{
					GluePosition = GluePositionTypes.GpGlueToFrameAbove;
					GlueToFrame = frameInfo;
				}
				else if (posInfo == GluePositions_GlueToPageTop.ToLowerInvariant())
				{
					GluePosition = GluePositionTypes.GpGlueToPageTop;
					GlueToFrame = "";
				}
				else if (posInfo == GluePositions_GlueToFrameBelow.ToLowerInvariant())
				{
					GluePosition = GluePositionTypes.GpGlueToFrameBelow;
					GlueToFrame = frameInfo;
				}
				else if (posInfo == GluePositions_GlueToPageBottom.ToLowerInvariant())
				{
					GluePosition = GluePositionTypes.GpGlueToPageBottom;
					GlueToFrame = "";
				}
				else if (posInfo == GluePositions_GlueToExistingFrameTop.ToLowerInvariant())
				{
					GluePosition = GluePositionTypes.GpGlueToExistingFrameTop;
					GlueToFrame = frameInfo;
				}
				else if (posInfo == GluePositions_GlueToExistingFrameBottom.ToLowerInvariant())
				{
					GluePosition = GluePositionTypes.GpGlueToExistingFrameBottom;
					GlueToFrame = frameInfo;
				}
				else
				{
					throw new System.NotSupportedException();
				}

				// The grow-to items are separated by "|"; an item with "[" after its first
				// character carries its own space, and any other item gets a zero space.
				var growToFramesList = StringUtilities.TextToNextDelimiter(ref desc, field_Delimiter).Trim().ToLowerInvariant();
				GrowToFrames = new List<SBGrowToFrameItem>();
				while (growToFramesList.Length > 0)
				{
					var growToFramesListItem = StringUtilities.TextToNextDelimiter(ref growToFramesList, "|");
					SBGrowToFrameItem growToFramesItem;
					if (growToFramesListItem.IndexOf("[", StringComparison.Ordinal) > 0)
						growToFramesItem = new SBGrowToFrameItem(
							StringUtilities.TextToNextDelimiter(ref growToFramesListItem, "[").ToLowerInvariant(),
							ParseUtilities.AddDefaultUnitIfNecessary(StringUtilities.Left(growToFramesListItem, growToFramesListItem.Length - 1), DefaultMeasurementUnits_GrowToFrameSpace)
						);
					else
						growToFramesItem = new SBGrowToFrameItem(
							growToFramesListItem,
							$"0 {DefaultMeasurementUnits_GrowToFrameSpace}"
						);
					GrowToFrames.Add(growToFramesItem);
				}

				// Both lists are rebuilt here so that each SFM read adds exactly one entry to
				// each.
				SbfSfms = new List<SBSfm>();
				NoteConfiguration = new List<List<Tuple<string, string>>>();

				var sfmList = StringUtilities.TextToNextDelimiter(ref desc, field_Delimiter);
				while (sfmList.Length > 0)
				{
					var sfmItem = StringUtilities.TextToNextDelimiter(ref sfmList, "|");
					// Backslashes and CRLFs are removed, and any "<<cat>>" suffixes are split off
					// into categoryPart before the SFM name is kept.
					sfmItem = sfmItem.Replace("\\", "");
					sfmItem = sfmItem.Replace("\r\n", "");
					var categoryPart = "";
					if (sfmItem.Contains("<<"))
					{
						var temp = StringUtilities.TextToNextDelimiter(ref sfmItem, "<<");
						categoryPart = "<<" + sfmItem;
						sfmItem = temp;
					}
					SBSfm newSfmItem;
					if (sfmItem.ToLowerInvariant() == "fig")
						newSfmItem = new SBSfm(StringUtilities.TextToNextDelimiter(ref sfmItem, "["));
					else
						newSfmItem = new SBSfm(sfmItem);

					SbfSfms.Add(newSfmItem);

					var tupleList = new List<Tuple<string, string>>();
					// With no categories listed, every category the project defines for this SFM
					// is used. If the project defines none, a single pair with an empty category
					// stands in.
					if (categoryPart == "")
					{
						var found = false;
						foreach (var itm in ParatextUtilities.CurrentCategories(this.project).Where(x => x.Item1 == newSfmItem.SFMName))
						{
							tupleList.Add(itm);
							if (newLine)
								SbfSfmNewLines.Add(itm);
							found = true;
						}
						if (!found)
							tupleList.Add(new Tuple<string, string>(newSfmItem.SFMName, ""));
					}
					else
					{
						// Each "<<value>>" is trimmed and recorded both as a restricted category
						// on the SFM and as a note pair.
						foreach (Match catValue in Regex.Matches(categoryPart, @"<<(.*?)>>"))
						{
							var val = catValue.Groups[1].Value.Trim();
							newSfmItem.RestrictedToCats.Add(val);
							tupleList.Add(new Tuple<string, string>(newSfmItem.SFMName, val));
							if (newLine)
								SbfSfmNewLines.Add(new Tuple<string, string>(newSfmItem.SFMName, val));
						}
					}
					// One group per SFM keeps NoteConfiguration index-aligned with SbfSfms.
					NoteConfiguration.Add(tupleList);
				}
				return true;
			}
			catch (PAException e)
			{
				e.ReportToUser();
				return false;
			}
			catch (Exception)
			{
				var message = "Error parsing file StudyBibleLayout.txt. The problem line is:\r\n    " + originalDesc;
				var userMessage = Localizer.Str("Error parsing file StudyBibleLayout.txt. The problem line is:") + "\r\n    " + originalDesc;

				UI.TestableMessageBox(message, userMessage, Localizer.Str("Error Parsing File"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}
		}

		public XmlSchema GetSchema()
		{
			// Returning null follows the IXmlSerializable convention for this method.
			return null;
		}

		/// <summary>
		/// Consumes the wrapper start element and then reads the elements in the order WriteXml
		/// writes them; a name mismatch makes the reader throw. Gutter, RuleWeight and
		/// GlueToFrameSpace go through their setters so a unit is added. Enum.Parse throws on an
		/// unknown GluePosition name.
		/// </summary>
		public void ReadXml(XmlReader reader)
		{
			reader.ReadStartElement();
			SbfName = reader.ReadElementContentAsString("Name", "");
			SbfGeometricBounds = new string[]
			{
				reader.ReadElementContentAsString("Top", ""),
				reader.ReadElementContentAsString("Left", ""),
				reader.ReadElementContentAsString("Bottom", ""),
				reader.ReadElementContentAsString("Right", ""),
			};
			SbfCols = reader.ReadElementContentAsInt("Columns", "");
			SbfBalanceColumns = reader.ReadElementContentAsBoolean("BalanceColumns", "");
			Gutter = reader.ReadElementContentAsString("Gutter", "");
			SbfRuleAbove = reader.ReadElementContentAsBoolean("RuleAbove", "");
			RuleWeight = reader.ReadElementContentAsString("RuleWeight", "");
			GluePosition = (GluePositionTypes)Enum.Parse(typeof(GluePositionTypes), reader.ReadElementContentAsString("GluePosition", ""));
			GlueToFrame = reader.ReadElementContentAsString("GlueToFrame", "");
			GlueToFrameSpace = reader.ReadElementContentAsString("GlueToFrameSpace", "");
			GrowToFrames = reader.ReadElementContentAsList<SBGrowToFrameItem>("GrowToFrames", "GrowToFrame");

			SbfSfms = reader.ReadElementContentAsList<SBSfm>("SFMs", "SFM");
			NoteConfiguration = reader.ReadElementContentAsStringStringTupleListList("NoteGroups", "NoteItems", "SFMCategory", "SFM", "Category");
			SbfSfmNewLines = reader.ReadElementContentAsStringStringTupleList("NewLines", "SFMCategory", "SFM", "Category");
			reader.ReadEndElement();
		}

		/// <summary>
		/// Writes only the child elements, because the serializer supplies the wrapper element.
		/// Booleans are lowercased so ReadElementContentAsBoolean, which accepts only the
		/// xs:boolean forms, can read them back.
		/// </summary>
		public void WriteXml(XmlWriter writer)
		{
			writer.WriteElementString("Name", "", SbfName);
			writer.WriteElementString("Top", "", SbfGeometricBounds[0]);
			writer.WriteElementString("Left", "", SbfGeometricBounds[1]);
			writer.WriteElementString("Bottom", "", SbfGeometricBounds[2]);
			writer.WriteElementString("Right", "", SbfGeometricBounds[3]);
			writer.WriteElementString("Columns", "", SbfCols.ToString());
			writer.WriteElementString("BalanceColumns", "", SbfBalanceColumns.ToString().ToLowerInvariant());
			writer.WriteElementString("Gutter", "", Gutter);
			writer.WriteElementString("RuleAbove", "", SbfRuleAbove.ToString().ToLowerInvariant());
			writer.WriteElementString("RuleWeight", "", RuleWeight);
			writer.WriteElementString("GluePosition", "", GluePosition.ToString());
			writer.WriteElementString("GlueToFrame", "", GlueToFrame);
			writer.WriteElementString("GlueToFrameSpace", "", GlueToFrameSpace);
			writer.WriteElementList("GrowToFrames", "GrowToFrame", GrowToFrames);

			writer.WriteElementList("SFMs", "SFM", SbfSfms);
			writer.WriteElementStringStringTupleListList("NoteGroups", "NoteItems", "SFMCategory", "SFM", "Category", NoteConfiguration);
			writer.WriteElementStringStringTupleList("NewLines", "SFMCategory", "SFM", "Category", SbfSfmNewLines);
		}
	}
}
