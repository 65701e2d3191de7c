/*
 * Turns web addresses and resource-scheme links in comment text into HTML anchor tags whose href
 * uses an openbrowser: scheme, and tests whether a string contains such an address. One compiled
 * regex serves both jobs. Ordinary links show a shortened, encoded address as their text, while
 * ref.ly and resource-scheme matches show a fixed label.
 */
using System;
using System.Net;
using System.Text.RegularExpressions;

namespace Paratext.Base.ProjectComments
{
	public static class UrlLinksHelper
	{
		static readonly Regex regex = new Regex(
			@"(((https?|ftp):\/\/|www\.)([a-zA-Z0-9\-.-:]{1,})\.[0-9a-zA-Z?;:%~&#~$=\-_\.\/]{2,}(?<!\.))|((libronixdls|logos[0-9]|logosres):([a-zA-Z0-9\-\.\?\,\'\/\\\+&|%\$#_:~;=@]*))",
		RegexOptions.Compiled | RegexOptions.IgnoreCase);

		static string ShortenUrl(string url, int max)
		{
			var prefixIndex = url.IndexOf("://", StringComparison.Ordinal);
			if (prefixIndex > -1)
				url = url.Substring(prefixIndex + 3);

			if (url.Length <= max)
				return url;
			var slash1 = url.IndexOf("/", StringComparison.Ordinal) + 1;
			var slash2 = url.LastIndexOf("/", StringComparison.Ordinal);
			// Replaces the text between the first and last slash with "...", so
			// "example.org/aa/bb/cc/page.htm" becomes "example.org/.../page.htm". With fewer than
			// two slashes nothing changes, and the result can still exceed max.
			if (slash1 < slash2)
				url = url.Replace(url.Substring(slash1, slash2 - slash1), "...");

			return url;
		}

		public static string CreateScriptureLinks(string commentText)
		{
			if (string.IsNullOrEmpty(commentText))
			{
				return commentText;
			}

			// Process matches in reverse order
			var matchCollection = regex.Matches(commentText);
			// Going from the last match backwards keeps earlier match indexes valid as later text
			// grows into markup.
			for (var i = matchCollection.Count - 1; i >= 0; i--)
			{
				var match = matchCollection[i];
				var encodedValue = WebUtility.HtmlEncode(match.Value);
				var urlWithProtocol = (!match.Value.Contains("://")) ? "http://" : string.Empty;
				var cssClass = "link cancelselect browser";
				if (match.Value.StartsWith("https://ref.ly", StringComparison.OrdinalIgnoreCase)
					|| match.Value.StartsWith("logos", StringComparison.OrdinalIgnoreCase)
					|| match.Value.StartsWith("libronix", StringComparison.OrdinalIgnoreCase)
				)
				{
					// These links keep the matched value unprefixed.
					urlWithProtocol = string.Empty;
					cssClass += " logos-link";
					var text = "Open in Logos";
					if (match.Value.StartsWith("libronix", StringComparison.OrdinalIgnoreCase))
						text = "Open in Libronix";
					commentText = commentText.Substring(0, match.Index)
						+ String.Format(
							"<a href='openbrowser:{0}{1}' title='{0}{1}' class='{2}'>{3}</a>",
							urlWithProtocol,
							encodedValue,
							cssClass,
							text
						)
						+ commentText.Substring(match.Index + match.Length);
				}
				else
				{
					commentText = commentText.Substring(0, match.Index)
						+ String.Format(
							"<a href='openbrowser:{0}{1}' title='{0}{1}' class='{2}'>{3}</a>",
							urlWithProtocol,
							encodedValue,
							cssClass,
							WebUtility.HtmlEncode(ShortenUrl(match.Value, 20))
						)
						+ commentText.Substring(match.Index + match.Length);
				}
			}
			return commentText;
		}

		public static bool IsExternalLink(string url)
		{
			if (string.IsNullOrEmpty(url))
			{
				return false;
			}
			// True when any part of the string matches, not only the whole string.
			var matchCollection = regex.Matches(url);
			return matchCollection.Count > 0;
		}
	}
}
