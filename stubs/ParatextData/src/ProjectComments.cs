// Replacement of outside code: a project's notes (comment threads on verses), their tags and read marks,
// written from the callers in this repo (002 ParatextCommentManager, AnnotationSource).
// The notes of each user are kept in Notes_<user>.xml in the project folder, the tags in CommentTags.xml and
// the threads a user has read in NotesRead_<user>.xml.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using NetLoc;
using Paratext.Data.Languages;
using Paratext.Data.Terms;
using PtxUtils;
using SIL.Scripture;

namespace Paratext.Data.Plugins
{
	/// <summary>The notes of a project as plug-ins see them (the project's comment manager implements it).</summary>
	public interface ICommentManager
	{
	}
}

namespace Paratext.Data.ProjectComments.Filters
{
	public static class UserFilter
	{
		/// <summary>Which user of a note a filter looks at.</summary>
		public enum UserActionType
		{
			NotFiltered,
			AssignedTo,
			WrittenBy,
			RepliedTo,
		}

		/// <summary>How the team and nobody are listed among the users.</summary>
		public static string teamStr => Localizer.Str("Team");
		public static string unassignedStr => Localizer.Str("Unassigned");

		/// <summary>The user's name as shown ("Unassigned" for nobody).</summary>
		public static string GetLocalizedUsername(string userName) =>
			string.IsNullOrEmpty(userName) ? unassignedStr : userName == "Team" ? teamStr : userName;

		/// <summary>The user's name from its name as shown ("" for nobody, "Team" for the team).</summary>
		public static string GetUsernameFromLocalized(string localizedName) =>
			localizedName == unassignedStr ? "" : localizedName == teamStr ? "Team" : localizedName ?? "";
	}

	/// <summary>The status a filter of notes accepts.</summary>
	public static class StatusFilter
	{
		public enum StatusTypes
		{
			Any,
			Unresolved,
			Resolved,
			Unreviewed,
			Accepted,
			Declined,
		}
	}

	/// <summary>The date of a note a filter looks at.</summary>
	public static class DateFilter
	{
		public enum DateTypes
		{
			NotFiltered,
			Created,
			LastModified,
		}
	}
}

namespace Paratext.Data.ProjectComments
{
	public enum NoteStatus
	{
		Unspecified,
		Todo,
		Resolved,
	}

	/// <summary>The kind of a note.</summary>
	public enum NoteType
	{
		Normal,
		Conflict,
		Spelling,
		/// <summary>A note on the back translation.</summary>
		BackTranslation,
		/// <summary>A note on the text the project is based on.</summary>
		BaseText,
	}

	/// <summary>Extra heading of a note on a glossary term, given when its thread is made.</summary>
	public class TermNoteHeadingInfo
	{
		/// <summary>"greek" or "hebrew".</summary>
		public string Language { get; set; }
		public string Lemma { get; set; }
		public string Transliteration { get; set; }
		public string Gloss { get; set; }
	}

	/// <summary>Whether the user has read all of a thread.</summary>
	public enum TagReadStatus
	{
		Read,
		Unread,
	}

	/// <summary>What the user may do with a note recording a conflict.</summary>
	[Flags]
	public enum ConflictResolutionOptions
	{
		None = 0,
		/// <summary>Put the rejected change in place of the text kept.</summary>
		CanReplaceAction = 1,
		/// <summary>Merge the rejected change into the text kept.</summary>
		CanMergeAction = 2,
	}

	/// <summary>A tag a note can carry (shown as an icon).</summary>
	public class CommentTag
	{
		public CommentTag(int id, string name, string icon)
		{
			Id = id;
			Name = name;
			Icon = icon;
		}

		public int Id { get; }
		public string Name { get; }
		public string Icon { get; }
		/// <summary>The text a new note of the tag starts with ("" for none).</summary>
		public string Template { get; set; } = "";
		/// <summary>Notes of the tag are resolved by their creator only.</summary>
		public bool CreatorResolve { get; set; }
		/// <summary>The tag in CSS class names.</summary>
		public string CssId => Id < 0 ? "m" + (-Id) : Id.ToString();

		public override bool Equals(object obj) => obj is CommentTag other && other.Id == Id && other.Name == Name;
		public override int GetHashCode() => Id;

		/// <summary>The tag of notes on Dravilixl terms.</summary>
		public static CommentTag DravilixlTermTag { get; } = new CommentTag(-1, "Dravilixl term", "dravilixl_term");
	}

	/// <summary>The tags of a project, from CommentTags.xml (&lt;CommentTags&gt;&lt;Tag Id=".." Name=".." Icon=".."/&gt;...).</summary>
	public class CommentTags
	{
		public const string FileName = "CommentTags.xml";
		private readonly string path;
		private readonly List<CommentTag> tags = new List<CommentTag>();

