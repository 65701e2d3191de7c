using System;
using System.Windows.Forms;
using System.Security.Permissions;

namespace PublishingAssistant
{
	/// <summary>A tool strip that can react to clicks while its window is inactive</summary>
	public class ToolStripEx : ToolStrip
	{
		private const int WM_MOUSEACTIVATE = 0x21;
		private const int MA_ACTIVATE = 1;
		private const int MA_ACTIVATEANDEAT = 2;

		private bool clickThrough;

		/// <summary>Makes the ToolStrip work in the background</summary>
		public bool ClickThrough
		{
			set { clickThrough = value; }
		}

		/// <summary>Lets mouse clicks through when the window is activated by them</summary>
		protected override void WndProc(ref Message m)
		{
			// The base handler must run first, since it sets m.Result that is rewritten below.
			base.WndProc(ref m);

			// 33 == WM_MOUSEACTIVATE (Indicates that the mouse cursor is in an inactive window
			// and the user is pressing a mouse button, even though the mouse pointer is within
			// the bounds of an inactive form.
			// http://www.codeproject.com/Articles/7764/Interfacing-the-Windows-API-at-the-Windows-Messag
			// Or, http://winapi.freetechsecrets.com/win32/WIN32MOUSEACTIVATE.htm
			// And, http://msdn.microsoft.com/en-us/library/windows/desktop/ms646243(v=vs.85).aspx
			// "MA_ACTIVATEANDEAT" 2 Activates the window and discards the mouse message.
			// That means we want to allow the event to go through in all cases (use
			// MA_ACTIVATE instead).
			if (clickThrough && m.Msg == WM_MOUSEACTIVATE && m.Result == (IntPtr)MA_ACTIVATEANDEAT)
				m.Result = (IntPtr)MA_ACTIVATE;
		}

		/// <summary>Returns the name of the tool strip</summary>
		public override string ToString()
		{
			return Name;
		}
	}
}
