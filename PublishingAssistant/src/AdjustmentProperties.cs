/*
 * Loads spacing, tracking, glyph-scale and job preferences from an ini file once, at construction,
 * and uses built-in defaults for any missing key or a missing file. Each property setter updates
 * its field and then writes and saves the matching key, so a change is stored at once without a
 * separate save call. Tracking limits are held in em units but kept in the file as percentages,
 * converted on load and on save. DiglotRules and IllustrationAdjustAmount are read once and never
 * written back, while UnReasonableTrackingOK reads the file on each access.
 */
using System;
using System.Globalization;
using System.IO;
using PtxUtils;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>
	/// Returns the value of keys as specified in the properties ini file
	/// </summary>
	public class AdjustmentProperties
	{
		/// <summary>
		/// Shared by every setter; each write is followed by Save, so the file on disk matches each
		/// change made through a property setter.
		/// </summary>
		private readonly IniFile propertiesFile;

		private bool allowWordSpacing;
		private double minWordSpacing;
		private double maxWordSpacing;

		private bool allowTracking;
		private double minTracking;
		private double maxTracking;

		private bool allowGlyphScale;
		private double minGlyphScale;
		private double maxGlyphScale;

		private int textAdjustAmount;

		private bool importIllustrations;

		private string optionalIllustrationsFolder;

		private bool doNotAskDifferentIdVersion;

		public AdjustmentProperties(string fileName)
		{
			propertiesFile = new IniFile(fileName);
			// Without an existing file nothing is loaded, so every Read below returns its default,
			// e.g. word spacing 90 to 110 and an adjust amount of 5.
			if (File.Exists(fileName))
				propertiesFile.Load();

			// These allow flags count any text other than "0" as true, so a blank or malformed
			// value turns the feature on.
			allowWordSpacing = propertiesFile.Read("InterSpacingValues", "AllowInterWord", "1") != "0";
			allowGlyphScale = propertiesFile.Read("InterSpacingValues", "AllowGlyphScale", "1") != "0";
			allowTracking = propertiesFile.Read("InterSpacingValues", "AllowInterChar", "1") != "0";

			minWordSpacing = ParseUtilities.ParseDouble(propertiesFile.Read("InterSpacingValues", "MinInterWord", "90"));
			maxWordSpacing = ParseUtilities.ParseDouble(propertiesFile.Read("InterSpacingValues", "MaxInterWord", "110"));
			minGlyphScale = ParseUtilities.ParseDouble(propertiesFile.Read("InterSpacingValues", "MinGlyphScale", "100"));
			maxGlyphScale = ParseUtilities.ParseDouble(propertiesFile.Read("InterSpacingValues", "MaxGlyphScale", "100"));
			// Percent values from the file become em values here; the setters convert back with
			// EmToPercent, so the file keeps percentages.
			minTracking = UnitUtilities.PercentToEm(ParseUtilities.ParseDouble(propertiesFile.Read("InterSpacingValues", "MinInterChar", "-3")));
			minTracking = UnitUtilities.PercentToEm(ParseUtilities.ParseDouble(propertiesFile.Read("InterSpacingValues", "MinInterChar", "-3")));		
			maxTracking = UnitUtilities.PercentToEm(ParseUtilities.ParseDouble(propertiesFile.Read("InterSpacingValues", "MaxInterChar", "3")));
			// Rounded with Math.Round's default round-to-even rule, so "7.5" becomes 8 and "6.5"
			// becomes 6; the 5 to 50 limit is applied later in the getter, not here.
			textAdjustAmount = (int)Math.Round(ParseUtilities.ParseDouble(propertiesFile.Read("InterSpacingValues", "AdjustAmount", "5")));

			IllustrationAdjustAmount = ParseUtilities.ParseDouble(propertiesFile.Read("JobPrefs", "IllustrationAdjustAmount", "5"));

			importIllustrations = propertiesFile.Read("JobPrefs", "ImportIllustrations", "1") != "0";

			optionalIllustrationsFolder = propertiesFile.Read("JobPrefs", "OptionalIllustrationsFolder", "");

			// These flags test for == "1", unlike the allow flags above, so anything other than
			// exactly "1" means false.
			doNotAskDifferentIdVersion = propertiesFile.Read("JobPrefs", "DoNotAskDifferentIdVersion", "0") == "1";
			dontAskWRComposerBug = propertiesFile.Read("JobPrefs", "DontAskWRComposerBug", "0") == "1";
			hideCaptions = propertiesFile.Read("JobPrefs", "HideCaptions", "0") != "0";
			// Set once from the file; assigning the public field later changes only this instance
			// and is not saved.
			DiglotRules = propertiesFile.Read("JobPrefs", "DiglotRules", "0") == "1";
		}

		public bool AllowWordSpacing
		{
			get { return allowWordSpacing; }
			set
			{
				allowWordSpacing = value;
				WritePropertiesFile("InterSpacingValues", "AllowInterWord", value);
			}
		}

		void WritePropertiesFile(string section, string key, bool value)
		{
			// Booleans are stored as "1" or "0", which the constructor's checks read back as the
			// same value.
			propertiesFile.Write(section, key, value ? "1" : "0");
			propertiesFile.Save();
		}

		void WritePropertiesFile(string section, string key, double value)
		{
			// Invariant culture keeps a dot as the decimal separator whatever the machine's
			// locale, so 0.5 is written as "0.5", never "0,5".
			propertiesFile.Write(section, key, value.ToString(CultureInfo.InvariantCulture));
			propertiesFile.Save();
		}

		public double MinWordSpacing
		{
			get { return minWordSpacing; }
			set
			{
				minWordSpacing = value;
				WritePropertiesFile("InterSpacingValues", "MinInterWord", minWordSpacing);
			}
		}

		public double MaxWordSpacing
		{
			get { return maxWordSpacing; }
			set
			{
				maxWordSpacing = value;
				WritePropertiesFile("InterSpacingValues", "MaxInterWord", maxWordSpacing);
			}
		}

		public bool AllowTracking
		{
			get { return allowTracking; }
			set
			{
				allowTracking = value;
				WritePropertiesFile("InterSpacingValues", "AllowInterChar", allowTracking);
			}
		}

		public double MinTracking
		{
			get { return minTracking; }
			set
			{
				minTracking = value;
				WritePropertiesFile("InterSpacingValues", "MinInterChar", UnitUtilities.EmToPercent(minTracking));
			}
		}

		public double MaxTracking
		{
			get { return maxTracking; }
			set
			{
				maxTracking = value;
				WritePropertiesFile("InterSpacingValues", "MaxInterChar", UnitUtilities.EmToPercent(maxTracking));
			}
		}

		public bool AllowGlyphScale
		{
			get { return allowGlyphScale; }
			set
			{
				allowGlyphScale = value;
				WritePropertiesFile("InterSpacingValues", "AllowGlyphScale", allowGlyphScale);
			}
		}

		public double MinGlyphScale
		{
			get { return minGlyphScale; }
			set
			{
				minGlyphScale = value;
				WritePropertiesFile("InterSpacingValues", "MinGlyphScale", minGlyphScale);
			}
		}

		public double MaxGlyphScale
		{
			get { return maxGlyphScale; }
			set
			{
				maxGlyphScale = value;
				WritePropertiesFile("InterSpacingValues", "MaxGlyphScale", maxGlyphScale);
			}
		}

		public int TextAdjustAmount
		{
			get
			{
				// The getter clamps the stored value to 5 through 50, e.g. 3 reads as 5 and 60 as
				// 50. The field and the file keep the unclamped number.
				if (textAdjustAmount < 5)
					return 5;
				if (textAdjustAmount > 50)
					return 50;
				return textAdjustAmount;
			}
			set
			{
				textAdjustAmount = value; 
				// The cast selects the double overload, so the integer is written through the
				// invariant-culture path.
				WritePropertiesFile("InterSpacingValues", "AdjustAmount", (double)textAdjustAmount);
			}
		}

		/// <summary>
		/// Read only at construction and has no setter, so it cannot be changed or saved through
		/// this class.
		/// </summary>
		public double IllustrationAdjustAmount { get; }

		public bool ImportIllustrations
		{
			get { return importIllustrations; }
			set
			{
				importIllustrations = value;
				WritePropertiesFile("JobPrefs", "ImportIllustrations", importIllustrations);
			}
		}

		public string OptionalIllustrationsFolder
		{
			get { return optionalIllustrationsFolder; }
			set
			{
				optionalIllustrationsFolder = value;
				// The string is written as given, with no conversion, because there is no string
				// overload of WritePropertiesFile.
				propertiesFile.Write("JobPrefs", "OptionalIllustrationsFolder", optionalIllustrationsFolder);
				propertiesFile.Save();
			}
		}

		// As 008's AdjustmentProperties (the VB job settings form reads and sets it; the VB diglot pages read DiglotRules).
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

		public bool DiglotRules;

		// As 008's AdjustmentProperties (the VB job specifications form reads and sets it).
		private bool dontAskWRComposerBug;
		public bool DontAskWRComposerBug
		{
			get { return dontAskWRComposerBug; }
			set
			{
				dontAskWRComposerBug = value;
				WritePropertiesFile("JobPrefs", "DontAskWRComposerBug", dontAskWRComposerBug);
			}
		}

		public bool DoNotAskDifferentIdVersion
		{
			get { return doNotAskDifferentIdVersion; }
			set
			{
				doNotAskDifferentIdVersion = value;
				WritePropertiesFile("JobPrefs", "DoNotAskDifferentIdVersion", doNotAskDifferentIdVersion);
			}
		}

		public bool UnReasonableTrackingOK
		{
			// Reads the file on every access instead of caching a value, so it sees what the
			// setter last wrote. The private getter means outside code can only set it.
			private get { return propertiesFile.Read("InterSpacingValues", "UnReasonableTrackingOK", "0") == "1"; }
			set { WritePropertiesFile("InterSpacingValues", "UnReasonableTrackingOK", value); }
		}

		/// <summary>
		/// Derived from the clamped amount, so it lies between 7.5 and 75; e.g. an amount of 10
		/// gives 15.
		/// </summary>
		public double InterWordAdjustAmount => TextAdjustAmount * 1.5;
	}
}
