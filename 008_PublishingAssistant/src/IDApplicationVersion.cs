/*
 * Maps InDesign release identifiers and a feature-set region onto a fixed release enum and region
 * enum. The identifiers can be release names such as "CS5.5", dotted version numbers, or a running
 * Application object. From the two enums it derives the COM program name, display names, the
 * numeric release, registry and font-catalog keys, and a terminology number. Every string-taking
 * constructor goes through ParseRelease and a ParseRegion overload before the enum constructor, so
 * unrecognized input fails at construction. An exact dotted version can also be stored;
 * TerminologyNumber prefers it, and FullReleaseNumber otherwise falls back to the one-decimal
 * release number. Ordering uses the release alone, while equality and hashing use release and
 * region.
 */
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Text.RegularExpressions;
using NetLoc;
using InDesign;

namespace PublishingAssistant
{
	public class IDApplicationVersion : IComparable<IDApplicationVersion>
	{
		private readonly IDReleases idRelease;
		private readonly IDRegions idRegion;
		/// <summary>
		/// Holds the exact dotted version when one is known. Otherwise it stays empty until
		/// FullReleaseNumber fills it from ReleaseNumberString. It is the only field that changes
		/// after construction.
		/// </summary>
		private string fullReleaseNumber = "";

		public IDApplicationVersion(IDReleases idRelease, IDRegions idRegion)
		{
			this.idRelease = idRelease;
			this.idRegion = idRegion;
		}

		public IDApplicationVersion(string idRelease, string idRegion) : this(ParseRelease(idRelease), ParseRegion(idRegion))
		{ }

		public IDApplicationVersion(string idRelease, IDRegions idRegion) : this(ParseRelease(idRelease), idRegion)
		{ }

		/// <summary>
		/// A dotted release such as "20.0.2" is kept as given, so the terminology number keeps its
		/// patch level. A release name like "CS5.5" also contains a dot but is not kept.
		/// </summary>
		public IDApplicationVersion(string idRelease, idFeatureSetOptions featureSet) : this(ParseRelease(idRelease), ParseRegion(featureSet))
		{
			if (idRelease.Contains(".") && Regex.IsMatch(idRelease, "^[0-9.]*$"))
				fullReleaseNumber = idRelease;
		}

		public IDApplicationVersion(Application idApplication) : this(ParseRelease(idApplication.Version), ParseRegion(idApplication.FeatureSet))
		{
			// Stored unfiltered, so TerminologyNumber works from the application's exact version
			// string.
			fullReleaseNumber = idApplication.Version;
			LanguageWithVendors appliedLanguage = idApplication.TextDefaults.IDAppliedLanguage();
			// This throwaway version is built from the scripting version formatted with one
			// decimal, so 6 becomes "6.0", which maps to CS4. Its region is the empty string,
			// which parses to None. Only its release is used, to decide whether the interface ICU
			// locale name can be reported; releases up to CS4 log "(unknown)".
			IDApplicationVersion version = new IDApplicationVersion(Convert.ToDouble(idApplication.ScriptPreferences.Version, System.Globalization.CultureInfo.InvariantCulture).ToString("F1", System.Globalization.CultureInfo.InvariantCulture),"");
			string uiICULanguage = version.IDRelease > IDReleases.CS4 ? appliedLanguage.IcuLocaleName : "(unknown)";
			Trace.TraceInformation($"{$"InDesign Version {fullReleaseNumber} ({ReleaseName}); FeatureSet {RegionName}; Interface ICU: {uiICULanguage}; Interface Name: {appliedLanguage.Name}"}");
		}

