using System;
using System.Diagnostics;
using System.Linq;

namespace PtxUtils
{
	/// <summary>
	/// Tells whether the program runs for one of its developers or supporters, who get extra
	/// tools and diagnostics. A developer is known by the login name; supporters are the
	/// developers and the users named (by login name, comma separated) in the environment
	/// variable PA_SUPPORTERS.
	/// </summary>
	public static class PADeveloper
	{
		private static string UserName => Environment.UserName ?? "";

		private static bool UserIs(string name) => UserName.IndexOf(name, StringComparison.OrdinalIgnoreCase) >= 0;

		public static bool IsBev => UserIs("bev");

		public static bool IsRobert => UserIs("robert");

		public static bool IsTelletor => UserIs("telletor");

		public static bool IsAltalix => UserIs("altalix");

		public static bool IsDeveloper => IsBev || IsRobert || IsTelletor || IsAltalix;

		public static bool IsSupporter => IsDeveloper ||
			(Environment.GetEnvironmentVariable("PA_SUPPORTERS") ?? "").Split(',')
				.Any(n => n.Trim().Length > 0 && string.Equals(n.Trim(), UserName, StringComparison.OrdinalIgnoreCase));

		public static void LogSupporterStatus()
		{
			Trace.WriteLine("   User " + UserName + ": developer = " + IsDeveloper + ", supporter = " + IsSupporter);
		}
	}
}
