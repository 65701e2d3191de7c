using System;
using System.IO;
using System.Management;

namespace PtxUtils
{
	/// <summary>
	/// Facts about the operating system and runtime the program runs on.
	/// </summary>
	public static class Platform
	{
		public static bool IsWindows => Environment.OSVersion.Platform == PlatformID.Win32NT ||
			Environment.OSVersion.Platform == PlatformID.Win32Windows;

		public static bool IsLinux => Environment.OSVersion.Platform == PlatformID.Unix && !File.Exists("/System/Library/CoreServices/SystemVersion.plist");

		public static bool IsMono => Type.GetType("Mono.Runtime") != null;

		public static bool IsDotNet => !IsMono;

		/// <summary>True on a Linux desktop session of Cinnamon.</summary>
		public static bool IsCinnamonDesktop => IsLinux &&
			(Environment.GetEnvironmentVariable("XDG_CURRENT_DESKTOP") ?? "").IndexOf("Cinnamon", StringComparison.OrdinalIgnoreCase) >= 0;

		/// <summary>Bitness of this process: 32 or 64.</summary>
		public static int ApplicationArchitecture => Environment.Is64BitProcess ? 64 : 32;

		/// <summary>Bitness of the operating system: 32 or 64.</summary>
		public static int OSArchitecture => Environment.Is64BitOperatingSystem ? 64 : 32;

		public static string ApplicationArchitectureString => ApplicationArchitecture + "-bit";

		public static string GetSystemGraphicsCard() => GetVideoControllerProperty("Name");

		public static string GetSystemGraphicsDriver() => GetVideoControllerProperty("DriverVersion");

		private static string GetVideoControllerProperty(string property)
		{
			if (!IsWindows)
				return "unknown";
			try
			{
				using (var searcher = new ManagementObjectSearcher("SELECT " + property + " FROM Win32_VideoController"))
				{
					foreach (ManagementBaseObject obj in searcher.Get())
						return obj[property]?.ToString() ?? "unknown";
				}
			}
			catch (Exception)
			{
			}
			return "unknown";
		}
	}
}
