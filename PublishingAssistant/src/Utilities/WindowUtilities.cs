using System;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using PublishingAssistant.PAForms;
using PtxUtils;
using Paratext.Data;
using Paratext.Data.Users;
using InDesign;

namespace PublishingAssistant.Utilities
{
	public static class WindowUtilities
	{
		public const int SWP_NO_MOVE = 2;
		public const int SWP_NO_SIZE = 1;
		public const int SW_MINIMIZE = 6;
		public const int SW_MAXIMIZE = 3;

		[DllImport("user32", EntryPoint = "GetWindow", CharSet = CharSet.Auto, ExactSpelling = true,
			SetLastError = true)]
		public static extern IntPtr GetWindow(IntPtr hwnd, int uCmd);

		[DllImport("user32", EntryPoint = "SetWindowPos")]
		public static extern int SetWindowPos(int hwnd, int hWndInsertAfter, int x, int y, int cx, int cy, int wFlags);

		[DllImport("user32", EntryPoint = "ShowWindow")]
		public static extern bool ShowWindow(IntPtr hwnd, int ncmdShow);

		[DllImport("user32", EntryPoint = "IsIconic")]
		public static extern bool IsIconic(IntPtr hwnd);

		public static void SetFocusToId() {
			// When MaximizeID is set, focus is not moved, and any failure to activate the window
			// is logged instead of thrown.
			if (PAGlobal.MaximizeID)
				return;
			try {
				if (PAGlobal.IDApp != null) {
					SetFocusToId_ErrorMasked();
				}
			}
			catch (Exception e) {
				ErrorUtils.LogException(e);
			}
		}

		public static void ShowSplashScreen(bool modal)
		{
			if (!RegistrationInfo.DefaultUser.IsValid)
				ErrorUtils.FirstTimeTraceFail("WindowsUtilities 46");
			var image = new Bitmap(ResourceUtilities.GetImageResource("PA_SplashScreen"));
			// The version string is the build-stage label followed by the version, trimmed.
			PASplashScreen.AddVersionAndUsername(image, (StringUtilities.FormatBuildStage(new Version(PAGlobal.AppVersion).Build) +
				PAGlobal.AppVersion).Trim(), RegistrationInfo.DefaultUser.Name.Trim(), 50);
			PASplashScreen.ShowSplashScreen(image, "Publishing Assistant 7.0", modal);
		}

		[DebuggerNonUserCode]
		private static void SetFocusToId_ErrorMasked() {
			try {
				PAGlobal.IDApp.Activate();
			}
			catch (COMException e) {
				// A disconnected or unavailable layout program is ignored without logging; any
				// other COM error is logged.
				if (PAUtilities.ObjectDisconnectedOrNoRPCServer(e))
				{
					return;
				}
				// NOTE: This will happen even on a successful publish:
				// System.InvalidCastException
				// Unable to cast COM object of type 'Interop.InDesign.ScriptLanguage' to interface type
				// 'Interop.InDesign._Application'. This operation failed because the QueryInterface call
				// on the COM component for the interface with IID '{CC4F11BE-34F2-4A85-85A2-DAB02D5D9C5C}'
				// failed due to the following error: Unspecified error (Exception from HRESULT: 0x80004005
				// (E_FAIL)).
				// We still want to log the exception, because a lot of other interesting exceptions match it.
				// (PA-1326)
				ErrorUtils.LogException(e);
			}
		}

		/// <summary>
		/// PA-567
		/// This method changes all the controls to be drawn right-to-left rather than left-to-right.
		/// </summary>
		/// <param name="parentCtl"></param>
		public static void SetControlsToRTL(Control parentCtl)
		{
			foreach (Control ctl in parentCtl.Controls)
			{
				// Mirrors the horizontal position within the parent: a control at Left 10 and
				// Width 50 inside a 300-wide parent moves to Left 240. Child controls are mirrored
				// recursively against their own parent.
				ctl.Left = parentCtl.Width - (ctl.Left + ctl.Width);
				ctl.RightToLeft = RightToLeft.Yes;
				if (ctl.Controls.Count > 0)
					SetControlsToRTL(ctl);
			}
		}
	}
}
