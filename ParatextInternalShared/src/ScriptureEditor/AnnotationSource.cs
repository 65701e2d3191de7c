using System;
using System.Collections.Generic;
using Paratext.Data;
using PtxUtils;
using SIL.Scripture;

namespace Paratext.InternalShared.ScriptureEditor
{
	/// <summary>
	/// This interface provides annotation sources to ScriptureEditor's ScriptureController.
	/// </summary>
	public interface AnnotationSource
	{
		/// <summary>
		/// Gives the source the verses in view. An implementation can place its annotations on them
		/// ahead of GetAnnotations, as ParatextCommentManager does for comment threads.
		/// </summary>
		void AssignVerses(ScrText scrText, List<VerseRef> verses, object usfmSource);

		/// <summary>
		/// Gets annotations if any
		/// </summary>
		/// <param name="scrText">Project</param>
		/// <param name="verseRef">verse ref</param>
		/// <param name="usfm">if specified, used to calculate ScriptureSelection instead of scrText.Parser.GetUsfm(verseRef)</param>
		/// <returns>List of annotation objects</returns>
		IEnumerable<Annotation> GetAnnotations(ScrText scrText, VerseRef verseRef, string usfm);

		/// <summary>
		/// Gets annotations if any
		/// </summary>
		/// <param name="scrText">Project</param>
		/// <param name="verseRef">verse ref</param>
		/// <returns>List of annotation objects</returns>
		IEnumerable<Annotation> GetAnnotations(ScrText scrText, VerseRef verseRef);

		/// <summary>
		/// Returns the CSS this source needs for its annotations at the given zoom.
		/// </summary>
		string GetCss(double zoom);

		/// <summary>
		/// Indicates whether we may maintain selections on word boundaries while editing
		/// </summary>
		/// <returns>true if word boundaries must be maintained, false otherwise</returns>
		bool MaintainSelectionsOnWordBoundaries();

		/// <summary>
		/// Notification of some change to annotations
		/// </summary>
		event EventHandler<AnnotationsChangedEventArgs> AnnotationsChanged;
	}

}
