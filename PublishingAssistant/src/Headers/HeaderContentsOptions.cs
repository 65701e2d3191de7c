using System;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using static PublishingAssistant.HeaderContentsEnum;


namespace PublishingAssistant.Headers
{
	/// <summary>
	/// This class is used as a flexible option representation for columns within a header or footer.
	/// </summary>
	public class HeaderContentsOptions
	{
		private readonly bool isEnum;
		private readonly HeaderContentsEnum enumValue;
		private readonly string stringValue;

		/// <summary>No contents (None), until the document's preferences are read.</summary>
		public HeaderContentsOptions() : this(HeaderContentsEnum.None)
		{
		}

		/// <summary>
		/// Constructor for an enumerated option.
		/// </summary>
		public HeaderContentsOptions(HeaderContentsEnum value)
		{
			isEnum = true;
			enumValue = value;
		}

		/// <summary>
		/// Constructor for a string option; recognizes enumerated options in INI file format.
		/// </summary>
		public HeaderContentsOptions(string value)
		{
			// Only an exact, case-sensitive match with an enum name gives an enumerated option.
			// Any other text, including an empty one, is stored as raw codes.
			foreach (HeaderContentsEnum enumValues in Enum.GetValues(typeof(HeaderContentsEnum)))
			{
				if (value == enumValues.ToString())
				{
					isEnum = true;
					enumValue = enumValues;
					return;
				}
			}
			isEnum = false;
			stringValue = value;
		}

		/// <summary>
		/// Constructor for a ComboBox in a Dropdown state.
		/// </summary>
		public HeaderContentsOptions(ComboBox combo)
		{
			// A null SelectedItem means the user typed free text, which is kept as raw codes.
			if (combo.SelectedItem == null) // Combo is in DropDown state
			{
				isEnum = false;
				stringValue = combo.Text;
			}
			else // Combo is DropDownList
			{
				// The dashed separator entry in the list stands for None.
				if (combo.Text == "------------------------------------------")
				{
					isEnum = true;
					enumValue = HeaderContentsEnum.None;
					return;
				}
				foreach (HeaderContentsEnum value in Enum.GetValues(typeof(HeaderContentsEnum)))
				{
					// SelectedItem must be a ListItem whose Key converts to the enum, or the cast
					// throws before the fallback exception.
					if ((HeaderContentsEnum)((ListItem)combo.SelectedItem).Key == value)
					{
						isEnum = true;
						enumValue = value;
						return;
					}
				}
				throw new NotSupportedException("Invalid header contents representation.");
			}
		}

		/// <summary>
		/// Gets the string representation.
		/// </summary>
		public string GetCodes()
		{
			if (isEnum)
			{
				switch (enumValue)
				{
					case HeaderContentsEnum.Unused:
					case HeaderContentsEnum.None:
						return "";
					case HeaderContentsEnum.PageNumber:
						return "<p>";
					case HeaderContentsEnum.ChapterRefRange:
						return "<bc.r>";
					case HeaderContentsEnum.ChapterRefFirst:
						return "<bc.f>";
					case HeaderContentsEnum.ChapterRefLast:
						return "<bc.l>";
					case HeaderContentsEnum.ChapterVerseRefRange:
						return "<bcv.r>";
					case HeaderContentsEnum.ChapterVerseRefFirst:
						return "<bcv.f>";
					case HeaderContentsEnum.ChapterVerseRefLast:
						return "<bcv.l>";
				}
			}
			// Text options, and any enum value not listed above, return stringValue. For an enum
			// that is null.
			return stringValue;
		}

		/// <summary>
		/// Any value of 2-7 actually came from a user preset version B image and desires a specific definition of sometimes
		/// being empty. These were made explicit in the user preset INI files.
		/// </summary>
		public static string ExplicitPresetDefaults(string value)
		{
			switch (value)
			{
				case "2":
					return "<bc.r.h>";
				case "3":
					return "<bc.f.h>";
				case "4":
					return "<bc.l.h>";
				case "5":
					return "<bcv.r.h>";
				case "6":
					return "<bcv.f.h>";
				case "7":
					return "<bcv.l.h>";
				default:
					return value;
			}
		}

		/// <summary>
		/// Gets the string representation for writing to the INI file. This gets rid of the enumeration
		/// values unknown at 6.4.3 to make a file that older versions of the application can read.
		/// </summary>
		public string GetINICodes()
		{
			if (isEnum)
			{
				switch (enumValue)
				{
					// None and Unused are both written as "None" so the INI file holds a single
					// empty value.
					case None:
					case Unused:
						return ("None");
					default:
						return (enumValue.ToString());
				}
			}
			return stringValue;
		}

