using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>
	/// The switches one page-tools command runs with (PublishingAssistantForm.PageToolsExecute makes
	/// a fresh one per command), and the list of problems it logs instead of stopping when
	/// LogErrors is on. The Set... methods return a copy with one switch changed, so a caller's
	/// own options stay as they were; the copies share the logged-problem list.
	/// </summary>
	public class OperationOptions
	{
		public bool AllowMissingFrames;
		public bool ContinueToNextBook;
		public bool DoNotShrink;
		public bool DoNotValidateIllustrations;
		public bool HandleHeaders;
		public bool InAdjust;
		public bool InNoteFrameThreading;
		public bool LogErrors;
		public bool LogTaggedTextErrors;
		public bool NoChanges;
		public bool NudgeIllustrationsToBaseline;
		public bool OnePageOnly;
		public bool ResetPagesFirst;
		public bool UseLibraryContent;

		private List<string> loggedErrors = new List<string>();
		private Job loggedJob;

		/// <summary>A command that logs its problems ("do not stop on error") goes on after one.</summary>
		public bool ContinueAfterErrors => LogErrors;

		public bool ErrorsExist => loggedErrors.Count > 0;

		/// <summary>Starts a new problem list for the job that the command works on.</summary>
		public void InitializeLoggedErrorList(Job job)
		{
			loggedJob = job;
			loggedErrors = new List<string>();
		}

		/// <summary>Records a problem on a page, to be written to the ignored problems log.</summary>
		public void LogError(string documentName, InDesign.Page page, string englishMessage, string localizedMessage)
		{
			loggedErrors.Add(string.Format("{0}, page {1}: {2}", documentName, page?.Name, localizedMessage ?? englishMessage));
		}

		/// <summary>Writes the problems logged so far to the ignored problems log (PathUtilities.GetIgnoredProblemsLogPath).</summary>
		public void WriteLoggedErrorList()
		{
			var text = new StringBuilder();
			text.AppendLine(DateTime.Now.ToString("g") + (loggedJob != null ? " - " + loggedJob.JobName : ""));
			foreach (var error in loggedErrors)
				text.AppendLine(error);
			File.WriteAllText(PathUtilities.GetIgnoredProblemsLogPath(), text.ToString());
		}

		public OperationOptions SetAllowMissingFrames(bool value) => With(o => o.AllowMissingFrames = value);
		public OperationOptions SetDoNotShrink(bool value) => With(o => o.DoNotShrink = value);
		public OperationOptions SetDoNotValidateIllustrations(bool value) => With(o => o.DoNotValidateIllustrations = value);
		public OperationOptions SetInNoteFrameThreading(bool value) => With(o => o.InNoteFrameThreading = value);
		public OperationOptions SetLogErrors(bool value) => With(o => o.LogErrors = value);
		public OperationOptions SetNoChanges(bool value) => With(o => o.NoChanges = value);
		public OperationOptions SetOnePageOnly(bool value) => With(o => o.OnePageOnly = value);

		private OperationOptions With(Action<OperationOptions> change)
		{
			var copy = (OperationOptions)MemberwiseClone();
			change(copy);
			return copy;
		}
	}
}
