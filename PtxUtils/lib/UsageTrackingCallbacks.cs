using System;
using System.Diagnostics;

namespace PtxUtils
{
	/// <summary>
	/// Hooks through which library code reports what the user does, for the program's usage
	/// tracking. The program may replace them; until then each report goes to the trace log.
	/// </summary>
	public static class UsageTrackingCallbacks
	{
		/// <summary>Called before an HTML view follows a link (sender: the view; target: the link).</summary>
		public static Action<object, string> BeforeNavigateUsage = (sender, target) =>
			Trace.WriteLine("Usage: navigate from " + sender?.GetType().Name + " to " + target);
	}
}