		/// <summary>
		/// Gets the string representation, adjusted to support diglot printing if specified.
		/// </summary>
		public string GetCodes(bool secondarySource, bool pgNumUseSecondarySource)
		{
			// The ".1>"/".2>" ending closes the code and carries the source digit that Interpret
			// uses to pick the primary or secondary interpreter.
			string refSrcDesignator = secondarySource ? ".2>" : ".1>";
			string pgNumDesignator = pgNumUseSecondarySource ? ".2>" : ".1>";
			if (isEnum)
			{
				switch (enumValue)
				{
					case Unused:
					case None:
						return "";
					case PageNumber:
						return "<p" + pgNumDesignator;
					case ChapterRefRange:
						return "<bc.r" + refSrcDesignator;
					case ChapterRefFirst:
						return "<bc.f" + refSrcDesignator;
					case ChapterRefLast:
						return "<bc.l" + refSrcDesignator;
					case ChapterVerseRefRange:
						return "<bcv.r" + refSrcDesignator;
					case ChapterVerseRefFirst:
						return "<bcv.f" + refSrcDesignator;
					case ChapterVerseRefLast:
						return "<bcv.l" + refSrcDesignator;
				}
			}
			// User text is returned without a designator, so its source depends on any digit it
			// contains or on the document preferences.
			return stringValue;
		}

		/// <summary>
		/// True if a specific header contents enumeration value, not including
		/// not set header contents override.
		/// </summary>
		public bool IsValue(HeaderContentsEnum value)
		{
			return (isEnum && (enumValue == value));
		}

		/// <summary>
		/// True iff a string of codes is present
		/// </summary>
		public bool NotEmpty()
		{
			// This calls GetCodes() with no arguments. If an enum value reaches the final return,
			// it compares null with "" and gives true.
			return GetCodes() != "";
		}

		/// <summary>
		/// True iff a string of codes is empty
		/// </summary>
		public bool Empty()
		{
			return GetCodes() == "";
		}

		/// <summary>
		/// This is a list of arbitrary SFM codes in the contents.
		/// </summary>
		public void SFMCodes(System.Collections.Generic.List<string> list)
		{
			// Each marker is added once, in the order it first appears.
			foreach (Match match in Regex.Matches(GetCodes(), @"<\\[^>]*[>]"))
			{
				CustomCodeInterpreter.ParseSFMCode(match.Value, out string code, out string other);
				if (!list.Contains(code))
				{
					list.Add(code);
				}
			}
		}

		/// <summary>
		/// Does the user contents involve a page number
		/// </summary>
		public bool ContainsPageNumber()
		{
			return (GetCodes().Contains("<p"));
		}

		/// <summary>
		/// Does the user contents involve a verse number (verse end point or chapter verse range)
		/// </summary>
		public bool ContainsVerseNumber()
		{
			string codes = GetCodes();
			return (codes.Contains("<cv") || codes.Contains("<v") || codes.Contains("<bcv"));
		}

		/// <summary>
		/// Does the user contents involve a chapter number (chapter number or chapter verse range)
		/// </summary>
		public bool ContainsChapterNumber()
		{
			string codes = GetCodes();
			// "<c" also matches "<cv", and "<bc" also matches "<bcv". So verse-range codes count
			// as containing a chapter number too.
			return (codes.Contains("<c") || codes.Contains("<bc"));
		}

		/// <summary>
		/// Does the user contents involve a book, chapter or verse reference
		/// </summary>
		public bool ContainsReference()
		{
			string codes = GetCodes();
			// "<b" covers "<bc" and "<bcv", and "<c" covers "<cv".
			return (codes.Contains("<c") || codes.Contains("<v") || codes.Contains("<b"));
		}

		/// <summary>
		/// Does the user contents involve a C/V reference or chapter/verse range
		/// </summary>
		public bool ContainsCVReference()
		{
			string codes = GetCodes();
			return (codes.Contains("<c") || codes.Contains("<v") || codes.Contains("<bc"));
		}

		/// <summary>
		/// Does the user contents involve any SFM data and thus may need to be refreshed
		/// </summary>
		public bool ContainsUserData()
		{
			return GetCodes().Contains(@"<\");
		}
	}
}
