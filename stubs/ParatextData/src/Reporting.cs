// Replacement of outside code: program facts, error reporting and problem-report feedback, written from
// the callers in this repo (ParatextInfo, ErrorReporter, ReportProblemTraceListener, Feedback*).
// Stand-in for the problem-report service: sending a report answers "not reachable".
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using PtxUtils;

namespace Paratext.Data
{
	/// <summary>Facts about the host program installation the data belongs to.</summary>
	public static class ParatextInfo
	{
		/// <summary>The host version the program declares it works with.</summary>
		public static Version ParatextVersion { get; set; } = new Version(9, 4, 0, 0);

		/// <summary>The lowest data version that reads projects written here (written into new projects' settings).</summary>
		public static string MinSupportedParatextDataVersion => "9.4.0.0";

		/// <summary>The first host version that orders adjacent additions.</summary>
		public static Version MinParatextVersionSupportingAdjacentAdditionsOrdering { get; } = new Version(9, 2);

		/// <summary>The folder of the user's host-program data (registration, internet settings).</summary>
		public static string AppDataFolder => Path.Combine(
			Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Paratext" + ParatextVersion.Major);
	}
}

namespace Paratext.Data.ProblemReporter
{
	/// <summary>Reports exceptions; the program sets Default to its own reporter.</summary>
	public class ErrorReporter
	{
		public static ErrorReporter Default { get; set; } = new ErrorReporter();

		/// <summary>Raised for an exception that no code caught (AppDomain.UnhandledException).</summary>
		public event UnhandledExceptionEventHandler ApplicationUnknownExceptionThrown;

		/// <summary>Writes the exception to the trace log.</summary>
		public virtual void ReportException(Exception exception)
		{
			ProblemReporter.ExceptionsEncountered++;
			Trace.TraceError(exception?.ToString());
		}

		public virtual void ReportException(Exception exception, Feedback.FeedbackAttachment[] attachments)
		{
			ReportException(exception);
		}

		/// <summary>Hands exceptions that no code caught to ApplicationUnknownExceptionThrown (or ReportException).</summary>
		public virtual void InitializeExceptionHandlers()
		{
			AppDomain.CurrentDomain.UnhandledException += (sender, e) =>
			{
				if (ApplicationUnknownExceptionThrown != null)
				{
					ProblemReporter.ExceptionsEncountered++;
					ApplicationUnknownExceptionThrown(sender, e);
				}
				else
					ReportException(e.ExceptionObject as Exception);
			};
		}
	}

	/// <summary>Writes what a problem report says of the program, the platform and the .NET version, one "      Name: value" line each.</summary>
	public class ProblemReportDetailsCreator
	{
		public string CreateDetails()
		{
			var sb = new StringBuilder();
			AppendProductDetails(sb);
			AppendPlatformDetails(sb);
			AppendDotNetVersion(sb);
			return sb.ToString();
		}

		protected virtual void AppendProductDetails(StringBuilder sb) =>
			sb.AppendFormat("      Data version: {0}\r\n", ParatextInfo.ParatextVersion);

		protected virtual void AppendPlatformDetails(StringBuilder sb) =>
			sb.AppendFormat("      Operating system: {0}\r\n", Environment.OSVersion);

		protected virtual void AppendDotNetVersion(StringBuilder sb) =>
			sb.AppendFormat("      Runtime: {0}\r\n", Environment.Version);
	}

	/// <summary>A failed Trace.Assert/Fail, raised as an exception by listeners that want one.</summary>
	public class TraceFailException : Exception
	{
		public TraceFailException(string message) : base(message)
		{
		}
	}

	/// <summary>Writes trace output to the console, and a failure (Trace.Fail) as an error line.</summary>
	public class ReportProblemTraceListener : TraceListener
	{
		public override void Write(string message) => Console.Write(message);

		public override void WriteLine(string message) => Console.WriteLine(message);

		public override void Fail(string message, string detailMessage)
		{
			Console.Error.WriteLine("Trace failure: " + message + (string.IsNullOrEmpty(detailMessage) ? "" : " - " + detailMessage));
		}
	}

	/// <summary>Sends problem reports. Stand-in: the report service is not reachable.</summary>
	public static class ProblemReporter
	{
		/// <summary>How many exceptions were reported (through ErrorReporter) since the last reset.</summary>
		public static int ExceptionsEncountered { get; internal set; }

		public static void ResetExceptionsEncountered() => ExceptionsEncountered = 0;

		/// <summary>What reports say of the program and the system; the program may set its own (null: the defaults).</summary>
		public static ProblemReportDetailsCreator DetailsCreator { get; set; }

