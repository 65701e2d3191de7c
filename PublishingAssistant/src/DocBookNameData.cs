/*
 * Parses a metadata string of per-book name information and can pack it back. The string is a
 * series of <...> groups. UnpackDocBookNamesMetaData first checks the whole string with
 * CheckFormat, then hands each group to DocBookNameInfo.UnpackBookMetaData and stores the results
 * by book code. A failed format check is only recorded here and comes out later, when BookNameInfo
 * is called. PackForDocBookNamesMetaData joins each entry's packed form.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System;
using Paratext.Data;
using NetLoc;

namespace PublishingAssistant
{
    public class DocBookNameData
    {
        /// <summary>
        /// Set by UnpackDocBookNamesMetaData. While it is true, every BookNameInfo lookup throws,
        /// even for codes that were parsed successfully.
        /// </summary>
        private bool parsingError = false;
        private Dictionary<string, DocBookNameInfo> bookNameInfos = new Dictionary<string, DocBookNameInfo>();
        public DocBookNameData() { }

        public DocBookNameData(string metadataString)
        {
           UnpackDocBookNamesMetaData(metadataString);
        }

        public int Count => bookNameInfos?.Count ?? 0;

        private DocBookNameInfo FirstBookNameInfo()
        {
            if (bookNameInfos.Count <= 0)
            {
                return null;
            }

            return bookNameInfos.First().Value;
        }

        public DocBookNameInfo BookNameInfo(string code)
        {
            if (parsingError)
            {
                throw new InvalidPADataException("The book name information could not be parsed. Did you edit the metadata incorrectly?", Localizer.Str("The book name information could not be parsed. Did you edit the metadata incorrectly?"));
            }
            // A code that is not in the dictionary throws, with the code in the message, instead
            // of returning null.
            if (bookNameInfos.TryGetValue(code, out var result))
            {
                return result;
            }
            var engMessage = $"It was not possible to figure out the book name information for the \"{code}\" book. Did you edit the metadata incorrectly?";
            var message = string.Format(Localizer.Str("It was not possible to figure out the book name information for the \"{0}\" book. Did you edit the metadata incorrectly?"), code);
            throw new InvalidPADataException(engMessage, message);
        }

        public void SetBookNameInfo(string code, DocBookNameInfo value)
        {
            // The indexer assignment adds a new code or replaces the existing entry. It leaves
            // parsingError unchanged.
            bookNameInfos[code] = value;
        }

        public string DefaultHeader
        {
            get
            {
                // The header comes from whichever entry the dictionary enumerates first. It is
                // null when nothing has been unpacked or set.
                if (bookNameInfos.Count <= 0)
                {
                    return null;
                }
                return FirstBookNameInfo().DefaultHeader;
            }
        }

        public IEnumerable<DocBookNameInfo> ValueEnumerator => bookNameInfos.Values;

        public void UnpackDocBookNamesMetaData(string docBookNamesMetaData)
        {
            // The format result is kept, but unpacking still goes on, so well-formed groups are
            // loaded anyway. An empty string fails the check, because the pattern needs at least
            // one group.
            parsingError = !CheckFormat(docBookNamesMetaData);

            // The dictionary is replaced rather than cleared, so entries from an earlier unpack or
            // from SetBookNameInfo are dropped.
            bookNameInfos = new Dictionary<string, DocBookNameInfo>();

            // The lazy match takes each group from a '<' to the nearest '>' and ignores the text
            // between groups. For example, "<A|..>x<B|..>" gives two matches.
            var bookMetadatas = Regex.Matches(docBookNamesMetaData, @"(<.*?>)");
            foreach (Match bookMetadata in bookMetadatas)
            {
                var bookNameInfo = new DocBookNameInfo();
                if (bookNameInfo.UnpackBookMetaData(bookMetadata.Value))
                {
                    // Groups that fail to unpack are skipped. Dictionary.Add throws
                    // ArgumentException if two groups report the same code.
                    this.bookNameInfos.Add(bookNameInfo.Code, bookNameInfo);
                }
            }

        }

        /// <summary>
        /// Each group must be '&lt;', a non-empty first field, exactly four more '|'-prefixed
        /// fields (which may be empty), then '&gt;'. Text between groups may not contain '&lt;' or
        /// '&gt;'. So "&lt;MRK|a|b|c|d&gt;" passes and "&lt;MRK|a|b&gt;" fails.
        /// </summary>
        protected static bool CheckFormat(string docBookNamesMetaData)
        {
            // A canonical case might look something like this (with arbitrary text
            // between the ">" and "<").
            // <MRK|Marcos|1|Marcey||>text between<2MA|Second Maccabees|21|SegMac|notes|>
            // If the group didn't get past the first delimiter, or if it didn't end 
            // with a delimiter, the whole thing is suspect. If we could figure it out,
            // we'd note the error and keep going, but for now we just punt.
            return Regex.IsMatch(docBookNamesMetaData, @"^<[^|<>]+(\|[^|<>]*){4}>([^<>]*<[^|<>]+(\|[^|<>]*){4}>)*$");
        }

        public string PackForDocBookNamesMetaData()
        {
            string docBookNamesMetaData = "";

            // Groups are joined with nothing between them, so any text that stood between groups
            // in the input is not written back.
            foreach (var info in bookNameInfos.Keys)
            {
                docBookNamesMetaData += bookNameInfos[info].PackForBookMetaData();
            }

            return docBookNamesMetaData;
        }
    }
}
