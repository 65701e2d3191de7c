using System;
using Microsoft.Win32;
using System.Runtime.InteropServices;
using System.Diagnostics;

namespace RelayEvent
{
	static class Program
	{
		/// <summary>
		/// Passing this handle to PostMessage posts the message to every top-level window.
		/// </summary>
		private const int HWND_BROADCAST = 0xffff;

		[DllImport("user32.dll", CharSet = CharSet.Auto, SetLastError = true)]
		private static extern uint RegisterWindowMessage(string lpString);

		[DllImport("user32.dll", EntryPoint = "PostMessageA", CharSet = CharSet.Auto, SetLastError = true)]
		private static extern uint PostMessage(int hWnd, uint msg, int wParam, int lParam);

		static void Main(string[] args)
		{
			RegistryKey curUser = Registry.CurrentUser;
			// CreateSubKey opens the key when it already exists; a null result logs and returns
			// before any message is posted.
			RegistryKey regKey = curUser.CreateSubKey(@"Software\DrateVex\PA");

			if (null == regKey)
			{
				Trace.TraceError("DrateVex registry not created.");
				return;
			}
			regKey.SetValue("", "idEvt");
			regKey.Close();

			uint msg = RegisterWindowMessage("DrateVexPA");
			// Masking with int.MaxValue clears the sign bit, so wParam stays non-negative after
			// TickCount wraps negative.
			PostMessage(HWND_BROADCAST, msg, Environment.TickCount & int.MaxValue, 0);
		}
	}
}
