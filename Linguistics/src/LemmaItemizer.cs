/*
 * Adds a lemma catalog derived from the word catalog: each word form listed in the lemma list gets
 * a lemma instance at the same position, linked to the word instance it came from. Lemma entries
 * are looked up once per distinct word entry and then reused for every occurrence, verse by verse.
 */
using NetLoc;
using System;
using PtxUtils.Progress;

namespace Linguistics
{
	public class LemmaItemizer : Itemizer
	{
		private readonly LemmaList lemmaList;

		public LemmaItemizer(LemmaList lemmaList)
		{
			this.lemmaList = lemmaList;
		}

		public void Itemize(CatalogSet catalogSet)
		{
			var wordCat = catalogSet[typeof(WordItem)];
			// Word itemization must already have run; without a word catalog this throws.
			if (wordCat == null)
				throw new InvalidOperationException("Word catalog missing from catalog set");
			var lemmaCat = new Catalog(catalogSet.Corpus, typeof(LemmaItem), wordCat);

			// Indexed by word Entry.SeqId; null where the list has no lemma, so those words get no
			// lemma instance.
			var lemmaEntries = new Entry[wordCat.Entries.Count];
			for (int i = 0; i < lemmaEntries.Length; i++)
			{
				var wordItem = (WordItem)wordCat.Entries[i].Item;
				var word = wordItem.Str;
				string lemma = lemmaList[word];
				if (lemma != null)
					lemmaEntries[i] = lemmaCat.GenerateEntry(new LemmaItem(lemma));
			}

			using (IProgressSession progress = Progress.Mgr.StartTask(0, catalogSet.Corpus.Verses.Count,
				string.Format(Localizer.Str("Generating {0} lemmas"), catalogSet.Corpus.LocalizedLanguage)))
			{
				for (int verse = 0; verse < catalogSet.Corpus.Verses.Count; verse++)
				{
					var instances = new System.Collections.Generic.List<Instance>();
					foreach (Instance wordInstance in wordCat.GetVerseInstances(verse))
					{
						if (lemmaEntries[wordInstance.Entry.SeqId] != null)
						{
							var lemmaInstance = new LemmaInstance(lemmaEntries[wordInstance.Entry.SeqId],
								wordInstance.Index, wordInstance.Length, wordInstance);
							instances.Add(lemmaInstance);
						}
					}
					lemmaCat.AddVerseInstances(verse, instances);
					progress.Incr();
				}
			}

			lemmaCat.Seal(2);
			catalogSet.AddCatalog(lemmaCat);
		}
	}
}
