using Paratext.Data;
using SIL.Keyboarding;

namespace Paratext.Base.Keyboarding
{
	/// <summary>The keyboards a project's text and notes are typed with (kept by <see cref="KeyboardHelper"/>).</summary>
	public static class ScrTextKeyboardExtensions
	{
		public static IKeyboardDefinition GetKeyboard(this ScrText scrText, bool forNotes) => KeyboardHelper.GetKeyboard(scrText, forNotes);

		public static void Associate(this ScrText scrText, IKeyboardDefinition keyboard, bool forNotes) =>
			KeyboardHelper.Associate(scrText, keyboard, forNotes);
	}
}
