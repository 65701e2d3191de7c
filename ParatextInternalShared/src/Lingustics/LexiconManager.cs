using System.Collections.Generic;
using Paratext.Data.Linguistics;
using SIL.Linq;
using Paratext.LexicalContracts;
using Paratext.Data;

namespace Paratext.InternalShared.Lingustics
{
    /// <summary>
    /// This class manages lexicons
    /// </summary>
    public static class LexiconManager
    {
        /// <summary>
        /// Cached validation results, keyed by application type, project id and language id.
        /// </summary>
        private static Dictionary<string, LexicalProjectValidationResult> cachedResults = new Dictionary<string, LexicalProjectValidationResult>();

        /// <summary>
        /// Returns the lexicon based on settings.
        /// Throws an exception if the associated lexical project is configured but not valid.
        /// </summary>
        /// <returns>a lexicon</returns>
        public static Lexicon Get(ScrText scrText)
        {
            // Settings are read on every call, so a change to the associated project is picked up
            // without any reset here.
            var alp = scrText.Settings.AssociatedLexicalProject;

            LexiconPlugin lexiconPlugin;
            // The out plugin is only used in the Valid case, where IsValidDB has just filled it.
            var isValidDB = IsValidDB(alp, scrText.Settings.LanguageID.Id, out lexiconPlugin);
            switch (isValidDB)
            {
                case LexicalProjectValidationResult.Valid:
                    return lexiconPlugin.GetLexicon(scrText.Name, alp.ProjectId, scrText.Settings.LanguageID.Id);
                case LexicalProjectValidationResult.NotConfigured:
                    return XmlLexicon.Get(scrText);
                default:
                    // Any result other than Valid or NotConfigured is treated as an error rather
                    // than falling back to the XML lexicon.
                    throw new LexicalProjectValidationException(isValidDB);
            }
        }

        /// <summary>
        /// Checks the associated lexical project set in ALP and returns the result of validating it.
        /// </summary>
        /// <returns>The validation result; NotConfigured if no usable lexicon plugin was found.</returns> 
        public static LexicalProjectValidationResult IsValidDB(AssociatedLexicalProject alp, string langID, out LexiconPlugin lexiconPlugin)
        {
            // Always reset the out parameter here
            lexiconPlugin = null;
            // An invalid association or an unknown application type reports NotConfigured, so
            // callers fall back to the XML lexicon instead of failing.
            LexicalProjectValidationResult result = LexicalProjectValidationResult.NotConfigured;
            if (!alp.IsValid || !LexiconPluginManager.Default.TryGetLexiconPlugin(alp.ApplicationType, out lexiconPlugin))
                return result;

            // The language id is part of the key, so each language on the same project is
            // validated separately.
            string key = $"{alp.ApplicationType}:{alp.ProjectId}:{langID}";
            // The cache is static and shared, so every read and write goes through this lock.
            lock (cachedResults)
            {
                // A result is validated once per key and then reused for the life of the process,
                // including a failing result.
                if (!cachedResults.TryGetValue(key, out result))
                    cachedResults[key] = result = lexiconPlugin.ValidateLexicalProject(alp.ProjectId, langID);
            }

            return result;
        }

        /// <summary>
        /// Tests whether there is a valid lexicon available to use with the specified language.
        /// </summary>
        /// <returns><c>true</c> if the associated lexical project is valid, <c>false</c> otherwise.</returns>
        public static bool IsAvailableDB(AssociatedLexicalProject alp, string langID)
        {
            LexiconPlugin ignored;
            // The IsValid check repeats the first test inside IsValidDB and only short-circuits
            // earlier.
            return alp.IsValid && IsValidDB(alp, langID, out ignored) == LexicalProjectValidationResult.Valid;
        }

        public static Lexicon GetInternal(ScrText scrText)
        {
            return XmlLexicon.Get(scrText);
        }
    }

}
