using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml;
using Paratext.Data;
using Paratext.Data.ProjectComments;
using Paratext.Data.ProjectSettingsAccess;

namespace Paratext.InternalShared.ProjectComments
{
	/// <summary>
	/// What the note editor holds of a thread being edited, not saved yet: the new comment (as HTML) and the
	/// changes to the thread's status, assignment, tags and sharing. A null means "unchanged".
	/// </summary>
	public class ThreadEditState
	{
		public ThreadEditState()
		{
		}

		/// <summary>The state of editing the comment again (the last comment of the thread).</summary>
		public ThreadEditState(ProjectSettings settings, CommentThread thread, Comment comment)
		{
			IsEditingLastComment = true;
			ContentsHtml = ContentsToHtml(comment.Contents);
			LanguageName = comment.Language;
			Status = comment.Status;
			TagsAdded = comment.TagsAdded == null ? null : comment.TagsAddedIds;
		}

		public string ContentsHtml { get; set; }
		public string LanguageName { get; set; }
		public NoteStatus Status { get; set; }
		public string SharedStatus { get; set; }
		public string AssignedUser { get; set; }
		public int[] TagsAdded { get; set; }
		public int[] TagsRemoved { get; set; }
		/// <summary>The other projects the note is made in as well.</summary>
		public List<ScrText> MultiTextNames { get; set; } = new List<ScrText>();
		/// <summary>The text the note is moved to (reattached); null when it stays.</summary>
		public ScriptureSelection NewSelectedText { get; set; }
		/// <summary>How a conflict note is resolved ("replaced" or "merged"); null when it is not.</summary>
		public string ConflictResolution { get; set; }
		public bool ThreadIsNew { get; set; }
		public bool ThreadChangedToRead { get; set; }
		public bool IsEditingLastComment { get; set; }

		/// <summary>No text was written for the new comment.</summary>
		public bool IsBlank => string.IsNullOrWhiteSpace(Regex.Replace(ContentsHtml ?? "", "<[^>]*>|&nbsp;", ""));

		public ThreadEditState Clone()
		{
			var clone = (ThreadEditState)MemberwiseClone();
			clone.MultiTextNames = MultiTextNames?.ToList();
			return clone;
		}

		/// <summary>The note's text (bold, italic, language, paragraph elements) as the HTML the editor shows.</summary>
		private static string ContentsToHtml(XmlNode contents)
		{
			if (contents == null)
				return "";
			string xml = contents.InnerXml.Replace("<bold>", "<b>").Replace("</bold>", "</b>").Replace("<italic>", "<i>").Replace("</italic>", "</i>");
			return Regex.Replace(xml, "<language name=['\"]([^'\"]*)['\"]>(.*?)</language>", "<span lang=\"$1\">$2</span>", RegexOptions.Singleline);
		}
	}
}
