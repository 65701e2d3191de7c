using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Paratext.Data;
using Paratext.Data.ProjectComments;
using Paratext.InternalShared.ProjectComments;
using JetBrains.Annotations;
using PtxUtils;
using SIL.Scripture;

namespace Paratext.Base.ProjectComments
{
	/// <summary>
	/// Manages setting up Project Notes for the given project
	/// </summary>
	public class ParatextCommentManagerUI : ParatextCommentManager
	{
		/// <summary>
		/// Restarts at 0 whenever no editor is open and goes up by one for each further editor, so
		/// two open editors always get different numbers.
		/// </summary>
		private int editorInstanceNbr;

		/// <summary>
		/// Used to connect the VerseHistory button with functionality elsewhere
		/// </summary>
		public static event Action<VerseRef, ScrText> RequestVerseHistory;

		/// <summary>
		/// Call once to create the factory method to build ParatextCommentManagerUI objects
		/// </summary>
		public static void Initialize()
		{
			// Must run before the base class builds any manager, otherwise the factory produces
			// plain managers and this editor UI is never reached.
			ParatextCommentManagerFactory = scrText => new ParatextCommentManagerUI(scrText);
		}

		#region constructors etc..
		/// ------------------------------------------------------------------------------------
		[PublicAPI]
		protected ParatextCommentManagerUI(ScrText scrText) : base(scrText)
		{
		}

		#endregion
		/// <summary>
		/// Keyed by thread id so each thread has at most one editor window; an entry is removed
		/// when its form closes.
		/// </summary>
		readonly Dictionary<string, CommentEditorForm> openEditorForms = new Dictionary<string, CommentEditorForm>();

		/// <summary>
		/// Edits (or reviews, if read only) a thread, opening a dialog box and showing the entire specific thread
		/// </summary>
		/// <param name="thread">The thread to edit/review</param>
		/// <param name="threadIsNew">true if it is a new thread</param>
		/// <param name="allowChangingTags">true to allow editing tags; false to prevent editing the NoteType even for new notes</param>
		/// <param name="selection">Scripture selection (null to use local reference)</param>
		public override void EditCommentThread(CommentThread thread, bool threadIsNew, bool allowChangingTags, ScriptureSelection selection = null)
		{
			var scrTextToPersist = manager.ScrText;
			// If the project is missing or its pending changes cannot be persisted, no editor
			// opens.
			if (scrTextToPersist?.PersistChanges() != true)
				return;

			CommentEditorForm frm;
			// A thread that already has an open window is brought to the front instead of getting
			// a second editor.
			if (openEditorForms.TryGetValue(thread.Id, out frm))
			{
				frm.Activate();
			}
			else
			{
				if (openEditorForms.Count == 0)
					editorInstanceNbr = 0;
				else
					editorInstanceNbr++;
				// These shenanigans ensure we will always have the correct versification
				scrTextToPersist.Normalize(selection);
				frm = new CommentEditorForm(this, thread, editorInstanceNbr, threadIsNew, allowChangingTags, selection);
				if (RequestVerseHistory != null)
					frm.RequestVerseHistory += RequestVerseHistory;
				var threadId = thread.Id;
				// Captures the id in a local so the FormClosed handler removes the same key that
				// was added.
				frm.FormClosed += (o, e) => openEditorForms.Remove(threadId);
				openEditorForms[threadId] = frm;
				frm.Show(ParatextBase.MainWindow);
			}
		}
	}
}
