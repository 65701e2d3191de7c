using System;

namespace Paratext.InternalShared.ScriptureEditor
{
	/// <summary>
	/// Possible types of notes to be shown when adding annotations
	/// </summary>
	[Flags]
	public enum ShowNotes
	{
		/// <summary>
		/// Show no notes, annotations or hovertext for them at all
		/// </summary>
		None = 0,

		/// <summary>
		/// Show footnotes and their associated annotations and hovertext.
		/// </summary>
		Footnotes = 0x01,

		/// <summary>
		/// Show cross-references and their associated annotations and hovertext.
		/// </summary>
		Crossrefs = 0x02,

		/// <summary>
		/// Show footnotes on excluded text and their associated annotations and hovertext.
		/// </summary>
		ExFootnotes = 0x04,

		/// <summary>
		/// Show cross-references on excluded text and their associated annotations and hovertext.
		/// </summary>
		ExCrossrefs = 0x08,

		/// <summary>
		/// Show all vernacular notes and their associated annotations and hovertext
		/// </summary>
		All = Footnotes | Crossrefs | ExFootnotes | ExCrossrefs,

		/// <summary>
		/// Show all notes whatever the view offers (a view that has no way to hide them)
		/// </summary>
		Always = All,
	}
}
