using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Xml;
using NetLoc;
using Paratext.Data;
using Paratext.Data.Plugins;
using Paratext.Data.ProjectComments;
using Paratext.Data.Terms;
using Paratext.InternalShared.ScriptureEditor;
using PtxUtils;
using SIL.Scripture;

namespace Paratext.InternalShared.ProjectComments
{
	/// <summary>
	/// Instance attached to a ParatextData.ScrText to provide backend functionality for comments and other annotations.
	/// (used for ScriptureEditor backend connections)
	///
	/// Implements ICommentManager, which provides the narrow interface required by Plugins
	/// </summary>
	public class ParatextCommentManager : ICommentManager
	{
		/// <summary>
		/// Raised after every Load and Save and by OnAnnotationsChanged. The constructor adds two
		/// handlers here that mark the comment and consultant-note annotation sources dirty for
		/// this project.
		/// </summary>
		public event EventHandler<AnnotationsChangedEventArgs> AnnotationsChanged;

		/// <summary>
		/// Cache used for recalculating a thread's scripture selection whenever it we believe
		/// the thread could have been affected by edits to scripture. Some settings impact this
		/// as well and the cache is cleared if those settings change.
		/// If changing the word level annotation of the threads selected text, clear the cache
		/// before asking for an updated selection so it gets calculated from scratch.
		/// </summary>
		/// <remarks>protected for testability</remarks>
		protected Dictionary<string, ScriptureSelection> RecalculatedScriptureSelections =
			new Dictionary<string, ScriptureSelection>();

		/// <summary>
		/// Pairs a thread with the verse it references. That verse can differ from the displayed
		/// verse it is filed under in commentAssignments.
		/// </summary>
		private sealed class AttachedAnnotationInfo
		{
			public readonly CommentThread Thread;
			public readonly VerseRef VerseRef;

			public AttachedAnnotationInfo(CommentThread thread, VerseRef verseRef)
			{
				Thread = thread;
				VerseRef = verseRef;
			}
		}

		/// <summary>
		/// Maps each displayed verse to the threads placed on it. A thread appears at most once per
		/// verse list. The map is rebuilt by AssignVerses and emptied by ClearCacheFor.
		/// </summary>
		private readonly Dictionary<VerseRef, List<AttachedAnnotationInfo>> commentAssignments =
			new Dictionary<VerseRef, List<AttachedAnnotationInfo>>();

		/// <summary>
		/// Maps a thread id to the displayed verse it was last placed on. AssignVerses keeps it, so
		/// a thread stays put while the shown range shifts. Only ClearCacheFor empties it.
		/// </summary>
		private readonly Dictionary<string, VerseRef> verseAssignments = new Dictionary<string, VerseRef>();

		protected readonly CommentManager manager;
		/// <summary>
		/// Holds one manager per project Guid. It is always read and written under a lock on
		/// itself.
		/// </summary>
		protected static readonly WeakMRUCache<HexId, ParatextCommentManager> commentManagers =
			new WeakMRUCache<HexId, ParatextCommentManager>(0);

		// Initialized here to avoid checking for null
		protected static Func<ScrText, ParatextCommentManager> ParatextCommentManagerFactory = scrText => new ParatextCommentManager(scrText);

		/// <summary>
		/// Guards commentAssignments, verseAssignments and RecalculatedScriptureSelections.
		/// </summary>
		private readonly object syncObject = new object();

		/// <summary>
		/// Instances are created only through Get, via ParatextCommentManagerFactory.
		/// </summary>
		protected ParatextCommentManager(ScrText scrText)
		{
			manager = CommentManager.Get(scrText);

			// Any thread update clears this manager's caches through ClearCacheFor.
			manager.ThreadUpdated += manager_ThreadUpdated;

			// Always mark the comment annotation source as dirty whenever comments change.
			// This is required to clear caches.
			AnnotationsChanged += (sender, e) =>
									CommentAnnotationSource.Instance.OnAnnotationsChanged(scrText);
			AnnotationsChanged += (sender, e) =>
									ConsultantNotesAnnotationSource.Instance.OnAnnotationsChanged(scrText);
		}

