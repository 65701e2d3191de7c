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

	/// <summary>
	/// The display devices and their current modes (user32 on Windows). Elsewhere the screens
	/// that WinForms knows stand for the devices, with their bounds as the mode.
	/// </summary>
	public static class NativeUtilities
	{
		public const int ENUM_CURRENT_SETTINGS = -1;

		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
		public struct DisplayDevice
		{
			public int cb;
			[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)] public string DeviceName;
			[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 128)] public string DeviceString;
			public int StateFlags;
			[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 128)] public string DeviceID;
			[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 128)] public string DeviceKey;
		}

		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
		public struct DEVMODE
		{
			[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)] public string dmDeviceName;
			public short dmSpecVersion;
			public short dmDriverVersion;
			public short dmSize;
			public short dmDriverExtra;
			public int dmFields;
			public int dmPositionX;
			public int dmPositionY;
			public int dmDisplayOrientation;
			public int dmDisplayFixedOutput;
			public short dmColor;
			public short dmDuplex;
			public short dmYResolution;
			public short dmTTOption;
			public short dmCollate;
			[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)] public string dmFormName;
			public short dmLogPixels;
			public int dmBitsPerPel;
			public int dmPelsWidth;
			public int dmPelsHeight;
			public int dmDisplayFlags;
			public int dmDisplayFrequency;
			public int dmICMMethod;
			public int dmICMIntent;
			public int dmMediaType;
			public int dmDitherType;
			public int dmReserved1;
			public int dmReserved2;
			public int dmPanningWidth;
			public int dmPanningHeight;
		}

		[DllImport("user32.dll", CharSet = CharSet.Ansi, EntryPoint = "EnumDisplayDevicesA")]
		private static extern int WindowsEnumDisplayDevices(string device, int deviceNumber, ref DisplayDevice displayDevice, int flags);

		[DllImport("user32.dll", CharSet = CharSet.Ansi, EntryPoint = "EnumDisplaySettingsA")]
		private static extern bool WindowsEnumDisplaySettings(string deviceName, int modeNumber, ref DEVMODE devMode);

		/// <summary>Fills in the display device of the number (from 0); 0 when there is no such device.</summary>
		public static int EnumDisplayDevices(string device, int deviceNumber, ref DisplayDevice displayDevice, int flags)
		{
			if (Platform.IsWindows)
				return WindowsEnumDisplayDevices(device, deviceNumber, ref displayDevice, flags);
			var screens = Screen.AllScreens;
			if (deviceNumber < 0 || deviceNumber >= screens.Length)
				return 0;
			displayDevice.DeviceName = screens[deviceNumber].DeviceName;
			displayDevice.DeviceString = screens[deviceNumber].DeviceName + (screens[deviceNumber].Primary ? " (primary)" : "");
			return 1;
		}

		/// <summary>Fills in the device's mode (ENUM_CURRENT_SETTINGS: the current one); false when it has none.</summary>
		public static bool EnumDisplaySettings(string deviceName, int modeNumber, ref DEVMODE devMode)
		{
			devMode.dmSize = (short)Marshal.SizeOf(typeof(DEVMODE));
			if (Platform.IsWindows)
				return WindowsEnumDisplaySettings(deviceName, modeNumber, ref devMode);
			var screen = Array.Find(Screen.AllScreens, s => s.DeviceName == deviceName);
			if (screen == null || modeNumber != ENUM_CURRENT_SETTINGS)
				return false;
			devMode.dmDeviceName = screen.DeviceName;
			devMode.dmPositionX = screen.Bounds.X;
			devMode.dmPositionY = screen.Bounds.Y;
			devMode.dmPelsWidth = screen.Bounds.Width;
			devMode.dmPelsHeight = screen.Bounds.Height;
			devMode.dmBitsPerPel = screen.BitsPerPixel;
			return true;
		}
	}

	public static class GDI32
	{
		/// <summary>The screen's text scaling: its dots per inch over the standard 96 (1.25 for 125%).</summary>
		public static float GetScalingFactor()
		{
			using (var graphics = System.Drawing.Graphics.FromHwnd(IntPtr.Zero))
				return graphics.DpiY / 96f;
		}
	}

	/// <summary>Window message numbers.</summary>
	public static class Win32Constants
	{
		public const int WM_KEYDOWN = 0x0100;
		public const int WM_SYSKEYDOWN = 0x0104;
	}
}
