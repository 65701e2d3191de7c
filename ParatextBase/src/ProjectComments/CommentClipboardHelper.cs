/*
 * Puts comment threads on the clipboard both as HTML in the Windows clipboard HTML format and as
 * plain text. GetHtml renders each thread as the verse reference, the selected text and every
 * comment that has text. It hands each comment body to AppendContentAsHtml, and ReplaceLanguage
 * and GetLanguageStyle turn lang attributes into inline font styles. Copy sanitizes and joins the
 * threads, wraps them in a header, fills in the header's byte offsets once the whole string is
 * built, and derives the plain text with ConvertHtmlToText.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;
using Paratext.Data.Languages;
using Paratext.Data.ProjectComments;
using Paratext.InternalShared.ProjectComments;
using PtxUtils;

namespace Paratext.Base.ProjectComments
{
	public static class CommentClipboardHelper
	{
		/// <summary>
		/// Matches only single-quoted lang attributes and captures their value as the group lng.
		/// </summary>
		private static readonly Regex langRegex = new Regex("lang='(?<lng>([^']+))'", RegexOptions.Compiled);

		public static void Copy(IEnumerable<CommentThread> threadsToCopy)
		{
			var dataHeader = new StringBuilder();
			var plainText = new StringBuilder();

			dataHeader.AppendLine("Version:0.9");
			// Each placeholder is nine characters and is later replaced with a nine-digit D9
			// number, so the replacement never changes any length and the offsets measured before
			// it stay correct.
			dataHeader.AppendLine("StartHTML:00000000A");
			dataHeader.AppendLine("EndHTML:00000000B");
			dataHeader.AppendLine("StartFragment:00000000C");
			dataHeader.AppendLine("EndFragment:00000000D");
			dataHeader.AppendLine("<!DOCTYPE HTML PUBLIC \"-//W3C//DTD HTML 4.0  Transitional//EN\">");
			dataHeader.Append("<html><body><!--StartFragment-->");
			var content = new StringBuilder();
			foreach (var thread in threadsToCopy)
			{
				var html = GetHtml(thread);
				content.Append(StringUtils.SanitizeHtml(html));
				plainText.Append(ConvertHtmlToText(html));
			}
			dataHeader.Append(content.ToString());
			dataHeader.Append("<!--EndFragment--></body></html>");

			// Reading the UTF-8 bytes back as ISO-8859-1 turns each byte into exactly one
			// character, so IndexOf yields byte offsets, which the header requires; for example an
			// 'é' counts as 2, shifting every later offset by one more than in the .NET string.
			string utf8 = Encoding.GetEncoding("ISO-8859-1").GetString(Encoding.UTF8.GetBytes(dataHeader.ToString()));
			dataHeader.Replace("00000000A", (utf8.IndexOf("<html>") + "<html>".Length).ToString("D9"));
			dataHeader.Replace("00000000B", utf8.IndexOf("</html>").ToString("D9"));
			dataHeader.Replace("00000000C", (utf8.IndexOf("<!--StartFragment-->") + "<!--StartFragment-->".Length).ToString("D9"));
			dataHeader.Replace("00000000D", utf8.IndexOf("<!--EndFragment-->").ToString("D9"));

			var mixedData = new DataObject();
			mixedData.SetText(dataHeader.ToString(), TextDataFormat.Html);
			// The plain-text format is added only when the text is non-empty after trimming; the
			// HTML format is always set.
			string text = plainText.ToString().Trim();
			if (text.Length > 0)
				mixedData.SetText(text);

			ParatextUtils.CopyToClipboard(mixedData);
		}

		static private string ConvertHtmlToText(string html)
		{
			// Opening p tags become line breaks before all other tags are stripped, and &amp; is
			// decoded last so that "&amp;lt;" yields "&lt;" rather than "<".
			string result = Regex.Replace(html, @"<p[^>]*>", Environment.NewLine);
			result = Regex.Replace(result, @"<[^>]*>", string.Empty);
			result = Regex.Replace(result, @"&gt;", ">");
			result = Regex.Replace(result, @"&lt;", "<");
			result = Regex.Replace(result, @"&quot;", "\"");
			result = Regex.Replace(result, @"&amp;", "&");

			return result;
		}

		[PtxUtils.StringMethods.RequiresNonVernacularQuotes]
		static private string GetHtml(CommentThread thread)
		{
			var projectQuote = thread.ScrText;
			var content = new StringBuilder();
			bool isConflictNote = thread.Type == NoteType.Conflict;

			// first the verse and the conversation
			content.AppendFormat(@"<p>{0}</p><p>{1}", '\u00A0', thread.VerseRef);
			// Conflict notes omit the selected text; a right-to-left language gets its own
			// right-aligned paragraph, while other languages follow the reference inline in a
			// styled span.
			if (!isConflictNote)
			{
				var langStyle = GetLanguageStyle(projectQuote.Language);

				if (projectQuote.Language.RightToLeft)
					content.AppendFormat(@"</p><p align=""right"" dir=""rtl"" {0}>{1}", langStyle,
						thread.ScriptureSelection.SelectedText);

				else
					content.AppendFormat(@" <span {0}>{1}</span>", langStyle,
						thread.ScriptureSelection.SelectedText);
			}

			content.Append(@"</p>");

			for(int commentIndex = 0; commentIndex < thread.Comments.Count; commentIndex++)
			{
				var comment = thread.Comments[commentIndex];
				// Comments without text are skipped, except in conflict notes; since first depends
				// on index 0, skipping comment 0 means no comment shows the assigned user.
				if (isConflictNote || comment.Contents != null && !string.IsNullOrEmpty(PtxUtils.StringUtils.TrimOld(comment.Contents.InnerText)))
				{
					var first = commentIndex == 0;
					// Consultant notes get no author and date line.
					if (!thread.IsConsultantNote)
					{
						content.AppendFormat("<p>{0} {1:yyyy-MM-dd}", comment.User, comment.DateTime);
						if (first)
							content.AppendFormat(" &gt;{0}", Paratext.Data.ProjectComments.Filters.UserFilter.GetLocalizedUsername(thread.AssignedUser));

						content.Append(@"</p>");
					}

					// The first comment of a conflict note shows the conflict message, then the
					// accepted change if there is one, then its own contents as the rejected
					// change.
					if (first && isConflictNote)
					{
						content.AppendFormat(@"<p>{0}</p>", CommentHtmlBuilder.ConflictMessage(comment));
						if (comment.AcceptedChangeXml != null)
						{
							content.AppendFormat("<p>{0}</p>", CommentHtmlBuilderUI.conflictAcceptedChangesStr);
							AppendContentAsHtml(content, thread, comment.AcceptedChangeXml, comment, projectQuote.Settings, true, true);
						}

						content.AppendFormat(@"<p>{0}</p>", CommentHtmlBuilderUI.conflictRejectedChangesStr);
						AppendContentAsHtml(content, thread, comment.Contents, comment, projectQuote.Settings, true, true);
					}
					else
					{
						AppendContentAsHtml(content, thread, comment.Contents, comment, projectQuote.Settings, first, isConflictNote);
					}
				}
			}
			return content.ToString();
		}

		private static void AppendContentAsHtml(StringBuilder strBldr, CommentThread thread,
			XmlNode node, Comment comment, Paratext.Data.ProjectSettingsAccess.ProjectSettings settings, bool isFirstComment, bool isConflictNote)
		{
			var commentHtml = CommentHtmlBuilderUI.ConvertContentToHtml(node, null, thread, comment, settings,
				isFirstComment, isFirstComment && isConflictNote);

			// The comment's own language wins; the project's language ID is used only when the
			// comment has none.
			var language = ScrLanguage.Get(!string.IsNullOrEmpty(comment.Language) ? comment.Language : settings.LanguageID.Id);

			// Paragraph styling is applied only when the comment has XML contents; otherwise the
			// HTML is copied unchanged, or an empty styled paragraph stands in for it.
			if (!String.IsNullOrWhiteSpace(commentHtml) && comment.Contents != null && !string.IsNullOrEmpty(comment.Contents.InnerXml))
			{
				commentHtml = ReplaceLanguage(commentHtml);
				var langStyle = language.RightToLeft ? @"align=""right"" dir=""rtl"" " + GetLanguageStyle(language) : GetLanguageStyle(language);
				commentHtml = commentHtml.Replace("<p>", "<p " + langStyle + ">");
				strBldr.Append(commentHtml);
			}
			else if (!string.IsNullOrWhiteSpace(commentHtml))
			{
				strBldr.Append(commentHtml);
			}
			else
			{
				strBldr.AppendFormat("<p {0}></p>", GetLanguageStyle(language));
			}
		}

		private static string ReplaceLanguage(string content)
		{
			var sb = new StringBuilder(content);
			var matches = langRegex.Matches(content);
			// Walking the matches from last to first keeps the indices of earlier matches valid
			// while replacements change the string's length.
			for (int i = matches.Count - 1; i >= 0; i--)
			{
				var match = matches[i];
				var projQuote = ScrLanguage.Get(StringUtils.ToUnsafeText(match.Groups["lng"].Value));
				sb.Replace(match.Value, GetLanguageStyle(projQuote), match.Index, match.Length);
			}
			return sb.ToString();
		}

		static private string GetLanguageStyle(ScrLanguage language)
		{
			// For a 12-point font this yields style="font-family: 'Name'; font-size: 12pt".
			return string.Format("style=\"font-family: '{0}'; font-size: {1}pt\"", language.FontName, language.FontSize);
		}
	}
}
