/*
 * Parses the text of one illustration marker into public fields and writes them back out in the
 * USFM3 attribute form. It accepts either the eight-field USFM2 positional form or the three-field
 * USFM3 form. Parse fills the fields that ToUsfm3String reads, so Parse must run first. A wrong
 * field count stops the process with a false return, while an invalid file name throws.
 */
using System;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using NetLoc;

namespace PublishingAssistant.Utilities.Migration
{
	/// ---------------------------------------------------------------------------------------------
	/// <summary>
	/// An illustration from \fig in USFM2
	/// \fig |com0076a.tif|AcME global-location map|col||||
	/// [\fig ...\fig*] 
	/// [optional caption text]
	/// |src="com0076a.tif" alt="AcME global-location map" size="col" loc="" copy="" ref=""
	/// </summary>
	/// ---------------------------------------------------------------------------------------------
	internal class Usfm2Illustration
	{
		public readonly string FigText;
		public string LinkID;
		public string Description;
		public string ParatextFileName { get; private set; }
		public string Size;
		public string Location;
		public string Copy;
		public string Caption;
		public string Reference;

		public Usfm2Illustration(string figText)
		{
			FigText = figText.Replace("\u200F", ""); // Remove occasional invisible characters which cause problems.
		}

		/// <returns><c>true</c> if there was no error, and <c>false</c> if there was and the whole process should stop.</returns>
		public bool Parse()
		{
			// Any count of '|'-separated pieces other than three or eight shows an error box and
			// returns false, so a stray pipe inside a caption or description is rejected here.
			var split = FigText.Split('|');
			if (split.Length != 3 && split.Length != 8)
			{
				var unlocalized = String.Format("Invalid \\fig formatting: {0}", FigText);
				var localized = String.Format(Localizer.Str("Invalid \\fig formatting: {0}"), FigText);
				UI.TestableMessageBox(unlocalized, localized, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}
			LinkID = split[0];
			// Example: `Pic|A caption|src="x.tif" size="col"` gives LinkID "Pic", Caption "A
			// caption", ParatextFileName "x.tif" and Size "col". Absent attributes become ""
			// because a failed match has an empty group value.
			if (split.Length == 3)
			{
				Caption = split[1].Trim();
				Description = Regex.Match(split[2], "alt=\"([^\"]*)\"").Groups[1].Value.Trim();
				ParatextFileName = Regex.Match(split[2], "src=\"([^\"]*)\"").Groups[1].Value.Trim();
				Size = Regex.Match(split[2], "size=\"([^\"]*)\"").Groups[1].Value.Trim();
				Location = Regex.Match(split[2], "loc=\"([^\"]*)\"").Groups[1].Value.Trim();
				Copy = Regex.Match(split[2], "copy=\"([^\"]*)\"").Groups[1].Value.Trim();
				Reference = Regex.Match(split[2], "ref=\"([^\"]*)\"").Groups[1].Value.Trim();
			}
			else
			{
				// Only this positional form lowercases the file name and size; the attribute form
				// keeps their case.
				Description = split[1].Trim();
				ParatextFileName = split[2].ToLowerInvariant().Trim();
				Size = split[3].ToLowerInvariant().Trim();
				Location = split[4].Trim();
				Copy = split[5].Trim();
				Caption = split[6].Trim();
				Reference = split[7].Trim();
			}

			if (ParatextFileName.Contains("ref="))
			{
				var refIndex = ParatextFileName.IndexOf("ref=", StringComparison.Ordinal);
				// The cut also drops the one character before "ref=", so "x.tif ref=" becomes
				// "x.tif".
				ParatextFileName = ParatextFileName.Substring(0, refIndex - 1);
			}
		
			// Splitting on the characters that file names disallow and joining the pieces removes
			// them, so any difference means one was present.
			if (ParatextFileName != String.Concat(ParatextFileName.Split(Path.GetInvalidFileNameChars())))
			{
				var unlocalized = String.Format(
					"There is an invalid character in the file name, \"{0}\", which comes from the illustration description, \"{1}\". Fix the description and try again.",
					ParatextFileName, FigText);
				var localized = String.Format(
					Localizer.Str("There is an invalid character in the file name, \"{0}\", which comes from the illustration description, \"{1}\". Fix the description and try again."),
					ParatextFileName, FigText);
				throw new InvalidPADataException(unlocalized, localized);
			}
			return true;
		}

		public string ToUsfm3String()
		{
			// The link ID and caption always come first, followed only by the non-empty
			// attributes, each with a trailing space.
			var strUsfm3Illustration = LinkID + "|" + Caption + "|";
			if (Description != "")
			{
				strUsfm3Illustration += "alt=\"" + Description + "\" ";
			}
			if (ParatextFileName != "")
			{
				strUsfm3Illustration += "src=\"" + ParatextFileName + "\" ";
			}
			if(Size != "")
			{
				strUsfm3Illustration += "size=\"" + Size + "\" ";
			}
			if (Location != "")
			{
				strUsfm3Illustration += "loc=\"" + Location + "\" ";
			}
			if (Copy != "")
			{
				strUsfm3Illustration += "copy=\"" + Copy + "\" ";
			}
			if (Reference != "")
			{
				strUsfm3Illustration += "ref=\"" + Reference + "\" ";
			}
			return strUsfm3Illustration.EnsureNotEndsWith(" ", StringComparison.Ordinal);
		}

		public override string ToString()
		{
			// Size is left out, so this is not the eight-field form that Parse reads.
			return LinkID + "|" + Description + "|" + ParatextFileName + "|" + Location + "|" + Copy + "|" + Caption + "|" + Reference;
		}
	}
}
