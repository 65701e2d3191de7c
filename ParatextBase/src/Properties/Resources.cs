/*
 * Gives typed access to bitmaps stored by name in the assembly's Resources resource set, looked up
 * for Culture, which when null means the current UI culture.
 */
using System.Drawing;
using System.Globalization;
using System.Resources;

namespace Paratext.Base.Properties
{
	/// <summary>The images of the library (Properties/Resources.resx).</summary>
	internal static class Resources
	{
		private static ResourceManager resourceManager;

		/// <summary>
		/// The manager is created on first use and reused for every later lookup.
		/// </summary>
		internal static ResourceManager ResourceManager =>
			resourceManager ?? (resourceManager = new ResourceManager("Paratext.Base.Properties.Resources", typeof(Resources).Assembly));

		internal static CultureInfo Culture { get; set; }

		internal static Bitmap GlobalNote => (Bitmap)ResourceManager.GetObject("GlobalNote", Culture);

		internal static Bitmap SubmittedAsGlobalNote => (Bitmap)ResourceManager.GetObject("SubmittedAsGlobalNote", Culture);

		internal static Bitmap SendReceive => (Bitmap)ResourceManager.GetObject("SendReceive", Culture);
	}
}
