using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using NetLoc;

using SIL.Scripture;
using InDesign;
using PublishingAssistant.Extensions;
using PublishingAssistant.Interfaces;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	#region HiddenChapter

	/// <summary>
	/// A simple class that make it easier to parse and use \pc{} fields and the <<BB.CCCVVV>> that define the page that a chapter
	/// starts on.
	/// </summary>
	public class HiddenChapter
	{
		public TextStyleRange HiddenText;
		public int Chapter;
		public int FirstVerse;
		public int LastVerse;
		public string Page;
		public string Book;
		public int SloppyPageIndex;
		public string PublishableChapter;
		public string PublishableFirstVerse;
		public string PublishableLastVerse;

		public HiddenChapter(string hiddenText, string pageNumber)
		{
			var text = hiddenText;
			var page = pageNumber;
			// Text after a backslash overrides the given page number.
			var backPage = text.Split('\\');
			if (backPage.Length > 1)
			{
				page = backPage[1];
				text = backPage[0];
			}
			var fwdSlash = text.Split('|');
			// Fields are chapter|verses|book; the chapter may be negative, the verses must start
			// with a digit, the book must be three characters after trimming.
			if (fwdSlash.Length != 3 && fwdSlash.Length != 5)
				InvalidPADataException.InvalidHiddenChapter(text, page);
			if (!Regex.IsMatch(fwdSlash[0], @"^-?\d+$"))
				InvalidPADataException.InvalidHiddenChapter(text, page);
			if (!Regex.IsMatch(fwdSlash[1], @"^\d+"))
				InvalidPADataException.InvalidHiddenChapter(text, page);
			fwdSlash[2] = fwdSlash[2].TrimEnd();
			if (!Regex.IsMatch(fwdSlash[2], @"^...$"))
				InvalidPADataException.InvalidHiddenChapter(text, page);
			// The checks above only report through the helper; if it returns, Convert can still
			// throw here on bad input.
			Chapter = Convert.ToInt32(fwdSlash[0]);
			FirstVerse = ParseUtilities.ParseFirstVerse(fwdSlash[1]);
			LastVerse = ParseUtilities.ParseLastVerse(fwdSlash[1]);
			Book = fwdSlash[2];
			Page = page;
		}

		/// <summary>
		/// The later hidden chapter text "chapter|verses|book|publishable chapter|publishable verse" (\cp and \vp;
		/// either may be empty). With the PublishableVerses breaking change the publishable numbers are shown where
		/// they are given; otherwise, and in the three-field form, the chapter and verse numbers.
		/// </summary>
		public HiddenChapter(string hiddenText, int sloppyPageIndex, string pageName, PADocPreferences docPreferences)
			: this(hiddenText, pageName)
		{
			SloppyPageIndex = sloppyPageIndex;
			var fields = hiddenText.Split('\\')[0].Split('|');
			var publishable = fields.Length == 5 && docPreferences.BreakingChangeValue(BreakingChangesEnum.PublishableVerses);
			PublishableChapter = publishable && fields[3] != "" ? fields[3] : Chapter.ToString();
			PublishableFirstVerse = publishable && fields[4] != "" ? fields[4] : FirstVerse.ToString();
			PublishableLastVerse = publishable && fields[4] != "" ? fields[4] : LastVerse.ToString();
		}

		public HiddenChapter(TextStyleRange hiddenText, string pageNumber)
			: this(hiddenText.IDContents(), pageNumber)
		{
			HiddenText = hiddenText;
		}

		public VerseRef LastVerseRef(ScrVers versification)
		{
			return new VerseRef(Book, Chapter.ToString(), LastVerse.ToString(), versification);
		}

		public override string ToString()
		{
			var returval = Book + " " + Chapter + ":" + FirstVerse;
			// Shows "GEN 1:1-5" for a range and "GEN 1:1" for one verse.
			if (FirstVerse != LastVerse)
				returval += "-" + LastVerse;
			return returval;
		}
	}
	#endregion

	#region IDFileVersionChecker

	/// <summary>
	/// This class will get the version info for an InDesign file by reading the file's header.
	/// 
	/// It relies on the published results of thousands of file headers. First it finds the file
	/// signature to make sure this is an indd, then it tries to find the version in double precision here.
	/// It has now (13 May 2022) been tested on PC and OSX versions of CS2, InDesign 2.0 to InDesignCC 2022 (v18).
	/// It also works for IDML since IDML uses the same header.
	/// </summary>
	public static class IDFileVersionChecker
	{
		static readonly byte[] inDesignFileHeader = new byte[] { 0x06, 0x06, 0xED, 0xF5, 0xD8, 0x1D, 0x46, 0xE5, 0xBD, 0x31, 0xEF, 0xE7, 0xFE, 0x74, 0xB7, 0x1D  };

		public static string GetIdFileVersion(string filename)
		{
			var fileInfo = new FileInfo(filename);
			using (var stream = fileInfo.OpenRead())
			{
				using (var reader = new BinaryReader(stream))
				{
					// A file without the 16-byte signature returns an empty string instead of
					// throwing.
					if (!reader.ReadBytes(16).SequenceEqual(inDesignFileHeader))
						return("");
					reader.ReadChars(8); // this skips any "hints" about versioning, but does not appear to give a valid version.
					// This byte is passed to the ReadInt32 extension to choose byte order; only 0
					// and 1 are described as endianness.
					int endianReader = reader.ReadByte(); // 0 for little-endian, 1 for big-endian, 4 or 8 for double precision.
													  // since double precision is most common we were *usually* able to bypass this, (the first "4" means something I wish I knew)
													  // but if your secret decoder ring does not work for you, this is the reason...
													  // Another idea is to expand this to find the app that you paired the indd with in the OS used to create the file.
					// skip next 4 bytes.
					reader.ReadBytes(4); // who knows whether endianReader is (wrong) here?

					// the next four bytes store the major version number
					var major = reader.ReadInt32(endianReader);
					// the next four bytes store the minor version number
					var minor = reader.ReadInt32(endianReader);
					// Shown as "major.minor", such as "18.0".
					return ($"{major}.{minor}");
				}
			}
		}
	}
	#endregion

