/*
 * Loads a note file into NoteTaggedText entries and merges their illustrations into one
 * collection, optionally limited to one note type. Lines are split on both CR and LF with empty
 * entries dropped, so CRLF and LF files both work. Lines that FromNoteLine rejects are skipped
 * rather than reported.
 */
using PublishingAssistant.Illustrations;
using PublishingAssistant.Utilities;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace PublishingAssistant.DocumentNotes
{
    public class NoteTaggedTextCollection
    {
        /// <summary>
        /// All the notes in this note file.
        /// </summary>
        public NoteTaggedText[] NoteTaggedTexts { get; }
        Job Job { get; }

        public NoteTaggedTextCollection(NoteTaggedText[] noteTaggedTexts, Job job)
        {
            NoteTaggedTexts = noteTaggedTexts;
            Job = job;
        }

        public static NoteTaggedTextCollection FromFile(string path, Job job)
        {
            return new NoteTaggedTextCollection(
                            File.ReadAllText(path)
                                .Split("\r\n".ToCharArray(), System.StringSplitOptions.RemoveEmptyEntries)
                                .Select(line => NoteTaggedText.FromNoteLine(line, false))
                                .Where(ntt => ntt != null)
                                .ToArray(), job);
        }

        /// <summary>
        /// Scan the file text for Illustrations, limiting to notes of a specified type, such as 'ef'.
        /// </summary>
        public IllustrationCollection FindIllustrations(string noteType)
        {
            // Filters by exact note type, such as "ef", before merging.
            return FindIllustrations(NoteTaggedTexts.Where(noteTaggedText => noteTaggedText.NoteType == noteType), Job);
        }

        public IllustrationCollection FindIllustrations()
        {
            return FindIllustrations(NoteTaggedTexts, Job);
        }

        static IllustrationCollection FindIllustrations(IEnumerable<NoteTaggedText> noteTaggedTexts, Job job)
        {
            // Flattens every note's dictionary into one. Two notes carrying the same FullLinkID
            // make ToDictionary throw an ArgumentException.
            return new IllustrationCollection(noteTaggedTexts.SelectMany(noteTaggedText => noteTaggedText.FindIllustrations(job).IllustrationsDictionary).ToDictionary(kvp => kvp.Key, kvp => kvp.Value));
        }
    }
}
