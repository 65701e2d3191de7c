using System;
using System.Diagnostics;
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
			if (!procs.Any())
			{
				Console.WriteLine("Publishing Assistant is not running.");
				return;
			}

			// Only the first matching process is shut down; any other instances are left running.
			MainClass.ForceShutdown(procs.First().Id, new PATrackerManager());
		}
	}
}