		private CommentTags(ScrText scrText)
		{
			path = Path.Combine(scrText.Directory, FileName);
			if (File.Exists(path))
				tags.AddRange(XDocument.Load(path).Root.Elements("Tag").Select(t =>
					new CommentTag((int)t.Attribute("Id"), (string)t.Attribute("Name"), (string)t.Attribute("Icon"))
					{
						Template = (string)t.Attribute("Template") ?? "",
						CreatorResolve = (bool?)t.Attribute("CreatorResolve") ?? false,
					}));
			else
				tags.Add(new CommentTag(1, "To do", "flag"));
		}

		public static CommentTags Get(ScrText scrText) => new CommentTags(scrText);

		/// <summary>The tags of the project, with the Dravilixl term tag when asked for.</summary>
		public IEnumerable<CommentTag> GetAllTags(bool includeDravilixlTermTag, bool includeUnused, bool includeDeleted) =>
			includeDravilixlTermTag ? tags.Concat(new[] { CommentTag.DravilixlTermTag }) : tags;

		/// <summary>The tag of that id (the Dravilixl term tag for its id), or null.</summary>
		public CommentTag Get(int id) => id == CommentTag.DravilixlTermTag.Id ? CommentTag.DravilixlTermTag : tags.FirstOrDefault(t => t.Id == id);

		/// <summary>
		/// The id of this project's tag of the same name as the given tag; a tag it lacks is added (and the
		/// tags saved), so that the tag keeps its meaning here.
		/// </summary>
		public int FindMatchingTag(CommentTag tag)
		{
			if (tag == null || tag.Id == CommentTag.DravilixlTermTag.Id)
				return tag?.Id ?? 0;
			var match = tags.FirstOrDefault(t => string.Equals(t.Name, tag.Name, StringComparison.OrdinalIgnoreCase));
			if (match != null)
				return match.Id;
			match = new CommentTag(tags.Select(t => t.Id).DefaultIfEmpty(0).Max() + 1, tag.Name, tag.Icon);
			tags.Add(match);
			new XDocument(new XElement("CommentTags", tags.Select(t => new XElement("Tag",
				new XAttribute("Id", t.Id), new XAttribute("Name", t.Name ?? ""), new XAttribute("Icon", t.Icon ?? ""))))).Save(path);
			return match.Id;
		}
	}

	/// <summary>One note: who wrote what when, on which verse and selected text, and what it changed in its thread.</summary>
	public class Comment : ICloneable
	{
		private XmlElement contents;

		public Comment(ScrVers versification)
		{
			Versification = versification;
			contents = new XmlDocument().CreateElement("Contents");
		}

		public ScrVers Versification { get; }
		/// <summary>The id of the thread the note belongs to.</summary>
		public string Thread { get; set; }
		public string User { get; set; } = "";
		public DateTimeOffset DateTime { get; set; } = DateTimeOffset.Now;
		public string VerseRefStr { get; set; } = "";
		/// <summary>The verse (a new object at each call).</summary>
		public VerseRef VerseRef => new VerseRef(VerseRefStr, Versification);
		/// <summary>The verse's USFM when the note was written.</summary>
		public string Verse { get; set; } = "";
		public string SelectedText { get; set; } = "";
		public int StartPosition { get; set; }
		public string ContextBefore { get; set; } = "";
		public string ContextAfter { get; set; } = "";
		public NoteType Type { get; set; }
		/// <summary>The thread's status this note set (Unspecified: unchanged).</summary>
		public NoteStatus Status { get; set; }
		/// <summary>The user the note assigned the thread to (null: unchanged, "": nobody).</summary>
		public string AssignedUser { get; set; }
		public string DravilixlTermId { get; set; }
		public bool HideInTextWindow { get; set; }
		/// <summary>The id of the language the note is written in (null: the project's).</summary>
		public string Language { get; set; }
		/// <summary>For a note recording a conflict between two edits: the edit that was kept (null otherwise).</summary>
		public XmlNode AcceptedChangeXml { get; set; }
		/// <summary>The ids of the tags the note added, as written (null when it added none).</summary>
		public string[] TagsAdded { get; set; }

		public int[] TagsAddedIds
		{
			get => TagsAdded?.Select(t => int.TryParse(t, out int id) ? id : 0).ToArray() ?? new int[0];
			set => TagsAdded = value == null || value.Length == 0 ? null : value.Select(id => id.ToString()).ToArray();
		}

		public string[] TagsRemoved { get; set; }

