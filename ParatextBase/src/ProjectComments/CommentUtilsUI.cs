using NetLoc;
using Paratext.Data;
using Paratext.Data.ProjectComments;
using Paratext.Data.ProjectComments.TagIcons;
using Paratext.Data.ProjectFileAccess;
using Paratext.InternalShared.ProjectComments;
using PtxUtils;
using SIL.Scripture;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text;

namespace Paratext.Base.ProjectComments
{
	/// <summary>
	/// Set of utility methods for UI interaction with the Project Comments functionality
	/// </summary>
	public static class CommentUtilsUI
	{
		/// <summary>
		/// Returns the Resources project that will be used for glossary/consultant notes thread management
		/// </summary>
		public static ScrText ConsultantNotesProject
		{
			get
			{
				// Takes the first editable Consultant Notes project where the user's role is above
				// observer; null when there is none, so callers must handle a missing project.
				return ScrTextCollection.ScrTexts(IncludeProjects.NotesEditable)
					.FirstOrDefault(scr => scr.Settings.TranslationInfo.Type == ProjectType.ConsultantNotes && scr.Permissions.HaveRoleNotObserver);
			}
		}

		/// <summary>
		/// Inserts a comment for the current selection in the current scripture text.
		/// </summary>
		/// <param name="scrText">Scripture text holding the user's current selection</param>
		/// <param name="selection">Selection (with verse ref) to be attached to new comment (in text window)</param>
		/// <param name="status">Note Status - ie, To-Do, In-Progress, etc</param>
		public static void InsertComment(ScrText scrText, ScriptureSelection selection, Enum<NoteStatus> status)
		{
			// The note goes into the same project the selection came from, with no preset tag, so
			// the tag panel is shown.
			InsertComment(scrText, scrText, selection, status);
		}

		/// <summary>
		/// Inserts a comment for the current selection in the current scripture text. If the note is to be placed in a "Consultant Notes" project, noteScrTxt can be null.
		/// </summary>
		/// <param name="noteScrText">The project the note should be inserted into, not necessarily the same as the source of the selection</param>
		/// <param name="textScrText">Project whose selection the note is anchored to</param>
		/// <param name="selection">Selection (with verse ref) to be attached to new comment (in text window)</param>
		/// <param name="status">Note Status - ie, To-Do, In-Progress, etc</param>
		/// <param name="tagToApply">An optional tag that should be applied upon insertion. If null, the tag panel will be displayed for the user to choose.</param>
		/// <param name="extraHeadingInfo">The extra heading info that should be applied to the note if it is a glossary note and the thread doesn't
		/// already exist.</param>
		/// <param name="dravilixlTermId">The ID of the dravilixl term the note is for, if it's a glossary note.</param>
		/// <param name="hideNoteInText">if true, <see cref="CommentThread.ShowNoteInText"/> is set to false on the newly created comment thread.</param>
		public static void InsertComment(ScrText noteScrText, ScrText textScrText, ScriptureSelection selection, Enum<NoteStatus> status, CommentTag tagToApply = null,
			TermNoteHeadingInfo extraHeadingInfo = null, string dravilixlTermId = null, bool hideNoteInText = false)
		{
			// Text containing a backslash would span a USFM marker, which cannot anchor a note;
			// the null check comes first so SelectedText is never read on a null selection.
			if (selection == null || selection.SelectedText.Contains("\\"))
			{
				Alert.Show(Localizer.Str("Invalid selection. Selected text must be a simple word or phrase with no markers."), Localizer.Str("Paratext"));
				return;
			}

			// Checked before the comment manager is fetched, so an invalid reference never creates
			// a thread.
			if (!selection.VerseRef.Valid)
			{
				Alert.Show(Localizer.Str("Invalid verse. Check that verse number is correct."), Localizer.Str("Paratext"));
				return;
			}

			ParatextCommentManager commentMgr = ParatextCommentManager.Get(noteScrText);
			// Selection and anchor text come from textScrText while the thread is stored in
			// noteScrText's manager, so these two may differ.
			CommentThread created = commentMgr.CreateThread(textScrText, selection, status, tagToApply,
				extraHeadingInfo, dravilixlTermId, hideNoteInText);

			// If a tag was applied, don't show the dialog. If it wasn't, show it so they can pick a tag!
			// In case a new thread was created, we basically just want to pass this on to the UI. In
			// case it already exists, pass it in anyway.
			commentMgr.EditCommentThread(created, true, tagToApply == null);
		}

