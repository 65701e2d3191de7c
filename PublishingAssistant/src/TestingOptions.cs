using System;

namespace PublishingAssistant
{
	/// <summary>
	/// These values should always be false in the build version of the DLL.
	/// Some may need to temporarily change to true to test certain functionality.
	/// </summary>
	public static class TestingOptions
	{
		/// <summary>
		/// If true, do detailed viewing of data and processing
		/// </summary>
		public static bool DoLogging => false;

		/// <summary>
		/// If true, InDesign will display a mesasge box before executing the JavaScript, so you can attache the debugger
		/// </summary>
		public static bool PauseForID => false;

		/// <summary>
		/// Gets a value indicating whether we even compile the JavaScript function calls,
		///	which in turn requires that certain data be written to files (suchas the usfm^.sty and FinalChanges^.txt),
		/// which would not otherwise be necessary to write, but are needed solely because the JavaScript needs things
		/// such as markup tags as explicit literals, not as variables.
		/// This setting is for testing only.
		/// This setting is not related to the user-visible InDesignScriptLogging checkbox or to GenerateJavaScriptDebugCode setting.
		/// </summary>
		public static bool DoJavaScriptLogging => false;

		/// <summary>
		/// Gets a value indicating, if DebugLogging is also true, If true, log the very end of the Standard texts,
		///	to help during troubleshooting failures related to removal of empty paragraphs.
		/// </summary>
		public static bool LogLastWords => false;

		/// <summary>
		/// Gets a value indicating whether we are doing testing that needs the system date to be accurate and use a specific text.
		/// THIS IS FOR TESTING ONLY.
		/// </summary>
		public static bool TestDataDate => DateTime.Today.Day == 21 && DateTime.Today.Month == 7 && DateTime.Today.Year == 2026
				|| DateTime.Today.Day == 20 && DateTime.Today.Month == 7 && DateTime.Today.Year == 2026;

		/// <summary>
		/// Gets a value indicating whether we are doing testing that needs the system date to be accurate,
		/// allows 01MM Rule of Hooks #1, and possibly uses a specific testdata text.
		/// THIS IS FOR TESTING ONLY.
		/// </summary>
		public static bool TestDataAllow01MM => DateTime.Today.Day == 17 && DateTime.Today.Month == 4 && DateTime.Today.Year == 2026
			|| DateTime.Today.Day == 18 && DateTime.Today.Month == 4 && DateTime.Today.Year == 2026;

		/// <summary>
		/// Gets a value indicating whether to allow FormattingChanges.json changes.  Allowing changes could
		/// cause test failures.
		/// THIS IS FOR TESTING ONLY.
		/// </summary>
		public static bool TestDataAllowFormattingChanges => DateTime.Today.Day == 7 && DateTime.Today.Month == 5 && DateTime.Today.Year == 2026
			|| DateTime.Today.Day == 8 && DateTime.Today.Month == 5 && DateTime.Today.Year == 2026;

		/// <summary>
		/// Gets the name of the InDesignOverrideStyles.txt file, and the name of the subdirectory of PublishingAssistant\Data
		/// which will be mirrored, to be used during testing that needs specific callouts to be used.
		/// THIS IS FOR TESTING ONLY.
		/// </summary>
		public static string TestDataSubdirectory => "TN70";
	}
}
