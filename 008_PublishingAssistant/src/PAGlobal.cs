using NetLoc;
using System;
using System.Diagnostics;
using System.Windows.Forms;
using Paratext.Data;
using System.Reflection;
using PtxUtils.Progress;
using PtxUtils;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;

#nullable enable
namespace PublishingAssistant
{
	public static partial class PAGlobal
	{
		#region IDVersion
		public static IDApplicationVersion? IDVersion;
		#endregion

		#region IDApp, IDDoc
		public static string IdEventHandlerPath = "";
		public const String INI_FILE = "PublishingAssistant.ini";
		public static EventFilter? PAEventFilter = null;
		public static ProgressForm ProgressForm = new ProgressForm();
		private static InDesign.Application? idApp;
		public static InDesign.Application? IDApp
		{ 
			get
			{
				return idApp;
			}

			// Clearing the application also clears IDVersion, so a stale version is never kept for
			// a later application instance.
			set
			{
				idApp = value;
				if (value == null)
				{
					IDVersion = null;
				}
			}
		}
		#endregion
		
		public static string CurrentJobName = "", CurrentProjectName = "";

		#region Version of the assembly
		public static string AppVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString().Replace("9.0.0.0", PA_VERSION_WITH_DOT + ".0.0");
		#endregion
		
		public static ApplicationSettings? AppSettings { get; set; }

		public static string SettingsFolder = "", P7SettingsFolder = "", StylesAndTemplatesFolder = "";
		public static bool UiIsRTL = false;
		public static bool Exiting = false;
		public static bool FixSwappedDiglotColumns = false;
		public static bool NetLocInitialized = false;
		public static bool IgnoreProblems = false;
		public static bool IgnoreWarnings = false;
		public static bool IgnoreProblemsReportWrittenTo = false;
		public static bool JustCreateTaggedTextFiles = false;
		public static LogTraceListener? Logger = null;
		public static bool MinimizeID = false;
		public static bool MaximizeID = false;

		#region FindPreferencesWereReset
		/// <summary>
		/// Set to true when PA resets the user's Find/Replace preferences to avoid a failure.
		/// </summary>
		public static bool FindPreferencesWereReset = false;
		#endregion

		// One cancel flag for the program: 011's CancelUtilities holds it (its CheckCancel is the
		// later copy of these); the VB and 008's callers of PAGlobal's names reach it here.
		public static bool ProgressCancel { get => Utilities.CancelUtilities.ProgressCancel; set => Utilities.CancelUtilities.ProgressCancel = value; }

		public static void CheckCancel() => Utilities.CancelUtilities.CheckCancel();

		public static bool SafeCheckCancel() => Utilities.CancelUtilities.SafeCheckCancel();

		public static DateTime UpdateDate
		{
			get { return new DateTime(2026, 9, 1); }
		}
		/// <summary>
		/// Indexes into four-element margin or bounds arrays: top, left or inside, bottom, right or
		/// outside.
		/// </summary>
		public const int GB_TOP = 0;
		public const int GB_BOTTOM = 2;
		public const int GB_LEFT = 1, GB_INSIDE = 1;
		public const int GB_RIGHT = 3, GB_OUTSIDE = 3;

		#region Version Strings
		public const string PA_VERSION_WITH_DOT = "6.1";
		public const string PA_VERSION_WITHOUT_DOT = "61";
		public const string PARATEXT_VERSION_WITH_DOT = "9.0";
		public const string PARATEXT_VERSION_WITHOUT_DOT = "90";
		#endregion
	}

#if false // repeat: 011 PAException.cs holds the newer PAException
	public class PAException : Exception
	{
		protected PAException(string englishMessage, string localizedMessage) : base(englishMessage)
		{
			this.localizedMessage = localizedMessage;
		}

		protected readonly string localizedMessage;
		
		/// <summary>
		/// Must run on the main UI thread because it shows a message box; the exception is logged
		/// before the user sees it.
		/// </summary>
		public virtual void ReportToUser()
		{
			Trace.Assert(ProgressUtils.OnMainUiThread);
			ErrorUtils.LogException(this);
			MessageBox.Show(localizedMessage + "\n\n" +
							Localizer.Str("If you need assistance, contact your support provider. If you think the above message is mistaken, use Help > Report A Problem."),
				Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error);
		}
	}
#endif
}