#if false // repeat: 011 IDSwatch.cs holds the newer IDSwatch
	#region IDSwatch
	public class IDSwatch
	{
		private readonly object swatch;

		public IDSwatch(InDesign.Color color)
		{
			if (color == null)
				throw new ArgumentException("IDSwatch cannot be initialized with a null value.");
			swatch = color;
		}

		public IDSwatch(InDesign.Swatch color)
		{
			if (color == null)
				throw new ArgumentException("IDSwatch cannot be initialized with a null value.");
			swatch = color;
		}

		public IDSwatch(object o, bool safe = false)
		{
			if (o == null)
			{
				// With safe set, a null or unsupported object leaves the backing swatch null
				// instead of throwing.
				if (!safe) throw new ArgumentException("IDSwatch cannot be initialized with a null value.");
			}
			else if (o is InDesign.Color)
				swatch = o;
			else if (o is InDesign.Swatch)
				swatch = o;
			else if (o is IDSwatch)
				swatch = ((IDSwatch)o).GetBackingSwatch();
			else if (!safe)
			{
				PADebug.LogObject(o);
				throw new ArgumentException("IDSwatch can only be initialized with a Color or a Swatch. You passed in a " +
					DebugUtilities.GetTypeName(o));
			}
		}

		public object GetBackingSwatch()
		{
			return swatch;
		}

		public InDesign.Color GetAsColor()
		{
			return (swatch as InDesign.Color);
		}

		public InDesign.Swatch GetAsSwatch()
		{
			return (swatch as InDesign.Swatch);
		}

		public string Name
		{
			get
			{
				// Prefers the Color name; a null backing object makes this throw.
				return GetAsColor() == null ? GetAsSwatch().Name : GetAsColor().Name;
			}
		}
	}
	#endregion
#endif
}