		private static IDReleases ParseRelease(string idRelease)
		{
			// Names are matched exactly and case-sensitively. They must equal the strings
			// ReleaseName returns, so a name round-trips to the same release. Null and empty both
			// mean no release.
			switch (idRelease)
			{
				case "CS2": return IDReleases.CS2;
				case "CS3": return IDReleases.CS3;
				case "CS4": return IDReleases.CS4;
				case "CS5": return IDReleases.CS5;
				case "CS5.5": return IDReleases.CS55;
				case "CS6": return IDReleases.CS6;
				case "CC (v9)": return IDReleases.CCv9;
				case "CC 2014": return IDReleases.CC2014;
				case "CC 2015": return IDReleases.CC2015;
				case "CC 2017": return IDReleases.CC2017;
				case "CC 2018": return IDReleases.CC2018;
				case "CC 2019": return IDReleases.CC2019;
				case "ID 2020": return IDReleases.ID2020;
				case "ID 2021": return IDReleases.ID2021;
				case "ID 2022": return IDReleases.ID2022;
				case "ID 2023": return IDReleases.ID2023;
				case "ID 2024": return IDReleases.ID2024;
				case "ID 2025 (v 20)": return IDReleases.ID2025;
				case "ID 2026 (v 21)": return IDReleases.ID2026;
				case null:
				case "": return IDReleases.None;
			}
			// Anything that is not a known name must consist only of digits and dots. Otherwise it
			// is reported as unrecognized, with both a plain and a localized message.
			if (!Regex.IsMatch(idRelease, "^[0-9.]*$"))
			{
				string message = $"InDesign version \"{idRelease}\" is not recognized by PA version {PAGlobal.AppVersion}. Maybe you need an updated version of PA.";
				string localizedMessage = string.Format(Localizer.Str("InDesign version \"{0}\" is not recognized by PA version {1}. Maybe you need an updated version of PA."), idRelease, PAGlobal.AppVersion);
				throw new InvalidPADataException(message,localizedMessage);
			}
			// System.Version needs at least a major and a minor part, so the numeric form must
			// look like "20.0" or "20.0.2".
			Version vNumber = new Version(idRelease);
			// Only the major number selects the release, except for major 7, where minor 5 means
			// CS5.5: "7.5.1" gives CS55 and "7.0" gives CS5. Majors outside 4 to 21 fall through
			// to the exception below.
			switch (vNumber.Major)
			{
				case 4:
					return IDReleases.CS2;
				case 5:
					return IDReleases.CS3;
				case 6:
					return IDReleases.CS4;
				case 7:
					return vNumber.Minor == 5 ? IDReleases.CS55 : IDReleases.CS5;
				case 8:
					return IDReleases.CS6;
				case 9:
					return IDReleases.CCv9;
				case 10:
					return IDReleases.CC2014;
				case 11:
					return IDReleases.CC2015;
				case 12:
					return IDReleases.CC2017;
				case 13:
					return IDReleases.CC2018;
				case 14:
					return IDReleases.CC2019;
				case 15:
					return IDReleases.ID2020;
				case 16:
					return IDReleases.ID2021;
				case 17:
					return IDReleases.ID2022;
				case 18:
					return IDReleases.ID2023;
				case 19:
					return IDReleases.ID2024;
				case 20:
					return IDReleases.ID2025;
				case 21:
					return IDReleases.ID2026;
			}
			string message2 = $"InDesign version {vNumber} is not recognized by PA version {PAGlobal.AppVersion}. You need an updated version of PA.";
			string localizedMessage2 = string.Format(Localizer.Str("InDesign version {0} is not recognized by PA version {1}. You need an updated version of PA."), vNumber, PAGlobal.AppVersion);
			throw new InvalidPADataException(message2, localizedMessage2);
		}

		private static IDRegions ParseRegion(string idRegion)
		{
			// Matching ignores case, so "Roman" and "ROMAN" both work. An empty string gives None,
			// and any other text throws NotSupportedException.
			switch (idRegion.ToLowerInvariant())
			{
				case "": return IDRegions.None;
				case "roman": return IDRegions.Roman;
				case "middle east": return IDRegions.ME;
				case "cjk": return IDRegions.CJK;
				default: throw new NotSupportedException();
			}
		}

		private static IDRegions ParseRegion(idFeatureSetOptions featureSet)
		{
			// The application's three feature-set options map one-to-one onto the regions; no
			// option yields None.
			switch (featureSet)
			{
				case idFeatureSetOptions.idCJK: return IDRegions.CJK;
				case idFeatureSetOptions.idMiddleEast: return IDRegions.ME;
				case idFeatureSetOptions.idRoman: return IDRegions.Roman;
				default: throw new ArgumentOutOfRangeException(nameof(featureSet), featureSet, null);
			}
		}