		public static List<ParatextCommentManager> GetCommentManagers(List<ScrText> scrTexts)
		{
			return scrTexts.Select(Get).ToList();
		}

		/// <summary>
		/// Returns the cached manager for the project's Guid, creating it with the factory on first
		/// request.
		/// </summary>
		public static ParatextCommentManager Get(ScrText scrText)
		{
			lock (commentManagers)
			{
				return commentManagers.Get(scrText.Guid, scr => ParatextCommentManagerFactory(scrText));
			}
		}

		/// <summary>
		/// The next Get for this project builds a new manager.
		/// </summary>
		public static void RemoveCommentManager(ScrText scrText)
		{
			lock (commentManagers)
			{
				commentManagers.RemoveKey(scrText.Guid);
			}
		}

		public int CommentCount
		{
			get { return manager.CommentCount; }
		}

		public ScrText ScrText
		{
			get { return manager.ScrText; }
		}

		public void AddComment(Comment comment)
		{
			manager.AddComment(comment);
		}

		public void RemoveComment(Comment comment)
		{
			manager.RemoveComment(comment);
		}

		public CommentThread FindThread(string threadId)
		{
			return manager.FindThread(threadId);
		}

		/// <summary>
		/// Finds all threads in this project. If includedBaseTextNotes is false, do not include
		/// threads which have the base text flag set active.
		/// </summary>
		public IEnumerable<CommentThread> FindThreads(
			Func<CommentThread, bool> shouldThreadBeIncluded, bool activeOnly = false, bool includeBaseTextNotes = false)
		{
			return manager.FindThreads(shouldThreadBeIncluded,
						activeOnly: activeOnly, includeBaseTextNotes: includeBaseTextNotes);
		}

		/// <summary>
		/// Finds all threads in this project.
		/// </summary>
		/// <returns>All threads for this project.</returns>
		public List<CommentThread> FindThreads(bool activeOnly = false)
		{
			return manager.FindThreads(activeOnly, false);
		}

		/// <summary>
		/// Gets the localized username suited for file-name
		/// pass a username if it is not the current user
		/// </summary>
		public string GetUserFileName(string userName = null)
		{
			return manager.GetUserFileName(userName);
		}

