/*
 * Represents one note and treats two notes as equal whenever their NoteId strings match under
 * invariant-culture comparison, ignoring text and type.
 */
using System;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;

using InDesign;

namespace PublishingAssistant
{
	public class PA61Note
	{
		public string NoteId;
		public string NoteType;
		public TextStyleRange NoteText;
		public string Caller;

		public string ResolvedNoteText;

		public override string ToString()
		{
			// Falls back to the range's contents passed through TruncateString with 50, or
			// "(null)" when no range is set.
			string note = ResolvedNoteText ?? (NoteText == null ? "(null)" : NoteText.IDContents().TruncateString(50));
			return NoteId + " " + note;
		}

		public override bool Equals(Object o)
		{
			// ReSharper disable once BaseObjectEqualsIsObjectEquals
			if (o == null) return false;
			if (ReferenceEquals(this, o)) return true;

			if (o.GetType() != GetType())
				return false;

			return Equals((PA61Note) o);
		}

		bool Equals(PA61Note other)
		{
			return String.Equals(NoteId, other.NoteId, StringComparison.InvariantCulture);
		}

		public override int GetHashCode()
		{
			// Uses the same comparer as Equals, so equal ids hash alike; a null id gives 0.
			return NoteId != null ? StringComparer.InvariantCulture.GetHashCode(NoteId) : 0;
		}

		public static bool operator ==(PA61Note left, PA61Note right)
		{
			// This calls the static object.Equals: two nulls are equal, one null is not, and
			// otherwise the override runs.
			return Equals(left, right);
		}

		public static bool operator !=(PA61Note left, PA61Note right)
		{
			return !Equals(left, right);
		}
	}
}
