// Replacement of outside code (the general keyboard-switching library), written from its callers in this repo.
using SIL.Windows.Forms.Keyboarding;

namespace SIL.Keyboarding
{
	/// <summary>A keyboard (input language and layout) that can be switched to.</summary>
	public interface IKeyboardDefinition
	{
		/// <summary>The id under which settings keep the keyboard.</summary>
		string Id { get; }

		void Activate();
	}

	public interface IKeyboardController
	{
		IKeyboardDefinition DefaultKeyboard { get; }

		/// <summary>The keyboard of the id, or KeyboardController.NullKeyboard when none is installed under it.</summary>
		IKeyboardDefinition GetKeyboard(string id);

		void ActivateDefaultKeyboard();
	}

	public static class Keyboard
	{
		/// <summary>The controller of the installed keyboards (set up by KeyboardController.Initialize).</summary>
		public static IKeyboardController Controller { get; internal set; } = new InputLanguageController();
	}
}
