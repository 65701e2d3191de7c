using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Text.RegularExpressions;
using InDesign;
using Microsoft.Win32;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using PtxUtils;

namespace PublishingAssistant
{
	/// <summary>
	/// Prior to Nov. 2019 (after InDesign 2019), this class was a light-weight structure used for version
	/// comparisons.
	/// Starting with InDesign 2020, we have three versions of InDesign to come, which are distinguished
	/// by the Region as specified in the InDesign Font Menu: "Middle Eastern", "Asian" or "Roman" (i.e. Western.),
	/// so a version is two-dimensional: release and region.
	/// </summary>
	public class IDApplicationVersion : IComparable<IDApplicationVersion>
	{
		// NOTE:
		// Both IDReleases and IDRegions are abstract concepts, loosely based on the version numbers of InDesign.
		// It seems each of its public interfaces require the version / COM number
		// Therefore, it is important to be able to convert both IDReleases and IDRegions into their related
		// InDesign names and COM names.
		// InDesign COM names, which correlate to major / minor InDesign versions:
		//    Indesign.Application.CC, "Version 9.x" (CC Original)
		//    Indesign.Application.CC.2014, "Version 10.x" (CC)
		//    Indesign.Application.CC.2015, "Version 11.x" (CC 2015)
		// As of Nov 2019:
		//    Indesign.Application.CC.2017, "Version 12.x" (CC 2017)
		//    Indesign.Application.CC.2018, "Version 13.x" (CC 2018)
		//    Indesign.Application.CC.2019, "Version 14.x" (CC 2019)
		//    Indesign.Application.2020, "Version 15.x" (CC 2020)
		//    Indesign.Application.2021, "Version 16.x" (2021)
		//    Indesign.Application.2022, "Version 17.x" (2022)
		
		private readonly IDReleases idRelease;
		private readonly IDRegions idRegion;
		
		// only set when a full version number is known, all else is blank
		private string fullReleaseNumber = "";

		public IDApplicationVersion(IDReleases idRelease, IDRegions idRegion = IDRegions.None)
		{
			this.idRelease = idRelease;
			this.idRegion = idRegion;
		}

		public IDApplicationVersion(string idRelease, string idRegion = "") // one argument: the VB and JobSpecificationsForm.3
			: this(ParseRelease(idRelease), ParseRegion(idRegion))
		{
		}

		public IDApplicationVersion(string idRelease, IDRegions idRegion) :
			this(ParseRelease(idRelease), idRegion)
		{
		}

		public IDApplicationVersion(string idRelease, idFeatureSetOptions featureSet) :
			this(ParseRelease(idRelease), ParseRegion(featureSet))
		{
			// A full number is kept only when dotted, e.g. "15.0.1". A name such as "ID 2020"
			// leaves the field blank, and FullReleaseNumber then derives it.
			if (idRelease.Contains(".") && Regex.IsMatch(idRelease, @"^[0-9.]*$"))
				fullReleaseNumber = idRelease;
      
		}

		public IDApplicationVersion(Application idApplication)
			: this(
				ParseRelease(idApplication.Version),
				ParseRegion(idApplication.FeatureSet))
		{
			// The application's own version string is kept whole, so TerminologyNumber can use its
			// minor part, e.g. "13.5.0" gives 13.5.
			fullReleaseNumber = idApplication.Version;
			var textLanguage = idApplication.TextDefaults.IDAppliedLanguage();
			// Only versions after CS4 seem have the required member IcuLocaleName.
			var icuLocale = new IDApplicationVersion(Convert.ToString(idApplication.ScriptPreferences.Version, CultureInfo.InvariantCulture), "").IDRelease > IDReleases.CS4 ?
				textLanguage.IcuLocaleName : "(unknown)";
			Trace.TraceInformation("{0}", "InDesign Version " + fullReleaseNumber + " (" + ReleaseName + "); FeatureSet " + RegionName + "; Interface ICU: " + icuLocale + "; Interface Name: " + textLanguage.Name + "; FullName: " + idApplication.FullName);
		}

