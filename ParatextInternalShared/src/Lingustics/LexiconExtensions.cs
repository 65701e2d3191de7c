/*
 * Finds lexemes related to a given lexeme or term, and formats lexemes and word analyses for
 * interlinear display. Both public GetRelatedLexemes overloads reduce their input to a map from
 * language id to a case-insensitive gloss set, plus a set of semantic domain names, and pass these
 * to the private overload. The private overload lazily scans the lexicon and yields a match for
 * each sense gloss or semantic domain found in those sets. The lexeme overload also drops the
 * lexeme itself and then appends its own lexical relations.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using NetLoc;
using Paratext.Data;
using Paratext.Data.Terms;
using Paratext.LexicalContracts;

namespace Paratext.InternalShared.Lingustics
{
	public static class LexiconExtensions
	{
		public static IEnumerable<RelatedLexeme> GetRelatedLexemes(this Lexicon lexicon, Lexeme lexeme)
		{
			if (lexeme == null)
				yield break;

			var languages = new HashSet<string>(lexicon.ValidLanguages);
			// Keeps only glosses in the lexicon's valid languages, grouped by language; both the
			// language keys and the gloss texts compare case-insensitively.
			var glosses = lexeme.Senses.SelectMany(s => s.Glosses).Where(g => languages.Contains(g.Language))
				.GroupBy(g => g.Language).ToDictionary(g => g.Key,
					g => new HashSet<string>(g.Select(lt => lt.Text), StringComparer.InvariantCultureIgnoreCase),
					StringComparer.InvariantCultureIgnoreCase);
			var semanticDomainNames = new HashSet<string>(lexeme.Senses.SelectMany(s => s.SemanticDomains)
				.Select(sd => sd.Name), StringComparer.InvariantCultureIgnoreCase);

			// The source lexeme's own senses share its glosses and domains, so it would match
			// itself; those results are skipped.
			foreach (RelatedLexeme relatedLexeme in GetRelatedLexemes(lexicon, glosses, semanticDomainNames))
			{
				if (relatedLexeme.Lexeme.Equals(lexeme))
					continue;
				yield return relatedLexeme;
			}

			// Lexical relations come after the gloss and domain matches and are not merged with
			// them, so one lexeme can be yielded more than once.
			foreach (LexicalRelation relation in lexeme.LexicalRelations)
				yield return new RelatedLexeme(relation.Lexeme, RelatedLexemeType.Lexical, relation.Name);
		}

		public static IEnumerable<RelatedLexeme> GetRelatedLexemes(this Lexicon lexicon, Term term)
		{
			// Term glosses are filed under the current localization language id, so without a
			// localizer language there is nothing to compare and the result is empty.
			if (term == null || Localizer.Default?.LocLanguage == null)
				return Enumerable.Empty<RelatedLexeme>();

			var glosses = new Dictionary<string, HashSet<string>>(StringComparer.InvariantCultureIgnoreCase);
			LocLanguage inputLanguage = Localizer.Default.LocLanguage;
			// Term.Gloss holds several glosses separated by semicolons; for example, "house;;home"
			// gives {"house", "home"} because empty entries are dropped.
			glosses[inputLanguage.Id] = new HashSet<string>(term.Gloss.Split(new[] { ";" }, StringSplitOptions.RemoveEmptyEntries), StringComparer.InvariantCultureIgnoreCase);
			var semanticDomainNames = new HashSet<string>(term.SemanticDomains, StringComparer.InvariantCultureIgnoreCase);

			return GetRelatedLexemes(lexicon, glosses, semanticDomainNames);
		}

		private static IEnumerable<RelatedLexeme> GetRelatedLexemes(Lexicon lexicon, Dictionary<string, HashSet<string>> glosses, HashSet<string> semanticDomainNames)
		{
			// Collects the language ids of editable projects (including those with backup paths);
			// gloss comparison below only considers languages that appear here.
			var mapping = new Dictionary<string, string>();
			foreach (ScrText scrText in ScrTextCollection.ScrTexts(IncludeProjects.OnlyEditable | IncludeProjects.WithBackupPaths).Where(st => !string.IsNullOrEmpty(st.Settings.LanguageID.Id)))
			{
				if (!mapping.ContainsKey(scrText.Settings.LanguageID.Id))
					mapping[scrText.Settings.LanguageID.Id] = scrText.DisplayLanguageName;
			}

			// Word-type lexemes are excluded, so only other lexeme types can be yielded as gloss
			// or domain matches.
			foreach (Lexeme le in lexicon.Lexemes.Where(l => l.Type != LexemeType.Word))
			{
				foreach (LexiconSense sense in le.Senses)
				{
					var gls = sense.Glosses.ToDictionary(lt => lt.Language, lt => lt.Text);
					// The break after the first matching language yields at most one gloss match
					// per sense; each sense is checked separately, so a lexeme with several
					// matching senses is yielded several times.
					foreach (string lang in lexicon.ValidLanguages.Where(mapping.ContainsKey).ToArray())
					{
						if (gls.TryGetValue(lang, out string gloss) && glosses.TryGetValue(lang, out HashSet<string> glossSet) && glossSet.Contains(gloss))
						{
							yield return new RelatedLexeme(le, RelatedLexemeType.Gloss, gloss);
							break;
						}
					}

					// Unlike glosses, every matching semantic domain of a sense is yielded.
					foreach (LexiconSemanticDomain sd in sense.SemanticDomains)
					{
						if (semanticDomainNames.Contains(sd.Name))
							yield return new RelatedLexeme(le, RelatedLexemeType.SemanticDomain, sd.Name);
					}
				}
			}
		}

		/// <summary>
		/// Wraps the lexical form in markers that depend on the lexeme type; for example, a Bound
		/// "ba" gives "/ba/" and a Suffix "s" gives "-s". Affixes with an empty form give "", and
		/// any type not listed falls back to the lexeme Id.
		/// </summary>
		public static string InterlinearDisplayString(this Lexeme lexeme)
		{
			switch (lexeme.Type)
			{
				case LexemeType.Bound: return "/" + lexeme.LexicalForm + "/";
				case LexemeType.Stem:
				case LexemeType.Word: return lexeme.LexicalForm;
				case LexemeType.Suffix: return lexeme.LexicalForm.Length > 0 ? "-" + lexeme.LexicalForm : "";
				case LexemeType.Prefix: return lexeme.LexicalForm.Length > 0 ? lexeme.LexicalForm + "-" : "";
				case LexemeType.Infix: return lexeme.LexicalForm.Length > 0 ? "<" + lexeme.LexicalForm + ">" : "";
				case LexemeType.Enclitic: return "[" + lexeme.LexicalForm + "]";
			}

			return lexeme.Id;
		}

		/// <summary>
		/// This is the string that should be displayed in "grayed" text above the normal text for a
		/// morphologically analyzed word in the interlinear texts.
		/// </summary>
		/// <param name="wordAnalysis">The word analysis.</param>
		/// <returns>
		/// the text to display
		/// </returns>
		public static string InterlinearDisplayString(this WordAnalysis wordAnalysis)
		{
			// Example: prefix "un", stem "do", suffix "ing" builds "un+ do +ing ", which is
			// returned as "un+ do +ing" after TrimEnd. An infix gets no trailing space.
			var text = new System.Text.StringBuilder();
			foreach (Lexeme lexeme in wordAnalysis)
			{
				switch (lexeme.Type)
				{
					case LexemeType.Prefix:
						text.Append(lexeme.LexicalForm + "+ ");
						break;
					case LexemeType.Suffix:
						text.Append("+" + lexeme.LexicalForm + " ");
						break;
					case LexemeType.Infix:
						text.Append("<" + lexeme.LexicalForm + ">");
						break;
					default:
						text.Append(lexeme.LexicalForm + " ");
						break;
				}
			}
			return text.ToString().TrimEnd();
		}
	}
}
