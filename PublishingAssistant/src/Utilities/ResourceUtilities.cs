/*
 * Reads strings, bitmaps and icons by name from the generated Resources manager. Images can also
 * be written out as PNG files in a temp folder, and that folder can be cleared later.
 */
using PublishingAssistant.Properties;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace PublishingAssistant.Utilities
{
	public static class ResourceUtilities
	{
		public const string ICON_RESOURCE_NAME = "PA7";

		public static string GetStringResource(string resourceName)
		{
			return Resources.ResourceManager.GetString(resourceName);
		}

		public static Bitmap GetImageResource(string resourceName)
		{
			return (Bitmap)Resources.ResourceManager.GetObject(resourceName);
		}

		public static Icon GetIconResource(string resourceName)
		{
			return (Icon)Resources.ResourceManager.GetObject(resourceName);
		}

		public static string GetImageResourcePath(string resourceName)
		{
			var imagePath = PathUtilities.GetTempImagePath(resourceName + ".png");
			// A PNG that already exists is reused rather than written again, so a file only
			// reflects a changed resource after the temp images are cleared.
			if (!File.Exists(imagePath))
				GetImageResource(resourceName).Save(imagePath);
			return imagePath;
		}

		public static void TryClearTempImages()
		{
			try
			{
				// The folder is deleted recursively. Any failure, such as a missing folder or a
				// file in use, is only traced and never thrown.
				Directory.Delete(PathUtilities.GetTempImageDirectory(), true);
			}
			catch (System.Exception)
			{
				System.Diagnostics.Trace.TraceError("The temp image directory could not be deleted.");
			}
		}
	}
}
