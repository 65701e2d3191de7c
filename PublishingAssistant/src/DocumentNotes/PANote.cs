/*
 * Holds one note's id, type, text metadata and caller. Equality and hashing use only NoteId under
 * invariant-culture comparison, so notes with the same id but different text compare equal.
 * ToString shows the resolved text if present, otherwise up to 50 characters of the raw text.
 */
using System;
using InDesign;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.DocumentNotes
{
	public class PANote
	{
		public string NoteId;
		public string NoteType;
		public TextMetadata NoteText;
		public string Caller;
		public bool ManualSideBarNote;
		// What would the note text be if note sequencing were to be applied -- "Resolved"?
		public string ResolvedNoteText;

		/// <summary>
		/// Dereferences NoteText, so this throws when NoteText is null.
		/// </summary>
		public InDesign.Page NotePage => IDUtilities.MyParentPage(NoteText.StartOffset);

		public override string ToString()
		{
			// Resolved text wins even when it is empty; "(null)" appears only when both texts are
			// null.
			var resolvedNoteText = (ResolvedNoteText != null) ? ResolvedNoteText :
				((NoteText == null) ? "(null)" : NoteText.Data.TruncateString(50));
			var returned = NoteId + " " + resolvedNoteText;
			return returned;
		}

		#region Overrides of Object

		/// <inheritdoc />
		public override bool Equals(object o)
		{
			if (o is null)
				return false;
			if (ReferenceEquals(this, o))
				return true;
			// Requires the exact same runtime type, so a subclass instance never equals a base
			// PANote.
			if (o.GetType() != GetType())
				return false;
			return Equals((PANote)o);
		}

		private bool Equals(PANote other)
		{
			return string.Equals(NoteId, other.NoteId, StringComparison.InvariantCulture);
		}

		/// <inheritdoc />
		public override int GetHashCode()
		{
			if (NoteId == null)
				return 0;
			return StringComparer.InvariantCulture.GetHashCode(NoteId);
		}

		public static bool operator ==(PANote left, PANote right)
		{
			// Static object.Equals handles null operands before reaching the override.
			return Equals(left, right);
		}

		public static bool operator !=(PANote left, PANote right)
		{
			return !Equals(left, right);
		}

		#endregion
	}
}