		/// <summary>
		/// Accepts both the names GetReleaseName produces and raw application version strings. Null
		/// or empty gives None rather than an error, so callers can pass an unknown release
		/// through.
		/// </summary>
		public static IDReleases ParseRelease(string idRelease)
		{
			switch (idRelease)
			{
				case null:
				case "":
					return IDReleases.None;
				case "Common":
					return IDReleases.Common;
				case "Default":
					return IDReleases.Default;
				case "CS2":
					return IDReleases.CS2;
				case "CS3":
					return IDReleases.CS3;
				case "CS4":
					return IDReleases.CS4;
				case "CS5":
					return IDReleases.CS5;
				case "CS5.5":
					return IDReleases.CS55;
				case "CS6":
					return IDReleases.CS6;
				case "CC (v9)":
					return IDReleases.CCv9;
				case "CC 2014":
					return IDReleases.CC2014;
				case "CC 2015":
					return IDReleases.CC2015;
				case "CC 2017":
					return IDReleases.CC2017;
				case "CC 2018":
					return IDReleases.CC2018;
				case "CC 2019":
					return IDReleases.CC2019;
				case "ID 2020":
				case "ID 2020 (v 15)":
					return IDReleases.ID2020;
				case "ID 2021":
				case "ID 2021 (v 16)":
					return IDReleases.ID2021;
				case "ID 2022":
				case "ID 2022 (v 17)":
					return IDReleases.ID2022;
				case "ID 2023":
				case "ID 2023 (v 18)":
					return IDReleases.ID2023;
				case "ID 2024":
				case "ID 2024 (v 19)":
					return IDReleases.ID2024;
				case "ID 2025 (v 20)":
					return IDReleases.ID2025;
				case "ID 2026 (v 21)":
					return IDReleases.ID2026;
			}

			// Some version numbers may have side-decimals not reflected in this routine
			if (!Regex.IsMatch(idRelease, @"^[0-9.]*$"))
			{
				string sError =
					string.Format("InDesign version \"{0}\" is not recognized by PA version {1}." +
								  " Maybe you need an updated version of PA.", idRelease, PAGlobal.AppVersion);
				string sErrorLoc =
					string.Format(NetLoc.Localizer.Str(
						"InDesign version \"{0}\" is not recognized by PA version {1}." +
						" Maybe you need an updated version of PA.",
						"in main dialog box', PA is probably NOT localized as 'PublicationAssistant', so that is NOT included here."),
						idRelease, PAGlobal.AppVersion);
				throw new InvalidPADataException(sError, sErrorLoc);
			}
			// The regex above admits only digits and dots, so the switch below classifies by major
			// number alone: "13.0.1" maps to CC2018 and "7.5.2" to CS55. A minor of 5 under major
			// 7 is the only case where the minor matters.
			var version = new Version(idRelease.Contains(".") ? idRelease : idRelease + ".0");

			switch (version.Major)
			{
				case 4:
					return IDReleases.CS2;
				case 5:
					return IDReleases.CS3;
				case 6:
					return IDReleases.CS4;
				case 7:
					return version.Minor == 5 ? IDReleases.CS55 : IDReleases.CS5;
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
				default:
					string sError =
						string.Format("InDesign version {0} is not recognized by PA version {1}." +
									  " You need an updated version of PA.", version, PAGlobal.AppVersion);
					string sErrorLoc =
						string.Format(NetLoc.Localizer.Str(
							"InDesign version {0} is not recognized by PA version {1}." +
							" You need an updated version of PA.",
							"in main dialog box', PA is probably NOT localized as 'PublicationAssistant', so that is NOT included here."),
							version, PAGlobal.AppVersion);
					throw new InvalidPADataException(sError, sErrorLoc);
			}
		}

		private static IDRegions ParseRegion(string idRegion)
		{
			// Case-insensitive: "Middle East" and "middle east" both match. Any other text throws,
			// and null fails on the ToLowerInvariant call.
			switch (idRegion.ToLowerInvariant())
			{
				case "":
					return IDRegions.None;
				case "roman":
					return IDRegions.Roman;
				case "middle east":
					return IDRegions.ME;
				case "cjk":
					return IDRegions.CJK;
			}

			throw new NotSupportedException();
		}

