// Replacement of outside code (the general keyboard-switching library), written from its callers in this repo.
using System.Linq;
using System.Windows.Forms;
using SIL.Keyboarding;

namespace SIL.Windows.Forms.Keyboarding
{
	/// <summary>Sets up and releases keyboard switching; the keyboards are the system's installed input languages.</summary>
	public static class KeyboardController
	{
		/// <summary>Stands for "no keyboard": what GetKeyboard gives for an id that no installed keyboard has.</summary>
		public static IKeyboardDefinition NullKeyboard { get; } = new InputLanguageKeyboard(null);

		public static void Initialize()
		{
			Keyboard.Controller = new InputLanguageController();
		}

		/// <summary>Goes back to the system's default keyboard.</summary>
		public static void Shutdown()
		{
			Keyboard.Controller.ActivateDefaultKeyboard();
		}
	}

	/// <summary>A keyboard that is one of the system's input languages; its id is "culture_layout".</summary>
	internal sealed class InputLanguageKeyboard : IKeyboardDefinition
	{
		private readonly InputLanguage language;

		public InputLanguageKeyboard(InputLanguage language)
		{
			this.language = language;
		}

		public string Id => language == null ? "" : language.Culture.Name + "_" + language.LayoutName;

		public void Activate()
		{
			if (language != null)
				InputLanguage.CurrentInputLanguage = language;
		}

		public override bool Equals(object obj) => obj is InputLanguageKeyboard other && other.Id == Id;

		public override int GetHashCode() => Id.GetHashCode();

		public override string ToString() => Id;
	}

	internal sealed class InputLanguageController : IKeyboardController
	{
		public IKeyboardDefinition DefaultKeyboard => new InputLanguageKeyboard(InputLanguage.DefaultInputLanguage);

		public IKeyboardDefinition GetKeyboard(string id) =>
			InputLanguage.InstalledInputLanguages.Cast<InputLanguage>().Select(l => new InputLanguageKeyboard(l))
				.FirstOrDefault(k => k.Id == id) ?? KeyboardController.NullKeyboard;

		public void ActivateDefaultKeyboard() => DefaultKeyboard.Activate();
	}
}
