/*
 * Reports the interface language and culture, and maps language identifiers to CultureInfo
 * objects. The interface checks read the default text language of the running InDesign application
 * when its script version is above 5. Otherwise they fall back to the display name of the current
 * .NET culture. GetCultureInfo tries an explicit language ID first, then one derived from sample
 * text, and finally returns the invariant culture. A lazily built table maps hyphenation language
 * names to a name or locale code and a composer. LooksLikeArabicScript tests a project's letter
 * inventory for particular characters.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Paratext.Data;
using PtxUtils;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.Utilities
{
	public static class LocaleUtilities
	{
		public static string LocaleDisplayName()
		{
			// Gives the culture's English name followed by its numeric LCID in parentheses, for
			// example "English (United States) (1033)" for en-US.
			return CultureInfo.CurrentCulture.EnglishName + " (" + CultureInfo.CurrentCulture.LCID + ")";
		}

		public static bool IsChineseInterface()
		{
			// In test mode, or when InDesign is not running, the answer is false and the
			// application is never queried.
			if (UI.TestMode || !IDUtilities.IsIDAppRunning())
			{
				return false;
			}

			if ((int)IDUtilities.IDScriptVersion > 5)
			{
				// Ordinal prefix match on the ICU locale name, so "zh_CN" and "zh_TW" both count
				// as Chinese.
				return PAGlobal.IDApp.TextDefaults.IDAppliedLanguage().IcuLocaleName.StartsWith("zh_", StringComparison.Ordinal);
			}
			// For script version 5 or lower, the check is a substring match on the .NET culture
			// name produced by LocaleDisplayName.
			return LocaleDisplayName().Contains("Chinese");
		}

		public static bool IsEnglishInterface()
		{
			// Test mode reports English, whereas IsChineseInterface reports false there.
			if (UI.TestMode)
			{
				return true;
			}

			if ((int)IDUtilities.IDScriptVersion > 5)
			{
				return PAGlobal.IDApp.TextDefaults.IDAppliedLanguage().IcuLocaleName.StartsWith("en_", StringComparison.Ordinal);
			}
			return LocaleDisplayName().Contains("English");
		}

		public static CultureInfo GetCultureInfo(string sampleString, string langID)
		{
			// The explicit langID wins whenever it names a known culture.
			CultureInfo fontCI = SearchCultureInfo(langID);
			if (fontCI == null)
			{
				// A language ID is derived from the sample text only when that first lookup fails.
				// It is searched only if it differs from langID, since an equal ID has just
				// failed.
				string fontLangID = TTFScriptNameFinder.GetLangID(sampleString);
				if (fontLangID != langID)
					fontCI = SearchCultureInfo(fontLangID);
			}
			// new CultureInfo("") is the invariant culture, so callers never receive null.
			return (fontCI == null) ? new CultureInfo("") : fontCI;
		}

		private static CultureInfo SearchCultureInfo(string langID)
		{
			// An empty ID returns null without scanning. Otherwise the first culture whose Name
			// matches exactly, case included, is returned, or null if none matches.
			if (langID != "")
			{
				return CultureInfo.GetCultures(CultureTypes.AllCultures).FirstOrDefault(culture => culture.Name == langID);
			}
			return null;
		}

		/// <summary>
		/// Cache behind HyphenationLanguages; it stays null until the first read.
		/// </summary>
		static Dictionary<string, Tuple<string, ComposerEnum>> hyphenationLanguages;

		public static Dictionary<string, Tuple<string, ComposerEnum>> HyphenationLanguages
		{
			get
			{
				// Built on the first read and reused afterwards; every later read returns this
				// same dictionary instance, so changes a caller makes to it persist.
				if (hyphenationLanguages == null)
				{
					// Keys are display names; Item1 is the language name or locale code to apply,
					// and Item2 is the composer. Add throws on a repeated key, so a duplicate
					// entry would make the first read fail.
					hyphenationLanguages = new Dictionary<string, Tuple<string, ComposerEnum>>();
					// For most entries Item1 repeats the key exactly.
					hyphenationLanguages.Add(@"Arabic", new Tuple<string, ComposerEnum>(@"Arabic", ComposerEnum.World_Ready));
					// Every key ending in "(India)", plus Burmese, Khmer, Lao and Sinhala, carries
					// an underscore-separated locale code instead of a name. All of these use the
					// World_Ready composer.
					hyphenationLanguages.Add(@"Bengali (India)", new Tuple<string, ComposerEnum>(@"bn_IN", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Bulgarian", new Tuple<string, ComposerEnum>(@"Bulgarian", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Burmese", new Tuple<string, ComposerEnum>(@"my_MM", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Catalan", new Tuple<string, ComposerEnum>(@"Catalan", ComposerEnum.Adobe));
					// The two Chinese entries, Japanese and Korean are the only four given the
					// Japanese composer.
					hyphenationLanguages.Add(@"Chinese: Simplified", new Tuple<string, ComposerEnum>(@"Chinese: Simplified", ComposerEnum.Japanese));
					hyphenationLanguages.Add(@"Chinese: Traditional", new Tuple<string, ComposerEnum>(@"Chinese: Traditional", ComposerEnum.Japanese));
					hyphenationLanguages.Add(@"Croatian", new Tuple<string, ComposerEnum>(@"Croatian", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Czech", new Tuple<string, ComposerEnum>(@"Czech", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Danish", new Tuple<string, ComposerEnum>(@"Danish", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Dutch: 2005 Reform", new Tuple<string, ComposerEnum>(@"Dutch: 2005 Reform", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Dutch: Old Rules", new Tuple<string, ComposerEnum>(@"Dutch: Old Rules", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"English: Canadian", new Tuple<string, ComposerEnum>(@"English: Canadian", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"English: UK", new Tuple<string, ComposerEnum>(@"English: UK", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"English: USA", new Tuple<string, ComposerEnum>(@"English: USA", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"English: USA Legal", new Tuple<string, ComposerEnum>(@"English: USA Legal", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"English: USA Medical", new Tuple<string, ComposerEnum>(@"English: USA Medical", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Estonian", new Tuple<string, ComposerEnum>(@"Estonian", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Farsi", new Tuple<string, ComposerEnum>(@"Farsi", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Finnish", new Tuple<string, ComposerEnum>(@"Finnish", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"French", new Tuple<string, ComposerEnum>(@"French", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"French: Canadian", new Tuple<string, ComposerEnum>(@"French: Canadian", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"German: 1996 Reform", new Tuple<string, ComposerEnum>(@"German: 1996 Reform", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"German: 2006 Reform", new Tuple<string, ComposerEnum>(@"German: 2006 Reform", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"German: Old Rules", new Tuple<string, ComposerEnum>(@"German: Old Rules", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"German: Swiss", new Tuple<string, ComposerEnum>(@"German: Swiss", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"German: Swiss 2006 Reform", new Tuple<string, ComposerEnum>(@"German: Swiss 2006 Reform", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Greek", new Tuple<string, ComposerEnum>(@"Greek", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Gujarati (India)", new Tuple<string, ComposerEnum>(@"gu_IN", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Hebrew", new Tuple<string, ComposerEnum>(@"Hebrew", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Hindi (India)", new Tuple<string, ComposerEnum>(@"hi_IN", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Hungarian", new Tuple<string, ComposerEnum>(@"Hungarian", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Italian", new Tuple<string, ComposerEnum>(@"Italian", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Japanese", new Tuple<string, ComposerEnum>(@"Japanese", ComposerEnum.Japanese));
					hyphenationLanguages.Add(@"Kannada (India)", new Tuple<string, ComposerEnum>(@"kn_IN", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Khmer", new Tuple<string, ComposerEnum>(@"km_KH", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Korean", new Tuple<string, ComposerEnum>(@"Korean", ComposerEnum.Japanese));
					hyphenationLanguages.Add(@"Lao", new Tuple<string, ComposerEnum>(@"lo_LA", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Latvian", new Tuple<string, ComposerEnum>(@"Latvian", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Lithuanian", new Tuple<string, ComposerEnum>(@"Lithuanian", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Malayalam (India)", new Tuple<string, ComposerEnum>(@"ml_IN", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Marathi (India)", new Tuple<string, ComposerEnum>(@"mr_IN", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Norwegian: Bokmål", new Tuple<string, ComposerEnum>(@"Norwegian: Bokmål", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Norwegian: Nynorsk", new Tuple<string, ComposerEnum>(@"Norwegian: Nynorsk", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Oriya (India)", new Tuple<string, ComposerEnum>(@"or_IN", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Polish", new Tuple<string, ComposerEnum>(@"Polish", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Portuguese", new Tuple<string, ComposerEnum>(@"Portuguese", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Portuguese: Brazilian", new Tuple<string, ComposerEnum>(@"Portuguese: Brazilian", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Portuguese: Orthographic Agreement", new Tuple<string, ComposerEnum>(@"Portuguese: Orthographic Agreement", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Punjabi (India)", new Tuple<string, ComposerEnum>(@"pa_IN", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Romanian", new Tuple<string, ComposerEnum>(@"Romanian", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Russian", new Tuple<string, ComposerEnum>(@"Russian", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Sinhala", new Tuple<string, ComposerEnum>(@"si_LK", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Slovak", new Tuple<string, ComposerEnum>(@"Slovak", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Slovenian", new Tuple<string, ComposerEnum>(@"Slovenian", ComposerEnum.Adobe));
					// The only entry whose Item1 is a different language name from its key:
					// "Spanish" maps to "Spanish: Castilian".
					hyphenationLanguages.Add(@"Spanish", new Tuple<string, ComposerEnum>(@"Spanish: Castilian", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Swedish", new Tuple<string, ComposerEnum>(@"Swedish", ComposerEnum.Adobe));
					hyphenationLanguages.Add(@"Tamil (India)", new Tuple<string, ComposerEnum>(@"ta_IN", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Telugu (India)", new Tuple<string, ComposerEnum>(@"te_IN", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Thai", new Tuple<string, ComposerEnum>(@"Thai", ComposerEnum.World_Ready));
					hyphenationLanguages.Add(@"Turkish", new Tuple<string, ComposerEnum>(@"Turkish", ComposerEnum.Adobe));
					// 62 entries in all, listed alphabetically by key; dictionary lookup does not
					// depend on that order.
					hyphenationLanguages.Add(@"Ukrainian", new Tuple<string, ComposerEnum>(@"Ukrainian", ComposerEnum.World_Ready));
				}

				return hyphenationLanguages;
			}
		}

		public static bool LooksLikeArabicScript(ScrText project)
		{
			// The three letter sets are joined into one string, so a single search covers no-case,
			// lower-case and upper-case letters.
			string letters = project.Language.Characters.NoCaseLetters + project.Language.Characters.LowerCaseLetters + project.Language.Characters.UpperCaseLetters;
			// True when the letters include both U+0627 and U+0644, or either U+FEFB or U+FDF2 on
			// its own. By the Unicode standard, the first pair lies in the Arabic block and the
			// other two in the Arabic presentation-forms ranges.
			return (StringUtils.Contains(letters, '\u0627') && StringUtils.Contains(letters, '\u0644')) || StringUtils.Contains(letters, '\ufefb') || StringUtils.Contains(letters, '\ufdf2');
		}
	}
}
