using System;
using System.Linq;
using Paratext.Data;
using Paratext.Data.ProjectComments;
using Paratext.InternalShared.ScriptureEditor;
using PtxUtils;
using SIL.Scripture;

namespace Paratext.InternalShared.ProjectComments
{
	/// <summary>
	/// A comment thread shown in the text, at the verse the comment manager placed it on.
	/// </summary>
	public class CommentAnnotation : Annotation
	{
		/// <summary>Makes the font of the hover text from a font name and size (set by the UI).</summary>
		public static Func<string, double, object> FontFactory;

		private readonly ParatextCommentManager manager;

		public CommentAnnotation(ParatextCommentManager manager, CommentThread thread, VerseRef verseRef)
		{
			this.manager = manager;
			Thread = thread;
			VerseRef = verseRef;
		}

		public CommentThread Thread { get; }

		/// <summary>The verse the thread is shown at.</summary>
		public VerseRef VerseRef { get; }

		/// <summary>The text the thread's first note was made on.</summary>
		public ScriptureSelection ScriptureSelection
		{
			get
			{
				Comment first = Thread.Comments.First();
				return new ScriptureSelection(first.VerseRef, first.SelectedText, first.StartPosition, first.ContextBefore, first.ContextAfter);
			}
		}

		public ScriptureSelection RecalculatedScriptureSelection
		{
			get => manager.TryGetRecalculatedScriptureSelections(Thread.Id, out ScriptureSelection selection) ? selection : null;
			set => manager.SetRecalculatedScriptureSelections(Thread.Id, value);
		}

		public string Style => Thread.Status == NoteStatus.Todo ? "commentTodo" : "comment";

		/// <summary>The icon of the thread's last note's first tag ("" when it has none).</summary>
		public string Icon
		{
			get
			{
				int[] tagIds = Thread.Comments.Last().TagsAddedIds;
				if (tagIds == null || tagIds.Length == 0)
					return "";
				return CommentTags.Get(manager.ScrText).Get(tagIds[0])?.Icon ?? "";
			}
		}

		/// <summary>Opens the thread for editing.</summary>
		public bool Click(int button, bool onIcon, object control, Coordinates point)
		{
			manager.EditCommentThread(Thread, false, true);
			return true;
		}

		/// <summary>The text of the thread's last note.</summary>
		public string HoverText => Thread.Comments.Last().Contents?.InnerText ?? "";
	}
}