		/// <summary>
		/// Rebuilds the placement of active threads on the verses being shown. A null or empty list
		/// returns at once and leaves the earlier placements in place. Only the first verse's
		/// versification is checked, so all verses are expected to share it.
		/// </summary>
		public void AssignVerses(List<VerseRef> verses)
		{
			if (verses == null || verses.Count == 0)
				return;

			var firstRef = verses[0];
			// Converts to the project versification so the keys match the threads' own references.
			// The caller's list is not modified.
			if (firstRef.Versification != manager.ScrText.Settings.Versification)
			{
				List<VerseRef> newVerses = new List<VerseRef>(verses.Count);
				foreach (VerseRef verse in verses)
				{
					VerseRef newRef = verse.Clone();
					newRef.ChangeVersification(manager.ScrText.Settings.Versification);
					newVerses.Add(newRef);
				}
				verses = newVerses;
			}

			lock (syncObject)
			{
				// verseAssignments is deliberately kept, so earlier placements can be reused
				// below.
				commentAssignments.Clear();

				// Only thread references in a chapter being shown are considered.
				var chapters = new HashSet<int>(verses.Select(v => v.BBBCCC));
				// Keyed by verse including segment. For duplicate keys the later verse wins.
				var verseMap = new Dictionary<string, VerseRef>(verses.Count);
				foreach (var verse in verses)
					verseMap[verse.BBBCCCVVVS] = verse;
				// In note-type projects, references that match no shown verse are dropped instead
				// of being attached to the first verse.
				bool hasVerse0 = ScrText.Settings.TranslationInfo.Type.IsNoteType();

				foreach (var thread in manager.FindThreads(activeOnly: true))
				{
					// Back-translation and spelling notes are never placed.
					if (thread.IsBTNote || thread.IsSpellingNote)
						continue;
					foreach (var threadRef in from r in thread.AllReferencedVerses(includeVerseRangeEndVerses: false)
							where chapters.Contains(r.BBBCCC) select r)
					{
						// A failure on one reference is traced and the loop moves on to the next.
						try
						{
							VerseRef verse;
							// On a miss, verse stays default, which is what the IsDefault checks
							// below test.
							verseMap.TryGetValue(threadRef.BBBCCCVVVS, out verse);
							// Fallback order: exact segment match, then the previous placement if
							// that verse is still shown, then an overlapping range in the same
							// chapter, then the same verse number ignoring segment, then the last
							// shown verse before it. For example, a thread on 3:5 with only 3:4
							// and 3:6 shown lands on 3:4.
							if (verse.IsDefault)
							{
								// First check top verse for previous assignment, otherwise we can hide/show comments by changing scroll position
								if (!verseAssignments.TryGetValue(thread.Id, out verse) || !verses.Contains(verse))
									verse = default(VerseRef);
							}
							if (verse.IsDefault)
								verse = verses.FirstOrDefault(v => v.BBBCCC == threadRef.BBBCCC && VerseRef.AreOverlappingVersesRanges(v.Verse, threadRef.Verse));
							if (verse.IsDefault)
								verse = verses.FirstOrDefault(v => v.BBBCCCVVV == threadRef.BBBCCCVVV);
							if (verse.IsDefault)
								verse = verses.LastOrDefault(v => v.BBBCCCVVV < threadRef.BBBCCCVVV);
							if (verse.IsDefault)
							{
								if (hasVerse0)
									continue;
								// The reference comes before every shown verse, so it is attached
								// to the first one.
								verse = verses[0]; // File comment
							}
							verseAssignments[thread.Id] = verse;

							List<AttachedAnnotationInfo> threads;
							if (!commentAssignments.TryGetValue(verse, out threads))
								commentAssignments[verse] = threads = new List<AttachedAnnotationInfo>();
							// A thread whose several references land on one verse is added once,
							// carrying its first matching reference.
							if (!threads.Exists(ann => ann.Thread == thread))
								threads.Add(new AttachedAnnotationInfo(thread, threadRef));
						}
						catch (Exception e)
						{
							Trace.TraceError("Error assigning comment: {0}", e.Message);
						}
					}
				}
			}
		}

		/// <summary>
		/// Reflects only the last AssignVerses. It returns false after ClearCacheFor until
		/// AssignVerses runs again.
		/// </summary>
		public bool HasCommentForVerse(VerseRef verseRef)
		{
			if (verseRef.Versification != manager.ScrText.Settings.Versification)
			{
				verseRef = verseRef.Clone();
				verseRef.ChangeVersification(manager.ScrText.Settings.Versification);
			}
			List<AttachedAnnotationInfo> threads;
			lock (syncObject)
			{
				commentAssignments.TryGetValue(verseRef, out threads);
			}
			return threads != null && threads.Count > 0;
		}

		/// <summary>
		/// A null thread clears every cached selection; otherwise only that thread's is removed. In
		/// both cases all verse placements are dropped.
		/// </summary>
		public void ClearCacheFor(CommentThread thread)
		{
			lock (syncObject)
			{
				if (thread == null)
				{
					// Clear the whole dictionary (RecalculatedScriptureSelections) if nothing economical can be said
					// about the threads
					RecalculatedScriptureSelections.Clear();
				}
				else
				{
					RecalculatedScriptureSelections.Remove(thread.Id);
				}

				verseAssignments.Clear();
				commentAssignments.Clear();
			}
		}

		/// <summary>
		/// Gets the ScriptureSelection from the RecalculatedScriptureSelections dictionary for the specified thread Id
		/// If there is an existing entry for the Id, returns true, otherwise returns false
		/// </summary>
		/// <remarks>
		/// This calculation and any caching of it is done in ParatextCommentManager since it is
		/// dependent on the project (and interfaces with word-level notes).
		/// </remarks>
		public bool TryGetRecalculatedScriptureSelections(string threadId, out ScriptureSelection scriptureSelection)
		{
			// Keyed by thread id.
			lock (syncObject)
				return RecalculatedScriptureSelections.TryGetValue(threadId, out scriptureSelection);
		}

		public void SetRecalculatedScriptureSelections(string threadId, ScriptureSelection value)
		{
			lock (syncObject)
				RecalculatedScriptureSelections[threadId] = value;
		}

