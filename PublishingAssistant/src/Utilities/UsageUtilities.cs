using Paratext.Base;
using PtxUtils;
using NetLoc;
using Paratext.Data;
using Paratext.Data.ProjectComments;
using Paratext.Data.ProjectSettingsAccess;
using Paratext.Data.Users;
using SIL.Extensions;
using SIL.Scripture;

namespace PublishingAssistant.Utilities
{
	public static class UsageUtilities
	{
		/// <summary>
		/// Track project usage, as we often have very few projects
		/// in the log for whom users are requesting training
		/// </summary>
		/// <param name="jobType"></param>
		/// <param name="project1"></param>
		/// <param name="project2"></param>
		/// <param name="action"></param>
		/// <param name="bookID"></param>
		public static void TrackProjectUsage(string jobType, ScrText project1, ScrText project2, string action,
			string bookID)
		{
			var project1correctedJobType = jobType;
			if (jobType == "Custom")
			{
				if (project1.Settings.IsStudyBible)
				{
					project1correctedJobType = "Custom-Study";
				}
				else
				{
					project1correctedJobType = "Custom-Standard";
				}
			}

			// The bookID must be a known book code.
			bool isCanonical = Canon.IsCanonical(Canon.BookIdToNumber(bookID));

			// Builds the usage record as release and region; job type; primary project id;
			// secondary project id, or empty; canonical flag. Its field order is kept the same for
			// every record.
			var ver = PAGlobal.IDVersion?.ReleaseName + PAGlobal.IDVersion?.RegionKey + ";";
			ver += project1correctedJobType + ";";
			ver += PAProjectSettings.GetOriginalProjectGuid(project1).Id + ";";
			// Without a secondary project the field is left empty, but its separator is still
			// written so the fields stay in the same positions.
			if (project2 != null)
				ver += PAProjectSettings.GetOriginalProjectGuid(project2).Id;
			ver += ";";
			ver += isCanonical ? "True" : "False";
			UsageTracker.TrackUsage("V0+", ver, action);
		}

		/// <summary>
		/// Track project usage, as we often have very few projects
		/// in the log for whom users are requesting training
		/// </summary>
		/// <param name="preferences"></param>
		/// <param name="action"></param>
		public static void TrackProjectUsage(PADocPreferences preferences, string action)
		{
			var bookID = preferences.BookId;
			// Diglot takes precedence over StudyBible when both are set.
			if (preferences.Diglot)
			{
				TrackProjectUsage("Diglot", preferences.ScrText,
					ScrTextCollection.GetById(HexId.FromStr(preferences.DiglotSecondaryProjectGuid)), action,
					bookID);
			}
			else if (preferences.StudyBible)
			{
				TrackProjectUsage("Custom", preferences.ScrText, null, action, bookID);
			}
			else
			{
				TrackProjectUsage("Basic", preferences.ScrText, null, action, bookID);
			}
		}
	}
}
