using Paratext.Base.ParatextWindows;
using PtxUtils;
using SIL.Windows.Forms.Scripture;
using System.Windows.Forms;

namespace Paratext.Base
{
	public static class ParatextBase
	{
		public static ParatextMainWindow MainWindow { get; set; }

		/// <summary>
		/// Checks for a key combination that corresponds to one of the known
		/// keyboard shortcut sets, and executes the corresponding VerseControl
		/// command.
		/// Normally this function should not be necessary. VerseControl
		/// normally receives VerseChange events from the window provider,
		/// so it should process the keyboard shortcut itself. However, when
		/// focus is on a VerseControl in certain dialogs, VerseControl does not
		/// receive these events.
		/// </summary>
		/// <param name="msg"></param>
		/// <param name="keyData"></param>
		/// <param name="windowProvider"></param>
		/// <param name="verseControl"></param>
		/// <returns></returns>
		public static bool ProcessVerseShortCuts(ref Message msg, Keys keyData,
			IActiveWindowProvider windowProvider, VerseControl verseControl)
		{
			// Won't see them if we have already shown them via ProcessCmdKey.
			if (msg.Msg !=  Win32Constants.WM_KEYDOWN && msg.Msg != Win32Constants.WM_SYSKEYDOWN)
				return false;

			// Keys are matched exactly, so extra modifiers fall through and return false. For
			// example, Ctrl+Shift+F8 does not go to the previous chapter.
			switch (keyData)
			{
			case Keys.F8:					// Next chapter
				verseControl.NextChapter();
				return true;
			case Keys.F8 | Keys.Control:	// Prev chapter
				verseControl.PrevChapter();
				return true;
			case Keys.Down | Keys.Control:	// Next verse
				verseControl.NextVerse();
				return true;
			case Keys.Up | Keys.Control:	// Prev verse
				verseControl.PrevVerse();
				return true;
			case Keys.B | Keys.Control:		// Goto book field
				verseControl.GotoBookField();
				return true;
			case Keys.F9:					// Go to Next Book
				verseControl.NextBook();
				return true;
			case Keys.F9 | Keys.Control:	// Go to Prev Book
				verseControl.PrevBook();
				return true;
			// History direction follows the reading direction. In a right-to-left interface,
			// Alt+Left moves forward, which matches where the arrow points on screen.
			case Keys.Left | Keys.Alt:
                if (NetLoc.Localizer.RightToLeft)
                    windowProvider.ReferenceHistoryForward();
                else
                    windowProvider.ReferenceHistoryBackward();
				return true;
			case Keys.Right | Keys.Alt:
                if (NetLoc.Localizer.RightToLeft)
                    windowProvider.ReferenceHistoryBackward();
                else
                    windowProvider.ReferenceHistoryForward();
				return true;
			}
			// A false result lets the caller carry on with its normal key handling.
			return false;
		}
	}
}
