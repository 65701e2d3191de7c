using System.Collections.Generic;
using System.IO;
using Paratext.Data;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>The program-wide state and names that 011's code reads besides 008's PAGlobal.</summary>
	public static partial class PAGlobal
	{
		/// <summary>The version of the data the program writes (job specs, document metadata); "7." marks this program's data.</summary>
		public const string AppDataVersion = "7.0";

		/// <summary>The translation projects folder (the settings directory) — the same as SettingsFolder, under the name 011's code uses.</summary>
		public static string SettingsDirectory
		{
			get => SettingsFolder;
			set => SettingsFolder = value;
		}

		/// <summary>The file whose date tells when the program last looked for an update.</summary>
		public static string UPDATE_TIMER_PATH => Path.Combine(PathUtilities.WritableDataDirectory, "UpdateTimer.txt");

		public static PublishingAssistantForm PublishingAssistantForm;
		public static IllustrationAdjustmentsForm IllustrationAdjustmentsForm;
		public static readonly List<ConsoleWindow> ConsoleWindows = new List<ConsoleWindow>();
		/// <summary>The default job settings (DefaultJobSettings.xml in the writable data folder).</summary>
		public static JobSettings Settings;
		/// <summary>The project of the job being worked on.</summary>
		public static HexId CurrentProjectGuid;
		/// <summary>Whether the registration says the user was trained to use the program.</summary>
		public static bool IsPAApproved;
		/// <summary>True while an exception is being reported, so that a second one is not reported over it.</summary>
		public static bool ProcessingException;

		#region Sections and keys of the job specs (INI files)
		public const string RGTypesettingSpecs = "TypesettingSpecs";
		public const string RGSettings = "Settings";
		public const string KeyPPChapterNumberScriptName = "ppChapterNumberScriptName";
		public const string KeyPPDiglotSecondaryProjectColWidth = "ppDiglotSecondaryProjectColWidth";
		public const string KeyPPJobFolder = "ppJobFolder";
		public const string KeyPPJobName = "ppJobName";
		public const string KeyPPPADataVersion = "ppPADataVersion";
		public const string KeyPPPAProgramVersion = "ppPAProgramVersion";
		public const string KeyPPPageNumberScriptName = "ppPageNumberScriptName";
		public const string KeyPPProjectGuid = "ppProjectGuid";
		public const string KeyPPProjectName = "ppProjectName";
		public const string KeyPPPtwProject = "ppPtwProject";
		public const string KeyPPShowFigReference = "ppShowFigReference";
		public const string KeyPPVerseNumberScriptName = "ppVerseNumberScriptName";
		/// <summary>Keys of older versions that migration removes.</summary>
		public const string OutputFile = "OutputFile";
		public const string IndividualBooks = "IndividualBooks";
		#endregion
	}
}
