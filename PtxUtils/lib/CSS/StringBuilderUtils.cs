using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace PtxUtils.CSS
{
	/// <summary>Writes CSS rules into a StringBuilder.</summary>
	public static class StringBuilderUtils
	{
		/// <summary>
		/// Appends @font-face rules for the font. A font that is not among the installed families
		/// gets one rule trying its local names (plain, Regular, Normal, Bold). An installed one
		/// gets a normal rule (local names of its faces and, when found in the system font
		/// folder, the font file) and one rule each for bold, italic and bold italic.
		/// </summary>
		public static StringBuilder AppendCssFontFace(this StringBuilder sb, string fontName, IEnumerable<string> installedFamilies)
		{
			if (string.IsNullOrEmpty(fontName))
				return sb;
			if (!installedFamilies.Contains(fontName, StringComparer.OrdinalIgnoreCase))
			{
				AppendFace(sb, fontName, new[] { fontName, fontName + " Regular", fontName + " Normal", fontName + " Bold" }, null,
					"font-weight: normal;");
				return sb;
			}
			var faces = new[] { fontName, fontName + " Bold", fontName + " Italic", fontName + " Bold Italic" };
			AppendFace(sb, fontName, faces, FindFontFile(fontName), "font-weight: normal;");
			AppendFace(sb, fontName, new[] { faces[1] }, null, "font-weight: bold;");
			AppendFace(sb, fontName, new[] { faces[2] }, null, "font-style: italic;");
			AppendFace(sb, fontName, new[] { faces[3] }, null, "font-weight: bold;", "font-style: italic;");
			return sb;
		}

		/// <summary>
		/// Appends the font declarations of a rule: the family, the OpenType features (a list
		/// "tag=value,tag", in the quoting of CSS font-feature-settings) and language override when
		/// given, and the size in points.
		/// </summary>
		public static StringBuilder AppendCssFontDetails(this StringBuilder sb, string fontName, float fontSize,
			string fontFeatures = null, string language = null)
		{
			sb.Append(" font-family:\"" + fontName + "\";");
			if (!string.IsNullOrEmpty(fontFeatures))
			{
				var features = fontFeatures.Split(',').Select(f => f.Split('='))
					.Select(f => "\"" + f[0].Trim() + "\"" + (f.Length > 1 ? " " + f[1].Trim() : ""));
				sb.Append(" -moz-font-feature-settings:" + string.Join(",", features) + ";");
			}
			if (!string.IsNullOrEmpty(language))
				sb.Append(" -moz-font-language-override:\"" + language + "\";");
			sb.Append(" font-size:" + fontSize.ToString(CultureInfo.InvariantCulture) + "pt;");
			return sb;
		}

		private static void AppendFace(StringBuilder sb, string family, IEnumerable<string> localNames, string file, params string[] properties)
		{
			var sources = localNames.Select(n => "local(\"" + n + "\")").ToList();
			if (file != null)
				sources.Add("url(\"file:///" + file.Replace('\\', '/').TrimStart('/') + "\")");
			sb.AppendLine("@font-face {");
			sb.AppendLine("    font-family: \"" + family + "\";");
			sb.AppendLine("    src: " + string.Join(", ", sources) + ";");
			foreach (var property in properties)
				sb.AppendLine("    " + property);
			sb.AppendLine("}");
		}

		private static string FindFontFile(string fontName)
		{
			var folder = Environment.GetFolderPath(Environment.SpecialFolder.Fonts);
			if (string.IsNullOrEmpty(folder) || !Directory.Exists(folder))
				return null;
			var wanted = fontName.Replace(" ", "");
			return Directory.GetFiles(folder).FirstOrDefault(f =>
				string.Equals(Path.GetFileNameWithoutExtension(f), wanted, StringComparison.OrdinalIgnoreCase) &&
				(f.EndsWith(".ttf", StringComparison.OrdinalIgnoreCase) || f.EndsWith(".otf", StringComparison.OrdinalIgnoreCase)));
		}
	}
}