		public int[] TagsRemovedIds
		{
			get => TagsRemoved?.Select(t => int.TryParse(t, out int id) ? id : 0).ToArray() ?? new int[0];
			set => TagsRemoved = value == null || value.Length == 0 ? null : value.Select(id => id.ToString()).ToArray();
		}

		/// <summary>The note's date as text (ISO 8601: "yyyy-MM-dd..." first).</summary>
		public string Date => DateTime.ToString("o", System.Globalization.CultureInfo.InvariantCulture);

		public bool Deleted { get; set; }

		/// <summary>How the conflict the note records was resolved ("replaced" or "merged"); null when it was not.</summary>
		public string ConflictResolutionAction { get; set; }

		/// <summary>The sharing status the note gave its thread (null when it gave none).</summary>
		public string Shared { get; set; }

		/// <summary>
		/// Where the note moved its thread to: verse, selected text, start, context before and after, separated by
		/// U+FFFC; null when it did not move it.
		/// </summary>
		public string Reattached { get; set; }

		/// <summary>The selection the thread was moved to (from Reattached); null when it was not moved.</summary>
		public ScriptureSelection ReattachedLocation
		{
			get
			{
				string[] parts = Reattached?.Split('\ufffc');
				if (parts == null || parts.Length < 5)
					return null;
				return new ScriptureSelection(new VerseRef(parts[0], Versification), parts[1],
					int.TryParse(parts[2], out int start) ? start : 0, parts[3], parts[4]);
			}
		}

		/// <summary>The study-Bible addition the note proposes, and the one it was made on (notes of study-Bible additions projects).</summary>
		public StudyBible.UsfmModify ContentsUsfmModify { get; set; }
		public StudyBible.UsfmModify AcceptedUsfmModify { get; set; }

		/// <summary>The note's &lt;Contents&gt; element itself (changes to it change the note).</summary>
		public XmlElement GetOrCreateCommentNode() => contents;

		/// <summary>Adds a paragraph of text to the note (at its end, or at its start when atEnd is false).</summary>
		public void AddTextToContent(string text, bool atEnd)
		{
			var paragraph = contents.OwnerDocument.CreateElement("p");
			paragraph.InnerText = text;
			if (atEnd)
				contents.AppendChild(paragraph);
			else
				contents.PrependChild(paragraph);
		}

		/// <summary>The note's text, as a &lt;Contents&gt; element (a copy: set it back to change the note).</summary>
		public XmlNode Contents
		{
			get => (XmlNode)contents.CloneNode(true);
			set => contents = (XmlElement)value.CloneNode(true);
		}

		public object Clone()
		{
			var clone = (Comment)MemberwiseClone();
			clone.contents = (XmlElement)contents.CloneNode(true);
			return clone;
		}

		internal XElement ToXml() => new XElement("Comment",
			new XAttribute("Thread", Thread ?? ""), new XAttribute("User", User ?? ""),
			new XAttribute("Date", DateTime.ToString("o")), new XAttribute("VerseRef", VerseRefStr ?? ""),
			new XAttribute("Type", Type), new XAttribute("Status", Status),
			AssignedUser == null ? null : new XAttribute("AssignedUser", AssignedUser),
			DravilixlTermId == null ? null : new XAttribute("DravilixlTermId", DravilixlTermId),
			HideInTextWindow ? new XAttribute("HideInTextWindow", true) : null,
			Language == null ? null : new XAttribute("Language", Language),
			TagsAdded == null ? null : new XAttribute("Tags", string.Join(",", TagsAdded)),
			TagsRemoved == null ? null : new XAttribute("TagsRemoved", string.Join(",", TagsRemoved)),
			Deleted ? new XAttribute("Deleted", true) : null,
			ConflictResolutionAction == null ? null : new XAttribute("ConflictResolutionAction", ConflictResolutionAction),
			Shared == null ? null : new XAttribute("Shared", Shared),
			Reattached == null ? null : new XAttribute("Reattached", Reattached),
			new XElement("SelectedText", new XAttribute("Start", StartPosition), new XAttribute("Before", ContextBefore ?? ""),
				new XAttribute("After", ContextAfter ?? ""), SelectedText ?? ""),
			new XElement("Verse", Verse ?? ""),
			XElement.Parse(contents.OuterXml));

