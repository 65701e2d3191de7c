/*
 * Builds statistical word-analysis guesses for a Scripture project, keyed by surface form. It
 * finds the newest book-file write time, tries to load morph groups with a date derived from it,
 * and otherwise builds them from a corpus of word items. Each morph group's inflected surface
 * forms then become word analyses made of prefix, stem and suffix lexemes, found or created in the
 * given lexicon. The progress task is advanced after loading and again after any rebuild.
 */
using System;
using System.Collections.Generic;
using Linguistics;
using Morph = Linguistics.Morph;
using Paratext.Data;
using Paratext.LexicalContracts;
using PtxUtils;
using PtxUtils.Progress;

namespace Paratext.InternalShared.Lingustics
{
	/// <summary>
	/// A class for generating statistically based morph guesses on a Scripture text.
	/// </summary>
	public static class StatisticalMorphGuesser
	{
		/// <summary>
		/// Find and return knowledge base objects that is statistically found as being a good guess.
		/// </summary>
		public static Dictionary<string, List<WordAnalysis>> FindGuesses(ScrText scrText, Lexicon lexicon, WordAnalyses wordAnalyses)
		{
			var textLoader = new TextLoader();

			using (IProgressSession progress = Progress.Mgr.StartTask(0, 3))
			{
				// Get latest date for any test text.
				DateTime latestDateTime = DateTime.Now.AddYears(-10);
				// Only book files that exist are checked; the starting value is ten years before
				// now, so a project whose books are all older keeps that date.
				foreach (int bookNum in scrText.Settings.BooksPresentSet.SelectedBookNumbers)
				{
					string bookFileName = scrText.Settings.BookFileName(bookNum);
					if (scrText.FileManager.Exists(bookFileName) && scrText.FileManager.GetLastWriteTime(bookFileName) > latestDateTime)
						latestDateTime = scrText.FileManager.GetLastWriteTime(bookFileName);
				}
				string projectName = scrText.Name;

				// See if there are already good MorphGroups defined.
				MorphTypes morphTypes = default(MorphTypes);
				// The date passed is three weeks before the newest book write time found above.
				Morph.MorphGroup[] morphGroups = textLoader.LoadMorphology(projectName, latestDateTime.AddDays(-21), out morphTypes);
				progress.Incr();

				// A null result means nothing usable was loaded, so morph groups are built from a
				// corpus whose word items are catalogued first.
				if (morphGroups == null)
				{
					Corpus corpus = Linguistics.Paratext.CreateCorpus(scrText, textLoader.CorpusCacheBasePath);
					var itemizer = new WordItemizer();
					var catalogSet = new CatalogSet(corpus);
					itemizer.Itemize(catalogSet);
					Profiling.Mark();

					morphGroups = textLoader.CreateMorphology(corpus, catalogSet[typeof(WordItem)], out morphTypes);
					Profiling.Mark("create morphology");
				}

				progress.Incr();

				// Add them to the lexicon.
				Dictionary<string, List<WordAnalysis>> guesses = null;
				// When there are no morph groups, either null or empty, the method returns null
				// rather than an empty dictionary, so callers must check for null.
				if (morphGroups != null && morphGroups.Length > 0)
				{
					guesses = new Dictionary<string, List<WordAnalysis>>();
					foreach (Morph.MorphGroup mg in morphGroups)
					{
						foreach (Morph.MorphGroupInfl mgi in mg.MorphGroupInfls)
						{
							foreach (string surfForm in mgi.SurfForms)
							{
								List<WordAnalysis> wordAnalysesForSurfForm;
								// Keys are the raw surface forms, but each analysis is created
								// from the normalized form; a surface form that appears in several
								// groups or inflections collects one analysis per occurrence.
								if (!guesses.TryGetValue(surfForm, out wordAnalysesForSurfForm))
								{
									wordAnalysesForSurfForm = new List<WordAnalysis>();
									guesses[surfForm] = wordAnalysesForSurfForm;
								}

								// Lexemes are ordered as prefixes, then the stem, then suffixes,
								// each affix group in inflection order; affixes of length zero add
								// no lexeme.
								var lexemes = new List<Lexeme>();
								foreach (Morph.Infl infl in mgi.InflSet.Infls)
								{
									if (infl is Morph.PrefixInfl && (((Morph.PrefixInfl)infl).Prefix.Length > 0))
										lexemes.Add(lexicon.FindOrCreateLexeme(LexemeType.InflPrefix, scrText.Normalize(((Morph.PrefixInfl)infl).Prefix)));
								}

								lexemes.Add(lexicon.FindOrCreateLexeme(LexemeType.Stem, scrText.Normalize(mg.ToSimpleString())));

								foreach (Morph.Infl infl in mgi.InflSet.Infls)
								{
									if (infl is Morph.SuffixInfl && (((Morph.SuffixInfl)infl).Suffix.Length > 0))
										lexemes.Add(lexicon.FindOrCreateLexeme(LexemeType.InflSuffix, scrText.Normalize(((Morph.SuffixInfl)infl).Suffix)));
								}

								wordAnalysesForSurfForm.Add(wordAnalyses.CreateWordAnalysis(scrText.Normalize(surfForm), lexemes));
							}
						}
					}
				}

				return guesses;
			}
		}
	}
}