		public string COMName
		{
			get
			{
				// Only CS5 and CS5.5 have separate program names for the CJK feature set, marked
				// by a "_J" suffix. Every other release uses one name for all regions, and release
				// None throws.
				switch (idRelease)
				{
					case IDReleases.CS2: return "Indesign.Application.CS2";
					case IDReleases.CS3: return "Indesign.Application.CS3";
					case IDReleases.CS4: return "Indesign.Application.CS4";
					case IDReleases.CS5: return idRegion == IDRegions.CJK ? "Indesign.Application.CS5_J" : "Indesign.Application.CS5";
					case IDReleases.CS55: return idRegion == IDRegions.CJK ? "Indesign.Application.CS5.5_J" : "Indesign.Application.CS5.5";
					case IDReleases.CS6: return "Indesign.Application.CS6";
					case IDReleases.CCv9: return "Indesign.Application.CC";
					case IDReleases.CC2014: return "Indesign.Application.CC.2014";
					case IDReleases.CC2015: return "Indesign.Application.CC.2015";
					case IDReleases.CC2017: return "Indesign.Application.CC.2017";
					case IDReleases.CC2018: return "Indesign.Application.CC.2018";
					case IDReleases.CC2019: return "Indesign.Application.CC.2019";
					case IDReleases.ID2020: return "Indesign.Application.2020";
					case IDReleases.ID2021: return "Indesign.Application.2021";
					case IDReleases.ID2022: return "Indesign.Application.2022";
					case IDReleases.ID2023: return "Indesign.Application.2023";
					case IDReleases.ID2024: return "Indesign.Application.2024";
					case IDReleases.ID2025: return "Indesign.Application.2025";
					case IDReleases.ID2026: return "Indesign.Application.2026";
					default:
						throw new ArgumentOutOfRangeException();
				}
			}
		}

		public string ReleaseName
		{
			get
			{
				// These strings mirror the names ParseRelease accepts, so
				// ParseRelease(ReleaseName) returns the same release.
				switch (idRelease)
				{
					case IDReleases.CS2: return "CS2";
					case IDReleases.CS3: return "CS3";
					case IDReleases.CS4: return "CS4";
					case IDReleases.CS5: return "CS5";
					case IDReleases.CS55: return "CS5.5";
					case IDReleases.CS6: return "CS6";
					case IDReleases.CCv9: return "CC (v9)";
					case IDReleases.CC2014: return "CC 2014";
					case IDReleases.CC2015: return "CC 2015";
					case IDReleases.CC2017: return "CC 2017";
					case IDReleases.CC2018: return "CC 2018";
					case IDReleases.CC2019: return "CC 2019";
					case IDReleases.ID2020: return "ID 2020";
					case IDReleases.ID2021: return "ID 2021";
					case IDReleases.ID2022: return "ID 2022";
					case IDReleases.ID2023: return "ID 2023";
					case IDReleases.ID2024: return "ID 2024";
					case IDReleases.ID2025: return "ID 2025 (v 20)";
					case IDReleases.ID2026: return "ID 2026 (v 21)";
					default:
						throw new ArgumentOutOfRangeException();
				}
			}
		}

		public string RegionName
		{
			get
			{
				// Region None has no name and throws. For the same reason RegionKey, and so
				// FontCatalogKey, throw for versions built with an empty region string.
				switch (idRegion)
				{
					case IDRegions.Roman:
						return "Roman";
					case IDRegions.ME:
						return "Middle East";
					case IDRegions.CJK:
						return "CJK";
					default:
						throw new ArgumentOutOfRangeException();
				}
			}
		}

		public IDReleases IDRelease => idRelease;

		public IDRegions IDRegion => idRegion;

		public double ReleaseNumber
		{
			get
			{
				// CS5.5 is the only non-integral value, 7.5. The others are the major numbers that
				// ParseRelease maps back to the same releases.
				switch (idRelease)
				{
					case IDReleases.CS2: return 4;
					case IDReleases.CS3: return 5;
					case IDReleases.CS4: return 6;
					case IDReleases.CS5: return 7;
					case IDReleases.CS55: return 7.5;
					case IDReleases.CS6: return 8;
					case IDReleases.CCv9: return 9;
					case IDReleases.CC2014: return 10;
					case IDReleases.CC2015: return 11;
					case IDReleases.CC2017: return 12;
					case IDReleases.CC2018: return 13;
					case IDReleases.CC2019: return 14;
					case IDReleases.ID2020: return 15;
					case IDReleases.ID2021: return 16;
					case IDReleases.ID2022: return 17;
					case IDReleases.ID2023: return 18;
					case IDReleases.ID2024: return 19;
					case IDReleases.ID2025: return 20;
					case IDReleases.ID2026: return 21;
					default:
						throw new ArgumentOutOfRangeException();
				}
			}
		}

		/// <summary>
		/// The result always has one decimal and uses the invariant culture: 7.5 gives "7.5" and 20
		/// gives "20.0". It also names the InDesign registry folder.
		/// </summary>
		public string ReleaseNumberString => ReleaseNumber.ToString("F1", System.Globalization.CultureInfo.InvariantCulture);