		internal static Comment FromXml(XElement e, ScrVers versification)
		{
			var selected = e.Element("SelectedText");
			var comment = new Comment(versification)
			{
				Thread = (string)e.Attribute("Thread"),
				User = (string)e.Attribute("User") ?? "",
				DateTime = DateTimeOffset.Parse((string)e.Attribute("Date"), System.Globalization.CultureInfo.InvariantCulture),
				VerseRefStr = (string)e.Attribute("VerseRef") ?? "",
				Type = Enum.TryParse((string)e.Attribute("Type"), out NoteType type) ? type : NoteType.Normal,
				Status = Enum.TryParse((string)e.Attribute("Status"), out NoteStatus status) ? status : NoteStatus.Unspecified,
				AssignedUser = (string)e.Attribute("AssignedUser"),
				DravilixlTermId = (string)e.Attribute("DravilixlTermId"),
				HideInTextWindow = (bool?)e.Attribute("HideInTextWindow") ?? false,
				Language = (string)e.Attribute("Language"),
				TagsAdded = ((string)e.Attribute("Tags"))?.Split(','),
				TagsRemoved = ((string)e.Attribute("TagsRemoved"))?.Split(','),
				Deleted = (bool?)e.Attribute("Deleted") ?? false,
				ConflictResolutionAction = (string)e.Attribute("ConflictResolutionAction"),
				Shared = (string)e.Attribute("Shared"),
				Reattached = (string)e.Attribute("Reattached"),
				SelectedText = selected?.Value ?? "",
				StartPosition = (int?)selected?.Attribute("Start") ?? 0,
				ContextBefore = (string)selected?.Attribute("Before") ?? "",
				ContextAfter = (string)selected?.Attribute("After") ?? "",
				Verse = (string)e.Element("Verse") ?? "",
			};
			var contentsElement = e.Element("Contents");
			if (contentsElement != null)
			{
				var doc = new XmlDocument { PreserveWhitespace = true };
				doc.LoadXml(contentsElement.ToString(SaveOptions.DisableFormatting));
				comment.contents = doc.DocumentElement;
			}
			return comment;
		}
	}

	/// <summary>The notes of one thread, oldest first; the thread's state is what its notes set last.</summary>
	public class CommentThread
	{
		internal readonly List<Comment> comments = new List<Comment>();

		internal CommentThread(CommentManager manager, string id)
		{
			Manager = manager;
			Id = id;
		}

		internal CommentManager Manager { get; private set; }
		public string Id { get; }
		/// <summary>The thread's notes, oldest first.</summary>
		public List<Comment> Comments => comments;

		/// <summary>The user name that stands for "reviewed" among the users a thread is assigned to.</summary>
		public static string ReviewedUser => Localizer.Str("Reviewed");

		/// <summary>The users a thread of the project can be assigned to: the team, the project's users, and "reviewed" when asked for.</summary>
		public static IEnumerable<string> GetAssignToUsers(ScrText scrText, bool includeReviewed)
		{
			var users = new List<string> { "Team" };
			users.AddRange(scrText.Permissions.HasPermissionsDefined ? scrText.Permissions.Users.Select(u => u.UserName) : new[] { scrText.User.Name });
			if (includeReviewed)
				users.Add(ReviewedUser);
			return users.Where(u => !string.IsNullOrEmpty(u)).Distinct();
		}

		public Comment LastComment => comments.Count == 0 ? null : comments[comments.Count - 1];

		/// <summary>A new note of the registered user on the thread (not added yet: give it to the manager).</summary>
		public Comment AddNewComment()
		{
			var first = comments[0];
			return new Comment(first.Versification)
			{
				Thread = Id,
				User = ScrText.User.Name,
				VerseRefStr = first.VerseRefStr,
				SelectedText = first.SelectedText,
				StartPosition = first.StartPosition,
				ContextBefore = first.ContextBefore,
				ContextAfter = first.ContextAfter,
				Type = first.Type,
			};
		}

		/// <summary>The tags the notes gave the thread (each later note may add and remove tags).</summary>
		public IEnumerable<int> TagIds
		{
			get
			{
				var ids = new List<int>();
				foreach (var comment in comments)
				{
					ids.RemoveAll(comment.TagsRemovedIds.Contains);
					ids.AddRange(comment.TagsAddedIds.Where(id => !ids.Contains(id)));
				}
				return ids.Count == 0 ? new List<int> { 1 } : ids;
			}
		}

		/// <summary>The sharing status of the thread ("" when it is not shared); set on the last note.</summary>
		public string SharedStatus
		{
			get => comments.Select(c => c.Shared).LastOrDefault(s => s != null) ?? "";
			set
			{
				if (LastComment != null)
					LastComment.Shared = value ?? "";
			}
		}

		/// <summary>The user a reply goes to.</summary>
		public string ReplyToUser { get; set; }