		/// <summary>
		/// Maps the application's feature set onto a region. Any option other than these three
		/// throws, so a new feature set cannot pass silently as Roman.
		/// </summary>
		private static IDRegions ParseRegion(idFeatureSetOptions featureSet)
		{
			switch (featureSet)
			{
				case idFeatureSetOptions.idJapanese:
					return IDRegions.CJK;
				case idFeatureSetOptions.idRightToLeft:
					return IDRegions.ME;
				case idFeatureSetOptions.idRoman:
					return IDRegions.Roman;
				default:
					throw new ArgumentOutOfRangeException(nameof(featureSet), featureSet, null);
			}
		}

		/// <summary>
		/// note that COM identifier version does not coincide with actual version number,
		/// but exceptions are rare enough that we will just ignore them.
		/// COM name also does not distinguish CS2a
		/// </summary>
		public string COMName
		{
			get
			{
				switch (idRelease)
				{
					case IDReleases.CS2:
						return "Indesign.Application.CS2";
					case IDReleases.CS3:
						return "Indesign.Application.CS3";
					case IDReleases.CS4:
						return "Indesign.Application.CS4";
					case IDReleases.CS5:
						// Among the mapped releases, only CS5 and CS5.5 have a separate CJK
						// identifier. Every other release uses one name for all regions.
						return idRegion == IDRegions.CJK ? "Indesign.Application.CS5_J" : "Indesign.Application.CS5";
					case IDReleases.CS55:
						return idRegion == IDRegions.CJK ? "Indesign.Application.CS5.5_J" : "Indesign.Application.CS5.5";
					case IDReleases.CS6:
						return "Indesign.Application.CS6";
					case IDReleases.CCv9:
						return "Indesign.Application.CC";
					case IDReleases.CC2014:
						return "Indesign.Application.CC.2014";
					case IDReleases.CC2015:
						return "Indesign.Application.CC.2015";
					case IDReleases.CC2017:
						return "Indesign.Application.CC.2017";
					case IDReleases.CC2018:
						return "Indesign.Application.CC.2018";
					case IDReleases.CC2019:
						return "Indesign.Application.CC.2019";
					// "Indesign.Application.2020" is a legit COM identifier that is distinct from an older install CC.2020
					case IDReleases.ID2020:
						return "Indesign.Application.2020";
					case IDReleases.ID2021:
						return "Indesign.Application.2021";
					case IDReleases.ID2022:
						return "Indesign.Application.2022";
					case IDReleases.ID2023:
						return "Indesign.Application.2023";
					case IDReleases.ID2024:
						return "Indesign.Application.2024";
					case IDReleases.ID2025:
						return "Indesign.Application.2025";
					case IDReleases.ID2026:
						return "Indesign.Application.2026";
					default:
						throw new ArgumentOutOfRangeException();
				}
			}
		}

		public static string GetReleaseName(IDReleases release)
		{
			switch (release)
			{
				case IDReleases.Common:
					return "Common";
				case IDReleases.Default:
					return "Default";
				case IDReleases.CS2:
					return "CS2";
				case IDReleases.CS3:
					return "CS3";
				case IDReleases.CS4:
					return "CS4";
				case IDReleases.CS5:
					return "CS5";
				case IDReleases.CS55:
					return "CS5.5";
				case IDReleases.CS6:
					return "CS6";
				case IDReleases.CCv9:
					return "CC (v9)";
				case IDReleases.CC2014:
					return "CC 2014";
				case IDReleases.CC2015:
					return "CC 2015";
				case IDReleases.CC2017:
					return "CC 2017";
				case IDReleases.CC2018:
					return "CC 2018";
				case IDReleases.CC2019:
					return "CC 2019";
				case IDReleases.ID2020:
					return "ID 2020 (v 15)";
				case IDReleases.ID2021:
					return "ID 2021 (v 16)";
				case IDReleases.ID2022:
					return "ID 2022 (v 17)";
				case IDReleases.ID2023:
					return "ID 2023 (v 18)";
				case IDReleases.ID2024:
					return "ID 2024 (v 19)";
				case IDReleases.ID2025:
					return "ID 2025 (v 20)";
				case IDReleases.ID2026:
					return "ID 2026 (v 21)";
				default:
					throw new ArgumentOutOfRangeException();
			}
		}

