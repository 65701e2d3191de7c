/*
 * Holds one note's id, type, text range, caller marker and resolved text. Equality and hashing
 * depend only on NoteId, compared with the invariant culture. NoteFrameNote pairs an id with a
 * text for the UI.
 */
using InDesign;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using System;
using SIL.Scripture;

namespace PublishingAssistant
{
	public class PANote
    {
        public string NoteId;
        public string NoteType;
        public TextStyleRange NoteText;
        public string Caller;
        public string ResolvedNoteText;
        

        public override string ToString()
        {
            // Prefers ResolvedNoteText, then the note text truncated to 50 characters, and finally
            // "(null)".
            string s = ResolvedNoteText ?? 
                (NoteText == null ? "(null)" : StringUtilities.TruncateString(NoteText.IDContents(), 50));
            return NoteId + " " + s;
        }

        public override bool Equals(Object o)
        {
            if (o == null)
                return false;
            if (ReferenceEquals(this, o))
                return true;
            if (o.GetType() != this.GetType()) 
                return false;
            return Equals((PANote) o);
        }

        private bool Equals(PANote other)
        {
            return String.Equals(NoteId, other.NoteId, StringComparison.InvariantCulture);
        }

        public override int GetHashCode()
        {
            // Uses the same invariant comparer as Equals, so equal ids always hash alike.
            return NoteId == null ? 0 : StringComparer.InvariantCulture.GetHashCode(NoteId);
        }

        public static bool operator ==(PANote left, PANote right)
        {
            // The static object.Equals handles nulls and same references before it calls the
            // override.
            return Equals(left, right);
        }

        public static bool operator !=(PANote left, PANote right)
        {
            return !Equals(left, right);
        }
    }

    /// <summary>
    /// used to pass back to the UI.
    /// </summary>
    public class NoteFrameNote
    {
        public string NoteId;
        public Text NoteText;
    }
}
