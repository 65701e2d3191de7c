using System;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;

namespace PtxUtils
{
	/// <summary>Text helpers: HTML escaping, hashing, searching and cleaning of strings.</summary>
	public static class StringUtils
	{
		public static bool Contains(string text, char c) => text != null && text.IndexOf(c) >= 0;

		public static bool StartsWith(string text, char c) => !string.IsNullOrEmpty(text) && text[0] == c;

		public static bool EndsWith(this string text, char c) => !string.IsNullOrEmpty(text) && text[text.Length - 1] == c;

		/// <summary>Escapes &amp;, &lt;, &gt; and double quotes, and the apostrophe (as &amp;#39;) when includeApos.</summary>
		public static string EscapeHtml(this string text, bool includeApos = false)
		{
			if (string.IsNullOrEmpty(text))
				return text;
			var result = text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("\"", "&quot;");
			return includeApos ? result.Replace("'", "&#39;") : result;
		}

		/// <summary>Reverses EscapeHtml; with unescapeNbsp, "&amp;nbsp;" becomes a no-break space too.</summary>
		public static string UnescapeHtml(string text, bool includeApos, bool unescapeNbsp)
		{
			if (string.IsNullOrEmpty(text))
				return text;
			if (includeApos)
				text = text.Replace("&#39;", "'").Replace("&apos;", "'");
			if (unescapeNbsp)
				text = text.Replace("&nbsp;", "\u00A0");
			return text.Replace("&quot;", "\"").Replace("&gt;", ">").Replace("&lt;", "<").Replace("&amp;", "&");
		}

		/// <summary>Writes no-break spaces as &amp;nbsp; and drops script elements.</summary>
		public static string SanitizeHtml(string html)
		{
			if (html == null)
				return null;
			html = Regex.Replace(html, @"<script\b[^>]*>.*?</script\s*>", "", RegexOptions.IgnoreCase | RegexOptions.Singleline);
			return html.Replace("\u00A0", "&nbsp;");
		}

		/// <summary>True when url names the page; query is the text after '?' ("" when none).</summary>
		public static bool ParseUrl(string url, string page, out string query)
		{
			query = string.Empty;
			if (string.IsNullOrEmpty(url))
				return false;
			int questionMark = url.IndexOf('?');
			string path = questionMark < 0 ? url : url.Substring(0, questionMark);
			if (!path.EndsWith("/" + page, StringComparison.OrdinalIgnoreCase) && !path.Equals(page, StringComparison.OrdinalIgnoreCase))
				return false;
			if (questionMark >= 0)
				query = url.Substring(questionMark + 1);
			return true;
		}

		/// <summary>Collapses each run of white space to one space and trims the ends.</summary>
		public static string NormalizeSpaces(string text)
		{
			return text == null ? null : Regex.Replace(text, @"\s+", " ").Trim();
		}

		/// <summary>Trims white space and zero-width characters (BOM, zero-width space) from both ends.</summary>
		public static string TrimOld(this string text)
		{
			if (text == null)
				return null;
			int start = 0, end = text.Length;
			while (start < end && IsTrimmable(text[start]))
				start++;
			while (end > start && IsTrimmable(text[end - 1]))
				end--;
			return text.Substring(start, end - start);
		}

		private static bool IsTrimmable(char c) => char.IsWhiteSpace(c) || c == '\uFEFF' || c == '\u200B';

		/// <summary>The substring clamped to the bounds of the text.</summary>
		public static string SafeSubstring(string text, int start, int length)
		{
			if (string.IsNullOrEmpty(text) || start >= text.Length || length <= 0)
				return string.Empty;
			start = Math.Max(0, start);
			return text.Substring(start, Math.Min(length, text.Length - start));
		}

		/// <summary>Drops control characters other than tab, carriage return and line feed.</summary>
		public static string RemoveInvalidCharacters(string text)
		{
			if (text == null)
				return null;
			return new string(text.Where(c => !char.IsControl(c) || c == '\t' || c == '\r' || c == '\n').ToArray());
		}

		/// <summary>Replaces each \uXXXX escape by the character.</summary>
		public static string ReplaceUnicodeEscapeCharacters(string text)
		{
			if (text == null)
				return null;
			return Regex.Replace(text, @"\\u([0-9a-fA-F]{4})", m => ((char)int.Parse(m.Groups[1].Value, NumberStyles.HexNumber)).ToString());
		}

		/// <summary>Replaces each &lt;XXXX&gt; (four hex digits) by the character.</summary>
		public static string ReplaceAngleBracketCharacters(this string text)
		{
			if (text == null)
				return null;
			return Regex.Replace(text, "<([0-9a-fA-F]{4})>", m => ((char)int.Parse(m.Groups[1].Value, NumberStyles.HexNumber)).ToString());
		}

		private static readonly Regex emailRegex = new Regex(@"^[^@\s]+@[^@\s]+\.[^@\s.]+$");

		public static bool IsValidEmail(string email) => !string.IsNullOrEmpty(email) && emailRegex.IsMatch(email.Trim());

		/// <summary>The number of single-character insertions, deletions and changes that turn a into b.</summary>
		public static int LevenshteinDistance(string a, string b)
		{
			a = a ?? "";
			b = b ?? "";
			var previous = Enumerable.Range(0, b.Length + 1).ToArray();
			for (int i = 1; i <= a.Length; i++)
			{
				var current = new int[b.Length + 1];
				current[0] = i;
				for (int j = 1; j <= b.Length; j++)
				{
					int cost = a[i - 1] == b[j - 1] ? 0 : 1;
					current[j] = Math.Min(Math.Min(current[j - 1] + 1, previous[j] + 1), previous[j - 1] + cost);
				}
				previous = current;
			}
			return previous[b.Length];
		}

