using PtxUtils;
using SIL.ObjectModel;
using System;

namespace PublishingAssistant
{
	/// <summary>
	/// All switches are read-only getters. The logging switches always return false, and the two
	/// test-data switches depend only on the local calendar day.
	/// </summary>
	public static class TestingOptions
	{
		/// <summary>Set to true to produce a lot more logging, for debugging (TestingOptions.DoLogging etc).</summary>
		public static bool DoLogging
		{
			get
			{
				// Returning a constant means turning this logging on needs a code change and
				// rebuild.
				return false;
			}
		}
		/// <summary>Copies the Javascript Logs separately into a file. Mostly we'll want them interleaved, but if there's
		/// voluminous interleaving of two processs executing it can be easier to understand with separate logs.</summary>
		public static bool DoJavaScriptLogging
		{
			get
			{
				return false;
			}
		}
		/// <summary>Should prior page and prev-page scores be displayed in logging?
		/// While in testing mode, the Matcher sometimes requires them for comparison in verifying the test with PageBlocks used to create them.
		/// These logged page scores can be used as the input data in the 'thePrevPageScores' member of a page 'until' structure.</summary>
		public static bool LogLastWords
		{
			get
			{
				return false;
			}
		}
		/// <summary>Is everything available that's used in the Nov 2025 test? If so do the test.</summary>
		public static bool TestDataDate
		{
			get
			{
				// Each clause reads DateTime.Today separately, using the machine's local date. The
				// result is true only on the two listed days of that month and year.
				if ((DateTime.Today.Year == 2025) && (DateTime.Today.Month == 11))
					if ((DateTime.Today.Day == 14) || (DateTime.Today.Day == 15))
						return true;
					else
						return false;
				else
					return false;
			}
		}
		/// <summary>If set, try 0.1 mm intervals. Data is available for Genesis.</summary>
		public static bool TestDataAllow01MM
		{
			get
			{
				// This is true only on two fixed local calendar days, so on any other date the 0.1
				// mm interval test is never attempted.
				if ((DateTime.Today.Year == 2019) && (DateTime.Today.Month == 8))
					if ((DateTime.Today.Day == 21) || (DateTime.Today.Day == 22))
						return true;
					else
						return false;
				else
					return false;
			}
		}

	}
}
