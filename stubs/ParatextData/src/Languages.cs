// Replacement of outside code: language ids and a project's language, written from the callers
// in this repo (ScrText.Settings.LanguageID.Id/.Code/.Iso639Name, ScrText.Language.*, LanguageIdHelper).
using System;
using System.Collections.Generic;
using System.Linq;

namespace Paratext.Data.Languages
{
	/// <summary>A language's id (its ISO code, e.g. "en").</summary>
	[Serializable]
	public sealed class LanguageId : IEquatable<LanguageId>
	{
		private LanguageId(string id)
		{
			Id = id ?? "";
		}

		/// <summary>The full id.</summary>
		public string Id { get; }

		/// <summary>The id as it is shown.</summary>
		public string DisplayId => Id;

		/// <summary>The language code part of the id (before any "-" subtag).</summary>
		public string Code => Id.Split('-')[0];

		/// <summary>The English name of the language of the code (the code itself for a language the system does not know).</summary>
		public string Iso639Name
		{
			get
			{
				try
				{
					var culture = System.Globalization.CultureInfo.GetCultureInfo(Code);
					return culture.EnglishName.StartsWith("Unknown", StringComparison.Ordinal) ? Code : culture.EnglishName;
				}
				catch (System.Globalization.CultureNotFoundException)
				{
					return Code;
				}
			}
		}

		public static LanguageId FromEthnologueCode(string code) => new LanguageId((code ?? "").Trim());

		public bool Equals(LanguageId other) => other != null && other.Id == Id;
		public override bool Equals(object obj) => Equals(obj as LanguageId);
		public override int GetHashCode() => Id.GetHashCode();
		public override string ToString() => Id;
	}
}

namespace Paratext.Data.Languages
{
	public static class LanguageIdHelper
	{
		/// <summary>The name to show for a language: its name (or, without one, its English name) and its id, "Name (id)".</summary>
		public static string GetDisplayLanguageName(string languageName, LanguageId id)
		{
			string name = string.IsNullOrEmpty(languageName) ? id?.Iso639Name : languageName;
			return string.IsNullOrEmpty(id?.Id) || name == id.Id ? name ?? "" : name + " (" + id.Id + ")";
		}
	}
}

namespace Paratext.Data.Languages
{
	/// <summary>What text in a language is shown with.</summary>
	public interface ILanguage
	{
		string Id { get; }
		/// <summary>The language's name as shown.</summary>
		string DisplayName { get; }
		string FontName { get; }
		float FontSize { get; }
		string FontFeatures { get; }
		string HtmlLang { get; }
		bool RightToLeft { get; }
	}

	/// <summary>The writing-system facts of a project's language, from its settings.</summary>
	public class ScrLanguage : ILanguage
	{
		private readonly ScrText scrText;

		public ScrLanguage(ScrText scrText)
		{
			this.scrText = scrText;
		}

		private string Setting(string name, string defaultValue) => scrText.Settings.GetSetting(name, defaultValue);

		public LanguageId LanguageId => scrText.Settings.LanguageID;
		public string Id => LanguageId.Id;
		public string LanguageTag => LanguageId.Id;
		public string HtmlLang => LanguageId.Code;
		public string DisplayName => scrText.Settings.LanguageName;
		public bool RightToLeft => Setting("RightToLeft", "F") == "T";
		public string FontName => scrText.Settings.DefaultFont;
		public int FontSize => scrText.Settings.DefaultFontSize;
		float ILanguage.FontSize => FontSize;
		public string FontFeatures => scrText.Settings.DefaultFontFeatures;
		/// <summary>The language's characters (setting "ValidCharacters", space separated).</summary>
		public LanguageCharacters Characters => new LanguageCharacters(Setting("ValidCharacters", ""));
		/// <summary>Callers of footnotes, e.g. "a b c" (setting "FootnoteCallers").</summary>
		public string FootnoteCallers => Setting("FootnoteCallers", "a b c d e f g h i j k l m n o p q r s t u v w x y z");
		public string CrossReferenceCallers => Setting("CrossReferenceCallers", "*");

		/// <summary>The project's language of the given id (its first project that has it), or null.</summary>
		public static ScrLanguage Get(LanguageId id) => Get(id?.Id);

		public static ScrLanguage Get(string languageId) => ScrTextCollection.FindLanguage(languageId);

		/// <summary>Replaces the settings' text replacements ("from=to" lines of setting "Replacements") in a text.</summary>
		public string Replace(string text)
		{
			foreach (var pair in Replacements)
				text = text.Replace(pair.Key, pair.Value);
			return text;
		}

		private IEnumerable<KeyValuePair<string, string>> Replacements
		{
			get
			{
				foreach (string line in Setting("Replacements", "").Split('\n'))
				{
					int eq = line.IndexOf('=');
					if (eq > 0)
						yield return new KeyValuePair<string, string>(line.Substring(0, eq), line.Substring(eq + 1).TrimEnd('\r'));
				}
			}
		}
	}

	/// <summary>A language's valid characters, its letters split by case.</summary>
	public class LanguageCharacters
	{
		public LanguageCharacters(string validCharacters)
		{
			WordFormingCharacters = string.Concat((validCharacters ?? "").Where(c => !char.IsWhiteSpace(c)));
		}

		/// <summary>All the valid characters (the project's categorizer counts them as word-forming).</summary>
		public string WordFormingCharacters { get; }

		public string LowerCaseLetters => Letters(char.IsLower);
		public string UpperCaseLetters => Letters(char.IsUpper);
		/// <summary>The letters that have no case (e.g. Arabic, Hebrew, Chinese).</summary>
		public string NoCaseLetters => Letters(c => !char.IsLower(c) && !char.IsUpper(c));

		private string Letters(Func<char, bool> ofKind) => string.Concat(WordFormingCharacters.Where(c => char.IsLetter(c) && ofKind(c)));
	}
}

namespace Paratext.Data.Languages
{
	using System.IO;

	/// <summary>
	/// Finds the native Unicode (ICU) library. This replacement uses the framework's own Unicode data, so
	/// there is nothing to locate: Initialize only records that start-up asked for it.
	/// </summary>
	public static class ICUDllLocator
	{
		public static bool Initialized { get; private set; }

		public static void Initialize(bool unused1 = false, bool unused2 = false)
		{
			Initialized = true;
		}
	}

	/// <summary>Where the writing-system definitions (.ldml files) are kept.</summary>
	public static class WritingSystemRepository
	{
		/// <summary>The folder of the definitions; null until Initialize.</summary>
		public static string Folder { get; private set; }

		/// <summary>Uses the given folder, or (null) the "WritingSystems" folder of the user's data.</summary>
		public static void Initialize(string folder)
		{
			Folder = folder ?? Path.Combine(ParatextInfo.AppDataFolder, "WritingSystems");
		}
	}
}
