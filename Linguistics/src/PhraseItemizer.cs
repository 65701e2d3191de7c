using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using NetLoc;
using PtxUtils;
using PtxUtils.Progress;

namespace Linguistics
{
	/// <summary>
	/// Builds a catalog of runs of consecutive words within a verse, from minPhraseSize to
	/// maxPhraseSize words long.
	/// </summary>
	public class PhraseItemizer : Itemizer
	{
		private const bool preventRedundantPhrases = true;
		private readonly int minPhraseSize;
		private readonly int maxPhraseSize;

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Initializes a new instance of the <see cref="PhraseItemizer"/> class.
		/// </summary>
		/// <param name="minPhraseSize">Size of the min phrase.</param>
		/// <param name="maxPhraseSize">Size of the max phrase.</param>
		/// ------------------------------------------------------------------------------------
		public PhraseItemizer(int minPhraseSize, int maxPhraseSize)
		{
			this.minPhraseSize = minPhraseSize;
			this.maxPhraseSize = maxPhraseSize;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Itemizes the corpus.
		/// </summary>
		/// <param name="catalogSet">The catalog set.</param>
		/// ------------------------------------------------------------------------------------
		public void Itemize(CatalogSet catalogSet)
		{
			Catalog catalog = new Catalog(catalogSet.Corpus, typeof(PhraseItem));
			Catalog wordCatalog = catalogSet[typeof(WordItem)];

			if (wordCatalog == null)
				throw new InvalidOperationException("Word catalog missing from catalog set");

			using (IProgressSession progSession = Progress.Mgr.StartTask(0, catalogSet.Corpus.Verses.Count,
				string.Format(Localizer.Str("Generating {0} phrases"), catalogSet.Corpus.LocalizedLanguage)))
			{
				for (int verseId = 0; verseId < catalogSet.Corpus.Verses.Count; verseId++)
				{
					List<Instance> instList = new List<Instance>();
					string text = catalog.Corpus.Verses[verseId].Text;
					List<Instance> wordInstList = wordCatalog.GetVerseInstances(verseId);
					for (int j = minPhraseSize; j <= maxPhraseSize; j++)
					{
						// Every start index i that leaves room for j words; a verse with fewer
						// than j words gives no phrases of that length.
						for (int i = 0; i < wordInstList.Count - j + 1; i++)
						{
							bool dontEmit = false;
							for (int k = i; k < i + j - 1; k++)
							{
								int end = wordInstList[k].End;
								int start = wordInstList[k + 1].Index;
								for (int gapIndex = end; gapIndex < start; gapIndex++)
								{
									// Only whitespace may separate words in a phrase, so a comma
									// between two words blocks every phrase spanning them.
									if (!Char.IsWhiteSpace(text[gapIndex]))
									{
										// punctuation in the middle of a phrase, don't emit it as a phrase
										dontEmit = true;
									}
								}
							}
							if (dontEmit)
								continue;

							int verseCount = catalog.Corpus.Verses.Count;
							// if the first or last word occurs in more than ten percent of the verses, don't emit the phrase
							if ((double)wordInstList[i].Entry.Count / verseCount <= 0.1 &&
								(double)wordInstList[i + j - 1].Entry.Count / verseCount <= 0.1)
							{
								WordItem[] items = new WordItem[j];
								for (int k = 0; k < j; k++)
									items[k] = (WordItem)wordInstList[i + k].Entry.Item;
								Entry entry = catalog.GenerateEntry(new PhraseItem(items));
								int index = wordInstList[i].Index;
								// The instance spans from the first word's start to the last
								// word's end, including the whitespace between.
								int length = (wordInstList[i + j - 1].End) - index;
								instList.Add(new Instance(entry, index, length));
							}
						}
					}
					catalog.AddVerseInstances(verseId, instList);
					progSession.Incr(1);
				}
			}
			// Argument 5 is passed to Seal; its meaning lies in Catalog.
			catalog.Seal(5);
			catalogSet.AddCatalog(catalog);
		}
	}
}
