using System.Collections.Generic;
using System.Text;
using PtxUtils.CSS;

namespace PtxUtils
{
	/// <summary>Makes the CSS that shows text in a language with that language's font and direction.</summary>
	public static class CSSCreator
	{
		/// <summary>
		/// The @font-face rules of the font and a rule for the elements marked with the language
		/// (lang attribute): its font, size in points and, when it is written right to left, its
		/// direction. As the default language, the rule also applies to the body; important marks
		/// the declarations !important, so they win over the page's other rules.
		/// </summary>
		public static string CreateCssForLanguage(string languageId, string fontName, float fontSize, bool rightToLeft,
			IEnumerable<string> installedFamilies, bool isDefaultLanguage, bool important)
		{
			var sb = new StringBuilder();
			sb.AppendCssFontFace(fontName, installedFamilies);
			sb.Append((isDefaultLanguage ? "body, " : "") + "[lang='" + languageId + "'] {");
			var declarations = new StringBuilder().AppendCssFontDetails(fontName, fontSize);
			if (rightToLeft)
				declarations.Append(" direction:rtl; text-align:right;");
			sb.Append(important ? declarations.Replace(";", " !important;").ToString() : declarations.ToString());
			sb.AppendLine(" }");
			return sb.ToString();
		}
	}
}
