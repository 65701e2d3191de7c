using Paratext.Base;
using Paratext.Data;
using System;
using System.Drawing;
using System.Text;
using PtxUtils;
using PtxUtils.Extensions;
using System.Windows.Forms;
using System.Linq;
using Paratext.Data.Languages;
using Paratext.Data.Users;
using Paratext.InternalShared.ScriptureEditor;

namespace Paratext.Base
{
	/// <summary>
	/// Extension methods for ScrText class
	/// </summary>
	static public class ParatextDataExtensions
	{
		/// <summary>
		/// Sets font information for the project.
		/// </summary>
		/// <param name="scrText">The project</param>
		/// <param name="isAdmin">True if the user is an admin on the project</param>
		/// <param name="fontName">Name of the font to use for the project.</param>
		/// <param name="fontSize">Size for the font.</param>
		/// <param name="fontFeatures">The font features</param>
		/// <param name="htmlLang">The desired HTML language for use with pseudo-elements in CSS.</param>
		static public void SetFont(this ScrText scrText, bool isAdmin, string fontName, int fontSize, string fontFeatures, string htmlLang)
		{
			if (fontName == null)
				throw new ArgumentNullException("fontName");
			// Admins store the font in the project settings and clear their local override for
			// this project, so the project setting is the one that applies. Other users store only
			// a local override.
			if (isAdmin)
			{
				// If saving the settings in the project, remove any local setting
				if (Base.SharedSettings.Settings.Default.ProjectFontOverrides != null)
				{
					Base.SharedSettings.Settings.Default.ProjectFontOverrides.Remove(scrText.Name);
					Base.SharedSettings.Settings.Default.SafeSave();
				}
				scrText.Settings.DefaultFont = fontName;
				scrText.Settings.DefaultFontSize = fontSize;
				scrText.Settings.DefaultFontFeatures = fontFeatures;
				scrText.Settings.DefaultHtmlLanguage = htmlLang;
			}
			else
			{
				// Save local setting
				if (Base.SharedSettings.Settings.Default.ProjectFontOverrides == null)
					Base.SharedSettings.Settings.Default.ProjectFontOverrides = new SerializableStringDictionary();

				// Stored as "name:size:features:language", with a null features or language value
				// written as an empty field. For example, "Charis SIL:12::en". Any reader that
				// splits on colons will misread a name or feature string that contains one.
				Base.SharedSettings.Settings.Default.ProjectFontOverrides[scrText.Name] = $"{fontName}:{fontSize.ToString()}:{fontFeatures ?? ""}:{htmlLang ?? ""}";
				Base.SharedSettings.Settings.Default.SafeSave();
			}
		}

		/// <summary>Creates the CSS classes for languages.</summary>
		/// <param name="languages">Dictionary of language data objects for languages found in a text, keyed by
		/// language ID.</param>
		/// <returns>CSS that implements the given language data</returns>
		public static string CreateCss(this Paratext.Data.ProjectComments.NoteLanguages languages)
		{
			StringBuilder css = new StringBuilder();

			foreach (ILanguage lang in languages.AllLanguages)
				css.Append(CSSCreator.CreateCssForLanguage(lang.Id, lang.FontName, lang.FontSize, lang.RightToLeft,
					FontFamily.Families.Select(x => x.Name), false, false));

			return css.ToString();
		}

		/// <summary>
		/// Shows an alert if the text is a transliteration project.
		/// </summary>
		/// <param name="scrText">The text.</param>
		public static bool WarnIfTransliteration(this ScrText scrText)
		{
			if (scrText.Settings.TranslationInfo.Type == ProjectType.TransliterationWithEncoder)
			{
				Alert.Show(NetLoc.Localizer.Str("This is not available in transliteration projects."),
					NetLoc.Localizer.Str("Paratext"), AlertButtons.OK, AlertLevel.Warning);
				return true;
			}
			return false;
		}

		public static bool WarnIfResource(this ScrText scrText)
		{
			if (scrText.Settings.TranslationInfo.Type == ProjectType.Resource)
			{
				Alert.Show(NetLoc.Localizer.Str("This is not available in resource projects."),
					NetLoc.Localizer.Str("Paratext"), AlertButtons.OK, AlertLevel.Warning);
				return true;
			}
			return false;
		}

		public static void AddFormChangeListener(this WriteLockManager manager, Form form, ChangeListenerDelegate listener)
		{
			// Removes the listener when the form closes and again when it is disposed, so a form
			// that is disposed without being closed does not keep the listener registered.
			form.FormClosed += (sender, e) => manager.RemoveChangeListener(listener);
			form.Disposed += (sender, e) => manager.RemoveChangeListener(listener);
			manager.AddChangeListener(listener, 
				true, // Require data to be reloaded before setListener is called
				data: new WriteScope(), // Listen to Scripture, Translation, drafts, etc
				scopes: 0);  // Notify for the local ScrText only.
		}

		public static bool HasScriptureBooks(this ScrText scrText, bool includeLimited = true)
		{
			// Limited licence projects count unless includeLimited is false; a Scripture project
			// with no books present always gives false.
			return scrText.Settings.TranslationInfo.Type.IsScripture() &&
				scrText.Settings.BooksPresentSet.Count > 0 &&
				(includeLimited || scrText.Permissions.LicenseType != ProjectLicenseType.Limited);
		}

		public static bool IsNonResourceText(this ScrText scrText)
		{
			return !scrText.IsResourceProject && scrText.Settings.TranslationInfo.Type.IsScripture();
		}

		public static bool IsNonProtectedText(this ScrText scrText)
		{
			return !scrText.IsProtectedText && scrText.Settings.TranslationInfo.Type.IsScripture();
		}

		public static bool IsEditableText(this ScrText scrText)
		{
			return scrText.Settings.Editable && !scrText.IsProtectedText &&
				scrText.Settings.TranslationInfo.Type.IsScripture();
		}

		/// <summary>
		/// Gets a value indicating whether the specified project is a text or resource project for which an
		/// interlinear view can be prepared.
		/// </summary>
		/// <param name="scrText">The project.</param>
		/// <returns><c>true</c> if yes, otherwise <c>false</c>.</returns>
		public static bool CanUseInterlinear(this ScrText scrText)
		{
			// Normal registered or cloned projects, but not if they're resources
			return !scrText.IsResourceProject &&
				// Valid project, or special cloned TC which can be used as a master
				(scrText.Permissions.LicenseType.IsValidRegisteredProject() ||
				// Auxiliary resource, which we allow.
				scrText.Settings.TranslationInfo.Type == ProjectType.AuxiliaryResource);
		}

		public static bool CanPublishText(this ScrText scrText)
		{
			return !scrText.IsProtectedText && scrText.Permissions.LicenseType.IsValidRegisteredProject();
		}

		public static bool CanAddNotes(this ScrText scrText)
		{
			// Resources, observers, study Bible additions and encoder transliterations cannot take
			// notes.
			return !scrText.IsResourceProject && scrText.Permissions.HaveRoleNotObserver &&
				!scrText.Settings.IsStudyBibleAdditions &&
				scrText.Settings.TranslationInfo.Type != ProjectType.TransliterationWithEncoder;
		}
	}
}
