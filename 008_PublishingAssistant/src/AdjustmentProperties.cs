/*
 * Keeps typesetting spacing limits and job preferences in memory, backed by an escaped INI file.
 * The constructor reads each value once into a backing field, falling back to a default when the
 * key is absent, and each property setter stores the new value, then writes and saves it at once.
 * Booleans are saved as "1"/"0" and doubles in invariant culture. Tracking is held in em in memory
 * and saved as percent on disk.
 */
using System;
using System.Globalization;
using System.IO;
using PtxUtils;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	public class AdjustmentProperties
	{
		/// <summary>
		/// This is the one INI file that every setter writes to and saves through. It is loaded
		/// only when the file exists, so for a new file each read returns its default.
		/// </summary>
		private readonly EscapedIniFile propertiesFile;

		private bool allowWordSpacing;
		public bool AllowWordSpacing
		{
			get { return allowWordSpacing; }
			set
			{
				allowWordSpacing = value;
				WritePropertiesFile("InterSpacingValues", "AllowInterWord", value);
			}
		}

		/// <summary>
		/// Saves as "1" or "0". The constructor reads some flags as true when the value is anything
		/// but "0", and others only when it is "1".
		/// </summary>
		private void WritePropertiesFile(string section, string key, bool value)
		{
			propertiesFile.Write(section, key, value ? "1" : "0");
			propertiesFile.Save();
		}

		/// <summary>
		/// Invariant culture keeps the decimal separator a dot in any locale. Save runs after each
		/// write, so each assignment saves the file.
		/// </summary>
		private void WritePropertiesFile(string section, string key, double value)
		{
			propertiesFile.Write(section, key, value.ToString(CultureInfo.InvariantCulture));
			propertiesFile.Save();
		}

		private double minWordSpacing;
		public double MinWordSpacing
		{ get { return minWordSpacing; }
			set
			{
				minWordSpacing = value;
				WritePropertiesFile("InterSpacingValues", "MinInterWord", minWordSpacing);
			}
		}

		private double maxWordSpacing;
		public double MaxWordSpacing
		{ get { return maxWordSpacing; }
			set
			{
				maxWordSpacing = value;
				WritePropertiesFile("InterSpacingValues", "MaxInterWord", maxWordSpacing);
			}
		}

		private bool allowTracking;
		public bool AllowTracking
		{
			get { return allowTracking; }
			set
			{
				allowTracking = value;
				WritePropertiesFile("InterSpacingValues", "AllowInterChar", allowTracking);
			}
		}

		private double minTracking;
		public double MinTracking {
			get { return minTracking; }
			set
			{
				minTracking = value;
				// The em value is turned back into percent for the file, the reverse of the
				// PercentToEm step in the constructor.
				WritePropertiesFile("InterSpacingValues", "MinInterChar", UnitUtilities.EmToPercent(minTracking));
			}
		}

		private double maxTracking;
		public double MaxTracking
		{
			get { return maxTracking; }
			set
			{
				maxTracking = value;
				WritePropertiesFile("InterSpacingValues", "MaxInterChar", UnitUtilities.EmToPercent(maxTracking));
			}
		}

		private bool allowGlyphScale;
		public bool AllowGlyphScale
		{
			get { return allowGlyphScale; }
			set
			{
				allowGlyphScale = value;
				WritePropertiesFile("InterSpacingValues", "AllowGlyphScale", allowGlyphScale);
			}
		}

		private double minGlyphScale;
		public double MinGlyphScale
		{ get { return minGlyphScale; }
			set
			{
				minGlyphScale = value;
				WritePropertiesFile("InterSpacingValues", "MinGlyphScale", minGlyphScale);
			}
		}

		private double maxGlyphScale;
		public double MaxGlyphScale
		{ get { return maxGlyphScale; }
			set
			{
				maxGlyphScale = value;
				WritePropertiesFile("InterSpacingValues", "MaxGlyphScale", maxGlyphScale);
			}
		}

		private int textAdjustAmount;
		public int TextAdjustAmount
		{
			get
			{
				// Only the getter clamps to 5..50. The field and the file keep the raw value, so
				// setting 60 saves 60 but reads back as 50.
				if (textAdjustAmount < 5)
					return 5;
				if (textAdjustAmount > 50)
					return 50;
				return textAdjustAmount;
			}
			set
			{
				textAdjustAmount = value;
				// The int widens to double, so the double overload saves it.
				WritePropertiesFile("InterSpacingValues", "AdjustAmount", textAdjustAmount);
			}
		}

		/// <summary>
		/// Built from the clamped amount, so it ranges from 7.5 to 75. For example, 10 gives 15.0.
		/// </summary>
		public double InterWordAdjustAmount => TextAdjustAmount * 1.5;

		/// <summary>
		/// Set once in the constructor. There is no setter, so it is never written back.
		/// </summary>
		public double PictureAdjustAmount { get; }  // only used as a read value

		private bool importIllustrations;
		public bool ImportIllustrations
		{
			get { return importIllustrations; }
			set
			{
				importIllustrations = value;
				WritePropertiesFile("JobPrefs", "ImportIllustrations", importIllustrations);
			}
		}

		private bool hideCaptions;
		public bool HideCaptions
		{
			get { return hideCaptions; }
			set
			{
				hideCaptions = value;
				WritePropertiesFile("JobPrefs", "HideCaptions", hideCaptions);
			}
		}

		private string optionalFiguresFolder;
		public string OptionalFiguresFolder
		{
			get { return optionalFiguresFolder; }
			set
			{
				optionalFiguresFolder = value;
				// A string has no helper overload, so it is written and saved directly.
				propertiesFile.Write("JobPrefs", "OptionalFiguresFolder", optionalFiguresFolder);
				propertiesFile.Save();
			}
		}

		private bool dontAskDifferentIdVersion;
		public bool DontAskDifferentIdVersion
		{
			get { return dontAskDifferentIdVersion; }
			set
			{
				dontAskDifferentIdVersion = value;
				WritePropertiesFile("JobPrefs", "DontAskDifferentIdVersion", dontAskDifferentIdVersion);
			}
		}

		private bool dontAskWRComposerBug;
		public bool DontAskWRComposerBug {
			get { return dontAskWRComposerBug; }
			set
			{
				dontAskWRComposerBug = value;
				WritePropertiesFile("JobPrefs", "DontAskWRComposerBug", dontAskWRComposerBug);
			}
		}

		public bool UnReasonableTrackingOK
		{
			// The getter is private and reads the file on each call instead of caching. In this
			// class only FixLetterSpacingBug reads it.
			private get { return propertiesFile.Read("InterSpacingValues", "UnReasonableTrackingOK", "0") == "1"; }
			set { WritePropertiesFile("InterSpacingValues", "UnReasonableTrackingOK", value); }
		}

		/// <summary>
		/// A plain field: it is read from the file, but assigning it does not save.
		/// </summary>
		public bool DiglotRules;

		public AdjustmentProperties(string fileName)
		{
			propertiesFile = new EscapedIniFile(fileName);
			// When the file is missing, nothing is loaded and every read below yields its default.
			if (File.Exists(fileName))
				propertiesFile.Load();

			// Always overwrite allowSpacing flags from ini file
			allowWordSpacing = propertiesFile.Read("InterSpacingValues", "AllowInterWord", "1") != "0";
			allowGlyphScale = propertiesFile.Read("InterSpacingValues", "AllowGlyphScale", "1") != "0";
			allowTracking = propertiesFile.Read("InterSpacingValues", "AllowInterChar", "1") != "0";
			minWordSpacing = ParseUtilities.ParseDouble(propertiesFile.Read("InterSpacingValues", "MinInterWord", "90"));
			maxWordSpacing = ParseUtilities.ParseDouble(propertiesFile.Read("InterSpacingValues", "MaxInterWord", "110"));
			minGlyphScale = ParseUtilities.ParseDouble(propertiesFile.Read("InterSpacingValues", "MinGlyphScale", "100"));
			maxGlyphScale = ParseUtilities.ParseDouble(propertiesFile.Read("InterSpacingValues", "MaxGlyphScale", "100"));
			minTracking = UnitUtilities.PercentToEm(ParseUtilities.ParseDouble(propertiesFile.Read("InterSpacingValues", "MinInterChar", "-3")));    // percent
			minTracking = UnitUtilities.PercentToEm(ParseUtilities.ParseDouble(propertiesFile.Read("InterSpacingValues", "MinInterChar", "-3")));    // percent
			maxTracking = UnitUtilities.PercentToEm(ParseUtilities.ParseDouble(propertiesFile.Read("InterSpacingValues", "MaxInterChar", "3")));
			// Runs once both tracking values are loaded. If it adjusts them, it does so through
			// the setters, so the constructor can write and save the file.
			FixLetterSpacingBug();

			// A fractional value is rounded to an int, so "7.6" becomes 8. Clamping happens later,
			// in the getter.
			textAdjustAmount = (int)Math.Round(ParseUtilities.ParseDouble(propertiesFile.Read("InterSpacingValues", "AdjustAmount", "5")));

			PictureAdjustAmount = ParseUtilities.ParseDouble(propertiesFile.Read("JobPrefs", "PictureAdjustAmount", "5"));

			importIllustrations = propertiesFile.Read("JobPrefs", "ImportIllustrations", "1") != "0";
			hideCaptions = propertiesFile.Read("JobPrefs", "HideCaptions", "0") != "0";
			optionalFiguresFolder = propertiesFile.Read("JobPrefs", "OptionalFiguresFolder", "");

			// Compared against "1", so a missing or other value means false. The Allow flags above
			// instead default to true unless the value is "0".
			dontAskDifferentIdVersion = propertiesFile.Read("JobPrefs", "DontAskDifferentIdVersion", "0") == "1";
			dontAskWRComposerBug = propertiesFile.Read("JobPrefs", "DontAskWRComposerBug", "0") == "1";

			DiglotRules = propertiesFile.Read("JobPrefs", "DiglotRules", "0") == "1";
		}

		private void FixLetterSpacingBug()
		{
			// A minimum tracking above 500 em shifts both limits down by 1000, so 1002 and 1005
			// become 2 and 5. Each setter then saves the percent value. This is skipped when the
			// file's UnReasonableTrackingOK flag is "1".
			if (MinTracking > 500)
			{
				if (UnReasonableTrackingOK)
					return;
				MinTracking -= 1000;
				MaxTracking -= 1000;
			}
		}
	}
}
