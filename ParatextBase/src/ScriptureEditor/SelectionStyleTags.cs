using System.Collections.Generic;
using Paratext.Data;

namespace Paratext.Base.ScriptureEditor
{
	/// <summary>
	/// The styles in effect at the current selection.
	/// </summary>
	public interface SelectionStyleTags
	{
		/// <summary>
		/// Null when the selection is not inside a note.
		/// </summary>
		ScrTag NoteStyle { get; }
		IEnumerable<ScrTag> CharacterStyles { get; }
		ScrTag ParagraphStyle { get; }
		/// <summary>
		/// Tags in effect before and after the selection.
		/// </summary>
		IEnumerable<ScrTag> PreviousTags { get; }
		IEnumerable<ScrTag> NextTags { get; }
	}
}
