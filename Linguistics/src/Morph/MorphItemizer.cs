/*
 * Turns morph groups into a catalog of per-word instances. Every surface form is indexed to the
 * groups containing it. Then, verse by verse, each word instance whose text matches a form yields
 * one morph instance per matching group, at the word's position and linked back to it. The morph
 * catalog is built over the word catalog, filled verse by verse, sealed, and then added to the
 * set. A catalog set without a word catalog is rejected.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using Linguistics;
using NetLoc;
using PtxUtils;
using PtxUtils.Progress;

namespace Linguistics.Morph
{
    public class MorphItemizer : Itemizer
    {
        private readonly MorphGroup[] morphGroups;

        public MorphItemizer(MorphGroup[] morphGroups)
        {
            this.morphGroups = morphGroups;
        }

        public void Itemize(CatalogSet catalogSet)
        {
            Catalog wordCat = catalogSet[typeof(WordItem)];
            if (wordCat == null)
                throw new InvalidOperationException("Word catalog missing from catalog set");
            var morphCat = new Catalog(catalogSet.Corpus, typeof(MorphGroup), wordCat);

            // A form shared by several groups maps to all of them, so one word can yield several
            // morph instances.
            var wordMorphGroupMap = new Dictionary<string, List<MorphGroup>>(wordCat.Entries.Count);
            foreach (MorphGroup morphGroup in morphGroups)
            {
                foreach (var mgi in morphGroup.MorphGroupInfls)
                {
                    foreach (var surfForm in mgi.SurfForms)
                    {
                        List<MorphGroup> morphGroups;
                        if (!wordMorphGroupMap.TryGetValue(surfForm, out morphGroups))
                            wordMorphGroupMap[surfForm] = morphGroups = new List<MorphGroup>(1);
                        morphGroups.Add(morphGroup);
                    }
                }
            }

            using (IProgressSession progressSession = Progress.Mgr.StartTask(0, catalogSet.Corpus.Verses.Count, string.Format(Localizer.Str("Generating {0} morphology"), catalogSet.Corpus.LocalizedLanguage)))
            {
                for (int vi = 0; vi < catalogSet.Corpus.Verses.Count; vi++)
                {
                    // Each verse gets its own list, added even when it is empty, so the morph
                    // catalog receives every verse index in order.
                    List<Instance> instances = new List<Instance>();
                    foreach (Instance wordInstance in wordCat.GetVerseInstances(vi))
                    {
                        var wordItem = (WordItem)wordInstance.Entry.Item;
                        List<MorphGroup> morphGroups;
                        if (wordMorphGroupMap.TryGetValue(wordItem.Str, out morphGroups))
                        {
                            foreach (MorphGroup morphGroup in morphGroups)
                            {
                                Entry entry = morphCat.GenerateEntry(morphGroup);
                                // The morph instance copies the word's index and length and keeps
                                // the word instance as its origin.
                                Instance instance = new MorphInstance(entry, wordInstance.Index, wordInstance.Length, wordInstance);
                                instances.Add(instance);
                            }
                        }
                    }

                    morphCat.AddVerseInstances(vi, instances);
                    progressSession.Incr(1);
                }
            }

            // The catalog is sealed after the last verse and before it joins the set.
            morphCat.Seal();
            catalogSet.AddCatalog(morphCat);
        }
    }

    /// <summary>
    /// A morph instance that points back to the word instance it was created from.
    /// </summary>
    public class MorphInstance : Instance, DerivedInstance
    {
        private readonly Instance wordInstance;

        public MorphInstance(Entry entry, int index, int length, Instance wordInstance)
            : base(entry, index, length)
        {
            this.wordInstance = wordInstance;
        }

        public Instance OriginInstance
        {
            get { return wordInstance; }
        }
    }
}
