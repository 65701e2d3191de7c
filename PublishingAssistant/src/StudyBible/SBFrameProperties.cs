/*
 * Holds the layout settings for one named frame: four bound strings, column count and gutter, a
 * rule above, where the frame is glued, the frames it may grow to, and lists of SFMs and note
 * groups. Gutter, rule weight and glue spacing pass through AddDefaultUnitIfNecessary on both set
 * and get, so a bare number picks up a unit. GrowDirection is derived from GluePosition. ReadXml
 * and WriteXml use one fixed element order, so the reader must meet the elements in the order the
 * writer emits them. FormattedString builds a one-line "!"-delimited summary, and Equals and
 * GetHashCode compare by content.
 */
#nullable enable
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using JetBrains.Annotations;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.StudyBible
{
	public class SBFrameProperties : IXmlSerializable
	{
		public const MeasuringUnits DefaultMeasurementUnits_Gutter = MeasuringUnits.MuPoints;
		private const MeasuringUnits DefaultMeasurementUnits_RuleWeight = MeasuringUnits.MuPoints;
		private const MeasuringUnits DefaultMeasurementUnits_GrowToFrameSpace = MeasuringUnits.MuPoints;
		public const MeasuringUnits DefaultMeasurementUnits_GlueToFrameSpace = MeasuringUnits.MuPoints;
		public const MeasuringUnits DefaultMeasurementUnits_GeometricBounds = MeasuringUnits.MuPercent;

		/// <summary>
		/// GrowDirection looks GluePosition up in these two sets, and a value found in neither
		/// makes it throw.
		/// </summary>
		private static readonly GluePositionTypes[] GROW_DOWN_POSITIONS = {GluePositionTypes.GpGlueToFrameAbove, GluePositionTypes.GpGlueToPageTop, GluePositionTypes.GpGlueToExistingFrameTop };
		private static readonly GluePositionTypes[] GROW_UP_POSITIONS = {GluePositionTypes.GpGlueToFrameBelow, GluePositionTypes.GpGlueToPageBottom, GluePositionTypes.GpGlueToExistingFrameBottom };

		/// <summary>
		/// Text that FormattedString writes for each glue position.
		/// </summary>
		private const string GluePositions_GlueToPageTop = @"GlueToPageTop";
		private const string GluePositions_GlueToPageBottom = @"GlueToPageBottom";
		private const string GluePositions_GlueToFrameAbove = @"GlueToFrameAbove";
		private const string GluePositions_GlueToFrameBelow = @"GlueToFrameBelow";
		private const string GluePositions_GlueToExistingFrameTop = @"GlueToExistingFrameTop";
		private const string GluePositions_GlueToExistingFrameBottom = @"GlueToExistingFrameBottom";

		public string SbfName;
		public string[] SbfGeometricBounds;
		public int SbfCols;
		public List<Tuple<string, string>> SbfSfmNewLines;
		public List<SBSfm> SbfSfms;
		public bool SbfRuleAbove;
		public bool SbfBalanceColumns;
		public GluePositionTypes GluePosition;
		public string GlueToFrame;
		public List<SBGrowToFrameItem> GrowToFrames;
		[CanBeNull] public List<List<Tuple<string, string>>> NoteConfiguration;

		private string m_GlueToFrameSpace = "";
		private string m_SbfGutter = "";
		/// <summary>
		/// The rule weight starts at "0.5 pt", while the gutter and glue spacing start empty.
		/// </summary>
		private string m_SbfRuleWeight = "0.5 pt";

		public SBFrameProperties()
		{
		}
		/// <summary>
		/// Fills every field from the reader, which must sit on the frame's start element as
		/// ReadXml expects.
		/// </summary>
		public SBFrameProperties(XmlReader reader)
		{
			ReadXml(reader);
		}

		/// <summary>
		/// For example, GpGlueToPageTop gives GdDown and GpGlueToPageBottom gives GdUp, and any
		/// other value throws NotSupportedException.
		/// </summary>
		public GrowDirectionTypes GrowDirection
		{
			get
			{
				if (GROW_DOWN_POSITIONS.Contains(GluePosition))
					return GrowDirectionTypes.GdDown;
				if (GROW_UP_POSITIONS.Contains(GluePosition))
					return GrowDirectionTypes.GdUp;
				throw new NotSupportedException();
			}
		}

		public bool NoNoteConfiguration => NoteConfiguration == null || NoteConfiguration.Count == 0;

		/// <summary>
		/// Bounds, SFMs and grow-to items are copied, and a null SFM or grow-to list becomes an
		/// empty list in the clone. SbfSfmNewLines is the same list object in both, and
		/// NoteConfiguration gets a new outer list holding the same inner lists, so edits to those
		/// show in both objects.
		/// </summary>
		public SBFrameProperties Clone()
		{
			var ret = new SBFrameProperties();
			ret.SbfName = SbfName;
			ret.SbfGeometricBounds = (string[])SbfGeometricBounds.Clone();
			ret.SbfCols = SbfCols;
			ret.SbfSfmNewLines = SbfSfmNewLines;
			ret.SbfSfms = new List<SBSfm>();
			if (SbfSfms != null)
				foreach (var sfm in SbfSfms)
					ret.SbfSfms.Add(sfm.Clone());
			ret.SbfRuleAbove = SbfRuleAbove;
			ret.SbfBalanceColumns = SbfBalanceColumns;
			ret.GluePosition = GluePosition;

			if (GlueToFrame != null)
			{
				ret.GlueToFrame = GlueToFrame;
			}

			ret.GrowToFrames = new List<SBGrowToFrameItem>();
			if (GrowToFrames != null)
				foreach (var g2Fr in GrowToFrames)
					ret.GrowToFrames.Add(g2Fr.Clone());

			if (m_GlueToFrameSpace != null)
			{
				ret.m_GlueToFrameSpace = m_GlueToFrameSpace;
			}

			ret.m_SbfGutter = m_SbfGutter;
			ret.m_SbfRuleWeight = m_SbfRuleWeight;

			if (NoteConfiguration == null)
			{
				ret.NoteConfiguration = NoteConfiguration;
			}
			else
			{
				ret.NoteConfiguration = new List<List<Tuple<string, string>>>(NoteConfiguration);
			}

			return ret;
		}

		/// <summary>
		/// Both the getter and the setter add the default points unit when the extension finds it
		/// needed, so the stored text is already unit-qualified after a set.
		/// </summary>
		public string RuleWeight
		{
			get { return m_SbfRuleWeight.AddDefaultUnitIfNecessary(DefaultMeasurementUnits_RuleWeight); }
			set { m_SbfRuleWeight = value.AddDefaultUnitIfNecessary(DefaultMeasurementUnits_RuleWeight); }
		}

		public string Gutter
		{
			get { return m_SbfGutter.AddDefaultUnitIfNecessary(DefaultMeasurementUnits_Gutter); }
			set { m_SbfGutter = value.AddDefaultUnitIfNecessary(DefaultMeasurementUnits_Gutter); }
		}

		/// <summary>
		/// Matches the frame name exactly and takes the first hit, and First throws
		/// InvalidOperationException when no grow-to item has that name.
		/// </summary>
		public string GrowToFrameSpace(string frameName)
		{
			string growToFrameSpace = GrowToFrames.First(gtf => gtf.GrowToFrameName == frameName).GrowToSpace;
			return growToFrameSpace.AddDefaultUnitIfNecessary(DefaultMeasurementUnits_GrowToFrameSpace);
		}
		/// <summary>
		/// Converts the unit-qualified string from GrowToFrameSpace to points through
		/// UnitUtilities.
		/// </summary>
		public double GrowToFrameSpaceInPoints(string frameName)
		{
			return UnitUtilities.ConvertStringValueToUnits(GrowToFrameSpace(frameName),
				MeasuringUnits.MuMillimeters,
				MeasuringUnits.MuPoints);
		}
		public string GlueToFrameSpace
		{
			get { return m_GlueToFrameSpace.AddDefaultUnitIfNecessary(DefaultMeasurementUnits_GlueToFrameSpace); }
			set { m_GlueToFrameSpace = value.AddDefaultUnitIfNecessary(DefaultMeasurementUnits_GlueToFrameSpace); }
		}
		/// <summary>
		/// Bounds are held as top, left, bottom, right, so this is |top-bottom| * |left-right|. For
		/// example, "10", "5", "40", "25" gives 30 * 20 = 600, in whatever units the bound strings
		/// hold.
		/// </summary>
		public double GetFrameArea
		{
			get
			{
				return Math.Abs(SbfGeometricBounds[0].SafeParseDouble() - SbfGeometricBounds[2].SafeParseDouble()) * Math.Abs(SbfGeometricBounds[1].SafeParseDouble() - SbfGeometricBounds[3].SafeParseDouble());
			}
		}

		/// <summary>
		/// Reads the raw backing field, not the unit-adding property, and passes points as the unit
		/// to assume.
		/// </summary>
		public double GlueToFrameSpaceInPoints => UnitUtilities.ConvertStringValueToUnits(m_GlueToFrameSpace,
			DefaultMeasurementUnits_GlueToFrameSpace,
			MeasuringUnits.MuPoints);

		private const string field_Delimiter = @"!";

		/// <summary>
		/// Gives
		/// name!top|left|bottom|right!cols[gutter][balance]!hasNewLines!ruleAbove!glue|frame[space]!growFrames!sfms,
		/// using the raw stored strings. For example, it can give "Notes!0|0|100|100!2[12
		/// pt][True]!False!False!GlueToPageBottom|[]!Text[6 pt]!\f&lt;&lt;x&gt;&gt;", and with no
		/// SFMs the string ends after the grow-to field.
		/// </summary>
		public string FormattedString()
		{
			var RString = "";

			RString += SbfName;

			RString += field_Delimiter + Convert.ToString(SbfGeometricBounds[0]);
			RString += "|" + Convert.ToString(SbfGeometricBounds[1]);
			RString += "|" + Convert.ToString(SbfGeometricBounds[2]);
			RString += "|" + Convert.ToString(SbfGeometricBounds[3]);

			RString += field_Delimiter + Convert.ToString(SbfCols) + "[" + m_SbfGutter + "][" + SbfBalanceColumns + "]";

			RString += field_Delimiter + Convert.ToString(SbfSfmNewLines.Count > 0);

			RString += field_Delimiter + Convert.ToString(SbfRuleAbove);
			// A GluePosition not listed here adds nothing, so the "|" that follows comes straight
			// after the rule field.
			switch (GluePosition)
			{
				case GluePositionTypes.GpGlueToFrameAbove:
					RString += field_Delimiter + GluePositions_GlueToFrameAbove;
					break;
				case GluePositionTypes.GpGlueToFrameBelow:
					RString += field_Delimiter + GluePositions_GlueToFrameBelow;
					break;
				case GluePositionTypes.GpGlueToPageBottom:
					RString += field_Delimiter + GluePositions_GlueToPageBottom;
					break;
				case GluePositionTypes.GpGlueToPageTop:
					RString += field_Delimiter + GluePositions_GlueToPageTop;
					break;
				case GluePositionTypes.GpGlueToExistingFrameTop:
					RString += field_Delimiter + GluePositions_GlueToExistingFrameTop;
					break;
				case GluePositionTypes.GpGlueToExistingFrameBottom:
					RString += field_Delimiter + GluePositions_GlueToExistingFrameBottom;
					break;
			}
			RString += "|" + GlueToFrame;
			RString += "[" + m_GlueToFrameSpace + "]";

			// The counter makes "|" appear only between grow-to entries, not before the first.
			var ListOfFrames = 1;
			RString += field_Delimiter;

			foreach (var f in GrowToFrames)
			{
				if (ListOfFrames > 1)
				{
					RString += "|";
				}

				RString += f.GrowToFrameName + "[" + f.GrowToSpace + "]";
				ListOfFrames++;
			}

			// The first SFM opens a new "!" field, and each later one is joined with "|". Each
			// restricting category follows its SFM as <<cat>>.
			var SFMcounter = 1;
			foreach (var SFM in SbfSfms)
			{
				if (SFMcounter == 1)
				{
					RString += field_Delimiter + "\\" + SFM.SFMName;
				}
				else
				{
					RString += "|\\" + SFM.SFMName;
				}

				foreach (var Cat in SFM.RestrictedToCats)
				{
					RString += "<<" + Cat + ">>";
				}

				SFMcounter++;
			}

			return RString;
		}

		public override string ToString()
		{
			return FormattedString();
		}

		#region XmlSerializable Members

		/// <summary>
		/// No schema is supplied.
		/// </summary>
		public XmlSchema GetSchema()
		{
			return null;
		}

		/// <summary>
		/// Consumes the frame's wrapper element, then reads each child by name in a fixed order. A
		/// missing or out-of-order element makes the named ReadElementContentAs* call throw
		/// XmlException. Gutter, RuleWeight and GlueToFrameSpace go through their properties so
		/// units get added. Enum.Parse throws ArgumentException for a glue position name it does
		/// not know.
		/// </summary>
		public void ReadXml(XmlReader reader)
		{
			reader.ReadStartElement();

			SbfName = reader.ReadElementContentAsString("Name", "");
			SbfGeometricBounds = new[]
			{
				reader.ReadElementContentAsString("Top", ""),
				reader.ReadElementContentAsString("Left", ""),
				reader.ReadElementContentAsString("Bottom", ""),
				reader.ReadElementContentAsString("Right", "")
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
		/// Writes only the child elements, in the order ReadXml reads them, and leaves the wrapper
		/// element to the caller. Booleans are lower-cased because ReadElementContentAsBoolean
		/// reads xsd:boolean text, which accepts "true" but not "True".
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

		#endregion

		#region Equality members

		/// <summary>
		/// Compares the raw backing fields, not the unit-qualified properties. Lists are compared
		/// element by element in order, through each element's Equals.
		/// </summary>
		private bool Equals(SBFrameProperties other)
		{
			return
				SbfName == other.SbfName &&
				SbfGeometricBounds.SequenceEqual(other.SbfGeometricBounds) &&
				SbfCols == other.SbfCols &&
				SbfSfmNewLines.SequenceEqual(other.SbfSfmNewLines) &&
				SbfSfms.SequenceEqual(other.SbfSfms) &&
				SbfRuleAbove == other.SbfRuleAbove &&
				SbfBalanceColumns == other.SbfBalanceColumns &&
				GluePosition == other.GluePosition &&
				GlueToFrame == other.GlueToFrame &&
				GrowToFrames.SequenceEqual(other.GrowToFrames) &&
				ListUtilities.NestedListEqual(NoteConfiguration, other.NoteConfiguration) &&
				m_GlueToFrameSpace == other.m_GlueToFrameSpace &&
				m_SbfGutter == other.m_SbfGutter &&
				m_SbfRuleWeight == other.m_SbfRuleWeight;
		}

		/// <summary>
		/// Needs the exact same runtime type, so a subclass instance never equals a base instance.
		/// </summary>
		public override bool Equals(object obj)
		{
			if (ReferenceEquals(null, obj))
				return false;
			if (ReferenceEquals(this, obj))
				return true;
			if (obj.GetType() != GetType())
				return false;
			return Equals((SBFrameProperties)obj);
		}

		public override int GetHashCode()
		{
			// unchecked lets the multiply-and-XOR chain wrap on overflow instead of throwing when
			// arithmetic checking is on.
			unchecked
			{
				var hashCode = (SbfName != null ? SbfName.GetHashCode() : 0);
				// Arrays and lists add hash codes from their contents or their counts, so two
				// objects that are equal by content hash alike.
				hashCode = (hashCode * 397) ^ (SbfGeometricBounds != null ? SbfGeometricBounds.Aggregate(0, (h, s) => (h * 31) ^ (s != null ? s.GetHashCode() : 0)) : 0);
				hashCode = (hashCode * 397) ^ SbfCols;
				hashCode = (hashCode * 397) ^ (SbfSfmNewLines != null ? SbfSfmNewLines.Aggregate(0, (h, t) => (h * 31) ^ (t != null ? t.GetHashCode() : 0)) : 0);
				hashCode = (hashCode * 397) ^ (SbfSfms != null ? SbfSfms.Count : 0);
				hashCode = (hashCode * 397) ^ SbfRuleAbove.GetHashCode();
				hashCode = (hashCode * 397) ^ SbfBalanceColumns.GetHashCode();
				hashCode = (hashCode * 397) ^ (int)GluePosition;
				hashCode = (hashCode * 397) ^ (GlueToFrame != null ? GlueToFrame.GetHashCode() : 0);
				hashCode = (hashCode * 397) ^ (GrowToFrames != null ? GrowToFrames.Count : 0);
				hashCode = (hashCode * 397) ^ (NoteConfiguration != null ? NoteConfiguration.Count : 0);
				hashCode = (hashCode * 397) ^ (m_GlueToFrameSpace != null ? m_GlueToFrameSpace.GetHashCode() : 0);
				hashCode = (hashCode * 397) ^ (m_SbfGutter != null ? m_SbfGutter.GetHashCode() : 0);
				hashCode = (hashCode * 397) ^ (m_SbfRuleWeight != null ? m_SbfRuleWeight.GetHashCode() : 0);

				return hashCode;
			}
		}

		#endregion
	}

}
