/*
 * Builds one WordItem catalog over a corpus: every word range of every verse is cut from the verse
 * text, lowercased if enabled, normalized, and recorded as an instance of its catalog entry. The
 * sealed catalog is then added to the set.
 */
using System;
using System.Collections.Generic;
using NetLoc;
using PtxUtils.Progress;

namespace Linguistics
{
	public class WordItemizer : Itemizer
	{
		public bool ConvertToLowerCase = true;
		/// <summary>
		/// Unless replaced, words go to Unicode form C through string.Normalize; TextLoader swaps
		/// in the project's rules.
		/// </summary>
		public Func<string, string> NormalizeFunction = s => s.Normalize();

		public void Itemize(CatalogSet catalogSet)
		{
			Catalog wordCatalog = new Catalog(catalogSet.Corpus, typeof(WordItem));

			using (IProgressSession sess = Progress.Mgr.StartTask(0, catalogSet.Corpus.Verses.Count,
				string.Format(Localizer.Str("Generating {0} words"), catalogSet.Corpus.LocalizedLanguage)))
			{
				for (int i = 0; i < catalogSet.Corpus.Verses.Count; i++)
				{
					Verse verse = catalogSet.Corpus.Verses[i];
					List<Instance> wordInstances = new List<Instance>(verse.WordRanges.Length);
					foreach (PtxUtils.StringRange wordRange in verse.WordRanges)
					{
						// Lowercasing comes before normalization, so the normalize function always
						// sees lowercased text while ConvertToLowerCase is true.
						string word = verse.Text.Substring(wordRange.Index, wordRange.Length);
						if (ConvertToLowerCase)
							word = word.ToLowerInvariant();
						word = NormalizeFunction.Invoke(word);
						WordItem wordItem = new WordItem(word);
						// The entry comes from the catalog for this item, and the instance keeps
						// the original position in the verse text.
						Entry entry = wordCatalog.GenerateEntry(wordItem);
						Instance wordInstance = new Instance(entry, wordRange.Index, wordRange.Length);
						wordInstances.Add(wordInstance);
					}
					// Instances are stored under the verse's index in Corpus.Verses.
					wordCatalog.AddVerseInstances(i, wordInstances);
					sess.Incr();
				}
			}
			// Sealed only after every verse has been added, and only then added to the set.
			wordCatalog.Seal();
			catalogSet.AddCatalog(wordCatalog);
		}
	}
}
