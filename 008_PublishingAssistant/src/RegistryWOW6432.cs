/*
 * Reads and writes values under HKEY_LOCAL_MACHINE\SOFTWARE through either the 32-bit or the
 * 64-bit registry view. The view is chosen from the OS bitness, the process bitness and, for
 * InDesign, the release. InDesign's feature-set value lives under a folder named by the release
 * number string and is converted to and from IDRegions by IDUtilities. Reads return an empty
 * string when the key is missing, and writes ignore access denial, which the feature-set code
 * detects by reading the value back.
 */
using Microsoft.Win32;
using PublishingAssistant.Utilities;
using PtxUtils;
using System;
using System.Diagnostics;
using System.Windows.Forms;
using NetLoc;

namespace PublishingAssistant
{
	public static class RegistryWOW6432
	{
		enum Reg3264Types
		{
			Type32Bit = 1,
			Type64Bit = 2
		}

		private const string hkl32SoftwareOn64OS = @"HKEY_LOCAL_MACHINE\SOFTWARE\WOW6432Node\";
		private const string hkl64SoftwareOn64OS = @"HKEY_LOCAL_MACHINE\SOFTWARE\";

		private const string hkl32SoftwareOn32OS = @"HKEY_LOCAL_MACHINE\SOFTWARE\";

		public static string GetP7SettingsFolder()
		{
			var s = GetHKLSoftwareValue(@"ScrChecks\1.0\Settings_Directory", "", "", Reg3264Types.Type32Bit);
			return s;
		}

		public static string GetSettingsFolder()
		{
			return GetHKLSoftwareValue(@"Paratext\8", "Settings_Directory", "", Reg3264Types.Type32Bit);
		}

		public static void SetIDRegion(IDApplicationVersion idVersion)
		{
			SetHKLSoftwareValue(IDRegionRegistryFolder(idVersion), "Feature Set Locale Setting",
				IDUtilities.MapFeatureSetToRegValue(idVersion.IDRegion), IDRegionBits(idVersion));
        }

		public static IDRegions GetIDRegion(IDApplicationVersion idVersion)
		{
			// Prefixing "0" turns an empty read into "0" and leaves a present value numerically
			// unchanged: "2" becomes "02", which is 2. This keeps Convert.ToInt32 from failing
			// when nothing was read.
			var id = IDUtilities.MapRegValueToFeatureSet(Convert.ToInt32("0" + GetHKLSoftwareValue(IDRegionRegistryFolder(idVersion),
				"Feature Set Locale Setting", "", IDRegionBits(idVersion))));
			if (id == IDRegions.None)
			{
				// When the mapping yields None, the inputs and the raw value are logged; this
				// reads the registry a second time.
				ErrorUtils.LogParameters("idVersion", idVersion, "IDRegionRegistryFolder", IDRegionRegistryFolder(idVersion), "GetHKLSoftwareValue",
					GetHKLSoftwareValue(IDRegionRegistryFolder(idVersion), "Feature Set Locale Setting", "", IDRegionBits(idVersion)));
			}
			return id;
		}

		private static string IDRegionRegistryFolder(IDApplicationVersion idVersion)
		{
			return $@"Adobe\InDesign\{idVersion.ReleaseNumberString}";
		}

		private static Reg3264Types IDRegionBits(IDApplicationVersion idVersion)
		{
			// Uses the enum's numeric order: CS6 and earlier read the 32-bit view whatever the
			// process bitness, and later releases follow the process bitness.
			if (idVersion.IDRelease <= IDReleases.CS6)
				return Reg3264Types.Type32Bit;
			if (Platform.ApplicationArchitecture == 32)
				return Reg3264Types.Type32Bit;
			return Reg3264Types.Type64Bit;
		}

		private static string GetHKLSoftwareValue(string softwareKey, string valueName, object defaultValue,
			Reg3264Types reg3264Type)
		{
			var KeyName = HKLSoftwareKeyName(reg3264Type, softwareKey);
			var value = Registry.GetValue(KeyName, valueName, defaultValue);
			// Registry.GetValue returns null when the key itself is missing, while a missing value
			// name yields the default instead. Only a failed lookup outside the 32-bit view is
			// traced.
			if (value == null)
			{
				if (reg3264Type != Reg3264Types.Type32Bit)
					Trace.TraceWarning("Could not retrieve registry value for softwareKey {0}, keyName {1}, reg3264Type {2}",
                        softwareKey, KeyName, reg3264Type);
				return "";
            }
            return value.ToString();
		}

		private static string HKLSoftwareKeyName(Reg3264Types reg3264Type, string softwareKey)
		{
            // A 32-bit OS has a single view, so a 64-bit request throws. On a 64-bit OS, a 64-bit
            // process reaches the 32-bit view through WOW6432Node. A 32-bit process there may
            // request only the 32-bit view, and any other request reaches the final throw.
            if (Platform.OSArchitecture == 32)
			{
				if (reg3264Type == Reg3264Types.Type64Bit)
					throw new NotImplementedException();
				return hkl32SoftwareOn32OS + softwareKey;
			}
			if (Platform.ApplicationArchitecture == 64)
			{
				if (reg3264Type == Reg3264Types.Type32Bit)
					return hkl32SoftwareOn64OS + softwareKey;
				if (reg3264Type == Reg3264Types.Type64Bit)
					return hkl64SoftwareOn64OS + softwareKey;
			}
			else if (Platform.OSArchitecture == 64 && reg3264Type == Reg3264Types.Type32Bit)
			{
				return hkl32SoftwareOn64OS + softwareKey;
			}
			throw new NotImplementedException();
		}

		private static void SetHKLSoftwareValue(string softwareKey, string valueName, object value,
			Reg3264Types reg3264Type)
		{
			var KeyName = HKLSoftwareKeyName(reg3264Type, softwareKey);
			try
			{
				// Registry.SetValue creates the key when needed. An access denial is swallowed, so
				// callers must read the value back to learn whether the write took effect.
				Registry.SetValue(KeyName, valueName, value);
			}
			catch (UnauthorizedAccessException)
			{
				// We deal with this elsewhere.
			}
		}
	}
}
