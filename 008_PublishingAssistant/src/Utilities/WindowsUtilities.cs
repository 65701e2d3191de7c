/*
 * Windows helpers for the add-in: an administrator role check, Win32 window imports, bringing the
 * InDesign application forward, showing the splash screen and mirroring a form's layout for
 * right-to-left use. SetFocusToId does nothing while InDesign is being maximized or when no
 * application object is set. Otherwise it calls a masked helper that drops COM errors from a
 * disconnected or unreachable InDesign and logs other COM errors. Any other exception reaches the
 * outer catch and is logged.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Security.Principal;
using System.Drawing;
using System.Diagnostics;
using Paratext.Base;
using Paratext.Data;
using PtxUtils;
using SIL.Reporting;
using NetLoc;

namespace PublishingAssistant.Utilities
{
	public static class WindowsUtilities
	{
		public static bool IsWindowsAdministrator()
		{
			using (WindowsIdentity identity = WindowsIdentity.GetCurrent())
			{
				WindowsPrincipal principal = new WindowsPrincipal(identity);

				return principal.IsInRole(WindowsBuiltInRole.Administrator);
			}
		}
	}

	public static class WindowUtilities
	{
		/// <summary>
		/// Win32 flag values for SetWindowPos and ShowWindow callers.
		/// </summary>
		public const int SWP_NO_MOVE = 0x0002;
		public const int SWP_NO_SIZE = 0x0001;

		public const int SW_MINIMIZE = 6;
		public const int SW_MAXIMIZE = 3;

		[DllImport("user32", EntryPoint = "GetWindow", ExactSpelling = true, CharSet = CharSet.Auto, SetLastError = true)]
		public static extern IntPtr GetWindow(IntPtr hwnd, int uCmd);

		[DllImport("user32", EntryPoint = "SetWindowPos")]
		public static extern int SetWindowPos(int hwnd, int hWndInsertAfter, int x, int y, int cx, int cy, int wFlags);

		[DllImport("user32", EntryPoint = "ShowWindow")]
		public static extern bool ShowWindow(IntPtr hwnd, int ncmdShow);

		[DllImport("user32", EntryPoint = "IsIconic")]
		public static extern bool IsIconic(IntPtr hwnd);

		/// <summary>
		/// Moves focus to InDesign window
		/// </summary>
		public static void SetFocusToId()
		{
			// Before doing anything, do this quick exit -
			// Since calling Activate while maximizing appears to hide and screw up the SB Window
			if (PAGlobal.MaximizeID)
				return;

			try
			{
				if (PAGlobal.IDApp != null)
				{
					SetFocusToId_ErrorMasked();
				}
			}
			catch (Exception e)
			{
				ErrorUtils.LogException(e);
			}
		}

		public static void ShowSplashScreen(bool modal)
		{
			// A failed registration check only raises a trace assertion the first time; the splash
			// screen is still shown.
			if (Users.RegistrationInfo.IsValid == false && ErrorUtils.IsFirstTime())
				Trace.Fail("WindowsUtilities 46");

			Bitmap bmpSplash = new Bitmap(ResourceUtilities.GetImageResource("PA6_SplashScreen"));
			string title1 = (StringUtilities.FormatBuildStage(new Version(PAGlobal.AppVersion).Build) + PAGlobal.AppVersion).Trim();
			string title2 = String.Format(Localizer.Str("Registered To: {0}"), Users.RegistrationInfo.UserName).Trim();
			SplashScreen.AddPAVersionAndUsername(bmpSplash, title1, title2);
			try
			{
				SplashScreen.ShowSplashScreen(bmpSplash, "Publishing Assistant 6.1",
					modal, false, false, false, false);
			}
			catch (DllNotFoundException e)
			{
				ErrorUtils.LogException(e);
				throw new InvalidPADataException("You need to make sure that all your Windows Updates are complete.", Localizer.Str("You need to make sure that all your Windows Updates are complete."));
			}
		}

		/// <summary>
		/// Marked as non-user code so a debugger set to Just My Code steps over the expected COM
		/// failures here.
		/// </summary>
		[DebuggerNonUserCode]
		static void SetFocusToId_ErrorMasked()
		{
			try
			{
				((InDesign._Application)PAGlobal.IDApp).Activate();
			}
			catch (System.Runtime.InteropServices.COMException e)
			{
				// this can occur if the user stopped the publishing
				if (!PAUtilities.ObjectDisconnectedOrNoRPCServer(e)) // ignore this exception
				{
					ErrorUtils.LogException(e);
				}
			}
		}

		public static void SetControlsToRTL(Control parentCtl)
		{
			foreach (Control ctl in parentCtl.Controls)
			{
				// Mirrors the horizontal position within the parent: parent width 400, Left 10 and
				// Width 100 give a new Left of 290, so the right gap becomes the old left gap.
				ctl.Left = parentCtl.Width - (ctl.Left + ctl.Width);
				ctl.RightToLeft = RightToLeft.Yes;
				if (ctl.Controls.Count > 0)
				{
					// Children are mirrored against their own container's width, one nesting level
					// at a time.
					SetControlsToRTL(ctl);
					// Processes pending window messages after each container before moving to the
					// next sibling.
					Application.DoEvents();
				}
			}
		}

	}
}