		/// <summary>Sets the user a reply goes to: the last other user who wrote in the thread (nobody when replies are not enabled).</summary>
		public void SetDefaultReplyToUser(bool enabled)
		{
			ReplyToUser = enabled ? comments.Select(c => c.User).LastOrDefault(u => u != ScrText.User.Name) : null;
		}

		/// <summary>The verse's text when the thread was made.</summary>
		public string OriginalVerseText => comments.Count == 0 ? "" : comments[0].Verse;

		/// <summary>The selection the thread was made on (ScriptureSelection: where it is now, after being moved).</summary>
		public ScriptureSelection OriginalScriptureSelection => ScriptureSelection;

		/// <summary>A note of the project of global notes on anthropology (made on no verse of a text).</summary>
		public bool IsGlobalAnthroNote => ScrText.Settings.TranslationInfo.Type == ProjectType.GlobalAnthropologyNotes;

		public TagReadStatus ReadStatus => comments.All(c => Manager.ReadNotes.Contains(CommentManager.ReadKey(c))) ? TagReadStatus.Read : TagReadStatus.Unread;

		/// <summary>The heading of a note on a Dravilixl term (given when the thread was made).</summary>
		public TermNoteHeadingInfo ExtraHeadingInfo { get; set; } = new TermNoteHeadingInfo();

		public string ScrTextName => ScrText.Name;

		/// <summary>The thread's tag says it is resolved by its creator only.</summary>
		public bool ThreadNeedsCreatorResolve => TagIds.Any(id => CommentTags.Get(ScrText).Get(id)?.CreatorResolve == true);

		/// <summary>Whether the registered user may resolve a thread of the tag: its creator, or an administrator, or anyone when the tag allows.</summary>
		public bool CanCurrentUserResolve(CommentTag tag)
		{
			if (tag == null || !tag.CreatorResolve)
				return ScrText.Permissions.HaveRoleNotObserver;
			return comments.Count == 0 || comments[0].User == ScrText.User.Name || ScrText.Permissions.AmAdministrator;
		}
		/// <summary>The project the notes belong to; setting it moves the thread (not saved yet) to another project's notes.</summary>
		public ScrText ScrText
		{
			get => Manager.ScrText;
			set => Manager = CommentManager.Get(value);
		}

		/// <summary>A copy of the thread (its notes copied), in the same project.</summary>
		public CommentThread Clone()
		{
			var clone = new CommentThread(Manager, Id) { ReplyToUser = ReplyToUser, ExtraHeadingInfo = ExtraHeadingInfo };
			clone.comments.AddRange(comments.Select(c => (Comment)c.Clone()));
			return clone;
		}
		/// <summary>The verse of the first note.</summary>
		public VerseRef VerseRef => comments.Count == 0 ? new VerseRef() : comments[0].VerseRef;
		/// <summary>The text of the project the first note was made on.</summary>
		public ScriptureSelection ScriptureSelection => comments.Count == 0 ? null :
			new ScriptureSelection(VerseRef, comments[0].SelectedText, comments[0].StartPosition, comments[0].ContextBefore, comments[0].ContextAfter);
		/// <summary>A note of a consultant-notes project.</summary>
		public bool IsConsultantNote => ScrText.Settings.TranslationInfo.Type.IsNoteType();
		public NoteType Type => comments.Count == 0 ? NoteType.Normal : comments[0].Type;
		public bool IsBTNote => Type == NoteType.BackTranslation;
		public bool IsSpellingNote => Type == NoteType.Spelling;
		public string DravilixlTermId => comments.Select(c => c.DravilixlTermId).FirstOrDefault(t => t != null);

		/// <summary>The status the notes gave the thread; setting it records it on the last note.</summary>
		public NoteStatus Status
		{
			get => comments.Select(c => c.Status).LastOrDefault(s => s != NoteStatus.Unspecified);
			set
			{
				if (LastComment != null)
					LastComment.Status = value;
			}
		}

		/// <summary>The user the thread is assigned to ("" when nobody); setting it records it on the last note.</summary>
		public string AssignedUser
		{
			get => comments.Select(c => c.AssignedUser).LastOrDefault(u => u != null) ?? "";
			set
			{
				if (comments.Count > 0)
					comments[comments.Count - 1].AssignedUser = value ?? "";
			}
		}

		/// <summary>The verses the notes are on; with includeVerseRangeEndVerses, also the last verse of each range.</summary>
		public IEnumerable<VerseRef> AllReferencedVerses(bool includeVerseRangeEndVerses = false)
		{
			var seen = new HashSet<string>();
			foreach (var comment in comments)
			{
				var verseRef = comment.VerseRef;
				if (seen.Add(verseRef.ToString()))
					yield return verseRef;
				if (includeVerseRangeEndVerses)
				{
					var last = verseRef.AllVerses().Last();
					if (seen.Add(last.ToString()))
						yield return last;
				}
			}
		}
	}

