using Paratext.InternalShared.ProjectComments;
using PtxUtils;
using Paratext.Data;

namespace Paratext.Base.ProjectComments
{
	/// <summary>
	/// Saved settings for the note editor window, kept as public fields with defaults so a missing
	/// value in stored settings leaves the default in place.
	/// </summary>
	public class CommentEditorFormMemento
	{
		/// <summary>Maps BTI ids to the last language name chosen in the corresponding Dravilixl Terms list.</summary>
		public SerializableDictionary<HexId, string> ProjectLanguageChoices;
		/// <summary>Maps glossary thread ids to the last ResourcesAssignment value in the single "Consultant Notes" project that the user was associated with</summary>
		public SerializableDictionary<HexId, string> ProjectAssignments;
		public bool ShowVerseDifferences;
		/// <summary>Indicates the position of the splitter between the list and detail views. This allows developer consultants to decide to give the lists more or less width based on the
		/// senstivity/verbosity of the notes they work on.</summary>
		public int SplitterPosition;
		public string LastConsultantNoteProject;
		public HexId LastConsultantNoteProjectId;

		/// <summary>Allow access to zoom level.</summary>
		public double Zoom = 1.0d;

		public bool IsTwoPane;
	}
}
