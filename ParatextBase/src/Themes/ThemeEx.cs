using System.Drawing;
using System.IO;
using Paratext.Data.Themes;

namespace Paratext.Base.Themes
{
	/// <summary>
	/// Gives the colours and images of a theme as WinForms objects.
	/// </summary>
	public static class ThemeEx
	{
		public static Color GetColor(Theme theme, string colorName)
		{
			return theme.GetColor(colorName);
		}

		/// <summary>
		/// Loads the theme's image of the given name; a blank 16x16 image stands in when the theme
		/// has no file for it.
		/// </summary>
		/// <param name="theme">the theme</param>
		/// <param name="imageName">the image's name in the theme</param>
		/// <param name="scaleForDpi">whether the image is enlarged for a screen above 96 dpi</param>
		public static Image GetImage(Theme theme, string imageName, bool scaleForDpi = true)
		{
			string path = theme.GetImagePath(imageName);
			Image image = !string.IsNullOrEmpty(path) && File.Exists(path)
				? Image.FromStream(new MemoryStream(File.ReadAllBytes(path)))
				: new Bitmap(16, 16);
			if (!scaleForDpi)
				return image;
			using (var graphics = Graphics.FromHwnd(System.IntPtr.Zero))
			{
				if (graphics.DpiX <= 96)
					return image;
				var size = new Size((int)(image.Width * graphics.DpiX / 96), (int)(image.Height * graphics.DpiY / 96));
				return new Bitmap(image, size);
			}
		}
	}
}
