using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;

namespace PublishingAssistant.Utilities
{
	public static class ResourceUtilities
	{
		public static string GetStringResource(string resourceName)
		{
			return Properties.Resources.ResourceManager.GetString(resourceName);
		}
		public static Bitmap GetImageResource(string resourceName)
		{
			return (Bitmap)Properties.Resources.ResourceManager.GetObject(resourceName);
		}
		public static Icon GetIconResource(string resourceName)
		{
			return (Icon)Properties.Resources.ResourceManager.GetObject(resourceName);
		}

		/// <summary>
		/// Writes the resource out once as a PNG under the temp image folder and reuses the
		/// existing file afterwards.
		/// </summary>
		public static string GetImageResourcePath(string resourceName)
		{
			string path = PathUtilities.GetTempImagePath(resourceName + ".png");
			if (!File.Exists(path))
			{
				//InDesign requires a path
				GetImageResource(resourceName).Save(path);
			}
			return path;
		}
		/// <summary>Clears the temp images folder if needed</summary>
		public static void TryClearTempImages()
		{
			try
			{
				// Recursive delete of the whole temp image folder. Any image path handed out
				// before now points to a missing file until it is requested again.
				Directory.Delete(PathUtilities.GetTempImagePath(), true);
			}
			catch (Exception)
			{
				// Exceptions will occur if the temp folder doesn't exist or may be in use still
				// We can just let InDesign overwrite it next time. 
				Trace.TraceError("The temp image directory could not be deleted.");
			}
		}

	}

}