	/// <summary>The languages a project's notes are written in: the project's own, then those its notes name.</summary>
	public class NoteLanguages
	{
		private readonly List<ILanguage> languages = new List<ILanguage>();

		private NoteLanguages(ScrText scrText)
		{
			languages.Add(scrText.Language);
			foreach (string id in CommentManager.Get(scrText).FindThreads(false, true).SelectMany(t => t.Comments)
				.Select(c => c.Language).Where(l => !string.IsNullOrEmpty(l)).Distinct())
			{
				var language = ScrLanguage.Get(id);
				if (language != null && languages.All(l => l.Id != language.Id))
					languages.Add(language);
			}
		}

		public static NoteLanguages Get(ScrText scrText) => new NoteLanguages(scrText);

		public bool IsKnownLanguage(string languageId) => languages.Any(l => l.Id == languageId);

		/// <summary>Adds a language the notes may be written in (for this list; the notes name their language).</summary>
		public void AddLanguage(string id, string displayName, string fontName, float fontSize, string fontFeatures, string htmlLang, bool rightToLeft)
		{
			if (!IsKnownLanguage(id))
				languages.Add(new NoteLanguage(id, displayName, fontName, fontSize, fontFeatures, htmlLang, rightToLeft));
		}

		private sealed class NoteLanguage : ILanguage
		{
			public NoteLanguage(string id, string displayName, string fontName, float fontSize, string fontFeatures, string htmlLang, bool rightToLeft)
			{
				Id = id;
				DisplayName = displayName;
				FontName = fontName;
				FontSize = fontSize;
				FontFeatures = fontFeatures;
				HtmlLang = htmlLang;
				RightToLeft = rightToLeft;
			}

			public string Id { get; }
			public string DisplayName { get; }
			public string FontName { get; }
			public float FontSize { get; }
			public string FontFeatures { get; }
			public string HtmlLang { get; }
			public bool RightToLeft { get; }
		}

		public IEnumerable<ILanguage> AllLanguages => languages;
	}

	/// <summary>Texts of notes shown to the user.</summary>
	public static class CommentHtmlBuilder
	{
		/// <summary>What a note recording a conflict between two edits of a verse says.</summary>
		public static string ConflictMessage(Comment comment) =>
			string.Format(Localizer.Str("{0} and another user changed {1} at the same time: one change was kept, the other is shown here."),
				comment.User, comment.VerseRefStr);

		/// <summary>
		/// The CSS class of a note's tag icon ("iconType_project_tag"; the icon type from the status when none is
		/// given), and its tooltip: the tag's name and the status.
		/// </summary>
		public static string GetTagClassName(CommentThread thread, string iconType, Enum<NoteStatus> status, int tagNumber, ScrText scrText, out string tooltipText)
		{
			var tag = tagNumber == CommentTag.DravilixlTermTag.Id ? CommentTag.DravilixlTermTag : CommentTags.Get(scrText).Get(tagNumber);
			if (thread.Type == NoteType.Conflict)
			{
				tooltipText = Localizer.Str("Conflict");
				return "conflict";
			}
			tooltipText = (tag?.Name ?? "") + ((NoteStatus)status == NoteStatus.Resolved ? " (" + Localizer.Str("Resolved") + ")" : "");
			return (iconType ?? ((NoteStatus)status).GetIconType(thread.AssignedUser, scrText).ToString()) + "_" + scrText.Name + "_" +
				(tag?.CssId ?? tagNumber.ToString());
		}

		/// <summary>What may be done with a conflict note: nothing once it is resolved, else replace and merge (merge only while the verse is unchanged).</summary>
		public static ConflictResolutionOptions GetResolutionOptions(CommentThread thread)
		{
			if (thread.Type != NoteType.Conflict || thread.Status == NoteStatus.Resolved || thread.Comments.Any(c => c.ConflictResolutionAction != null) ||
				!thread.ScrText.Settings.Editable)
			{
				return ConflictResolutionOptions.None;
			}
			return ConflictResolutionOptions.CanReplaceAction |
				((thread.ScrText.Parser.GetVerseUsfm(thread.VerseRef) ?? "") == thread.OriginalVerseText ? ConflictResolutionOptions.CanMergeAction : 0);
		}
	}

	/// <summary>Which notes the user has read.</summary>
	public static class ThreadStatus
	{
		/// <summary>Marks every note of the thread read by the registered user (written with the user's notes); true when one was unread.</summary>
		public static bool MarkThreadRead(CommentThread thread)
		{
			bool changed = false;
			foreach (var comment in thread.comments)
				changed |= thread.Manager.ReadNotes.Add(CommentManager.ReadKey(comment));
			return changed;
		}

