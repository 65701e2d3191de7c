using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using SendProblemReport;
using PublishingAssistant.Feedback;

namespace PAForceShutdown
{
	public static class Program
	{
		public static void Main()
		{
			// Matches by process name without extension; more than one instance may be returned.
			var procs = Process.GetProcessesByName("PublishingAssistant");
			// Under Mono the program runs in the runtime's process (named after the runtime): it is the one
			// whose command line starts PublishingAssistant.exe
			if (!procs.Any())
				procs = Process.GetProcesses().Where(p => EntryAssembly(p) == "PublishingAssistant.exe").ToArray();
			if (!procs.Any())
			{
				Console.WriteLine("Publishing Assistant is not running.");
				return;
			}

			// Only the first matching process is shut down; any other instances are left running.
			MainClass.ForceShutdown(procs.First().Id, new PATrackerManager());
		}

		/// <summary>The program a runtime's process runs: its command line's first argument that is no option (Linux' /proc).</summary>
		private static string EntryAssembly(Process process)
		{
			try
			{
				return File.ReadAllText($"/proc/{process.Id}/cmdline").Split('\0').Skip(1).Select(Path.GetFileName)
					.FirstOrDefault(a => !a.StartsWith("-", StringComparison.Ordinal));
			}
			catch (Exception e) when (e is IOException || e is UnauthorizedAccessException)
			{
				return null;
			}
		}
	}
}
