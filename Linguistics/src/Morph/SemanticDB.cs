/*
 * Loads a semantic database of verse names and named entries, and turns it into a sealed corpus
 * and a catalog over that corpus. LoadXml reads the stored XML, CreateCorpus makes one verse per
 * name in Verses, and CreateCatalog needs that corpus so it can resolve each entry's verse names
 * to sequence ids. Each entry becomes one catalog entry, with an instance in every verse it names.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Xml.Serialization;
using JetBrains.Annotations;
using PtxUtils;

namespace Linguistics.Morph
{
    public class SemanticDB
    {
        [XmlElement("Description")]
        [UsedImplicitly]
        public string Description;
        [XmlElement("V")]
        [UsedImplicitly]
        public string[] Verses;
        [XmlElement("Entries")]
        [UsedImplicitly]
        public SemanticDBEntry[] Entries;

        /// <summary>
        /// Reads gzip compressed XML and falls back to plain XML when the stream is not gzip;
        /// returns null on IO failure.
        /// </summary>
        public static SemanticDB LoadXml(string path)
        {
            try
            {
                var serializer = Memento.CreateXmlSerializer(typeof(SemanticDB));
                // The gzip stream wraps this file stream, so a file that is not gzip fails only
                // once Deserialize starts reading.
                var fs = new FileStream(path, FileMode.Open, FileAccess.Read);
                var gz = new GZipStream(fs, CompressionMode.Decompress);
                SemanticDB result;
                try
                {
                    result = (SemanticDB)serializer.Deserialize(gz);
                    // Closing the gzip stream also ends the first read; the plain XML branch below
                    // closes its own stream.
                    gz.Close();
                }
                catch (Exception ex) when (ex is IOException || ex is InvalidDataException || ex.InnerException is InvalidDataException)
                {
                    // Reopens the file, since the gzip stream has already read from the first one.
                    fs.Close();
                    fs = new FileStream(path, FileMode.Open, FileAccess.Read);
                    result = (SemanticDB)serializer.Deserialize(fs);
                    fs.Close();
                }
                return result;
            }
            catch (IOException)
            {
                return null;
            }
        }

        public Corpus CreateCorpus()
        {
            // The corpus carries the current time, so two corpora built from the same data differ
            // in that value.
            var corpus = new Corpus("SemanticDB", "SemanticDB", "N/A", "Arial", 10, DateTime.Now);
            foreach (string verse in Verses)
                corpus.AddVerse(verse, "", new StringRange[0]);
            // Sealing comes only after every verse is added.
            corpus.Seal();
            return corpus;
        }

        /// <summary>
        /// Links each semantic entry to the verses it names; instances have position 0 and length
        /// 0, as they tie to a verse rather than a word.
        /// </summary>
        public Catalog CreateCatalog(Corpus corpus)
        {
            var catalog = new Catalog(corpus, typeof(SemanticItem));

            // Holds one list per verse sequence id. For example, with three verses and one entry
            // naming the first and third, the lists end as [entry], [], [entry].
            var verseEntries = new List<Entry>[corpus.Verses.Count];
            for (int verseSeqId = 0; verseSeqId < corpus.Verses.Count; verseSeqId++)
                verseEntries[verseSeqId] = new List<Entry>();

            foreach (SemanticDBEntry semanticDBEntry in Entries)
            {
                var semanticItem = new SemanticItem(semanticDBEntry.Name);
                // An entry is generated even when none of its verses are found.
                Entry entry = catalog.GenerateEntry(semanticItem);
                foreach (string verse in semanticDBEntry.Verses)
                {
                    int verseSeqId = corpus.LookupVerseSeqId(verse);
                    // Verse names not in the corpus are ignored.
                    if (verseSeqId == -1)
                    {
                        continue;
                    }
                    // A verse name repeated within one entry adds that entry to the verse more
                    // than once.
                    verseEntries[verseSeqId].Add(entry);
                }
            }

            for (int verseSeqId = 0; verseSeqId < verseEntries.Length; verseSeqId++)
            {
                var instances = new List<Instance>(verseEntries[verseSeqId].Count);
                foreach (Entry entry in verseEntries[verseSeqId])
                    instances.Add(new Instance(entry, 0, 0));
                // Every verse is passed to the catalog, including verses whose list of instances
                // is empty.
                catalog.AddVerseInstances(verseSeqId, instances);
            }
            catalog.Seal();

            return catalog;
        }
    }

    public class SemanticDBEntry
    {
        [XmlAttribute("Name")]
        public string Name;
        [XmlElement("V")]
        [UsedImplicitly]
        public string[] Verses;
    }
}
