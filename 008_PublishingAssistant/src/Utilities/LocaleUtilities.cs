using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using PtxUtils;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.Utilities
{
	/// <summary>
	/// Utilities for locale, based on Paratext's LocaleUtilities
	/// </summary>
	public static class LocaleUtilities
	{
		/// <summary>
		/// Culture English name plus its numeric LCID, so the other interface checks can look for a
		/// language word in it.
		/// </summary>
		public static string LocaleDisplayName()
		{
			return CultureInfo.CurrentCulture.EnglishName + " (" + CultureInfo.CurrentCulture.LCID + ")";
		}

		public static bool IsChineseInterface()
		{
			// In test mode this reports a non-Chinese interface without touching the InDesign
			// application object.
			if (UI.TestMode)	// so we don't call IDApp in unit tests
				return false;
			// Newer scripting versions expose the ICU locale name, so a "zh_" prefix decides;
			// older ones fall back to the current culture's English name, which reflects the OS
			// culture rather than InDesign's own.
			if (IDUtilities.IDScriptVersion > IDUtilities.IDScriptVersions.Id2021)
				return PAGlobal.IDApp.TextDefaults.IDAppliedLanguage().IcuLocaleName.StartsWith("zh_",
					StringComparison.Ordinal);
			// Note: 2021's IdAppliedLanguage doesn't have a way to get the language name,
			// only its icu code, so we'll use this hack for 2020 and under:
			return LocaleDisplayName().Contains("Chinese");
		}

		public static bool IsEnglishInterface()
		{
			// In test mode the interface counts as English, so tests see the English path.
			if (UI.TestMode)	// so we don't call IDApp in unit tests
				return true;
			// Same split as the Chinese check: ICU prefix "en_" on newer versions, culture name
			// text on older ones.
			if (IDUtilities.IDScriptVersion > IDUtilities.IDScriptVersions.Id2021)
				return PAGlobal.IDApp.TextDefaults.IDAppliedLanguage().IcuLocaleName.StartsWith("en_",
					StringComparison.Ordinal);
			// Note: 2021's IdAppliedLanguage doesn't have a way to get the language name,
			// only its icu code, so we'll use this hack for 2020 and under:
			return LocaleDisplayName().Contains("English");
		}

		/// <summary>
		/// Get the main culture info for <paramref name="langID"/>. If that lookup fails,
		/// guesses from <paramref name="sampleString"/> by doing a TTF name lookup.
		/// </summary>
		public static CultureInfo GetCultureInfo(string sampleString, string langID)
		{
			// Exact, case-sensitive match on culture name; a partial or differently cased tag
			// falls through to the sample-text guess.
			var cultureInfo = SearchCultureInfo(langID);
			if (cultureInfo == null) // if lookup failed, guess based on sampleString
			{
				string fallbackLangID = TTFScriptNameFinder.GetLangID(sampleString);
				// Skips a second lookup that would fail the same way when the guess matches the
				// original ID.
				if (fallbackLangID != langID)
				{
					cultureInfo = SearchCultureInfo(fallbackLangID);
				}
			}

			// Never returns null; when both lookups fail the caller gets the invariant culture.
			return cultureInfo ?? new CultureInfo("");
		}
		private static CultureInfo SearchCultureInfo(string langID)
		{
			// An empty ID would match the invariant culture by name, so it is treated as a failed
			// lookup instead.
			if (langID == "") return null;
			return CultureInfo.GetCultures(CultureTypes.AllCultures).FirstOrDefault(culture => culture.Name == langID);
		}

		/// <summary>
		/// the list of language names digestible by InDesign 2021 and will result in hyphenation.
		/// Found by brute force trial and error.
		/// </summary>
		private static Dictionary<string, string> hyphenationLanguages;
		/// <summary>
		/// Keys are display names; values are what InDesign accepts, either its own language name
		/// or an ICU locale code such as "hi_IN". "Spanish" maps to "Spanish: Castilian", so keys
		/// and values can differ.
		/// </summary>
		public static Dictionary<string, string> HyphenationLanguages
		{
			get
			{
				// Built lazily on first read without locking; concurrent first reads could build
				// it twice, and Add throws on a duplicate key, so each name must appear once.
				if (hyphenationLanguages == null)
				{
					hyphenationLanguages = new Dictionary<string, string>();
					hyphenationLanguages.Add("Arabic", "Arabic");
					hyphenationLanguages.Add("Bengali (India)", "bn_IN");
					hyphenationLanguages.Add("Bulgarian", "Bulgarian");
					hyphenationLanguages.Add("Burmese", "my_MM");
					hyphenationLanguages.Add("Catalan", "Catalan");
					hyphenationLanguages.Add("Chinese: Simplified", "Chinese: Simplified");
					hyphenationLanguages.Add("Chinese: Traditional", "Chinese: Traditional");
					hyphenationLanguages.Add("Croatian", "Croatian");
					hyphenationLanguages.Add("Czech", "Czech");
					hyphenationLanguages.Add("Danish", "Danish");
					hyphenationLanguages.Add("Dutch: 2005 Reform", "Dutch: 2005 Reform");
					hyphenationLanguages.Add("Dutch: Old Rules", "Dutch: Old Rules");
					hyphenationLanguages.Add("English: Canadian", "English: Canadian");
					hyphenationLanguages.Add("English: UK", "English: UK");
					hyphenationLanguages.Add("English: USA", "English: USA");
					hyphenationLanguages.Add("English: USA Legal", "English: USA Legal");
					hyphenationLanguages.Add("English: USA Medical", "English: USA Medical");
					hyphenationLanguages.Add("Estonian", "Estonian");
					hyphenationLanguages.Add("Farsi", "Farsi");
					hyphenationLanguages.Add("Finnish", "Finnish");
					hyphenationLanguages.Add("French", "French");
					hyphenationLanguages.Add("French: Canadian", "French: Canadian");
					hyphenationLanguages.Add("German: 1996 Reform", "German: 1996 Reform");
					hyphenationLanguages.Add("German: 2006 Reform", "German: 2006 Reform");
					hyphenationLanguages.Add("German: Old Rules", "German: Old Rules");
					hyphenationLanguages.Add("German: Swiss", "German: Swiss");
					hyphenationLanguages.Add("German: Swiss 2006 Reform", "German: Swiss 2006 Reform");
					hyphenationLanguages.Add("Greek", "Greek");
					hyphenationLanguages.Add("Gujarati (India)", "gu_IN");
					hyphenationLanguages.Add("Hebrew", "Hebrew");
					hyphenationLanguages.Add("Hindi (India)", "hi_IN");
					hyphenationLanguages.Add("Hungarian", "Hungarian");
					hyphenationLanguages.Add("Italian", "Italian");
					hyphenationLanguages.Add("Japanese", "Japanese");
					hyphenationLanguages.Add("Kannada (India)", "kn_IN");
					hyphenationLanguages.Add("Khmer", "km_KH");
					hyphenationLanguages.Add("Korean", "Korean");
					hyphenationLanguages.Add("Lao", "lo_LA");
					hyphenationLanguages.Add("Latvian", "Latvian");
					hyphenationLanguages.Add("Lithuanian", "Lithuanian");
					hyphenationLanguages.Add("Malayalam (India)", "ml_IN");
					hyphenationLanguages.Add("Marathi (India)", "mr_IN");
					hyphenationLanguages.Add("Norwegian: Bokmål", "Norwegian: Bokmål");
					hyphenationLanguages.Add("Norwegian: Nynorsk", "Norwegian: Nynorsk");
					hyphenationLanguages.Add("Oriya (India)", "or_IN");
					hyphenationLanguages.Add("Polish", "Polish");
					hyphenationLanguages.Add("Portuguese", "Portuguese");
					hyphenationLanguages.Add("Portuguese: Brazilian", "Portuguese: Brazilian");
					hyphenationLanguages.Add("Portuguese: Orthographic Agreement",
						"Portuguese: Orthographic Agreement");
					hyphenationLanguages.Add("Punjabi (India)", "pa_IN");
					hyphenationLanguages.Add("Romanian", "Romanian");
					hyphenationLanguages.Add("Russian", "Russian");
					hyphenationLanguages.Add("Sinhala", "si_LK");
					hyphenationLanguages.Add("Slovak", "Slovak");
					hyphenationLanguages.Add("Slovenian", "Slovenian");
					hyphenationLanguages.Add("Spanish", "Spanish: Castilian");
					hyphenationLanguages.Add("Swedish", "Swedish");
					hyphenationLanguages.Add("Tamil (India)", "ta_IN");
					hyphenationLanguages.Add("Telugu (India)", "te_IN");
					hyphenationLanguages.Add("Thai", "Thai");
					hyphenationLanguages.Add("Turkish", "Turkish");
					hyphenationLanguages.Add("Ukrainian", "Ukrainian");
				}
				
				// The same instance is returned every time, so any caller that edits it changes it
				// for all callers.
				return hyphenationLanguages;
			}
		}
	}
}