		#region Load/Save

		/// <summary>
		/// Raises AnnotationsChanged after every load, whether or not anything changed.
		/// </summary>
		public void Load()
		{
			// Concurrent reading is safe, so don't lock on a load which prevents writes while loading
			// Locking makes editor slow if we call it too often (even though it only does something
			// if the file has changed)
			manager.Load();
			OnAnnotationsChanged();
		}

		/// <summary>
		/// Raises AnnotationsChanged after saving. SaveUser does not.
		/// </summary>
		public void Save(bool notify = true)
		{
			manager.Save(notify);
			OnAnnotationsChanged();
		}

		public void SaveUser(string username, bool notify = true)
		{
			manager.SaveUser(username, notify);
		}

		#endregion

		/// <summary>
		/// Notifies clients that the annotations changed when a comment file changes
		/// </summary>
		public void OnAnnotationsChanged()
		{
			// Any objects handling our annotations should listen to the below event, and then call
			// GetAnnotations whenever needed.
			AnnotationsChanged?.Invoke(manager, new AnnotationsChangedEventArgs(manager.ScrText));
		}

		/// <summary>
		/// Return the note annotations for the given verseRef
		/// </summary>
		/// <param name="verseRef"></param>
		/// <returns></returns>
		public IEnumerable<Annotation> GetAnnotations(VerseRef verseRef)
		{
			// Uses the placements from the last AssignVerses. Evaluation is deferred until
			// enumerated.
			foreach (var thread in FindThreads(verseRef))
			{
				if (thread.Thread.Status != NoteStatus.Resolved) // Not applicable anymore.
					yield return new CommentAnnotation(this, thread.Thread, thread.VerseRef);
			}
		}

		#region Wrapper Methods

		public CommentThread CreateDravilixlTermNote(Term term)
		{
			return manager.CreateDravilixlTermNote(term);
		}

		public CommentThread CreateThread(ScrText textScrText, ScriptureSelection scriptureSelection, Enum<NoteStatus> status)
		{
			return manager.CreateThread(textScrText, scriptureSelection, status);
		}

		public CommentThread CreateThread(ScrText textScrText, ScriptureSelection selection, Enum<NoteStatus> status,
			CommentTag tagToApply, TermNoteHeadingInfo extraHeadingInfo, string dravilixlTermId, bool hideNoteInText)
		{
			return manager.CreateThread(textScrText, selection, status, tagToApply, extraHeadingInfo, dravilixlTermId, hideNoteInText);
		}

		#endregion

		/// <summary>
		/// Handle the final steps of creating or editing a comment, save the comment
		/// </summary>
		public virtual void EditCommentThread(CommentThread thread, bool threadIsNew,
			bool allowChangingTags, ScriptureSelection selection = null)
		{
			throw new NotImplementedException("EditCommentThread");
		}

