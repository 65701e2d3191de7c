/*
 * Returns the word analyses for a project. If its associated lexical project is valid and a
 * lexicon plugin exists for that application type, the plugin validates the project and supplies
 * the analyses. Otherwise, analyses stored in the project's XML lexicon are moved into the
 * word-analyses file, but only when the project's files are writable.
 */
using System.Linq;
using Paratext.Data;
using Paratext.Data.Linguistics;
using Paratext.LexicalContracts;

namespace Paratext.InternalShared.Lingustics
{
	public static class WordAnalysesManager
	{
		public static WordAnalyses Get(ScrText scrText)
		{
			var project = scrText.Settings.AssociatedLexicalProject;

			LexiconPlugin plugin;
			if (project.IsValid && LexiconPluginManager.Default.TryGetLexiconPlugin(project.ApplicationType, out plugin))
			{
				// Any result other than Valid stops the lookup with an exception carrying that
				// result.
				var result = plugin.ValidateLexicalProject(project.ProjectId, scrText.Settings.LanguageID.Id);
				if (result != LexicalProjectValidationResult.Valid)
					throw new LexicalProjectValidationException(result);

				var ret = plugin.GetWordAnalyses(scrText.Name, project.ProjectId, scrText.Settings.LanguageID.Id);
				// A null from the plugin falls back to the project's own word-analyses file.
				return ret ?? WordAnalysesFile.Get(scrText, LexiconManager.Get(scrText));
			}

			return GetInternal(scrText);
		}

		public static WordAnalyses GetInternal(ScrText scrText)
		{
			// Moves old data to the agreed upon location.
			XmlLexicon xmlLexicon = XmlLexicon.Get(scrText);
			var wordAnalyses = WordAnalysesFile.Get(scrText, LexiconManager.Get(scrText));
			// Copying to a list first lets the loop below remove analyses from the XML lexicon
			// without enumerating the collection it changes.
			var analysesToConvert = xmlLexicon.WordAnalyses.ToList();
			// When the files are not writable, analyses stay in the XML lexicon and are not added
			// to the returned object.
			if (analysesToConvert.Count > 0 && scrText.FileManager.IsWritable)
			{
				foreach (WordAnalysis analysis in analysesToConvert)
				{
					wordAnalyses.AddWordAnalysis(analysis);
					xmlLexicon.RemoveWordAnalysis(analysis);
				}
			}

			return wordAnalyses;
		}
	}
}