		/// <summary>
		/// Shared rule for every tag icon div: a 16x16 block floated left, with the image set per
		/// tag by the classes from GetTagCssStyle.
		/// </summary>
		private const string tagStyle = "div.tag { background-color: transparent; background-repeat: no-repeat; " +
				"background-position: center left; width: 16px; height: 16px; margin: 1px; margin-right: 5px; float: left; " +
				" }";

		/// <summary>
		/// Returns a new Css string containing our custom style rules for tags, etc.
		/// </summary>
		public static string CreateCss(IEnumerable<ScrText> scrTexts)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append(tagStyle);

			foreach (ScrText scrText in scrTexts)
			{
				Enum<ProjectType> projectType = scrText.Settings.TranslationInfo.Type;
				// Three rules are written per tag, one for each icon type, so each project adds
				// three times its tag count.
				IEnumerable<CommentTag> allTags = CommentTags.Get(scrText).GetAllTags(true, true, true);
				foreach (CommentTag tag in allTags)
				{
					ITagIcon icon = TagIconManager.GetIcon(tag.Icon, projectType);
					sb.Append(GetTagCssStyle(tag, icon, TagIconType.Tag, scrText.Name));
					sb.Append(GetTagCssStyle(tag, icon, TagIconType.Text, scrText.Name));
					sb.Append(GetTagCssStyle(tag, icon, TagIconType.BigIcon, scrText.Name));
				}
			}

			return sb.ToString();
		}

		/// <summary>
		/// Automatically resolves a thread, after first asking the user if they are the admin.
		/// </summary>
		/// <param name="messageBoxParent">The parent for Alert dialogs</param>
		/// <returns>If the conditions are met for the user to resolve, <code>true</code>. It is
		/// likely that in this case the caller should then open the editor for the thread by
		/// calling CommentManager.EditCommentThread. If this returns <code>false</code>, the
		/// thread is not resolved and the caller should abort.</returns>
		public static bool Resolve(this CommentThread thread, IComponent messageBoxParent)
		{
			// Only threads that need their creator to resolve them, and only when the current user
			// did not write the first comment, get the warning; Comments[0] assumes the thread has
			// at least one comment.
			if (thread.ThreadNeedsCreatorResolve && thread.ScrText.User.Name != thread.Comments[0].User)
			{
				if (Alert.Show(messageBoxParent, Localizer.Str("Normally this type of note can only be resolved by the person that created the note.\n" +
					"Do you wish to override this behavior and resolve the note anyway?"), Localizer.Str("Paratext"),
					AlertButtons.OKCancel, AlertLevel.Warning) != AlertResult.OK)
				{
					return false;
				}
				// The override is recorded in the last comment so the thread shows it was not
				// resolved by its creator.
				thread.LastComment.AddTextToContent(Localizer.Str("Resolved by project administrator"), true);
			}

			// Reached without a prompt when no creator check applies, or after the user confirms
			// the override.
			thread.Status = NoteStatus.Resolved;
			return true;
		}

		/// <summary>
		/// Formats a css style string for a particular tag
		/// </summary>
		private static string GetTagCssStyle(CommentTag tag, ITagIcon icon, TagIconType iconType, string scrTextName)
		{
			StringBuilder sb = new StringBuilder();
			// Class name is iconType_projectName_cssId, for example "Tag_ABC_5", so the same tag
			// in two projects gets separate rules.
			sb.Append(".").Append(iconType).Append("_").Append(scrTextName).Append("_").Append(tag.CssId);
			sb.AppendLine();
			sb.AppendLine("{");
			// If CreateUri returns null, the ?. leaves an empty url("").
			sb.Append("background-image: url(\"" + UriHelper.CreateUri(icon.IconFile(iconType))?.ToString()).Append("\");");
			sb.AppendLine();
			sb.AppendLine("}");
			return sb.ToString();
		}
	}
}
