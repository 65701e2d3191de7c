/*
 * Turns one pipe-delimited note line into a note type, note ID and remaining tagged text, then
 * extracts at most one hidden illustration from that text. The note ID is the first field. Its
 * type is the first of "ef", "f", "x" or "esb" that the ID starts with. For example, "ef5|a|b"
 * gives type "ef", ID "ef5" and rest "a|b". Malformed lines either return null or throw, depending
 * on throwOnFail.
 */
using PublishingAssistant.Illustrations;
using PublishingAssistant.Utilities;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PublishingAssistant.DocumentNotes
{
    public class NoteTaggedText
    {
        public string NoteType { get; }
        public string NoteID { get; }
        public string TaggedText { get; }

        private static string[] ValidNoteTypes { get; } = new[] { "ef", "f", "x", "esb" };

        public NoteTaggedText(string noteType, string noteID, string taggedText)
        {
            NoteType = noteType;
            NoteID = noteID;
            TaggedText = taggedText;
        }

        /// <summary>
        /// Attempt to find a complete note within this file.
        /// </summary>
        public static NoteTaggedText FromNoteLine(string noteLine, bool throwOnFail)
        {
            // When parsing fails without throwing, the null result becomes a tuple of nulls, so
            // the method returns null.
            var (noteType, noteID, taggedText) = GetElements(noteLine, throwOnFail) ?? (null, null, null);
            if (noteType == null) return null;

            return new NoteTaggedText(noteType, noteID, taggedText);
        }

        /// <summary>
        /// Attempt to find an illustration within this file, assuming it contains only one note, such as returned by 'FromNoteLine()'.
        /// </summary>
        public IllustrationCollection FindIllustrations(Job job)
        {
            var dict = new Dictionary<string, IllustrationInfo>();

            string remainder = TaggedText;
            // Skips the text up to the hidden-illustration condition tag. An empty remainder
            // yields an empty collection.
            StringUtilities.TextToNextDelimiter(ref remainder, "<cConditionalText:HiddenIllustration\\>");
            if (remainder == "") return IllustrationCollection.Empty();

            // The link ID runs up to the next '|', with the placeholder key prefix removed. The
            // image data runs up to the closing conditional-text tag.
            string linkID = StringUtilities.TextToNextDelimiter(ref remainder, "|").Replace("previousKeyPlaceholder:newKeyPlaceholder:", "");
            string imageData = StringUtilities.TextToNextDelimiter(ref remainder, "<cConditionalText:\\>");
            var info = new IllustrationInfo(linkID, imageData, job);
            // Only an info that parses successfully is added, keyed by its FullLinkID, so the
            // result holds zero or one illustration.
            if (info.Parse()) dict.Add(info.FullLinkID, info);
            return new IllustrationCollection(dict);
        }

        /// <summary>
        /// Matches by ordinal prefix, so an ID such as "x12" gives type "x".
        /// </summary>
        static string NoteTypeFromNoteID(string noteID) => ValidNoteTypes.FirstOrDefault(type => noteID.StartsWith(type, StringComparison.Ordinal));
        static void ValidateNoteType(string noteType)
        {
            if (ValidNoteTypes.FirstOrDefault(type => noteType == type) == null) throw InvalidNoteTypeException(noteType);
        }

        #region Parse Note Line
        /// <summary>
        /// Parse a note type and ID from a delimited file string.
        /// </summary>
        static (string type, string id, string rest)? GetElements(string line, bool throwOnFail = false)
        {
            var elements = line.Split('|');
            // The else binds to the inner if. A line without a '|' throws when throwOnFail is set
            // and otherwise returns null.
            if (elements.Length < 2)
                if (throwOnFail) throw TooFewElementsException(line);
                else return null;
            var noteID = elements[0];
            var noteType = NoteTypeFromNoteID(noteID);
            if (noteType == null)
                if (throwOnFail) throw InvalidNoteIDException(noteID);
                else return null;
            // An unlisted type throws here regardless of throwOnFail.
            ValidateNoteType(noteType);

            // Fields after the ID are joined back with '|', so pipes inside the tagged text
            // survive.
            string rest = string.Join("|", elements.Skip(1));
            return (noteType, noteID, rest);
        }
        #endregion Parse Note Line

        #region Exceptions

        static InvalidPADataException TooFewElementsException(string line)
        {
            var debugMsg = $"Note line '{line}' has no elements separated by '|'.";
            var notMsg = string.Format(NetLoc.Localizer.Str("Note line '{0}' has no elements separated by '|'."), line);
            return new InvalidPADataException(debugMsg, notMsg);
        }

        static InvalidPADataException InvalidNoteTypeException(string noteType)
        {
            var debugMsg = $"'{noteType}' is not a valid note type.";
            var notMsg = string.Format(NetLoc.Localizer.Str("'{0}' is not a valid note type."), noteType);
            return new InvalidPADataException(debugMsg, notMsg);
        }

        static InvalidPADataException InvalidNoteIDException(string noteID)
        {
            var debugMsg = $"'Note ID {noteID} is not valid because it contains an invalid note type.";
            var notMsg = string.Format(NetLoc.Localizer.Str("'Note ID {0} is not valid because it contains an invalid note type."), noteID);
            return new InvalidPADataException(debugMsg, notMsg);
        }

        #endregion exceptions
    }
}