		/// <summary>
		/// Creates a multi-scripture-text comment. This copies the given comment,
		/// appends the other scripture text names to the beginning of the comment
		/// and saves it:
		/// * in all projects which are not this scriptureText, if isInitialComment is false
		/// * OR in all projects, if isInitialComment is true
		///
		/// You should supply a lists of scripture texts, a comment which is in the scrText, and a boolean
		/// </summary>
		public static void CreateMultiScrTextComment(Comment comment, List<ScrText> scrTexts, bool isInitialComment,
			ScrText scrText)
		{
			// Create a list of scrText names, we will need this for naming comments for other scrTexts
			string combinedNames = string.Join(", ", scrTexts.Select(scr => scr.Name));

			// A reply from a project outside the list puts that project first in the prefix. For
			// example, list A, B from project C gives "[Projects: C, A, B] ".
			if (!isInitialComment && !scrTexts.Contains(scrText))
			{
				combinedNames = scrText.Name + ", " + combinedNames;
			}

			// This is the name of the ScrText shown in each comment
			// in a multi-ScrText comment thread
			combinedNames = string.Format(Localizer.Str("[Projects: {0}] "), combinedNames);

			// Store the current date: used for the reply comments
			DateTimeOffset dateTime = DateTimeOffset.Now;

			// new thread details for upcoming thread
			// generate a new comment for each scrText
			var tags = CommentTags.Get(scrText);
			// For a reply, the parent project is skipped because its comment was already added.
			foreach (var scrTextProject in scrTexts)
			{
				// No need to create a new comment for the parent ScrText (scrText) if this is not
				// an initial comment, because it will already have been added with AddComment
				if (isInitialComment || scrTextProject != scrText)
				{
					// From the Project in our list, get the Comment Manager
					var cm = ParatextCommentManager.Get(scrTextProject);

					// Copy the comment: the new clone we are creating will be for a different ScrText
					var newComment = (Comment)comment.Clone();

					// Replies take the current time and the parent project's user. Initial
					// comments keep the original's values.
					if (!isInitialComment)
					{
						// Reply comments get the current date
						newComment.DateTime = dateTime;
						// This comment is a reply comment, so we want the current ScrText
						// to be the user under which we store the comment thread
						newComment.User = scrText.User.Name;
					}

					// Copies for other projects get the reference and verse text in the target
					// versification, and tags mapped to that project's matching tags.
					if (scrTextProject != scrText)
					{
						// The verse ref and also the selected text are going to be scrText-specific
						// so, we need to change these.

						var newVerseRef = comment.VerseRef;
						newVerseRef.ChangeVersification(scrTextProject.Settings.Versification);
						newComment.VerseRefStr = newVerseRef.Text;
						// A verse with no text is stored as an empty string.
						newComment.Verse = scrTextProject.Parser.GetVerseUsfmText(newVerseRef, normalize: true, escapeInternal: true) ?? string.Empty;

						// We need to preserve standard tags with their standard meaning,
						// and keep user-defined ones as is too.
						if (newComment.TagsAdded != null)
						{
							var newTags = CommentTags.Get(scrTextProject);
							newComment.TagsAddedIds = newComment.TagsAddedIds.Select(tags.Get).Select(newTags.FindMatchingTag).ToArray();
						}
					}

					var contents = newComment.Contents;
					// The prefix goes into the first non-whitespace text node. With no such node,
					// the contents stay unprefixed.
					var textNode = FindFirstTextNode(contents);
					if (textNode != null)
					{
						textNode.InnerText = combinedNames + textNode.InnerText;
						newComment.Contents = contents;
					}

					// Create a new thread id, so that the comment goes to a new thread
					// Keep the same content (tags, selected text, etc.)
					newComment.Thread = Guid.NewGuid().ToString();

					// Add the comment to the other Scripture text's project
					cm.AddComment(newComment);
					// Each copy starts its own thread, which is unassigned, marked read and saved
					// with notification.
					var thread = cm.FindThread(newComment.Thread);
					thread.AssignedUser = "";
					ThreadStatus.MarkThreadRead(thread);
					cm.Save(notify: true);
				}
			}
		}

		private void manager_ThreadUpdated(CommentThread thread)
		{
			ClearCacheFor(thread);
		}

		/// <summary>
		/// Same conversion and lookup as HasCommentForVerse. Returns an empty sequence when nothing
		/// is placed on the verse.
		/// </summary>
		private IEnumerable<AttachedAnnotationInfo> FindThreads(VerseRef verseRef)
		{
			if (verseRef.Versification != manager.ScrText.Settings.Versification)
			{
				verseRef = verseRef.Clone();
				verseRef.ChangeVersification(manager.ScrText.Settings.Versification);
			}
			List<AttachedAnnotationInfo> threads;
			lock (syncObject)
			{
				commentAssignments.TryGetValue(verseRef, out threads);
			}
			return threads ?? Enumerable.Empty<AttachedAnnotationInfo>();
		}

		/// <summary>
		/// Find first text node in given XML
		/// </summary>
		private static XmlText FindFirstTextNode(XmlNode start)
		{
			// Follows only the first non-whitespace child at each level. <a><b/>text</a> returns
			// null because b has no children.
			XmlNode contentNode = start;
			while (!(contentNode is XmlText))
			{
				contentNode = contentNode.ChildNodes.Cast<XmlNode>()
					.FirstOrDefault(n => !(n is XmlWhitespace));
				if (contentNode == null)
					return null;
			}
			return (XmlText)contentNode; // Bypassing whitespace
		}
	}
}
