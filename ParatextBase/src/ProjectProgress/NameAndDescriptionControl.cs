/*
 * Edits a localized name and Markdown description for one interface language at a time, using
 * per-language dictionaries handed in through Setup. Choosing a language in the combo switches
 * which entries fill the two boxes. When the new language lacks text that the old one had, a
 * dialog is shown first to translate it, and LanguageChanged is raised. Typed description text is
 * reported through DescriptionChanged and name text only feeds the ValidateName check; neither is
 * written into the dictionaries here. A preview window re-renders the description after typing, a
 * help window shows Markdown samples whose links copy list examples to the clipboard, and Cancel
 * restores entries captured at the last language switch.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Base.CommonForms;
using Paratext.Base.Themes;
using Paratext.Data.ProjectProgress;
using Paratext.Data.Themes;
using PtxUtils;
using PtxUtils.Progress;
using PtxUtils.UI;
using PtxUtils.UI.Winforms;

namespace Paratext.Base.ProjectProgress {
	public partial class NameAndDescriptionControl : UserControl {
		/// <summary>
		/// Handlers get the name text and return an error message that goes straight to the error
		/// provider, so returning null or empty clears the icon; with several handlers only the
		/// last one's return value is used.
		/// </summary>
		public event Func<string, string> ValidateName;
		/// <summary>
		/// Receives the description with every carriage return removed, so line breaks arrive as
		/// single '\n' characters.
		/// </summary>
		public event Action<string> DescriptionChanged;
		public event Action<string> LanguageChanged;
		/// <summary>
		/// Raised with both dictionaries after Cancel restores an entry or after the edit dialog is
		/// accepted.
		/// </summary>
		public event Action<SerializableStringDictionary, SerializableStringDictionary> LocalizationsChanged;

		private readonly string hintText = Localizer.Str("Click here to enter a description\r\n\r\nClick “?” below to see formatting options" +
			"\r\n\r\nClick “Preview” to see a live preview of formatted text");
		/// <summary>
		/// Pairs each display name with a language id; filled once by the constructor and used to
		/// turn an id into a combo index.
		/// </summary>
		private readonly DisplayValueList languages = new DisplayValueList();

		/// <summary>
		/// Cleared while a preview refresh is pending so later keystrokes don't restart the timer;
		/// the preview therefore updates 500 ms after the first keystroke of a burst, not after
		/// typing stops.
		/// </summary>
		private bool allowPreviewUpdate = true;
		/// <summary>
		/// Values for the selected language captured at the last combo switch, used by Cancel; null
		/// means there is nothing to restore.
		/// </summary>
		private string previousNameLocalization;
		private string previousDescriptionLocalization;
		/// <summary>
		/// Setup replaces these references and may set them to null, which disables the matching
		/// input boxes.
		/// </summary>
		private SerializableStringDictionary localizedNames = new SerializableStringDictionary();
		private SerializableStringDictionary localizedDescriptions = new SerializableStringDictionary();

		private string currentLanguageId;
		private string previewTitle;

		/// <summary>
		/// Null whenever the window isn't open; each window's FormClosed handler resets its own
		/// field.
		/// </summary>
		private MarkdownInfoForm descriptionWindow;
		private MarkdownInfoForm markdownInfoWindow;

		// Sub-items of numbered lists nest by 3 spaces at a time.
		private string numberedText1 = Localizer.Str("First numbered list item");
		/// <summary>
		/// Shared by the help text and the clipboard copies so both show the same wording.
		/// </summary>
		private string numberedText2 = Localizer.Str("Second numbered item");
		private string subNumberText1 = Localizer.Str("First numbered sub-item");
		private string subNumberText2 = Localizer.Str("Second numbered sub-item");
		private string numberedText3 = Localizer.Str("Third numbered item");
		private string bulletedText1 = Localizer.Str("A bulleted list item");
		private string bulletedText2 = Localizer.Str("Another bullet item");
		private string bulletedText3 = Localizer.Str("Yet another bullet item");
		private string subbulletText1 = Localizer.Str("Sub-bullet");
		private string subbulletText2 = Localizer.Str("Another sub-bullet");

		public NameAndDescriptionControl() {
			InitializeComponent();

			// The combo is filled before any Setup call, while CurrentLanguageId is still null, so
			// selection events raised here are ignored by the combo handler.
			LoadLanguageCombo();

			PromptHelper.CreatePrompt(txtDescription, hintText, Theme.Current.GetColor("text_dimmed"), Color.Transparent, ContentAlignment.TopLeft, true, true, false);
		}

		/// <summary>
		/// Assigning a different index raises SelectedIndexChanged, so setting this from inside
		/// that handler re-enters it. After a cancelled dialog the re-entry runs with the old id on
		/// both sides, and ShouldEditNameAndDescription then returns false because both lookups
		/// find the same values.
		/// </summary>
		public string CurrentLanguageId {
			get { return currentLanguageId; }
			set {
				currentLanguageId = value;
				cmbLanguage.SelectedIndex = languages.LookupValueIndex(currentLanguageId);
			}
		}

		/// <summary>
		/// Falls back to a localized default when unset or empty; setting it retitles an open
		/// preview and restores it if minimized.
		/// </summary>
		public string PreviewTitle {
			get { return !String.IsNullOrEmpty(previewTitle) ? previewTitle : Localizer.Str("Description Preview"); }
			set {
				previewTitle = value;
				if (descriptionWindow != null) {
					descriptionWindow.Text = previewTitle;
					descriptionWindow.WindowState = FormWindowState.Normal;
				}
			}
		}

		/// <summary>
		/// The dictionaries are kept by reference. A null names dictionary, or a non-administrator,
		/// disables the combo and the name box; a null descriptions dictionary disables the
		/// description box. UpdateDetails then picks a language if none is set.
		/// </summary>
		public void Setup(SerializableStringDictionary names, SerializableStringDictionary descriptions, bool amAdministrator) {
			localizedNames = names;
			localizedDescriptions = descriptions;
			cmbLanguage.Enabled = localizedNames != null && amAdministrator;
			txtName.Enabled = localizedNames != null && amAdministrator;
			txtDescription.Enabled = localizedDescriptions != null && amAdministrator;

			if (localizedNames == null)
				txtName.Text = txtDescription.Text = "";

			UpdateDetails();
		}

		public void Cancel() {
			// If the original values were part of another language, we want to
			// put them back in regardless, but don't fire the event
			if (CurrentLanguageId == null || localizedNames == null || !localizedNames.ContainsKey(CurrentLanguageId))
				return;

			// The indexer is reached only after ContainsKey passed above; the description uses
			// TryGetValue because a language may have a name but no description.
			bool nameChanged = previousNameLocalization != null && localizedNames[CurrentLanguageId] != previousNameLocalization;
			bool descChanged = previousDescriptionLocalization != null
				&& localizedDescriptions.TryGetValue(CurrentLanguageId, out string _)
				&& localizedDescriptions[CurrentLanguageId] != previousDescriptionLocalization;

			if (nameChanged)
				localizedNames[CurrentLanguageId] = previousNameLocalization;

			if (descChanged)
				localizedDescriptions[CurrentLanguageId] = previousDescriptionLocalization;

			// Listeners hear nothing when both stored values already match the captured ones.
			if (nameChanged || descChanged)
				LocalizationsChanged?.Invoke(localizedNames, localizedDescriptions);
		}

		private void txtName_TextChanged(object sender, EventArgs e) {
			// The error icon sits on the left for left-to-right layouts and on the right for
			// right-to-left ones.
			errorProvider.SetIconAlignment(txtName, Localizer.RightToLeft ? ErrorIconAlignment.MiddleRight : ErrorIconAlignment.MiddleLeft);
			errorProvider.SetError(txtName, ValidateName?.Invoke(txtName.Text));
		}

		private void txtName_Validating(object sender, CancelEventArgs e) {
			// Setting Text raises TextChanged only when normalizing altered it, so validation is
			// re-run explicitly for the unchanged case.
			txtName.Text = StringUtils.NormalizeSpaces(txtName.Text);
			txtName_TextChanged(sender, EventArgs.Empty);
		}


		private void txtDescription_TextChanged(object sender, EventArgs e) {
			DescriptionChanged?.Invoke(txtDescription.Text.Replace("\r", ""));

			if (descriptionWindow != null && allowPreviewUpdate) {
				allowPreviewUpdate = false;
				// can't update the markdown window while this thread is busy
				// so re-start timer, which on complete will render the markdown text
				previewTimer.Stop();
				previewTimer.Start();
			}

			// Preview can only be opened while the description has text.
			lblPreview.Enabled = !string.IsNullOrEmpty(txtDescription.Text);
		}

		private void previewTimer_Tick(object sender, EventArgs e) {
			// stop timer and render the markdown text
			previewTimer.Stop();
			// The preview gets the box text as it is, carriage returns included.
			descriptionWindow?.UpdateContents(txtDescription.Text);
			// When the window is updated, focus can get lost temporarily.
			// Start an attempt to restore it from the TextBox when it is done.  They don't want to start
			// typing again just because they're watching the live preview.
			ProgressUtils.InvokeLaterOnUIThread(() => txtDescription.Select());

			allowPreviewUpdate = true;
		}

		private void lblPreview_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e) {
			// Only one preview window exists; a second click restores and raises it. It is owned
			// by the containing form.
			if (descriptionWindow == null) {
				descriptionWindow = new MarkdownInfoForm(txtDescription.Text, PreviewTitle);
				descriptionWindow.FormClosed += (s, v) => descriptionWindow = null;
				descriptionWindow.Show(FindForm());
			}
			else {
				descriptionWindow.WindowState = FormWindowState.Normal;
				descriptionWindow.BringToFront();
			}
		}

		private void btnHelpMarkdown_Click(object sender, EventArgs e) {
			// The help text is rebuilt on every click, even when the window is already open and
			// the text is thrown away. In it, a backslash before a newline is a CommonMark hard
			// line break that keeps sample lines apart within one paragraph. The "&#160;" entities
			// indent the sub-item samples, and "***" lines are horizontal rules between sections.
			var markdownSpecification = string.Format(Localizer.Str("Paratext follows the {0} specification."), "[CommonMark](https://commonmark.org/)");
			var markdownExplanation = Localizer.Str("Here are some examples of Markdown that you can use to apply styling to the text in your task descriptions:");
			var emphasisText = Localizer.Str("Emphasis");
			var strongText = Localizer.Str("Strong emphasis");
			var linkText = Localizer.Str("Paratext web site");
			var linkUrl = "https://product-site.example/";
			var lineText = Localizer.Str("Horizontal rule line");
			var markdownText = Localizer.Str("Use this Markdown:");
			var copyText = Localizer.Str("Click here to copy this Markdown:");
			var producesText = Localizer.Str("To produce this:");
			var heading1Text = Localizer.Str("Heading 1");
			var heading2Text = Localizer.Str("Heading 2");
			var heading3Text = Localizer.Str("Heading 3");
			var numberExplanationText = Localizer.Str("(the number “1” must be followed by a full-stop and a space)");
			var subNumberExplanationText = Localizer.Str("(the number “1” must have 3 preceding spaces)");
			var bulletExplanationText = Localizer.Str("(the asterisk must be followed by a space)");
			var subbulletExplanationText = Localizer.Str("(the hyphen must have 3 preceding spaces and be followed by a space)");

			// avoid interpolating inside this string because of danger from "{" and "}" characters in the string parameters
			var exampleText = "\n\n" + markdownSpecification + "\n\n\n\n" +
				markdownExplanation + "\n\n\n\n" +
				"`*" + emphasisText + "*` = *" + emphasisText + "*\n\n" +
				"`**" + strongText + "**` = **" + strongText + "**\n\n" +
				"`[" + linkText + "](" + linkUrl + ")` = [" + linkText + "](" + linkUrl + ")\n\n" +
				"`***` = " + lineText + "\n***\n\n" +
				"*" + markdownText + "*\n\n" +
				"`# " + heading1Text + "` \\\n" +
				"`## " + heading2Text + "` \\\n" +
				"`### " + heading3Text + "` \n\n" +
				"*" + producesText + "*\n# " + heading1Text + "\n## " + heading2Text + "\n### " + heading3Text + "\n***\n\n" +

				"*[" + copyText + "](xmpl:numbers)*\n\n" +
				"`1. " + numberedText1 + "      ` *" + numberExplanationText + "* \\\n" +
				"`1. " + numberedText2 + "` \\\n" +
				"&#160;&#160;&#160;&#160;&#160;&#160;`1. " + subNumberText1 + "      ` *" + subNumberExplanationText + "* \\\n" +
				"&#160;&#160;&#160;&#160;&#160;&#160;`1. " + subNumberText2 + "` \\\n" +
				"`1. " + numberedText3 + "` \n\n" +
				"*" + producesText + "*\n" +
				"1. " + numberedText1 + "\n" +
				"1. " + numberedText2 + "\n" +
				"   1. " + subNumberText1 + "\n" +
				"   1. " + subNumberText2 + "\n" +
				"1. " + numberedText3 + "\n" +
				"***\n\n" +

				"*[" + copyText + "](xmpl:bullets)*\n\n" +
				"`* " + bulletedText1 + "      ` *" + bulletExplanationText + "* \\\n" +
				"`* " + bulletedText2 + "` \\\n" +
				"&#160;&#160;&#160;&#160;&#160;&#160;`- " + subbulletText1 + "      ` *" + subbulletExplanationText + "* \\\n" +
				"&#160;&#160;&#160;&#160;&#160;&#160;`- " + subbulletText2 + "` \\\n" +
				"`* " + bulletedText3 + "` \n\n" +
				"*" + producesText + "*\n" +
				"* " + bulletedText1 + "\n" +
				"* " + bulletedText2 + "\n" +
				"   - " + subbulletText1 + "\n" +
				"   - " + subbulletText2 + "\n" +
				"* " + bulletedText3 + "\n" +
				"**";


			// Unlike the preview link, clicking while help is open does nothing; it isn't brought
			// to the front.
			if (markdownInfoWindow == null) {
				markdownInfoWindow = new MarkdownInfoForm(exampleText, Localizer.Str("Markdown Help"));
				markdownInfoWindow.FormClosed += (s, v) => markdownInfoWindow = null;

				// The "xmpl:" link targets written into the help text are routed to the copy
				// handlers instead of being opened.
				markdownInfoWindow.AddLinkHandler("xmpl:numbers", CopyNumbersExample);
				markdownInfoWindow.AddLinkHandler("xmpl:bullets", CopyBulletsExample);
				
				markdownInfoWindow.Show(this);
			}
		}

		private void cmbLanguage_SelectedIndexChanged(object sender, EventArgs e) {
			// Ignored until a language is set and both dictionaries exist, so early selection
			// events do nothing.
			if (CurrentLanguageId == null || cmbLanguage.SelectedItem == null || localizedNames == null || localizedDescriptions == null)
				return;

			string currLanguageId = (string)(((DisplayValue)cmbLanguage.SelectedItem).Value);
			// The name is captured before any dialog can change it, while the description is
			// captured after the switch.
			localizedNames.TryGetValue(currLanguageId, out previousNameLocalization);
			
			// For example, moving from "en" (name and description set) to "fr" (description empty)
			// opens the dialog; OK switches to "fr", while cancel keeps "en" and moves the combo
			// back.
			CurrentLanguageId = ShouldEditNameAndDescription(currLanguageId) ? EditNameAndDescription(currLanguageId) : currLanguageId;
			localizedDescriptions.TryGetValue(CurrentLanguageId, out previousDescriptionLocalization);

			// Sets the text direction of both boxes for the chosen language before they are
			// refilled.
			LocalizeNameAndDescriptionForm.SetLanguageDirection(txtName, txtDescription, CurrentLanguageId);
			UpdateDetails();

			LanguageChanged?.Invoke(CurrentLanguageId);
		}

		/// <summary>
		/// Uses "\r\n" endings for pasting into a text box, unlike the "\n" used in the rendered
		/// help; sub-items are indented by three spaces.
		/// </summary>
		private void CopyNumbersExample() {
			// copy different data format since the copy is intended to be pasted into markdown
			// don't format linebreaks with '\n\r' because the second '\r' acts as a new line after the linebreak
			string clipboardNumbers = "1. " + numberedText1 + "\r\n1. " + numberedText2 + "\r\n   1. " + subNumberText1 + "\r\n   1. " + subNumberText2 + "\r\n1. " + numberedText3 + "\r\n";

			ClipboardEx.SetText(clipboardNumbers, TextDataFormat.UnicodeText);
		}

		private void CopyBulletsExample() {
			// copy different data format since the copy is intended to be pasted into markdown
			// don't format linebreaks with '\n\r' because the second '\r' acts as a new line after the linebreak
			string clipboardBullets = "* " + bulletedText1 + "\r\n* " + bulletedText2 + "\r\n   - " + subbulletText1 + "\r\n   - " + subbulletText2 + "\r\n* " + bulletedText3 + "\r\n";

			ClipboardEx.SetText(clipboardBullets, TextDataFormat.UnicodeText);
		}

		/// <summary>
		/// Each combo item shows a language name and carries its id as the value.
		/// </summary>
		private void LoadLanguageCombo() {
			if (ParatextLocalizer.DefaultInternal == null)
				return; // Shouldn't happen, but avoids a NullReferenceException.

			foreach (var language in ParatextLocalizer.DefaultInternal.Languages)
				languages.Add(new DisplayValue(language.Name, language.Id));

			languages.AddToComboBox(cmbLanguage, true);
		}

		// Show the "Edit Names and Descriptions" dialog only when we don't already have
		// *both* a name and description for the new language. If we already have one of them,
		// we shouldn't make the user re-enter that.
		private bool ShouldEditNameAndDescription(string newLanguageId) {
			// Reads the currentLanguageId field, so "old" is the language before the switch; a
			// missing key and an empty or null value are both treated as absent.
			var existingName = localizedNames.TryGetValue(currentLanguageId, out var name) ? name : "";
			var existingDesc = localizedDescriptions.TryGetValue(currentLanguageId, out name) ? name : "";
			var newName = localizedNames.TryGetValue(newLanguageId, out name) ? name : "";
			var newDesc = localizedDescriptions.TryGetValue(newLanguageId, out name) ? name : "";

			// Only show popup if name or description aren't already specified in the new language
			// but were specified in the old one
			return (!string.IsNullOrEmpty(existingName) && string.IsNullOrEmpty(newName))
					|| (!string.IsNullOrEmpty(existingDesc) && string.IsNullOrEmpty(newDesc));
		}

		// Returns the newLanguageId, or currentLanguageId if the user cancelled the form
		private string EditNameAndDescription(string newLanguageId) {
			// On OK the descriptions dictionary is replaced wholesale, but names are replaced only
			// when the dialog's names include the new language.
			using (var form = new LocalizeNameAndDescriptionForm(
				currentLanguageId, newLanguageId,
				localizedNames, localizedDescriptions))
			{
				if (form.ShowDialog(this) == DialogResult.OK) {
					localizedDescriptions = form.Descriptions;
					if (form.Names.ContainsKey(newLanguageId))
						localizedNames = form.Names;

					LocalizationsChanged?.Invoke(localizedNames, localizedDescriptions);

					return newLanguageId;
				}
			}

			// Any result other than OK keeps the previous language.
			return currentLanguageId;
		}

		/// <summary>
		/// Refills both boxes for the current language, first choosing the best language through
		/// the property so the combo follows.
		/// </summary>
		private void UpdateDetails() {
			theme.SetThemeForeColor(txtDescription, "text_normal");
			if (CurrentLanguageId == null)
				CurrentLanguageId = ProjectProgressUtils.GetBestLanguage(localizedNames);

			if (localizedNames != null)
				txtName.Text = localizedNames.TryGetValue(currentLanguageId, out var name) ? name : "";
			else
				txtName.Text = "";

			var description = "";
			if (localizedDescriptions != null)
			{
				description = localizedDescriptions.TryGetValue(currentLanguageId, out var desc) ? desc : "";
				// A null stored value becomes empty. Runs of three or more newlines are then
				// collapsed to a single blank line, e.g. "a\n\n\n\nb" becomes "a\n\nb".
				description = description?.Replace("\r", "") ?? "";

				// Collapse multiple empty lines into one.
				description = System.Text.RegularExpressions.Regex.Replace(description, "\n{3,}", "\n\n");
			}

			// Splitting on '\n' and assigning Lines lets the TextBox supply its own line breaks.
			txtDescription.Lines = description.Split('\n');
		}
	}
}