		/// <summary>
		/// The facts every report carries, one "      Name: value" line each: the kind of report, the registered
		/// user, the program and system details and, when given, the project (and with includeProjects, all
		/// projects) and the exception.
		/// </summary>
		public static string CreateStandardDetails(ScrText scrText, bool includeProjects, Exception exception, Feedback.FeedbackType type)
		{
			var sb = new StringBuilder();
			void Line(string name, object value) => sb.Append("      ").Append(name).Append(": ").Append(value).Append("\r\n");
			Line("Report type", type);
			Line("User", Users.RegistrationInfo.UserName);
			sb.Append((DetailsCreator ?? new ProblemReportDetailsCreator()).CreateDetails());
			if (scrText != null)
				Line("Project", scrText.Name + " (" + scrText.Settings.TranslationInfo.Type + ")");
			if (includeProjects)
				Line("Projects", string.Join(", ", ScrTextCollection.ScrTexts(IncludeProjects.Everything).Select(s => s.Name)));
			if (exception != null)
				Line("Exception", exception);
			return sb.ToString();
		}

		public static void ReportProblem(Feedback.ParatextSupportFeedbackData data)
		{
			throw new CannotConnectException("The problem report service is not reachable.");
		}
	}
}

namespace Paratext.Data.Feedback
{
	public enum FeedbackType
	{
		Bug,
		Suggestion,
		Question,
	}

	/// <summary>A file sent with a problem report.</summary>
	public class FeedbackAttachment
	{
		public FeedbackAttachment(string fileName, byte[] data)
		{
			FileName = fileName;
			Data = data;
		}

		public string FileName { get; }
		public virtual byte[] Data { get; }
	}

	/// <summary>The program's log, read when the report is sent.</summary>
	public class FeedbackLogAttachment : FeedbackAttachment
	{
		private readonly LogTraceListener log;

		public FeedbackLogAttachment(string fileName, LogTraceListener log) : base(fileName, null)
		{
			this.log = log;
		}

		public override byte[] Data => Encoding.UTF8.GetBytes(log?.LogData ?? "");
	}

	/// <summary>A problem report.</summary>
	public class ParatextSupportFeedbackData
	{
		public ParatextSupportFeedbackData(string project, FeedbackType type, string subject, string description,
			string email, string application, bool isPrivate, FeedbackAttachment[] attachments)
		{
			Project = project;
			Type = type;
			Subject = subject;
			Description = description;
			Email = email;
			Application = application;
			IsPrivate = isPrivate;
			Attachments = attachments ?? new FeedbackAttachment[0];
		}

		public string Project { get; }
		public FeedbackType Type { get; }
		public string Subject { get; }
		public string Description { get; }
		public string Email { get; }
		public string Application { get; }
		public bool IsPrivate { get; }
		public IList<FeedbackAttachment> Attachments { get; }
	}

	/// <summary>What the feedback manager needs to know of the program whose problems are reported.</summary>
	public interface ITrackerManager
	{
		string ApplicationName { get; }
	}

	public static class FeedbackManager
	{
		/// <summary>Raised with the case number the report service gives a sent report (no report is sent here).</summary>
		public static event Action<string> ProvideCaseNumber;

		/// <summary>The program that reports its problems (set at start-up).</summary>
		public static ITrackerManager TrackerManager { get; private set; }

		public static void Initialize(ITrackerManager trackerManager)
		{
			TrackerManager = trackerManager;
		}

		/// <summary>Writes a problem report file to be sent by e-mail: the zip file, base64-encoded (mail-safe text).</summary>
		public static void EncodeZipFile(string zipPath, string reportPath)
		{
			File.WriteAllText(reportPath, Convert.ToBase64String(File.ReadAllBytes(zipPath)));
		}

		/// <summary>
		/// When a report could not be sent: puts a report file on the desktop (the encoded zip file, or the
		/// report's text when there is no zip file) and asks the user to e-mail it to the given address.
		/// </summary>
		public static void RequestManualSend(IWin32Window owner, string emailAddress, string zipFile, ParatextSupportFeedbackData data,
			string version)
		{
			string desktop = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory);
			// A system without a desktop folder (a plain Linux one) gets it, as the user's desktop is where the file goes
			Directory.CreateDirectory(desktop);
			string reportPath;
			int count = 0;
			do
				reportPath = Path.Combine(desktop, $"{version} Problem Report-{count++}.p8pr");
			while (File.Exists(reportPath));
			if (!string.IsNullOrEmpty(zipFile) && File.Exists(zipFile))
				EncodeZipFile(zipFile, reportPath);
			else
				File.WriteAllText(reportPath, data.Subject + Environment.NewLine + data.Email + Environment.NewLine + data.Description);
			MessageBox.Show(owner, $"Please e-mail the problem report file \"{Path.GetFileName(reportPath)}\" on your Desktop to \"{emailAddress}\".",
				data.Subject ?? version);
		}
	}
}
