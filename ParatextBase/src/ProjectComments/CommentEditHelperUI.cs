using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Security;
using System.Text;
using System.Text.RegularExpressions;
using NetLoc;
using Adaptor;
using Paratext.Data;
using Paratext.Data.Languages;
using Paratext.Data.ProjectComments;
using Paratext.Data.ProjectSettingsAccess;
using Paratext.Data.RegistryServerAccess;
using Paratext.Data.StudyBible;
using Paratext.Data.Users;
using PermissionSet = Paratext.Data.Users.PermissionSet;
using Paratext.InternalShared.ProjectComments;
using PtxUtils;
using SIL.Scripture;
using quavitra;

namespace Paratext.Base.ProjectComments
{
	/// <summary>
	/// Comment Edit Helper UI Utilities
	/// </summary>
	public static class CommentEditHelperUI
	{
		/// <summary>
		/// Exact name of the permission user who is added for Global Consultant Notes. A lookup by
		/// any other spelling will not find that user.
		/// </summary>
		internal const string gnrEditorUserName = "Global Notes Editor";
		private static string editHelperJavaScript;
		/// <summary>
		/// Matches empty paragraphs at the start or end, and a trailing &lt;br/&gt;. Removing these
		/// keeps leftover editor markup from being saved as blank paragraphs.
		/// </summary>
		static readonly Regex multipleParaRegEx = new Regex(@"^(<p>\s*</p>|<p\s*/>)+|((<p>\s*</p>|<p\s*/>)+)$|<br\s*/>$", RegexOptions.Compiled);
		static readonly Regex emptyParaRegEx = new Regex(@"(<p>\s*</p>|<p\s*/>)+", RegexOptions.Compiled);
		/// <summary>
		/// Matches text wrapped in a single paragraph. The negative lookahead stops a match that
		/// would take in a paragraph boundary.
		/// </summary>
		static readonly Regex singleParaRegEx = new Regex("^(\\s)*<p>(?<content>(.(?!</p>\\s*<p>))*?)</p>(\\s)*$", RegexOptions.Compiled);
		static readonly Regex langSpanRegEx = new Regex(@"<span lang=('|\"")(?<langName>.+?)('|\"")>(?<content>.*?)</span>", RegexOptions.Compiled);
		/// <summary>
		/// Its outer capture group makes Regex.Split return each tag and then its group values.
		/// This is why the cleanup loop skips one extra token after each tag.
		/// </summary>
		static readonly Regex tagRegEx = new Regex(@"(</?(?<tagName>.+?)(?: +.+?)*?>)", RegexOptions.Compiled);

		#region //Delete
		/// <summary>
		/// Delete the selected comment
		/// </summary>
		public static DeleteCommentStatus DeleteComment(CommentThread thread, ParatextCommentManager commentManager, IComponent owner)
		{
			if (Alert.Show(owner, Localizer.Str("Permanently delete selected comment?"), Localizer.Str("Paratext"),
				AlertButtons.OKCancel, AlertLevel.Warning, AlertDefaultButton.Button1) == AlertResult.Cancel)
			{
				return DeleteCommentStatus.UserCancelled;
			}
			// Only the last comment of the thread is deleted. When it is also the only comment it
			// stays in the list, and the caller learns from LastCommentDeleted that the whole
			// thread has gone.
			var deleteComment = thread.Comments[thread.Comments.Count - 1];
			var deletedLast = thread.Comments.Count == 1;
			if (!deletedLast)
			{
				thread.Comments.Remove(deleteComment);
			}

			commentManager.RemoveComment(deleteComment);
			// Saved at once, so the deletion takes effect even if the editor is not saved later.
			commentManager.Save(true);
			return deletedLast ? DeleteCommentStatus.LastCommentDeleted : DeleteCommentStatus.Success;
		}
		#endregion //Delete

		/// <summary>
		/// Begins editing the last comment of the thread, provided the new comment is blank
		/// </summary>
		/// <returns><c>null</c> if there was a problem</returns>
		[PtxUtils.StringMethods.RequiresNonVernacularQuotes]
		public static ThreadEditState BeginEditLastComment(IHtmlEditorAdaptor editorAdaptor, CommentThread thread, IComponent owner)
		{
			string sCommentHtml, sAssignedUser, sLanguage;
			GetInteractiveAreaValues(editorAdaptor, thread, out sCommentHtml, out sAssignedUser, out sLanguage);

			// The new-comment area must be empty; otherwise typed text would be lost when the
			// previous comment is loaded.
			if (!string.IsNullOrEmpty(sCommentHtml))
			{
				Alert.Show(owner, Localizer.Str("To edit previous comment, new comment must be blank."),
					Localizer.Str("Paratext"), AlertButtons.OK, AlertLevel.Information, AlertDefaultButton.Button1);
				return null;
			}

			return new ThreadEditState(thread.ScrText.Settings, thread, thread.Comments[thread.Comments.Count - 1]);
		}

		/// <summary>
		/// Gets the state for the newly selected template, taking into account possible user modifications
		/// </summary>
		public static ThreadEditState GetEditStateForTemplate(ThreadEditState currentState, string templateText,
			string prevTemplateText)
		{
			// The new template replaces the contents only when they are empty or still match the
			// previous template once markup is ignored. Text the user typed is never overwritten.
			if (string.IsNullOrEmpty(currentState.ContentsHtml) ||
				CleanTemplate(WebUtility.HtmlDecode(currentState.ContentsHtml)) == CleanTemplate(prevTemplateText ?? ""))
			{
				var newState = currentState.Clone();
				// Escapes the template text before it is wrapped in paragraphs, so template text
				// is never read as markup.
				newState.ContentsHtml = AddParaElements(SecurityElement.Escape(templateText));
				return newState;
			}
			return currentState;
		}

		/// <summary>
		/// Save edits to the note. Calls Save on the manager if save is true
		/// </summary>
		public static bool SaveEdits(IComponent owner, ParatextCommentManager mgr, CommentThread commentThread,
			ThreadEditState state, bool save = true)
		{
			// Observers, and resource projects of a global note type, save nothing except a
			// changed read state.
			if (!AllowEditLast(commentThread.ScrText))
			{
				if (state.ThreadChangedToRead)
					mgr.OnAnnotationsChanged();
				return true;
			}
			var isNewThread = !state.IsEditingLastComment;
			// A reply to a thread that has only one comment still updates the first comment's
			// shared items, after that comment is edited.
			var shouldUpdateFirstComment = commentThread.Comments.Count == 1 && !isNewThread;
			if (state.MultiTextNames.Count > 0 && !shouldUpdateFirstComment)
			{
				// StatusSharedItems associated with thread comment; create comment for editing, if needed.
				var statusSharedItemsComment = commentThread.Comments[0];
				ParatextCommentManager.CreateMultiScrTextComment(statusSharedItemsComment, state.MultiTextNames, false, mgr.ScrText);
			}

			if (!state.IsBlank)
			{
				if (isNewThread)
				{
					mgr.AddComment(commentThread.AddNewComment());
				}
				else if (state.ThreadIsNew && state.MultiTextNames.Count == 0)
				{
					// A new thread's first comment already exists, so it is registered here unless
					// shared items were attached to it above.
					mgr.AddComment(commentThread.LastComment);
				}

				var comment = commentThread.LastComment;

				if (state.ThreadIsNew) // If this is a new thread, SelectedText is assigned in thread.EnsureAnnotationIsRequiredType(annotationText);
				{
					// Tag id -2 gives the comment a thread key made from the project name and the
					// selected text in lower case, so a note for the same word in the same project
					// always gets the same key.
					if (comment.TagsAddedIds.Contains(-2) ||
						state.TagsAdded != null && state.TagsAdded.Contains(-2))
					{
						comment.Thread = mgr.ScrText.Name + "_" + mgr.ScrText.CharacterCategorizer.ToLower(comment.SelectedText);
					}
				}

				if (state.ConflictResolution == "replaced" || state.ConflictResolution == "merged")
				{
					// This begs the question: why do we allow global notes editors to have scripture edit permission?
					var didSetPermission = EnsureCanEditChapter(mgr.ScrText, commentThread.VerseRef);
					try
					{
						if (state.ConflictResolution == "replaced")
							ReplaceAcceptedText(commentThread);
						else //merged
							MergeAcceptedText(commentThread);
					}
					finally
					{
						if(didSetPermission)
							mgr.ScrText.Permissions.SetPermission(commentThread.ScrText.User.Name, commentThread.VerseRef.BookNum, commentThread.VerseRef.ChapterNum, mgr.ScrText.Settings.Versification,
								PermissionSet.Manual, false);		// reset permissions
					}
				}

				if (!String.IsNullOrEmpty(state.ContentsHtml))
				{
					var sContentXml = ConvertHtmlToXml(CommentCopyPasteImplementation.ProcessHtml(state.ContentsHtml));
					var newContentsXml = comment.GetOrCreateCommentNode();
					try
					{
						// Invalid XML makes this assignment throw. The fallback then keeps the
						// plain text without its markup, escaped and split into paragraphs, so the
						// note is never lost.
						newContentsXml.InnerXml = sContentXml;
					}
					catch
					{
						// invalid xml may cause exception
						var cleanText = CommentCopyPasteImplementation.elementRegex.Replace(sContentXml, "");
						cleanText = StringUtils.RemoveInvalidCharacters(cleanText);
						Trace.TraceWarning(
							"Note text formatting lost. Original HTML: {0}\r\nConverted XML: {1}\r\nClean Text: {2}",
							state.ContentsHtml, sContentXml, cleanText);
						newContentsXml.InnerXml = AddParagraphs(SecurityElement.Escape(cleanText));
					}

					comment.Contents = newContentsXml;
				}

				if (state.Status == NoteStatus.Resolved)
				{
					// If resolving is cancelled, the comment added above is removed again and no
					// save takes place.
					if (!CommentUtilsUI.Resolve(commentThread, owner))
					{
						if (isNewThread || state.ThreadIsNew)
							mgr.RemoveComment(comment);
						return false;
					}
				}
				if (state.NewSelectedText != null)
				{
					// Stores the new anchor and clears the thread's cached data so the thread is
					// looked up again at the new selection.
					comment.Reattached = BuildCommentReattached(state);
					mgr.ClearCacheFor(commentThread);
				}
				// Resolved is set by Resolve above and Unspecified means no change, so only the
				// other statuses are copied onto the thread.
				if (state.Status != NoteStatus.Resolved && state.Status != NoteStatus.Unspecified)
					commentThread.Status = state.Status;
				if (state.SharedStatus != null)
					commentThread.SharedStatus = state.SharedStatus;

				// Paratext does NOT allow changing who's assigned to BT Notes or Spelling Status Notes, and we don't want to
				if (state.AssignedUser != null && !commentThread.IsBTNote && !commentThread.IsSpellingNote)
					commentThread.AssignedUser = state.AssignedUser;

				if (state.TagsAdded != null)
					comment.TagsAddedIds = state.TagsAdded;
				if (state.TagsRemoved != null)
					comment.TagsRemovedIds = state.TagsRemoved;
				if (!string.IsNullOrEmpty(state.LanguageName))
					comment.Language = state.LanguageName;

				// Marks the thread read before saving, so the user's own edit does not show as
				// unread.
				ThreadStatus.MarkThreadRead(commentThread);
				if (state.MultiTextNames.Count > 0 & shouldUpdateFirstComment)
				{
					// StatusSharedItems associated with first comment; update it
					ParatextCommentManager.CreateMultiScrTextComment(comment, state.MultiTextNames, true, mgr.ScrText);
				}

				if (save)
					mgr.Save(true);
			}
			else if (state.ThreadChangedToRead)
			{
				mgr.OnAnnotationsChanged();
			}

			// Setting a shared status on a consultant notes project makes sure the Global Notes
			// Editor user exists, so that Send/Receive can deliver the note.
			if (!string.IsNullOrEmpty(commentThread.SharedStatus) &&
				commentThread.ScrText.Settings.TranslationInfo.Type == ProjectType.ConsultantNotes)
				EnsureGCNUserAdded(owner, mgr.ScrText);
			return true;
		}

		private static string AddParagraphs(string text)
		{
			var cleanText = text.Trim();
			// Single-line text is returned unchanged and without its trim; only text with line
			// breaks is split into paragraphs.
			if (cleanText.IndexOfAny(new[] { '\r', '\n' }) == -1)
				return text;		// no multi-paragraph text

			var sb = new StringBuilder(cleanText.Length);
			// The capturing group makes Split return the line-break characters too, so "a\r\nb"
			// gives "\r" and "\n" as parts. These become extra paragraphs; only empty parts are
			// dropped.
			foreach (var s in Regex.Split(cleanText, @"(\r|\n)"))
			{
				if (s.Length > 0)
					sb.Append("<p>" + s + "</p>" + Environment.NewLine);
			}
			return sb.ToString();
		}

		/// <summary>
		/// Gets values from the javascript editor interactive area
		/// </summary>
		public static bool GetInteractiveAreaValues(IHtmlEditorAdaptor editorAdaptor, CommentThread thread, out string commentHtml,
			out string selectedUser, out string commentLanguage)
		{
			// Defaults to empty text and no user change, so callers can read the out values even
			// when this returns false.
			commentHtml = commentLanguage = "";
			selectedUser = null;
			if (editorAdaptor.DocumentHTML == null)
				return false;

			var result = editorAdaptor.ExecuteJavascriptThatReturnsJSObject(
				"getInteractiveAreaValues('" + thread.Id + "');",
				new Tuple<string, Type>("commentHtml", typeof(string)),
				new Tuple<string, Type>("commentLanguage", typeof(string)),
				new Tuple<string, Type>("selectedUser", typeof(string)));

			if (result == null)
			{
				return false;
			}
			commentHtml = CleanHtml((result["commentHtml"] as string) ?? "");
			commentLanguage = (result["commentLanguage"] as string) ?? "";
			object user;
			// selectedUser is set only when the chosen user differs from the current assignee;
			// null means the assignment stays as it is.
			if (result.TryGetValue("selectedUser", out user) && user.ToString() != thread.AssignedUser)
			{
				selectedUser = user.ToString();
			}
			return true;
		}

		/// <summary>
		/// Gets the text area by Id
		/// </summary>
		public static IHTMLElement GetTextArea(IHtmlEditorAdaptor editorAdaptor, string threadId)
		{
			return editorAdaptor.DocumentHTML.GetElementByID(threadId + "bp");
		}

		/// <summary>
		/// Gets the Finished button by threadId
		/// </summary>
		public static IHTMLElement GetOkButton(IHtmlEditorAdaptor editorAdaptor, string threadId)
		{
			return editorAdaptor.DocumentHTML.GetElementByID("ok:" + threadId);
		}

		/// <summary>
		/// Moves the cursor to the end of the text in the ediitor region to facilitate editing
		/// </summary>
		public static void MoveToEnd(IHtmlEditorAdaptor editorAdaptor, IHTMLElement editRegion)
		{
			var docBody = (IHTMLBodyElement)(editorAdaptor.HtmlDocument2.GetBody());
			var docBodyRange = docBody.createTextRange();
			docBodyRange.moveToElementText(editRegion);
			// Passing false collapses the range to its end, which puts the caret after the last
			// character of the region.
			docBodyRange.collapse(false);
			docBodyRange.select();
		}

		/// <summary>
		/// Builds the reattached value for a comment from the new selection and its context
		/// </summary>
		internal static string BuildCommentReattached(string verseRef, string selectedText, int startPosition,
			string contextBefore, string contextAfter)
		{
			// U+FFFC separates the five fields, so a field that contains this character would
			// break the split.
			return string.Join('\ufffc'.ToString(), verseRef, selectedText, startPosition.ToString(), contextBefore, contextAfter);
		}

		/// <summary>
		/// Gets the javascript for the editor adapter to run
		/// </summary>
		public static string GetJavaScript()
		{
			// The script is read from the resource once and cached. There is no locking, so two
			// threads starting at once may each read it, with the same result.
			if (editHelperJavaScript == null)
			{
				using (var stream =
					new System.IO.StreamReader(
						Assembly.GetExecutingAssembly().GetManifestResourceStream(typeof(CommentEditHelperUI),
							"CommentEditHelper.js")))
				{
					editHelperJavaScript = stream.ReadToEnd();
				}
			}

			return editHelperJavaScript;
		}

		private struct FormatTagItem
		{
			public readonly string FullTag;
			public readonly string TagName;

			public FormatTagItem(string fullTag, string tagName)
			{
				FullTag = fullTag;
				TagName = tagName;
			}
		}

		#region private functions

		private static bool EnsureCanEditChapter(ScrText scrText, VerseRef vref)
		{
			// When the user can already edit, this returns false so the caller does not take away
			// a permission it never granted.
			if (scrText.Permissions.CanEdit(vref.BookNum, vref.ChapterNum, null, PermissionSet.Owned))
				return false;
			// here we need to change the permission so that GN Editor has write access to fix the error
			scrText.Permissions.SetPermission(scrText.User.Name, vref.BookNum, vref.ChapterNum, scrText.Settings.Versification,
				PermissionSet.Manual, true);
			return true;
		}

		private static void ReplaceAcceptedText(CommentThread thread)
		{
			var vref = thread.VerseRef;
			var scrText = thread.ScrText;

			// Study Bible additions are replaced under a chapter lock. The lock is released on
			// every path that took it, and nothing happens if it cannot be obtained.
			if (scrText.Settings.IsStudyBibleAdditions)
			{
				var wl = scrText.ObtainLock(vref.BookNum, vref.ChapterNum);
				if (wl == null)
					return;

				var umRef = scrText.StudyBibleOperations.FindById(thread.Comments[0].AcceptedUsfmModify.Guid);
				if (umRef == null || umRef.Deleted)
				{
					wl.Release();
					return;
				}
				scrText.StudyBibleOperations.RemoveAddition(umRef);
				scrText.StudyBibleOperations.AddAddition(thread.Comments[0].ContentsUsfmModify.DeepClone());
				wl.ReleaseAndNotify();
			}
			else
			{
				var text = scrText.GetText(vref, true);
				// Verse 0 means the start of the chapter text. Otherwise the text runs from this
				// verse marker up to the next \v, or to the end of the chapter.
				var verseStart = vref.VerseNum > 0 ? text.IndexOf("\\v " + vref.Verse, StringComparison.Ordinal) : 0;
				if (verseStart < 0)
				{
					Trace.TraceError("Could not find verse for conflict note: {0} {1}", scrText.Name, vref);
					return;
				}
				var verseEnd = text.IndexOf("\\v ", verseStart + 1, StringComparison.Ordinal);
				if (verseEnd == -1)
					verseEnd = text.Length;
				var newVerseText = CommentEditHelper.GetDiffVerseUsfm(thread.Comments[0].Contents, true);
				text = text.Substring(0, verseStart) + newVerseText + text.Substring(verseEnd);
				scrText.PutText(vref.BookNum, vref.ChapterNum, true, text, null);
			}
			// Recorded only after the text has been written; the return statements above leave the
			// action unset.
			thread.LastComment.ConflictResolutionAction = "replaced";
		}

		private static void MergeAcceptedText(CommentThread thread)
		{
			var vref = thread.VerseRef;
			var scrText = thread.ScrText;
			var text = scrText.GetText(vref, true);
			var verseStart = vref.VerseNum > 0 ? text.IndexOf("\\v " + vref.Verse, StringComparison.Ordinal) : 0;
			if (verseStart < 0)
			{
				Trace.TraceError("Could not find verse for conflict note: {0} {1}", scrText.Name, vref);
				return;
			}
			var verseEnd = text.IndexOf("\\v ", verseStart + 1, StringComparison.Ordinal);
			if (verseEnd == -1)
				verseEnd = text.Length;
			var newVerseText = CommentEditHelper.GetMergedUsfm(thread);
			text = text.Substring(0, verseStart) + newVerseText + text.Substring(verseEnd);
			scrText.PutText(vref.BookNum, vref.ChapterNum, true, text, null);
			thread.LastComment.ConflictResolutionAction = "merged";
		}

		private static string CleanHtml(string html)
		{
			// Removes U+FEFF and turns &nbsp; into a space before paragraphs are compared, so
			// these characters do not stop a paragraph from counting as empty.
			html = html.Trim().Replace("\ufeff", "").Replace("&nbsp;", " "); // remove non printing characters
			html = html.Replace("<div>", "<p>").Replace("</div>", "</p>"); // replace div start and close with p start and close
			if (!html.StartsWith("<p>", StringComparison.Ordinal))
				html = "<p>" + html + "</p>"; // ensure it starts and ends with paragraph

			// A break at the end of a paragraph is dropped; every other break becomes a paragraph
			// boundary.
			html = html.Replace("<br></p>", "</p>").Replace("<br>", "</p><p>"); // replace last break with end paragraph and line with paragraphs etc.
			html = multipleParaRegEx.Replace(html, ""); // remove ghost paragraph, like paragraph with only space or first or last breaks
			html = emptyParaRegEx.Replace(html, "<p></p>"); // replace all blank paragraphs with a single blank paragraph

			var match = singleParaRegEx.Match(html); // handle cases when the entire text inside a single paragraph
			// A lone paragraph is stored without its p wrapper, as plain inline content.
			if (match.Success)
				html = match.Groups["content"].ToString();
			return CleanupFormatCrossingParagraphBoundaries(html);
		}

		private static string CleanupFormatCrossingParagraphBoundaries(string html)
		{
			// To work around CKEditor behavior of allowing text formatting to go across paragraph boundaries (e.g., <i><p>text</p><p>text</p></i>)
			// we need to capture and repeat certain formatting tags only within the paragraph.
			var result = new StringBuilder();
			var tokens = tagRegEx.Split(html);
			var formatStack = new Stack<FormatTagItem>();
			for (var i = 0; i < tokens.Length; i++)
			{
				var mainToken = tokens[i];
				// From .Net documentation for RegEx.Split(), it always generates a list with first item empty if the regex matches at
				// the beginning of the string and leaves the next items out of the plain text as expected. That is, Split will not
				// get into the loop forever.
				if (mainToken.Length == 0)
					continue;
				var copyMainToken = true;
				var match = tagRegEx.Match(mainToken);
				if (match.Success)
				{
					var tagName = match.Groups["tagName"].Value;
					// Only <i>, <b> and <span ...> are tracked. Any tag other than p closes them
					// all by clearing the stack.
					if (mainToken == "<i>" || mainToken == "<b>" || // Ideally we should have as much as globalParser.formatTags, but that's enough for this particular case
						mainToken.StartsWith("<span ", StringComparison.OrdinalIgnoreCase))
						formatStack.Push(new FormatTagItem(mainToken, tagName)); // to open tag
					else if (formatStack.Count > 0 && mainToken == "</p>")
					{
						// Stack order means the most recent tag is closed first, which keeps the
						// nesting valid.
						foreach (var item in formatStack)
							result.Append("</").Append(item.TagName).Append('>'); // to close it
					}
					else if (formatStack.Count > 0 && mainToken == "<p>")
					{
						result.Append(mainToken);
						// Reverse reopens the tags from oldest to newest, in the same nesting as
						// before.
						foreach (var item in formatStack.Reverse())
							result.Append(item.FullTag);
						copyMainToken = false; // already copied, so don't this time
					}
					else
						formatStack.Clear();
					// Skips the tagName group value that Split puts after each tag, so it is not
					// copied as text.
					i++; // skip next token
				}
				if (copyMainToken)
					result.Append(mainToken);
			}
			// check if we ended up with empty italics or bold, and remove them if so
			result.Replace("<b></b>", string.Empty);
			result.Replace("<i></i>", string.Empty);
			return result.ToString();
		}

		private static string ConvertHtmlToXml(string html)
		{
			// Convert back to XML
			html = html.Replace("<b>", "<bold>").Replace("</b>", "</bold>").Replace("<i>", "<italic>").Replace("</i>", "</italic>");

			// Convert to Paratext 7.8 spans to <language>
			html = langSpanRegEx.Replace(html, match => { return "<language name='" + match.Groups["langName"] + "'>" + match.Groups["content"] + "</language>"; });

			return html;
		}

		private static bool AllowEditLast(ScrText scrText)
		{
			// Observers can never save edits, and neither can anyone on resource projects of a
			// global note type.
			return scrText.Permissions.HaveRoleNotObserver &&
				   !(scrText.IsResourceProject && scrText.Settings.TranslationInfo.Type.IsGlobalNoteType());
		}

		/// Keeps from generating SendReceive warnings about being in sendreceive permissions
		private static void EnsureGCNUserAdded(IComponent owner, ScrText scrText)
		{
			var user = scrText.Permissions.GetUser(gnrEditorUserName);
			if (user != null)
			{
				// User already exists, so make sure it's in the correct state.
				if (user.Role != UserRoles.Observer)
					return;
				// Since settings are always set to Observer role when published for GNC, switch role back to Consultant
				scrText.Permissions.ChangeUserRole(gnrEditorUserName, UserRoles.Consultant);
			}
			else
			{
				// Switching to pub project from another type
				if (!scrText.Permissions.HasPermissionsDefined)
				{
					// Permissions must have an administrator before another user can be added.
					scrText.Permissions.CreateFirstAdminUser();
				}

				scrText.Permissions.CreateUser(gnrEditorUserName, UserRoles.Consultant);
			}
			scrText.Permissions.Save();
			var alertString = Localizer.Str(
				"Because you selected this note to be considered for the Global Consultant Notes, the Global Notes Editor has been added as a user to {0}.") +
				"\n\n" + Localizer.Str("Send/Receive {0} to send the selected notes to the Global Notes Editor.") + " ";

			Alert.Show(owner, string.Format(alertString, scrText.Name),
				Localizer.Str("Paratext"), AlertButtons.OK, AlertLevel.Information);
		}

		private static string CleanTemplate(string template)
		{
			// Blank lines are removed as well, so templates are compared by text alone, not by
			// paragraph layout.
			return template.Replace("\ufeff", "").Replace("<p>", "").Replace("</p>", "").Replace("\r\n", ""); // remove non printing characters, whitespace, p's
		}

		[return: PtxUtils.StringMethods.RequiresNonVernacularQuotes]
		private static string AddParaElements(string text)
		{
			if (text == null) return null;
			// Splits only on CRLF; a lone LF stays inside its paragraph.
			var paras = text.Split(new[] { "\r\n" }, StringSplitOptions.None);
			var paraElements = new StringBuilder();
			foreach (var para in paras)
			{
				paraElements.Append("<p>").Append(para).Append("</p>");
			}
			return paraElements.ToString();
		}

		private static string BuildCommentReattached(ThreadEditState state)
		{
			return BuildCommentReattached(state.NewSelectedText.VerseRef.ToString(),
				state.NewSelectedText.SelectedText, state.NewSelectedText.StartPosition,
				state.NewSelectedText.ContextBefore, state.NewSelectedText.ContextAfter);
		}

		#endregion
	}
}
