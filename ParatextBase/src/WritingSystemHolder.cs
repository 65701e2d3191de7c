using Paratext.Data;
using Paratext.Data.Languages;
using System;
using System.Windows.Forms;

namespace Paratext.Base
{
	/// <summary>
	/// Hold onto the LanguageId and true display name.
	/// WritingSytemHolders go in the languages combo box.
	/// Note: the WritingSystemHolder is NOT the interface to getting and setting USFM tags, but rather the LanguageId,
	/// scrText pair.
	/// </summary>
	public sealed class WritingSystemHolder
	{
		private readonly LanguageId languageId;
		private readonly string languageName;
		private readonly ScrText scrText;

		public WritingSystemHolder(LanguageId id, string languageName, ScrText scrText)
		{
			languageId = id;
			// A null display name falls back to the ISO 639 name, so ToString always has a name to
			// show.
			this.languageName = languageName ?? languageId.Iso639Name;
			this.scrText = scrText;
		}

		public LanguageId LanguageId => languageId;

		public String LanguageName => languageName;

		public String LanguageIdStr => languageId.Id;

		/// <summary>
		/// The displayable ISO 639-3 name for the combo
		/// </summary>
		public override string ToString()
		{
			return LanguageIdHelper.GetDisplayLanguageName(languageName, languageId);
		}

		public ScrText ScrText => scrText;

		/// <summary>
		/// Use this function to load languages combo from various ScrTexts. The languages should be chosen
		/// from independent texts (and hence can have its own font if selected).
		/// Since the combo box is sometimes used to override linked or loaded objects, an extra dummy item,
		/// may be set if not already present in the combo box.
		/// </summary>
		/// Deduplication and union with the set of unique
		///	languages extracted from all ScrTexts, The combo is not sorted.
		public static void LoadLanguagesCombo(ComboBox cmbLanguage, LanguageId id = null, string langName = null)
		{
			cmbLanguage.Items.Clear();
			// Only projects with distinct languages are walked, and their items go in first; the
			// caller's extra language comes last.
			foreach (var scrText in ScrTextCollection.ScrTextsWithUniqueLanguages(true))
				AddIfUnique(cmbLanguage, new WritingSystemHolder(scrText.Settings.LanguageID, scrText.Settings.LanguageName, scrText));
			// The extra item is added only when an id is given, has no ScrText, and is dropped if
			// a project already shows the same text.
			if (id != null)
				AddIfUnique(cmbLanguage, new WritingSystemHolder(id, langName, null));
		}

		/// <summary>
		/// Two holders count as duplicates when their displayed text matches, not their LanguageId,
		/// so different ids with the same display name keep only the first.
		/// </summary>
		private static void AddIfUnique(ComboBox cmbLanguage, WritingSystemHolder holder)
		{
			// Silently ignore nulls
			if (holder.LanguageId == null)
				return;
			foreach (Object item in cmbLanguage.Items)
				if (item.ToString() == holder.ToString())
					return;
			cmbLanguage.Items.Add(holder);
		}
	}
}
