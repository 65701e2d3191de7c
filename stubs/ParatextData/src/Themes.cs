// Replacement of outside code: the light and dark colour themes, written from the callers in this repo
// (005 ThemeEx, WinformsTheme, WindowManagerHelper, MegaMenu, DiffViewSource, CommentEditorForm, ...).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Text.RegularExpressions;

namespace Paratext.Data.Themes
{
	/// <summary>
	/// A set of colours by name (text_normal, line_blue, background_window, ...) and of images kept in the
	/// theme's folder (Themes/&lt;name&gt;/&lt;image&gt;.png beside the program).
	/// </summary>
	public class Theme
	{
		private readonly Dictionary<string, Color> colors;

		private Theme(string name, Dictionary<string, Color> colors)
		{
			Name = name;
			this.colors = colors;
		}

		public string Name { get; }

		public static Theme Light { get; } = new Theme("Light", new Dictionary<string, Color>
		{
			["text_normal"] = Color.FromArgb(0x20, 0x20, 0x20),
			["text_dimmed"] = Color.FromArgb(0x80, 0x80, 0x80),
			["text_warning"] = Color.FromArgb(0xC0, 0x30, 0x00),
			["line_blue"] = Color.FromArgb(0x1E, 0x78, 0xD2),
			["line_darker_gray"] = Color.FromArgb(0xA0, 0xA0, 0xA0),
			["background_window"] = Color.FromArgb(0xFF, 0xFF, 0xFF),
			["background_light_gray"] = Color.FromArgb(0xF0, 0xF0, 0xF0),
			["background_dark_gray"] = Color.FromArgb(0xD0, 0xD0, 0xD0),
			["background_light_green"] = Color.FromArgb(0xDF, 0xF5, 0xDC),
			["background_orange"] = Color.FromArgb(0xFF, 0xD8, 0xA8),
			["background_text_new"] = Color.FromArgb(0xCC, 0xF2, 0xCC),
			["background_text_new_hc"] = Color.FromArgb(0x7F, 0xE0, 0x7F),
			["background_text_deleted"] = Color.FromArgb(0xF8, 0xCC, 0xCC),
			["background_text_deleted_hc"] = Color.FromArgb(0xF0, 0x80, 0x80),
		});

		public static Theme Dark { get; } = new Theme("Dark", new Dictionary<string, Color>
		{
			["text_normal"] = Color.FromArgb(0xE8, 0xE8, 0xE8),
			["text_dimmed"] = Color.FromArgb(0x98, 0x98, 0x98),
			["text_warning"] = Color.FromArgb(0xFF, 0x8C, 0x50),
			["line_blue"] = Color.FromArgb(0x4A, 0x9C, 0xF0),
			["line_darker_gray"] = Color.FromArgb(0x60, 0x60, 0x60),
			["background_window"] = Color.FromArgb(0x1E, 0x1E, 0x1E),
			["background_light_gray"] = Color.FromArgb(0x30, 0x30, 0x30),
			["background_dark_gray"] = Color.FromArgb(0x48, 0x48, 0x48),
			["background_light_green"] = Color.FromArgb(0x24, 0x44, 0x24),
			["background_orange"] = Color.FromArgb(0x5C, 0x3C, 0x10),
			["background_text_new"] = Color.FromArgb(0x1F, 0x4A, 0x1F),
			["background_text_new_hc"] = Color.FromArgb(0x2E, 0x7D, 0x2E),
			["background_text_deleted"] = Color.FromArgb(0x5A, 0x1F, 0x1F),
			["background_text_deleted_hc"] = Color.FromArgb(0x9A, 0x2E, 0x2E),
		});

		private static Theme current = Light;

		/// <summary>The theme the screens use (the light one until the program chooses).</summary>
		public static Theme Current
		{
			get => current;
			set => current = value ?? Light;
		}

		/// <summary>The colour of that name; Color.Empty when the theme has none.</summary>
		public Color GetColor(string colorName) =>
			colorName != null && colors.TryGetValue(colorName, out var color) ? color : Color.Empty;

		/// <summary>The file of the theme's image of that name; null when the theme has no file for it.</summary>
		public string GetImagePath(string imageName)
		{
			string path = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Themes", Name, imageName + ".png");
			return File.Exists(path) ? path : null;
		}

		private static readonly Regex colorToken = new Regex(@"\(color:([a-z0-9_]+)\)", RegexOptions.CultureInvariant);

		/// <summary>
		/// Puts the theme's colours in place of the "(color:name)" tokens of a style sheet: as "#rrggbb" when
		/// cssHexColors is set, else as "rgb(r, g, b)". Tokens of unknown colours are left as they are.
		/// </summary>
		public string ReplaceTokens(string text, bool cssHexColors)
		{
			return colorToken.Replace(text ?? "", m =>
			{
				if (!colors.TryGetValue(m.Groups[1].Value, out var c))
					return m.Value;
				return cssHexColors ? $"#{c.R:x2}{c.G:x2}{c.B:x2}" : $"rgb({c.R}, {c.G}, {c.B})";
			});
		}
	}
}
