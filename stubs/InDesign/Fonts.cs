// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Text;
using System.Linq;

namespace InDesign
{
	/// <summary>The application's fonts are the fonts installed on this machine (regular, bold, italic of each family).</summary>
	public partial class Fonts
	{
		private bool filled;

		internal override IList<Font> Items
		{
			get
			{
				if (!filled && Owner is Application)
				{
					filled = true;
					using (var installed = new InstalledFontCollection())
					{
						foreach (var family in installed.Families)
						{
							foreach (var style in new[] { FontStyle.Regular, FontStyle.Bold, FontStyle.Italic })
							{
								if (family.IsStyleAvailable(style))
									AddNew(Font.Installed(family.Name, style == FontStyle.Regular ? "Regular" : style.ToString()));
							}
						}
					}
				}
				return base.Items;
			}
		}
	}

	public partial class Font
	{
		/// <summary>A font of the machine, named as the host names fonts: family, tab, style.</summary>
		internal static Font Installed(string family, string style)
		{
			var font = new Font();
			font.Set(family + "\t" + style, nameof(Name));
			font.Set(family, nameof(FontFamily));
			font.Set(style, nameof(FontStyleName));
			font.Set(family + " " + style, nameof(FullName));
			font.Set(idFontStatus.idInstalled, nameof(Status));
			return font;
		}
	}
}
