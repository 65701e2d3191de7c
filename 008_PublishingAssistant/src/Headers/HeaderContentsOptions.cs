/*
 * Holds one header or footer slot choice, either a HeaderContentsEnum value or a raw code string,
 * and renders it as the angle-bracket codes that the header interpreters read. It can be built
 * from an enum value, from a stored string, or from a combo box selection. GetCodes gives the
 * plain codes used by the Contains checks and SFMCodes. GetCodes with flags adds a ".1>" or ".2>"
 * source suffix for diglot output, and GetINICodes gives a digit for enum choices and the raw
 * string otherwise.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Text.RegularExpressions;

using Microsoft.VisualBasic;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;

namespace PublishingAssistant.Headers
{
	public class HeaderContentsOptions
	{
		readonly bool isEnum;
		readonly JobSpecs.HeaderContentsEnum enumValue;
		readonly string stringValue;
		public HeaderContentsOptions(JobSpecs.HeaderContentsEnum value)
		{
			isEnum = true;
			enumValue = value;
		}
		public HeaderContentsOptions(string value)
		{
			// Only a single character from '0' to '7' becomes an enum value, by character
			// arithmetic: "3" gives value 3. "8", "12" or any longer text is kept as a code
			// string.
			if (value.Length == 1 && value[0] >= '0' && value[0] <= '7')
			{
				isEnum = true;
				enumValue = (JobSpecs.HeaderContentsEnum)(Strings.Asc(value[0]) - Strings.Asc("0"));
			}
			else
			{
				isEnum = false;
				stringValue = value;
			}
		}
		public HeaderContentsOptions(ComboBox combo)
		{
			// No selected item means typed text, which is kept verbatim. The dashed separator
			// entry means None.
			if (combo.SelectedItem == null)
			{
				isEnum = false;
				stringValue = combo.Text;
			}
			else if (combo.Text == "------------------------------------------")
			{
				isEnum = true;
				enumValue = JobSpecs.HeaderContentsEnum.None;
			}
			else
			{
				// The selected item's key must equal one of the enum values from None through
				// ChapterVerseRefLast, or the constructor throws.
				for (var i = JobSpecs.HeaderContentsEnum.None; i <= JobSpecs.HeaderContentsEnum.ChapterVerseRefLast; i++)
				{
					if ((JobSpecs.HeaderContentsEnum)((ListItem)combo.SelectedItem).Key == i)
					{
						isEnum = true;
						enumValue = i;
						return;
					}
				}
				throw new NotImplementedException("Invalid header contents representation.");
			}
		}

		public string GetCodes()
		{
			if (isEnum)
			{
				switch (enumValue)
				{
					case JobSpecs.HeaderContentsEnum.Unused:
					case JobSpecs.HeaderContentsEnum.None:
						return "";
					case JobSpecs.HeaderContentsEnum.PageNumber:
						return "<p>";
					case JobSpecs.HeaderContentsEnum.ChapterRefRange:
						return "<bc.r>";
					case JobSpecs.HeaderContentsEnum.ChapterRefFirst:
						return "<bc.f>";
					case JobSpecs.HeaderContentsEnum.ChapterRefLast:
						return "<bc.l>";
					case JobSpecs.HeaderContentsEnum.ChapterVerseRefRange:
						return "<bcv.r>";
					case JobSpecs.HeaderContentsEnum.ChapterVerseRefFirst:
						return "<bcv.f>";
					case JobSpecs.HeaderContentsEnum.ChapterVerseRefLast:
						return "<bcv.l>";
				}
			}
			// Enum values with no case here fall through to stringValue, which is null for
			// instances built from an enum.
			return stringValue;
		}
		/// <summary>
		/// Unused and None both become "0", and other enum values become their integer value.
		/// </summary>
		public string GetINICodes()
		{
			if (isEnum)
				return (enumValue == JobSpecs.HeaderContentsEnum.Unused || enumValue == JobSpecs.HeaderContentsEnum.None) ? "0" : Convert.ToInt32(enumValue).ToString();
			
				return stringValue;
		}
		public string GetCodes(bool secondarySource, bool pgNumUseSecondarySource)
		{
			// The reference suffix and the page number suffix are chosen independently. With
			// secondarySource true and pgNumUseSecondarySource false, PageNumber gives "<p.1>" and
			// ChapterRefRange gives "<bc.r.2>".
			var num = secondarySource ? ".2>" : ".1>";
			var numP = pgNumUseSecondarySource ? ".2>" : ".1>";

			if (isEnum)
			{
				switch (enumValue)
				{
					case JobSpecs.HeaderContentsEnum.Unused:
					case JobSpecs.HeaderContentsEnum.None:
						return "";
					case JobSpecs.HeaderContentsEnum.PageNumber:
						return "<p" + numP;
					case JobSpecs.HeaderContentsEnum.ChapterRefRange:
						return "<bc.r" + num;
					case JobSpecs.HeaderContentsEnum.ChapterRefFirst:
						return "<bc.f" + num;
					case JobSpecs.HeaderContentsEnum.ChapterRefLast:
						return "<bc.l" + num;
					case JobSpecs.HeaderContentsEnum.ChapterVerseRefRange:
						return "<bcv.r" + num;
					case JobSpecs.HeaderContentsEnum.ChapterVerseRefFirst:
						return "<bcv.f" + num;
					case JobSpecs.HeaderContentsEnum.ChapterVerseRefLast:
						return "<bcv.l" + num;
				}
			}
			return stringValue;
		}
		public bool IsValue(JobSpecs.HeaderContentsEnum value)
		{
			return (isEnum && enumValue == value);
		}
		public bool NotEmpty()
		{
			return GetCodes() != "";
		}
		public bool Empty()
		{
			return GetCodes() == "";
		}

		public void SFMCodes(List<string> list)
		{
			// Each "<\...>" tag is parsed and its code is added only if the list lacks it, so a
			// marker used twice is listed once.
			var match = Regex.Matches(GetCodes(), @"<\\[^>]*[>]");
			foreach (var var in match)
			{
				string code, count;
				CustomCodeInterpreter.ParseSFMCode(((Match)var).Value, out code, out count);
				if (!list.Contains(code))
					list.Add(code);
			}
		}

		public bool ContainsPageNumber()
		{
			var codes = GetCodes();
			return codes.Contains("<p");
		}

		public bool ContainsVerseNumber()
		{
			var codes = GetCodes();
			return (codes.Contains("<cv") || codes.Contains("<v") || codes.Contains("<bcv"));
		}

		public bool ContainsChapterNumber()
		{
			var codes = GetCodes();
			// "<c" also matches "<cv", so a chapter-and-verse code counts as containing a chapter
			// number. ContainsReference likewise counts any code beginning with "<b".
			return (codes.Contains("<c") || codes.Contains("<bc"));
		}

		public bool ContainsReference()
		{
			var codes = GetCodes();
			return (codes.Contains("<c") || codes.Contains("<v") || codes.Contains("<b"));
		}

		public bool ContainsCVReference()
		{
			var codes = GetCodes();
			return (codes.Contains("<c") || codes.Contains("<v") || codes.Contains("<bc"));
		}

		public bool ContainsUserData()
		{
			return GetCodes().Contains(@"<\");
		}
	}
}
