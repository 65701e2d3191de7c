using System;
using System.Diagnostics;
using Microsoft.Win32;
using PtxUtils;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>
	/// This class queries and writes InDesign region settings and other values in the Windows Registry.
	/// Note: C# can read / write to Windows 10 x64 registry, but will add a "\Wow6432Node\" in the path if it is 32 bits
	/// i.e. Software\Wow6432Node\Adobe\InDesign\8.0, which can only be reached by x32 (and Wow64-aware x64) apps.
	/// Software\Paratext\8\Settings_Directory exists in both 32 bit and 64 bit worlds but might not have the same value.
	/// </summary>
	public static class RegistryWOW6432
	{
		private const string hkl32SoftwareOn64OS = @"HKEY_LOCAL_MACHINE\SOFTWARE\WOW6432Node\";
		private const string hkl64SoftwareOn64OS = @"HKEY_LOCAL_MACHINE\SOFTWARE\";
		private const string hkl32SoftwareOn32OS = @"HKEY_LOCAL_MACHINE\SOFTWARE\";

		public static string GetP7SettingsFolder()
		{
			// Reads the key's default value, which is the empty value name, from the 32-bit view.
			return GetHKLSoftwareValue(@"ScrChecks\1.0\Settings_Directory", "", "", Reg3264Types.Type32Bit);
		}

		public static string GetSettingsFolder()
		{
			return GetHKLSoftwareValue(@"Paratext\8", @"Settings_Directory", "", Reg3264Types.Type32Bit);
		}

		public static void SetIDRegion(IDApplicationVersion idVersion)
		{
			SetHKLSoftwareValue(IDRegionRegistryFolder(idVersion), "Feature Set Locale Setting",
				IDUtilities.MapFeatureSetToRegValue(idVersion.IDRegion), IDRegionBits(idVersion));
		}

		/// <summary>
		/// Retrieve current FeatureSet (Script menu item selected) by looking in the InDesign Registry
		/// </summary>
		/// <param name="idVersion">The ID Version.</param>
		public static IDRegions GetIDRegion(IDApplicationVersion idVersion)
		{
			// A leading "0" is added so a missing value, returned as "", converts to 0 instead of
			// throwing. A stored "2" becomes "02", which is still 2.
			var result =
				IDUtilities.MapRegValueToFeatureSet(Convert.ToInt32(
					"0" + GetHKLSoftwareValue(IDRegionRegistryFolder(idVersion),
						"Feature Set Locale Setting", "", IDRegionBits(idVersion))));

			// The lookup is repeated only on this path, so extra registry reads happen only when
			// the region can't be decided.
			if (result == IDRegions.None)
				ErrorUtils.LogParameters("idVersion", idVersion,
					"IDRegionRegistryFolder", IDRegionRegistryFolder(idVersion),
					"GetHKLSoftwareValue", GetHKLSoftwareValue(IDRegionRegistryFolder(idVersion),
						"Feature Set Locale Setting", "", IDRegionBits(idVersion)));

			return result;
		}

		private static string IDRegionRegistryFolder(IDApplicationVersion idVersion)
		{
			// The key name comes from ReleaseNumberString, e.g. "Adobe\InDesign\15.0". Any change
			// to that format moves the key this code reads and writes.
			return @"Adobe\InDesign\" + idVersion.ReleaseNumberString;
		}

		private static Reg3264Types IDRegionBits(IDApplicationVersion idVersion)
		{
			// CS6 and earlier are read through the WOW6432Node view. Later releases use the native
			// 64-bit SOFTWARE key.
			return idVersion.IDRelease <= IDReleases.CS6 ? Reg3264Types.Type32Bit : Reg3264Types.Type64Bit;
		}

		/// <summary>
		/// Gets the HKEY_LOCAL_MACHINE\SOFTWARE version of a value.
		/// </summary>
		private static string GetHKLSoftwareValue(string softwareKey, string valueName, object defaultValue,
												  Reg3264Types reg3264Type)
		{
			string keyName = HKLSoftwareKeyName(reg3264Type, softwareKey);

			// Registry.GetValue returns null when the key itself is missing. A missing value under
			// an existing key yields the default "" instead.
			var val = Registry.GetValue(keyName, valueName, defaultValue);
			if (val == null)
			{
				// registry value existence is often checked, so we don't want to write a warning into bug logs
				// when a missing key is retrieved.
				if (reg3264Type != Reg3264Types.Type32Bit)
					Trace.TraceWarning("Could not retrieve registry value for softwareKey {0}, keyName {1}, reg3264Type {2}",
						softwareKey, keyName, reg3264Type);
				return "";
			}
			return val.ToString();
		}

		private static string HKLSoftwareKeyName(Reg3264Types reg3264Type, string softwareKey)
		{
			// Only two views are mapped. Any other enum value throws rather than guessing a path.
			if (reg3264Type == Reg3264Types.Type32Bit)
				return hkl32SoftwareOn64OS + softwareKey;

			if (reg3264Type == Reg3264Types.Type64Bit)
				return hkl64SoftwareOn64OS + softwareKey;

			throw new NotSupportedException();
		}

		private static void SetHKLSoftwareValue(string softwareKey, string valueName, object value,
												Reg3264Types reg3264Type)
		{
			string keyName = HKLSoftwareKeyName(reg3264Type, softwareKey);

			// UnauthorizedAccess should've been detected and elevation attempted up the line, so if we land here then we can't.
			// A user can turn off the intended functionality if they want.
			try
			{
				// A denied write is ignored. Callers learn of failure only by reading the value
				// back, as SetIdFeatureSet does.
				Registry.SetValue(keyName, valueName, value);
			}
			catch (UnauthorizedAccessException) { } // intentionally not clean, no message
		}

		// Registry view can be 32-bit or 64-bit
		private enum Reg3264Types
		{
			Type32Bit = 1,
			Type64Bit = 2
		}
	}
}