		/// <summary>
		/// Removes ".0", so "20.0" becomes "20" while "7.5" stays unchanged.
		/// </summary>
		public string ShortReleaseNumberString => ReleaseNumberString.Replace(".0", "");

		/// <summary>
		/// For example, CS5.5 with CJK gives "7.5-J", and ID 2025 with Roman gives "20.0".
		/// </summary>
		public string FontCatalogKey => ReleaseNumberString + RegionKey;

		public string RegionKey
		{
			get
			{
				switch (idRegion)
				{
					case IDRegions.CJK: return "-J";
					case IDRegions.ME: return "-ME";
					case IDRegions.Roman: return "";
					default: throw new ArgumentOutOfRangeException();
				}
			}
		}

		public string FullReleaseNumber
		{
			get
			{
				// Whitespace counts as missing. The fallback is cached in the field, so later
				// calls return it directly.
				if (string.IsNullOrWhiteSpace(fullReleaseNumber))
				{
					fullReleaseNumber = ReleaseNumberString;
				}
				return fullReleaseNumber;
			}
		}


		public double TerminologyNumber
		{
			get
			{
				// An application reporting "20.0.2" gives 20.0. A version built only from "ID 2025
				// (v 20)" falls back to "20.0" and also gives 20.0.
				return CalculateTerminologyNumber(FullReleaseNumber);
			}
		}


		/// <summary>
		/// Version numbers with more than one dot are cut before their second dot, so that
		/// e.g. 15.0, 15.0.1 and 15.0.2 share one terminology set, while 15.1 has its own.
		/// </summary>
		protected static double CalculateTerminologyNumber(string releaseNumber)
		{
			// Trace for "20.0.2": the first dot is at index 2, and the remainder "0.2" has its dot
			// at index 1. The cut therefore keeps 2 + 1 + 1 = 4 characters, "20.0". A string
			// without any dot is parsed whole.
			int indexOfDot = releaseNumber.IndexOf(".",StringComparison.Ordinal);
			int indexOfSecondDot = -1;
			if (indexOfDot >= 0)
				indexOfSecondDot = releaseNumber.Substring(indexOfDot + 1).IndexOf(".",StringComparison.Ordinal);
			if (indexOfSecondDot >= 0) // e.g. 20.0.2, must cut away after second dot
				return ParseUtilities.ParseDouble(releaseNumber.Substring(0, indexOfDot + indexOfSecondDot + 1));
			return ParseUtilities.ParseDouble(releaseNumber);
		}


		public int CompareTo(IDApplicationVersion other)
		{
			// Only the numeric values of the release enums are compared, so two versions that
			// differ only in region compare as 0 even though Equals returns false. A null other
			// sorts before this instance.
			if (ReferenceEquals(this, other))
				return 0;
			if (other == null)
				return 1;
			return idRelease.CompareTo(other.idRelease);
		}

		public static bool operator <(IDApplicationVersion left, IDApplicationVersion right)
		{
			// Comparer.Default accepts null operands and treats null as smaller than any instance;
			// otherwise it calls CompareTo. The other three operators work the same way.
			return Comparer<IDApplicationVersion>.Default.Compare(left, right) < 0;
		}

		public static bool operator >(IDApplicationVersion left, IDApplicationVersion right)
		{
			return Comparer<IDApplicationVersion>.Default.Compare(left, right) > 0;
		}

		public static bool operator <=(IDApplicationVersion left, IDApplicationVersion right)
		{
			return Comparer<IDApplicationVersion>.Default.Compare(left, right) <= 0;
		}

		public static bool operator >=(IDApplicationVersion left, IDApplicationVersion right)
		{
			return Comparer<IDApplicationVersion>.Default.Compare(left, right) >= 0;
		}

		public override string ToString()
		{
			// Prints the enum member names, for example "CS55 CJK".
			return idRelease + " " + idRegion;
		}

		public override bool Equals(object obj)
		{
			if (!(obj is IDApplicationVersion))
				return false;
			return Equals((IDApplicationVersion)obj);
		}

		public override int GetHashCode()
		{
			// Combines exactly the two fields Equals compares, so equal versions always share a
			// hash code.
			return (int)idRegion + (5 * (int)idRelease);
		}

		public bool Equals(IDApplicationVersion obj)
		{
			return obj.idRelease == idRelease && obj.idRegion == idRegion;
		}
	}
}
