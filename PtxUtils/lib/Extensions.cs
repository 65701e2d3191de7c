using System;
using System.Configuration;
using System.IO;

namespace PtxUtils.Extensions
{
	public static class SettingsExtensions
	{
		/// <summary>Saves the settings; a failure to write them is logged, not thrown.</summary>
		public static void SafeSave(this ApplicationSettingsBase settings)
		{
			try
			{
				settings.Save();
			}
			catch (Exception e) when (e is ConfigurationException || e is IOException || e is UnauthorizedAccessException)
			{
				ErrorUtils.LogException(e, "Settings not saved");
			}
		}
	}
}