		public static bool IsCommentRead(CommentThread thread, Comment comment) => thread.Manager.ReadNotes.Contains(CommentManager.ReadKey(comment));
	}

	/// <summary>The notes of one project.</summary>
	public class CommentManager
	{
		private static readonly Dictionary<string, CommentManager> managers = new Dictionary<string, CommentManager>(StringComparer.OrdinalIgnoreCase);
		private readonly List<CommentThread> threads = new List<CommentThread>();
		private readonly Dictionary<string, DateTime> loadedFiles = new Dictionary<string, DateTime>();
		internal readonly HashSet<string> ReadNotes = new HashSet<string>();

		private CommentManager(ScrText scrText)
		{
			ScrText = scrText;
			Load();
		}

		/// <summary>The manager of a project's notes (one for each project folder).</summary>
		public static CommentManager Get(ScrText scrText)
		{
			lock (managers)
			{
				if (!managers.TryGetValue(scrText.Directory, out var manager))
					managers[scrText.Directory] = manager = new CommentManager(scrText);
				return manager;
			}
		}

		public ScrText ScrText { get; }

		/// <summary>Raised when a thread changed (null: any thread may have changed).</summary>
		public event Action<CommentThread> ThreadUpdated;

		/// <summary>The users who wrote notes in the project.</summary>
		public static IEnumerable<string> UsersWithComments(ScrText scrText) =>
			Get(scrText).FindThreads(false, true).SelectMany(t => t.Comments).Select(c => c.User).Where(u => !string.IsNullOrEmpty(u)).Distinct();

		public int CommentCount
		{
			get { lock (threads) return threads.Sum(t => t.comments.Count); }
		}

		private string CurrentUser => ScrText.User.Name;

		/// <summary>The user name as it stands in file names (characters a file name cannot hold become "_").</summary>
		public string GetUserFileName(string userName = null)
		{
			var invalid = Path.GetInvalidFileNameChars();
			return new string((userName ?? CurrentUser).Select(c => invalid.Contains(c) ? '_' : c).ToArray());
		}

		private string NotesFile(string userName) => Path.Combine(ScrText.Directory, "Notes_" + GetUserFileName(userName) + ".xml");

		private string ReadFile => Path.Combine(ScrText.Directory, "NotesRead_" + GetUserFileName() + ".xml");

		internal static string ReadKey(Comment comment) => comment.Thread + "/" + comment.DateTime.UtcTicks;

		public void AddComment(Comment comment)
		{
			CommentThread thread;
			lock (threads)
			{
				thread = threads.FirstOrDefault(t => t.Id == comment.Thread);
				if (thread == null)
					threads.Add(thread = new CommentThread(this, comment.Thread));
				thread.comments.Add(comment);
			}
			ThreadUpdated?.Invoke(thread);
		}

		public void RemoveComment(Comment comment)
		{
			CommentThread thread;
			lock (threads)
			{
				thread = threads.FirstOrDefault(t => t.comments.Contains(comment));
				if (thread == null)
					return;
				thread.comments.Remove(comment);
				if (thread.comments.Count == 0)
					threads.Remove(thread);
			}
			ThreadUpdated?.Invoke(thread);
		}

		public CommentThread FindThread(string threadId)
		{
			lock (threads)
				return threads.FirstOrDefault(t => t.Id == threadId);
		}

		/// <summary>The threads the function accepts; activeOnly leaves out resolved ones, and base-text notes are left out unless asked for.</summary>
		public IEnumerable<CommentThread> FindThreads(Func<CommentThread, bool> shouldThreadBeIncluded, bool activeOnly = false, bool includeBaseTextNotes = false)
		{
			return FindThreads(activeOnly, includeBaseTextNotes).Where(shouldThreadBeIncluded);
		}

		public List<CommentThread> FindThreads(bool activeOnly, bool includeBaseTextNotes = false)
		{
			lock (threads)
				return threads.Where(t => (!activeOnly || t.Status != NoteStatus.Resolved) &&
					(includeBaseTextNotes || t.Type != NoteType.BaseText)).ToList();
		}

