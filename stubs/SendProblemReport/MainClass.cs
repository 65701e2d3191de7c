// Stand-in for the outside problem-report tool (SendProblemReport.MainClass) that PAForceShutdown
// and the program call. ForceShutdown ends the process of the given id, as its callers and name
// say; the report it would send to the maker's report service is not sent (there is none here),
// so the tracker manager is only kept for the call's form.
using System;
using System.Diagnostics;

namespace SendProblemReport
{
	public static class MainClass
	{
		/// <summary>Ends the (hung) process with that id and waits until it is gone.</summary>
		/// <param name="processId">id of the process to end</param>
		/// <param name="trackerManager">the calling program's problem tracker settings (not used: no report is sent)</param>
		public static void ForceShutdown(int processId, object trackerManager)
		{
			Process process;
			try
			{
				process = Process.GetProcessById(processId);
			}
			catch (ArgumentException)
			{
				Console.WriteLine($"No process with id {processId} is running.");
				return;
			}
			using (process)
			{
				process.Kill();
				process.WaitForExit(10000);
			}
		}
	}
}
