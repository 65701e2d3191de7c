using System;
using System.Collections.Generic;
using System.Linq;
using Paratext.Data;
using Paratext.InternalShared.ScriptureEditor;
using SIL.Scripture;

namespace Paratext.InternalShared.ProjectComments
{
	/// <summary>
	/// Gives the editor the comment threads of a project as annotations, through the project's
	/// comment manager, and tells it when they change.
	/// </summary>
	public class CommentAnnotationSource : AnnotationSource
	{
		public static readonly CommentAnnotationSource Instance = new CommentAnnotationSource();

		public event EventHandler<AnnotationsChangedEventArgs> AnnotationsChanged;

		/// <summary>The comment managers whose threads are shown with the text of this project.</summary>
		protected virtual IEnumerable<ParatextCommentManager> Managers(ScrText scrText)
		{
			yield return ParatextCommentManager.Get(scrText);
		}

		public void AssignVerses(ScrText scrText, List<VerseRef> verses, object usfmSource)
		{
			foreach (ParatextCommentManager manager in Managers(scrText))
				manager.AssignVerses(verses);
		}

		public IEnumerable<Annotation> GetAnnotations(ScrText scrText, VerseRef verseRef, string usfm)
		{
			return GetAnnotations(scrText, verseRef);
		}

		public IEnumerable<Annotation> GetAnnotations(ScrText scrText, VerseRef verseRef)
		{
			return Managers(scrText).SelectMany(manager => manager.GetAnnotations(verseRef));
		}

		public string GetCss(double zoom)
		{
			return ".comment, .commentTodo { font-size: " + (int)Math.Round(100 * zoom) + "%; }";
		}

		/// <summary>Comments are made on whole words.</summary>
		public bool MaintainSelectionsOnWordBoundaries()
		{
			return true;
		}

		/// <summary>Tells the listeners that the comments of a project changed.</summary>
		public void OnAnnotationsChanged(ScrText scrText)
		{
			AnnotationsChanged?.Invoke(this, new AnnotationsChangedEventArgs(scrText));
		}
	}

	/// <summary>
	/// Gives the editor the threads of the consultant notes projects based on a project, shown with
	/// that project's text.
	/// </summary>
	public class ConsultantNotesAnnotationSource : CommentAnnotationSource
	{
		public new static readonly ConsultantNotesAnnotationSource Instance = new ConsultantNotesAnnotationSource();

		protected override IEnumerable<ParatextCommentManager> Managers(ScrText scrText)
		{
			return ScrTextCollection.ScrTexts(IncludeProjects.ConsultantNotes)
				.Where(notes => notes.Settings.TranslationInfo.Type.IsNoteType() && notes.Settings.TranslationInfo.BaseProjectName == scrText.Name)
				.Select(ParatextCommentManager.Get);
		}
	}
}