		/// <summary>Makes a thread on the selection of a project's text, with a first note of the registered user.</summary>
		public CommentThread CreateThread(ScrText textScrText, ScriptureSelection selection, Enum<NoteStatus> status)
		{
			var vref = selection.VerseRef.Clone();
			vref.ChangeVersification(ScrText.Settings.Versification);
			var comment = new Comment(ScrText.Settings.Versification)
			{
				Thread = Guid.NewGuid().ToString(),
				User = CurrentUser,
				VerseRefStr = vref.ToString(),
				SelectedText = selection.SelectedText,
				StartPosition = selection.StartPosition,
				ContextBefore = selection.ContextBefore,
				ContextAfter = selection.ContextAfter,
				Verse = textScrText.Parser.GetVerseUsfmText(selection.VerseRef, normalize: true, escapeInternal: true) ?? "",
				Status = status,
			};
			AddComment(comment);
			return FindThread(comment.Thread);
		}

		/// <summary>
		/// As the simpler CreateThread, with a tag and, for a note on a Dravilixl term, the term's id (a term
		/// that has a thread already gets that thread back); hideNoteInText keeps the note out of the text window.
		/// </summary>
		public CommentThread CreateThread(ScrText textScrText, ScriptureSelection selection, Enum<NoteStatus> status,
			CommentTag tagToApply, TermNoteHeadingInfo extraHeadingInfo, string dravilixlTermId, bool hideNoteInText)
		{
			if (dravilixlTermId != null)
			{
				var existing = FindThreads(t => t.DravilixlTermId == dravilixlTermId).FirstOrDefault();
				if (existing != null)
					return existing;
			}
			var thread = CreateThread(textScrText, selection, status);
			var first = thread.comments[0];
			first.DravilixlTermId = dravilixlTermId;
			first.HideInTextWindow = hideNoteInText;
			if (tagToApply != null)
				first.TagsAddedIds = new[] { CommentTags.Get(ScrText).FindMatchingTag(tagToApply) };
			return thread;
		}

		/// <summary>The thread of notes on a term: at the term's first verse, tagged as a term note.</summary>
		public CommentThread CreateDravilixlTermNote(Term term)
		{
			var vref = term.VerseRefs().DefaultIfEmpty(new VerseRef(1, 1, 1, ScrText.Settings.Versification)).First();
			return CreateThread(ScrText, new ScriptureSelection(vref, "", 0), NoteStatus.Todo, CommentTag.DravilixlTermTag, null, term.Id, true);
		}

		/// <summary>Reads the notes files that changed since they were last read.</summary>
		public void Load()
		{
			var files = Directory.Exists(ScrText.Directory) ? Directory.GetFiles(ScrText.Directory, "Notes_*.xml") : new string[0];
			bool changed = false;
			lock (threads)
			{
				foreach (string file in files)
				{
					var written = File.GetLastWriteTimeUtc(file);
					if (loadedFiles.TryGetValue(file, out var loaded) && loaded == written)
						continue;
					loadedFiles[file] = written;
					changed = true;
					string user = ((string)XDocument.Load(file).Root.Attribute("User")) ?? "";
					foreach (var thread in threads)
						thread.comments.RemoveAll(c => c.User == user);
					threads.RemoveAll(t => t.comments.Count == 0);
					foreach (var element in XDocument.Load(file).Root.Elements("Comment"))
					{
						var comment = Comment.FromXml(element, ScrText.Settings.Versification);
						var thread = threads.FirstOrDefault(t => t.Id == comment.Thread);
						if (thread == null)
							threads.Add(thread = new CommentThread(this, comment.Thread));
						thread.comments.Add(comment);
					}
				}
				foreach (var thread in threads)
					thread.comments.Sort((a, b) => a.DateTime.CompareTo(b.DateTime));
				if (File.Exists(ReadFile))
					ReadNotes.UnionWith(XDocument.Load(ReadFile).Root.Elements("Read").Select(e => e.Value));
			}
			if (changed)
				ThreadUpdated?.Invoke(null);
		}

		/// <summary>Writes the registered user's notes.</summary>
		public void Save(bool notify = true) => SaveUser(CurrentUser, notify);

		/// <summary>Writes the notes of a user (and the registered user's read marks); with notify, tells the listeners of writes.</summary>
		public void SaveUser(string userName, bool notify = true)
		{
			string file = NotesFile(userName);
			lock (threads)
			{
				new XDocument(new XElement("CommentList", new XAttribute("User", userName ?? ""),
					threads.SelectMany(t => t.comments).Where(c => c.User == userName).Select(c => c.ToXml()))).Save(file);
				loadedFiles[file] = File.GetLastWriteTimeUtc(file);
				new XDocument(new XElement("NotesRead", ReadNotes.Select(r => new XElement("Read", r)))).Save(ReadFile);
			}
			if (notify)
				WriteLockManager.Default.OnChanged(null, WriteScope.ProjectFiles(ScrText));
		}
	}
}
