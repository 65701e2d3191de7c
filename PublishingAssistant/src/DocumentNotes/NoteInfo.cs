/*
 * Holds one document note's ID, type, text metadata and caller, and treats two notes as equal only
 * when their NoteIDs match, so they can be compared and hashed by ID.
 */
using System;
using InDesign;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.DocumentNotes
{
	public class NoteInfo
	{
		public string NoteID { get; set; }
		public string NoteType { get; set; }
		public TextMetadata NoteText { get; set; }

		/// <summary>
		/// Recomputed on every access from NoteText's start offset, so reading it while NoteText is
		/// null throws.
		/// </summary>
		public Page NotePage
		{
			get { return IDUtilities.MyParentPage(NoteText.StartOffset); }
		}

		public string Caller { get; set; }

		public bool IsManualSideBarNote { get; set; }

		public string ResolvedNoteText { get; set; }

		public NoteInfo() {}
		public NoteInfo(string noteID, string noteType, TextMetadata noteText, string caller, bool isManualSideBarNote = false)
		{
			NoteID = noteID;
			NoteType = noteType;
			NoteText = noteText;
			Caller = caller;
			IsManualSideBarNote = isManualSideBarNote;
		}

		public override string ToString()
		{
			// Prefers the resolved text, otherwise shows the raw data truncated to 50.
			var text = ResolvedNoteText != null ? ResolvedNoteText : (NoteText == null ? "(null)" : StringUtilities.TruncateString(NoteText.Data, 50));
			return NoteID + " " + text;
		}

		public override bool Equals(object o)
		{
			if (o == null)
				return false;
			if (ReferenceEquals(this, o))
				return true;
			// Requires an exact runtime type match, so a subclass never equals a plain NoteInfo
			// with the same ID.
			if (o.GetType() != GetType())
				return false;
			return Equals((NoteInfo)o);
		}

		private bool Equals(NoteInfo other)
		{
			// Two null IDs compare equal here.
			return String.Equals(NoteID, other.NoteID, StringComparison.InvariantCulture);
		}

		public override int GetHashCode()
		{
			// Returning 0 for a null ID keeps the hash consistent with null IDs being equal.
			if (NoteID == null)
				return 0;
			return StringComparer.InvariantCulture.GetHashCode(NoteID);
		}

		public static bool operator == (NoteInfo left, NoteInfo right)
		{
			// Object.Equals handles nulls before calling the override, so null == null is true.
			return Object.Equals(left, right);
		}

		public static bool operator != (NoteInfo left, NoteInfo right)
		{
			return !Object.Equals(left, right);
		}
	}
}
