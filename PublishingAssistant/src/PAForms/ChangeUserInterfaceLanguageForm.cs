using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NetLoc;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// Chooses the language of the program's user interface among the localizations there are
	/// (Help menu, Localization); the choice takes effect through the localizer's LanguageChanged.
	/// </summary>
	public class ChangeUserInterfaceLanguageForm : SimpleDialogForm
	{
		private readonly ListBox uiLanguagesListBox = new ListBox { Height = 200 };

		public ChangeUserInterfaceLanguageForm(ParatextLocalizer localizer) : base("Change User Interface Language", new Size(320, 280))
		{
			AddRow(null, uiLanguagesListBox);
			uiLanguagesListBox.DisplayMember = nameof(LocLanguage.Name);
			uiLanguagesListBox.Items.AddRange(localizer.Languages.Cast<object>().ToArray());
			uiLanguagesListBox.SelectedItem = uiLanguagesListBox.Items.Cast<LocLanguage>().FirstOrDefault(l => l.Id == PAGlobal.AppSettings.InterfaceLanguageId);
			uiLanguagesListBox.DoubleClick += (sender, e) => OkButton.PerformClick();
		}

		/// <summary>With no language chosen the language stays as it is.</summary>
		protected override bool Accept()
		{
			if (uiLanguagesListBox.SelectedItem is LocLanguage language)
				Localizer.Default.LanguageId = language.Id;
			return true;
		}
	}
}