		public string ReleaseName
		{
			get
			{
				return GetReleaseName(idRelease);
			}
		}

		public string RegionName
		{
			get
			{
				// None has no name, so versions built with an empty region throw here.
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

		public IDReleases IDRelease
		{
			get { return idRelease; }
		}

		public IDRegions IDRegion
		{
			get { return idRegion; }
		}

		/// <summary>
		/// For comparison: e.g. 5.5 to 5, 7.0 to 7.5 as a series
		/// </summary>
		public double ReleaseNumber
		{
			get
			{
				switch (idRelease)
				{
					case IDReleases.CS2:
						return 4;
					case IDReleases.CS3:
						return 5;
					case IDReleases.CS4:
						return 6;
					case IDReleases.CS5:
						return 7;
					case IDReleases.CS55:
						// CS5.5 sits between 7 and 8 so that numeric order follows release order.
						return 7.5;
					case IDReleases.CS6:
						return 8;
					case IDReleases.CCv9:
						return 9;
					case IDReleases.CC2014:
						return 10;
					case IDReleases.CC2015:
						return 11;
					case IDReleases.CC2017:
						return 12;
					case IDReleases.CC2018:
						return 13;
					case IDReleases.CC2019:
						return 14;
					case IDReleases.ID2020:
						return 15;
					case IDReleases.ID2021:
						return 16;
					case IDReleases.ID2022:
						return 17;
					case IDReleases.ID2023:
						return 18;
					case IDReleases.ID2024:
						return 19;
					case IDReleases.ID2025:
						return 20;
					case IDReleases.ID2026:
						return 21;
					default:
						ErrorUtils.LogParameters("(int)idRelease", (int)idRelease);
						throw new ArgumentOutOfRangeException();
				}
			}
		}

		public string ReleaseNumberString
		{
			// Always one decimal with a dot regardless of culture: 7.5 becomes "7.5" and 15
			// becomes "15.0". The registry folder and catalog keys depend on this exact form.
			get { return ReleaseNumber.ToString("F1", CultureInfo.InvariantCulture); }
		}

		public string ShortReleaseNumberString
		{
			// Drops a trailing ".0": "15.0" becomes "15", while "7.5" is unchanged.
			get { return ReleaseNumberString.Replace(".0", ""); }
		}

		public string FontCatalogKey
		{
			// Release number plus region suffix, e.g. "15.0-ME", "7.5-J", or "14.0" for Roman.
			get { return ReleaseNumberString + RegionKey; }
		}

		public string RegionKey
		{
			get
			{
				switch (idRegion)
				{
					case IDRegions.CJK:
						return "-J";
					case IDRegions.ME:
						return "-ME";
					case IDRegions.Roman:
						return "";
					default:
						throw new ArgumentOutOfRangeException();
				}
			}
		}

		public string FullReleaseNumber
		{
			get
			{
				// Falls back to the one-decimal release number, e.g. "15.0", and caches it, so
				// later reads return the same string even if only the release was known.
				if (string.IsNullOrWhiteSpace(fullReleaseNumber))
					fullReleaseNumber = ReleaseNumberString;
				return fullReleaseNumber;
			}
		}


		/// <summary>Get truncation of release # as PA looks for terminologyXX in assets.</summary>
		public double TerminologyNumber
		{
			get { return CalculateTerminologyNumber(FullReleaseNumber); }
		}

		/// <summary>
		/// Find double as substring up to 2nd decimal point, e.g. "13.5.0" returns a double of "13.5". 
		/// </summary>
		protected static double CalculateTerminologyNumber(string releaseNumber)
		{
			int pointIdx1 = releaseNumber.IndexOf(".", StringComparison.Ordinal);

			int pointIdx2 = -1;
			if (pointIdx1 >= 0)
				pointIdx2 = releaseNumber.Substring(pointIdx1 + 1).IndexOf(".", StringComparison.Ordinal);

			if (pointIdx2 >= 0)
			{
				// Keeps everything before the second dot. For "13.5.0", pointIdx1 is 2 and
				// pointIdx2 is 1, counted within "5.0", so the length is 2+1+1 = 4 and the result
				// is "13.5".
				string truncNumber = releaseNumber.Substring(0, pointIdx1 + pointIdx2 + 1);
				return PublishingAssistant.Utilities.ParseUtilities.ParseDouble(truncNumber);
			}

			// With zero or one dot the whole string is parsed, so "15" gives 15 and "15.0" gives
			// 15.0.
			return PublishingAssistant.Utilities.ParseUtilities.ParseDouble(releaseNumber);
		}

		/// <summary>
		/// Ordering looks only at the release, so the same release in two regions compares as 0
		/// even though Equals reports them unequal. The first check is reference identity, since ==
		/// is not overloaded here.
		/// </summary>
		public int CompareTo(IDApplicationVersion other)
		{
			if (this == other)
				return 0;
			if (other == null)
				return 1;

			// figure IDRelease orders
			return idRelease.CompareTo(other.idRelease);
		}

		public static bool operator <(IDApplicationVersion left, IDApplicationVersion right)
		{
			// Comparer.Default handles nulls before calling CompareTo, so a null operand sorts
			// below any instance instead of throwing.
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
			return IDRelease.ToString() + " " + IDRegion.ToString();
		}

		public override bool Equals(object obj)
		{
			if (!(obj is IDApplicationVersion))
				return false;
			return Equals((IDApplicationVersion)obj);
		}

		public override int GetHashCode()
		{
			unchecked
			{
				// Uses the same two fields as Equals, so equal versions hash alike.
				return (int)idRegion + 5 * (int)idRelease;
			}
		}

		public bool Equals(IDApplicationVersion obj)
		{
			return obj.idRelease == idRelease && obj.idRegion == idRegion;
		}
	}


	/// <summary>
	/// Makes the registry region match the requested version. It tries the cheapest route first and
	/// asks for elevation only as a last resort.
	/// </summary>
	public static class IDRegionRegistry
	{
		public static bool UserRefused = false; // as 008's IDRegionRegistry (IDUtilities and the VB read it)
		/// <summary>
		/// We won't easily be able to change the Middle Eastern ID Region setting in the Registry
		/// from being attempted in OpenInDesign(), so we need to give users the chance to switch to
		/// the Middle Eastern region when the InDesign application is Roman region and InDesign is active.
		/// </summary>
		public static void SetIdFeatureSet(IDApplicationVersion idVersion)
		{
			// GetIDRegion is for confirming that we got the correct setting
			if (RegistryWOW6432.GetIDRegion(idVersion) == idVersion.IDRegion)
				return;

			// Try to SetIDRegion without elevation of privilege. 
			RegistryWOW6432.SetIDRegion(idVersion);

			// SetIDRegion swallows access errors, so reading the value back is the only way to
			// learn whether the plain write took effect.
			if (RegistryWOW6432.GetIDRegion(idVersion) == idVersion.IDRegion)
				return;

			const string msgQuestion = "Administrative access to your InDesign registry is necessary in order to enable " +
								   "automatic region changes. Do you want to allow this? (Your computer's administrator may be required.)";

			string msgQuestionLoc = NetLoc.Localizer.Str(msgQuestion,
				"appears in User Interface before user attempts to run PA version's missing the correct region in the registry");

			const string msgProblem =
							@"A problem was encountered elevating access to InDesign's registry. You may want this computer's administrator to run the program {0}, or you should disable Publishing Assistant's Option ""Attempt to open the correct version of InDesign when a different version is open"".";

			string msgProblemLoc = NetLoc.Localizer.Str(msgProblem,
							"appears in User Interface before user attempts to run PA version's missing the correct region in the registry");

			// ... use elevation of privilege
			if (PAUtilities.ElevatePAAccessToInDesignFoldersAndRegistry(msgQuestion, msgQuestionLoc, msgProblem, msgProblemLoc))
				RegistryWOW6432.SetIDRegion(idVersion);
		}
	}

}
