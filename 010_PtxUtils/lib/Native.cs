using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace PtxUtils
{
	/// <summary>
	/// Native window calls that work on Windows (user32) and under Mono on Linux (through the
	/// WinForms X11 driver); each gives IntPtr.Zero where the platform has no answer.
	/// </summary>
	public static class NativeReplacements
	{
		[DllImport("user32.dll", EntryPoint = "GetFocus")]
		private static extern IntPtr WindowsGetFocus();

		[DllImport("user32.dll", EntryPoint = "SendMessage")]
		private static extern IntPtr WindowsSendMessage(IntPtr hWnd, uint msg, IntPtr wParam, IntPtr lParam);

		/// <summary>The handle of the control that has the keyboard focus.</summary>
		public static IntPtr GetFocus()
		{
			if (Platform.IsWindows)
				return WindowsGetFocus();
			var form = Form.ActiveForm;
			Control control = form;
			while (control is ContainerControl container && container.ActiveControl != null)
				control = container.ActiveControl;
			return control?.Handle ?? IntPtr.Zero;
		}

		/// <summary>Sends the window message and waits for it to be handled.</summary>
		public static IntPtr SendMessage(IntPtr hWnd, uint msg, int wParam, int lParam)
		{
			if (Platform.IsWindows)
				return WindowsSendMessage(hWnd, msg, (IntPtr)wParam, (IntPtr)lParam);
			var control = Control.FromHandle(hWnd);
			if (control == null)
				return IntPtr.Zero;
			var message = Message.Create(hWnd, (int)msg, (IntPtr)wParam, (IntPtr)lParam);
			control.Invoke((Action)(() => typeof(Control).GetMethod("WndProc", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
				.Invoke(control, new object[] { message })));
			return message.Result;
		}

		/// <summary>The X11 display that Mono's WinForms driver opened (Zero elsewhere).</summary>
		public static IntPtr MonoGetDisplayHandle() => XplatField("DisplayHandle");

		/// <summary>The Mono WinForms Hwnd object of a window handle, as a handle of its X11 client window.</summary>
		public static IntPtr MonoGetHandleFromWindowHandle(IntPtr windowHandle) => MonoGetX11Window(windowHandle);

		/// <summary>The X11 window of a WinForms window handle under Mono (Zero elsewhere).</summary>
		public static IntPtr MonoGetX11Window(IntPtr windowHandle)
		{
			if (!Platform.IsMono || windowHandle == IntPtr.Zero)
				return IntPtr.Zero;
			var hwndType = Type.GetType("System.Windows.Forms.Hwnd, System.Windows.Forms");
			var hwnd = hwndType?.GetMethod("ObjectFromHandle", System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public)
				?.Invoke(null, new object[] { windowHandle });
			var client = hwnd?.GetType().GetProperty("ClientWindow")?.GetValue(hwnd);
			return client is IntPtr window ? window : IntPtr.Zero;
		}

		private static IntPtr XplatField(string name)
		{
			if (!Platform.IsMono)
				return IntPtr.Zero;
			var x11Type = Type.GetType("System.Windows.Forms.XplatUIX11, System.Windows.Forms");
			var value = x11Type?.GetField(name, System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Public)?.GetValue(null);
			return value is IntPtr handle ? handle : IntPtr.Zero;
		}
	}

	/// <summary>The libX11 focus calls.</summary>
	public static class NativeX11Methods
	{
		public enum RevertTo
		{
			None = 0,
			PointerRoot = 1,
			Parent = 2
		}

		[DllImport("libX11.so.6")]
		public static extern int XGetInputFocus(IntPtr display, ref IntPtr window, ref RevertTo revertTo);

		[DllImport("libX11.so.6")]
		public static extern int XSetInputFocus(IntPtr display, IntPtr window, RevertTo revertTo, IntPtr time);
	}
}
