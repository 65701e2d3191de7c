// Replacement of outside code: a USFM stylesheet (.sty file) and its style tags, written from the callers
// in this repo (ScrStylesheet.Tags/GetTag/GetTagIndex, ScrTag.Marker/StyleType/TextType/...).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace Paratext.Data
{
	/// <summary>The kind of a style (\StyleType).</summary>
	public enum ScrStyleType
	{
		scUnknownStyle = 0,
		scCharacterStyle = 1,
		scNoteStyle = 2,
		scParagraphStyle = 3,
		scEndStyle = 4,
		scMilestone = 5,
		scMilestoneEnd = 6,
		Unknown = scUnknownStyle,
		Character = scCharacterStyle,
		Note = scNoteStyle,
		Paragraph = scParagraphStyle,
		End = scEndStyle,
		Milestone = scMilestone,
		MilestoneEnd = scMilestoneEnd,
	}

	/// <summary>What text a style holds (\TextType).</summary>
	[Flags]
	public enum ScrTextType
	{
		scNone = 0,
		scTitle = 1,
		scSection = 2,
		scVerseText = 4,
		scNoteText = 8,
		scOther = 16,
		scBackTranslation = 32,
		scTranslationNote = 64,
		scVerseNumber = 128,
		scChapterNumber = 256,
		scFootnote = scNoteText,
		scIntroParagraph = 1024,
	}

	/// <summary>The properties a style lists in \TextProperties.</summary>
	[Flags]
	public enum TextProperties
	{
		scNone = 0,
		scVerse = 1,
		scChapter = 2,
		scParagraph = 4,
		scPublishable = 8,
		scVernacular = 16,
		scPoetic = 32,
		scOtherTextBegin = 64,
		scOtherTextEnd = 128,
		scLevel_1 = 256,
		scLevel_2 = 512,
		scLevel_3 = 1024,
		scLevel_4 = 2048,
		scLevel_5 = 4096,
		scCrossReference = 8192,
		scNonpublishable = 16384,
		scNonvernacular = 32768,
		scBook = 65536,
		scNote = 131072,
	}

	public enum ScrJustification
	{
		Left,
		Center,
		Right,
		Both,
	}

	/// <summary>One style of a stylesheet (a \Marker entry of the .sty file).</summary>
	public class ScrTag
	{
		public ScrTag(string marker)
		{
			Marker = marker;
		}

		public string Marker { get; set; }
		public string Endmarker { get; set; }

		/// <summary>The style's name in the interface language.</summary>
		public string LocalizedName => NetLoc.Localizer.Str(string.IsNullOrEmpty(Name) ? Marker : Name);

		/// <summary>One of the styles most texts use (level_1 in the stylesheet's text properties).</summary>
		public bool IsBasic => HasTextProperty(TextProperties.scLevel_1);
		public string Name { get; set; }
		public string Description { get; set; }
		/// <summary>The markers this style may follow (\OccursUnder, space separated).</summary>
		public string OccursUnder { get; set; } = "";
		public int Rank { get; set; }
		public ScrStyleType StyleType { get; set; } = ScrStyleType.scUnknownStyle;
		/// <summary>The text type as the file names it.</summary>
		public ScrTextType RawTextType { get; set; } = ScrTextType.scNone;
		/// <summary>The text type, taking a paragraph of the "intro" kind (an \i... marker of Other text) as an intro paragraph.</summary>
		public ScrTextType TextType =>
			RawTextType == ScrTextType.scOther && StyleType == ScrStyleType.scParagraphStyle && Marker.StartsWith("i", StringComparison.Ordinal) && Marker != "id"
				? ScrTextType.scIntroParagraph
				: RawTextType;
		public TextProperties TextProperties { get; set; }
		public string Fontname { get; set; } = "";
		public int FontSize { get; set; } = 12;
		public bool Bold { get; set; }
		public bool Italic { get; set; }
		public bool Underline { get; set; }
		public bool Superscript { get; set; }
		public bool Smallcaps { get; set; }
		/// <summary>The colour as the file gives it (a number whose low byte is red: 0xBBGGRR).</summary>
		public int Color { get; set; }
		public ScrJustification Justification { get; set; } = ScrJustification.Left;
		public int SpaceBefore { get; set; }
		public int SpaceAfter { get; set; }
		public double LeftMargin { get; set; }
		public double RightMargin { get; set; }
		public double FirstLineIndent { get; set; }
		public int LineSpacing { get; set; }
		public bool NotRepeatable { get; set; }
		/// <summary>Attribute names a marker takes (\Attributes); the first is the default one.</summary>
		public string Attributes { get; set; } = "";
		public string DefaultAttribute => Attributes.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault()?.TrimStart('?');

		public bool HasTextProperty(TextProperties property) => (TextProperties & property) == property;

		public override string ToString() => Marker + (string.IsNullOrEmpty(Name) ? "" : " - " + Name);
	}

	/// <summary>
	/// A stylesheet parsed from a .sty file: lines "\Key value"; each "\Marker m" starts the style of m and
	/// the lines after it up to the next \Marker are its properties. Lines starting with "#" are comments.
	/// </summary>
	public class ScrStylesheet
	{
		private readonly List<ScrTag> tags = new List<ScrTag>();
		private readonly Dictionary<string, int> indexes = new Dictionary<string, int>(StringComparer.Ordinal);

		/// <summary>Reads a stylesheet file (an empty stylesheet when the file is missing).</summary>
		public ScrStylesheet(string path)
		{
			Path = path;
			if (File.Exists(path))
				Parse(File.ReadAllLines(path, Encoding.UTF8));
		}

		/// <summary>Parses stylesheet lines.</summary>
		public ScrStylesheet(IEnumerable<string> lines)
		{
			Parse(lines);
		}

		public string Path { get; }

		public IEnumerable<ScrTag> Tags => tags;

		public int Count => tags.Count;

		public ScrTag this[int index] => tags[index];

		/// <summary>The index of a marker's style; -1 when the stylesheet lacks it.</summary>
		public int GetTagIndex(string marker) => marker != null && indexes.TryGetValue(marker, out int i) ? i : -1;

		/// <summary>The style of a marker, or null when the stylesheet lacks it.</summary>
		public ScrTag GetTag(string marker)
		{
			int i = GetTagIndex(marker);
			return i < 0 ? null : tags[i];
		}

		/// <summary>The style of a marker, made (as an unknown style) when missing.</summary>
		public ScrTag GetOrCreateTag(string marker)
		{
			return GetTag(marker) ?? AddTag(new ScrTag(marker));
		}

		/// <summary>The marker whose end marker this is (e.g. "f" for "f*"); null when none has it.</summary>
		public string RangeMarker(string endMarker) => tags.FirstOrDefault(t => t.Endmarker == endMarker)?.Marker;

		/// <summary>The marker of a table cell spanning <paramref name="colspan"/> columns from the marker's column (\tc2 over 2: "tc2-3").</summary>
		public static string RangeMarker(string marker, string colspan)
		{
			var match = System.Text.RegularExpressions.Regex.Match(marker, @"^(\D+)(\d+)$");
			if (!match.Success || !int.TryParse(colspan, out int span) || span <= 1)
				return marker;
			return marker + "-" + (int.Parse(match.Groups[2].Value) + span - 1);
		}

		private ScrTag AddTag(ScrTag tag)
		{
			indexes[tag.Marker] = tags.Count;
			tags.Add(tag);
			return tag;
		}

		private void Parse(IEnumerable<string> lines)
		{
			ScrTag tag = null;
			foreach (string raw in lines)
			{
				string line = raw.Trim();
				if (line.Length < 2 || line[0] != '\\')
					continue;
				int space = line.IndexOfAny(new[] { ' ', '\t' });
				string key = (space < 0 ? line.Substring(1) : line.Substring(1, space - 1)).ToLowerInvariant();
				string value = space < 0 ? "" : line.Substring(space + 1).Trim();
				if (key == "marker")
				{
					tag = GetTag(value) ?? AddTag(new ScrTag(value));
					continue;
				}
				if (tag != null)
					SetProperty(tag, key, value);
			}
		}

		private static void SetProperty(ScrTag tag, string key, string value)
		{
			switch (key)
			{
				case "name": tag.Name = value; break;
				case "description": tag.Description = value; break;
				case "endmarker": tag.Endmarker = value; break;
				case "occursunder": tag.OccursUnder = value; break;
				case "rank": tag.Rank = Int(value); break;
				case "styletype": tag.StyleType = ParseStyleType(value); break;
				case "texttype": tag.RawTextType = ParseTextType(value); break;
				case "textproperties":
					tag.TextProperties = value.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries)
						.Aggregate(TextProperties.scNone, (all, p) => all | ParseTextProperty(p));
					break;
				case "fontname": tag.Fontname = value; break;
				case "fontsize": tag.FontSize = Int(value); break;
				case "bold": tag.Bold = value != "-"; break;
				case "italic": tag.Italic = value != "-"; break;
				case "underline": tag.Underline = value != "-"; break;
				case "superscript": tag.Superscript = value != "-"; break;
				case "smallcaps": tag.Smallcaps = value != "-"; break;
				case "color": tag.Color = ParseColor(value); break;
				case "justification":
					tag.Justification = Enum.TryParse(value, true, out ScrJustification j) ? j : ScrJustification.Left;
					break;
				case "spacebefore": tag.SpaceBefore = Int(value); break;
				case "spaceafter": tag.SpaceAfter = Int(value); break;
				case "leftmargin": tag.LeftMargin = Double(value); break;
				case "rightmargin": tag.RightMargin = Double(value); break;
				case "firstlineindent": tag.FirstLineIndent = Double(value); break;
				case "linespacing": tag.LineSpacing = Int(value); break;
				case "notrepeatable": tag.NotRepeatable = true; break;
				case "attributes": tag.Attributes = value; break;
			}
		}

		private static int Int(string value) =>
			int.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, out int i) ? i : 0;

		private static double Double(string value) =>
			double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out double d) ? d : 0;

		/// <summary>A colour as a decimal number, or as "x" followed by hex digits (RRGGBB) turned into 0xBBGGRR.</summary>
		private static int ParseColor(string value)
		{
			if (value.StartsWith("x", StringComparison.OrdinalIgnoreCase) &&
				int.TryParse(value.Substring(1), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out int rgb))
				return ((rgb & 0xFF) << 16) | (rgb & 0xFF00) | ((rgb >> 16) & 0xFF);
			return Int(value);
		}

		private static ScrStyleType ParseStyleType(string value)
		{
			switch (value.ToLowerInvariant())
			{
				case "character": return ScrStyleType.scCharacterStyle;
				case "paragraph": return ScrStyleType.scParagraphStyle;
				case "note": return ScrStyleType.scNoteStyle;
				case "milestone": return ScrStyleType.scMilestone;
				default: return ScrStyleType.scUnknownStyle;
			}
		}

		private static ScrTextType ParseTextType(string value)
		{
			switch (value.ToLowerInvariant())
			{
				case "title": return ScrTextType.scTitle;
				case "section": return ScrTextType.scSection;
				case "versetext": return ScrTextType.scVerseText;
				case "notetext": return ScrTextType.scNoteText;
				case "other": return ScrTextType.scOther;
				case "backtranslation": return ScrTextType.scBackTranslation;
				case "translationnote": return ScrTextType.scTranslationNote;
				case "versenumber": return ScrTextType.scVerseNumber;
				case "chapternumber": return ScrTextType.scChapterNumber;
				default: return ScrTextType.scNone;
			}
		}

		private static TextProperties ParseTextProperty(string value)
		{
			switch (value.ToLowerInvariant())
			{
				case "verse": return TextProperties.scVerse;
				case "chapter": return TextProperties.scChapter;
				case "paragraph": return TextProperties.scParagraph;
				case "publishable": return TextProperties.scPublishable;
				case "vernacular": return TextProperties.scVernacular;
				case "poetic": return TextProperties.scPoetic;
				case "level_1": return TextProperties.scLevel_1;
				case "level_2": return TextProperties.scLevel_2;
				case "level_3": return TextProperties.scLevel_3;
				case "level_4": return TextProperties.scLevel_4;
				case "level_5": return TextProperties.scLevel_5;
				case "crossreference": return TextProperties.scCrossReference;
				case "nonpublishable": return TextProperties.scNonpublishable;
				case "nonvernacular": return TextProperties.scNonvernacular;
				case "book": return TextProperties.scBook;
				case "note": return TextProperties.scNote;
				default: return TextProperties.scNone;
			}
		}
	}
}