		/// <summary>The MD5 hash of the text (UTF-8) in Base64.</summary>
		public static string FindHashBase64(this string text)
		{
			using (var md5 = MD5.Create())
				return Convert.ToBase64String(md5.ComputeHash(Encoding.UTF8.GetBytes(text ?? "")));
		}

		/// <summary>The MD5 hash of the text (UTF-8) as lower-case hex, cut to length characters.</summary>
		public static string FindHashHex(this string text, int length = 32)
		{
			using (var md5 = MD5.Create())
			{
				var hex = string.Concat(md5.ComputeHash(Encoding.UTF8.GetBytes(text ?? "")).Select(b => b.ToString("x2")));
				return hex.Substring(0, Math.Min(length, hex.Length));
			}
		}

		/// <summary>
		/// Text made safe for file names and server paths: letters, digits and ()-# stay, a space
		/// becomes '_', every other character becomes '.' and four hex digits.
		/// </summary>
		public static string ToSafeText(string text)
		{
			var sb = new StringBuilder();
			foreach (char c in text ?? "")
			{
				if (c < 128 && (char.IsLetterOrDigit(c) || "()-#".IndexOf(c) >= 0))
					sb.Append(c);
				else if (c == ' ')
					sb.Append('_');
				else
					sb.Append('.').Append(((int)c).ToString("x4"));
			}
			return sb.ToString();
		}

		/// <summary>Reverses ToSafeText.</summary>
		public static string ToUnsafeText(string safeText)
		{
			if (safeText == null)
				return null;
			var sb = new StringBuilder();
			for (int i = 0; i < safeText.Length; i++)
			{
				char c = safeText[i];
				if (c == '_')
					sb.Append(' ');
				else if (c == '.' && i + 4 < safeText.Length &&
					int.TryParse(safeText.Substring(i + 1, 4), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out int code))
				{
					sb.Append((char)code);
					i += 4;
				}
				else
					sb.Append(c);
			}
			return sb.ToString();
		}

		/// <summary>Encrypts the text with a key made from the password (AES); Base64 of the result.</summary>
		public static string EncryptStringToBase64(string text, string password)
		{
			if (string.IsNullOrEmpty(text))
				return string.Empty;
			using (var aes = CreateAes(password))
			using (var encryptor = aes.CreateEncryptor())
			{
				var bytes = Encoding.UTF8.GetBytes(text);
				return Convert.ToBase64String(encryptor.TransformFinalBlock(bytes, 0, bytes.Length));
			}
		}

		/// <summary>Reverses EncryptStringToBase64 ("" gives "").</summary>
		public static string DecryptStringFromBase64(string base64, string password)
		{
			if (string.IsNullOrEmpty(base64))
				return string.Empty;
			using (var aes = CreateAes(password))
			using (var decryptor = aes.CreateDecryptor())
			{
				var bytes = Convert.FromBase64String(base64);
				return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(bytes, 0, bytes.Length));
			}
		}

		private static Aes CreateAes(string password)
		{
			var aes = Aes.Create();
			using (var derive = new Rfc2898DeriveBytes(password ?? "", Encoding.UTF8.GetBytes("PtxUtils.StringUtils"), 1000))
			{
				aes.Key = derive.GetBytes(32);
				aes.IV = derive.GetBytes(16);
			}
			return aes;
		}

		/// <summary>
		/// Finds where a selection lies in a text that may have changed since the selection was
		/// made, from the text before it, the selected text and the text after it. The search
		/// takes the match closest to offset, trying the whole context first and then shorter
		/// parts. offset becomes the start of the selection and matchPoint its end (both the
		/// point where it was, when only a context matched). False, leaving both at offset, when
		/// nothing matches.
		/// </summary>
		public static bool MatchContexts(string text, string contextBefore, string selection, string contextAfter,
			string ignored, ref int offset, out int matchPoint)
		{
			text = text ?? "";
			contextBefore = contextBefore ?? "";
			selection = selection ?? "";
			contextAfter = contextAfter ?? "";
			// (searched text, where the selection starts in it, selection length kept)
			var tries = new[]
			{
				Tuple.Create(contextBefore + selection + contextAfter, contextBefore.Length, selection.Length),
				Tuple.Create(contextBefore + selection, contextBefore.Length, selection.Length),
				Tuple.Create(selection + contextAfter, 0, selection.Length),
				Tuple.Create(contextBefore, contextBefore.Length, 0),
				Tuple.Create(contextAfter, 0, 0)
			};
			foreach (var attempt in tries)
			{
				if (attempt.Item1.Length == 0)
					continue;
				int found = ClosestIndexOf(text, attempt.Item1, offset);
				if (found < 0)
					continue;
				offset = found + attempt.Item2;
				matchPoint = offset + attempt.Item3;
				return true;
			}
			matchPoint = offset;
			return false;
		}

		private static int ClosestIndexOf(string text, string value, int near)
		{
			int best = -1;
			for (int i = text.IndexOf(value, StringComparison.Ordinal); i >= 0; i = text.IndexOf(value, i + 1, StringComparison.Ordinal))
			{
				if (best < 0 || Math.Abs(i - near) < Math.Abs(best - near))
					best = i;
				if (i + 1 >= text.Length)
					break;
			}
			return best;
		}

		/// <summary>HTML-decodes the text (all named and numeric entities).</summary>
		public static string DecodeHtml(string text) => WebUtility.HtmlDecode(text);
	}
}
