using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.CompilerServices;

namespace PtxUtils.UI
{
	public static class ImageUtils
	{
		private static readonly ConditionalWeakTable<Image, string> pngBase64 = new ConditionalWeakTable<Image, string>();

		/// <summary>
		/// The image as a PNG file in base64 (for a data: URL). The text is kept for as long as the
		/// image lives, so an image shown again and again is encoded once.
		/// </summary>
		public static string ConvertImageToPngBase64StringCached(Image image)
		{
			return pngBase64.GetValue(image, i =>
			{
				using (var stream = new MemoryStream())
				{
					i.Save(stream, ImageFormat.Png);
					return Convert.ToBase64String(stream.ToArray());
				}
			});
		}
	}
}
