using InDesign;
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data.ProjectSettingsAccess;
using PtxUtils;
using SIL.Scripture;
using Paratext.Data.RegularExpressions;
using Paratext.Data;
using PublishingAssistant.PAForms;
using System.Reflection;

namespace PublishingAssistant.Utilities
{
	public static class DebugUtilities
	{
		public const string SUPPORT_EMAIL_ADDRESS = "helpdesk@assistant.example";

		public const string THREE_POUNDS = "###";

		/// <summary>
		/// True under an attached debugger or when UI.TestMode is set.
		/// </summary>
		public static bool TestingOrDebugging()
		{
			return Debugger.IsAttached || UI.TestMode;
		}
		public static void ViewTraceLog()
		{
			Trace.Flush();
			System.Diagnostics.Process.Start(PAGlobal.Logger.LogFilePath);
		}

		public static void ThrowException()
		{
			if (MessageBox.Show(Localizer.Str("Do you really want to trigger an exception?"), Localizer.Str("Throw PA Exception"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Hand) == DialogResult.Yes)
			{
				throw new Exception("User triggered exception");
			}
		}

		public static void MySaveACopy(Document idDoc, string destinationName)
		{
			// The InDesign permissions/idlib bug is present from CS6 on
			if (IDUtilities.IDScriptVersion >= IDReleases.CS6)
			{
				string destinationNameWithExtension = destinationName + ".indd";
				// Both the bare name and the ".indd" name are cleared first, so the copy below and
				// the File.Copy after it never find an old file in the way.
				File.Delete(destinationName);
				File.Delete(destinationNameWithExtension);
				try
				{
					// From CS6 on, SaveACopy writes to the name with ".indd" added, so the result
					// is copied back to the requested name afterwards.
					idDoc.SaveACopy(destinationName, false);
				}
				catch (COMException ex)
				{
					// Error 25404 returns early, so the ".indd" file is neither copied to the
					// requested name nor deleted.
					if (ex.ErrorCode == 25404)
					{
						// This error causes a log entry, and I can't find a way
						// to turn off the log entry. It seems to be harmless, so we'll just
						// silently ignore it.
						return;
					}
					else
					{
						throw;
					}
				}
				// File.Copy does not overwrite; this relies on the deletes above having cleared
				// destinationName.
				File.Copy(destinationNameWithExtension, destinationName);
				File.Delete(destinationNameWithExtension);
			}
		}

		public static void DebugSave(Document idDoc)
		{
			string fileFullName = idDoc.FullName;
			int lastDirectorySeparatorPos = fileFullName.LastIndexOf("\\", StringComparison.OrdinalIgnoreCase);
			// Puts "Debug" in front of the separator and keeps the separator, so "C:\a\b.indd"
			// becomes "C:\a\Debug\b.indd.Bad". With no separator the position is -1, giving
			// "Debug" + the whole name + ".Bad".
			fileFullName = fileFullName.Substring(0, lastDirectorySeparatorPos + 1) + "Debug" + fileFullName.Substring(lastDirectorySeparatorPos) + ".Bad";
			try
			{
				MySaveACopy(idDoc, fileFullName);
			}
			catch (COMException ex)
			{
				ErrorUtils.LogException(ex);
				System.Threading.Thread.Sleep(1000);
				// 0x80010105 is retried once after a one second pause; any other COM error is
				// rethrown.
				if (ex.ErrorCode == unchecked((int)0x80010105))
				{
					try
					{
						MySaveACopy(idDoc, fileFullName);
						return;
					}
					catch (COMException ex1)
					{
						ErrorUtils.LogException(ex1);
						System.Threading.Thread.Sleep(1000);
						// If the retry fails with the same code again, it is logged and swallowed,
						// so the debug copy is quietly not written.
						if (ex1.ErrorCode != unchecked((int)0x80010105))
						{
							throw;
						}
						return;
					}
				}
				throw;
			}
		}

		public static void ScreenCapture(string filename)
		{
			try
			{
				// These start at the opposite extremes so the first device sets all four, and
				// later ones only widen the box.
				int minX = int.MaxValue;
				int minY = int.MaxValue;
				int maxX = int.MinValue;
				int maxY = int.MinValue;

				int iDevNum = 0;
				while (true)
				{
					NativeUtilities.DisplayDevice d = new NativeUtilities.DisplayDevice();
					d.cb = Marshal.SizeOf(typeof(NativeUtilities.DisplayDevice));

					// Get information for the display device
					if (NativeUtilities.EnumDisplayDevices(null, iDevNum, ref d, 0) == 0)
					{
						break;
					}

					NativeUtilities.DEVMODE dm = new NativeUtilities.DEVMODE();

					// Get information for the current settings of the device
					if (NativeUtilities.EnumDisplaySettings(d.DeviceName, -1, ref dm))
					{
						minX = Math.Min(minX, dm.dmPositionX);
						minY = Math.Min(minY, dm.dmPositionY);
						maxX = Math.Max(maxX, dm.dmPositionX + dm.dmPelsWidth);
						maxY = Math.Max(maxY, dm.dmPositionY + dm.dmPelsHeight);
					}

					++iDevNum;
				}

				// The box spans every monitor, and minX or minY may be negative when a monitor
				// sits left of or above the primary one. If no device reports settings, the width
				// and height are computed from the starting extremes and the Bitmap constructor
				// throws.
				Rectangle fullsize = new Rectangle(minX, minY, maxX - minX, maxY - minY);

				using (Bitmap screenshot = new Bitmap(fullsize.Width, fullsize.Height))
				{
					using (Graphics graph = Graphics.FromImage(screenshot))
					{
						// The screen point at (Left, Top) maps to pixel (0, 0) of the bitmap.
						graph.CopyFromScreen(fullsize.Left, fullsize.Top, 0, 0, screenshot.Size);
					}
					screenshot.Save(filename, System.Drawing.Imaging.ImageFormat.Png);
				}
			}

			catch (ExternalException ex)
			{
				// If we are running in a schtasks, it is blocked from accessing the desktop
				if (ex.ErrorCode != unchecked((int)0x80004005))
				{
					throw;
				}
			}
		}

		/// <summary>
		/// Logs each physical device, the combined box, and then the logical Screen bounds. The two
		/// can differ under display scaling.
		/// </summary>
		public static void LogScreenSize()
		{
			try
			{
				int minX = int.MaxValue;
				int minY = int.MaxValue;
				int maxX = int.MinValue;
				int maxY = int.MinValue;

				int iDevNum = 0;
				while (true)
				{
					NativeUtilities.DisplayDevice d = new NativeUtilities.DisplayDevice();
					d.cb = Marshal.SizeOf(typeof(NativeUtilities.DisplayDevice));

					// Get information for the display device
					if (NativeUtilities.EnumDisplayDevices(null, iDevNum, ref d, 0) == 0)
					{
						break;
					}
					string msg = "Physical Device Name: " + d.DeviceString;
					NativeUtilities.DEVMODE dm = new NativeUtilities.DEVMODE();

					// Get information for the current settings of the device
					if (NativeUtilities.EnumDisplaySettings(d.DeviceName, -1, ref dm))
					{
						msg += ": X==" + dm.dmPositionX + "; Y==" + dm.dmPositionY + "; W==" + dm.dmPelsWidth + "; H==" + dm.dmPelsHeight;

						minX = Math.Min(minX, dm.dmPositionX);
						minY = Math.Min(minY, dm.dmPositionY);
						maxX = Math.Max(maxX, dm.dmPositionX + dm.dmPelsWidth);
						maxY = Math.Max(maxY, dm.dmPositionY + dm.dmPelsHeight);
					}
					Trace.WriteLine("   " + msg);
					++iDevNum;
				}

				string fullmsg = "Full Screen: X==" + minX + "; Y==" + minY + "; W==" + (maxX - minX) + "; H==" + (maxY - minY);
				Trace.WriteLine("   " + fullmsg);
			}

			catch (ExternalException ex)
			{
				// If we are running in a schtasks, it is blocked from accessing the desktop
				if (ex.ErrorCode != unchecked((int)0x80004005))
				{
					throw;
				}
			}

			// Runs even after the device loop above has failed with the swallowed error.
			foreach (var scr in Screen.AllScreens)
			{
				string msg = "Logical Device Name: " + scr.DeviceName;
				msg += ": X==" + scr.Bounds.X + "; Y==" + scr.Bounds.Y + "; W==" + scr.Bounds.Width + "; H==" + scr.Bounds.Height;
				Trace.WriteLine(msg);
			}
		}

		/// <summary>
		/// Logs keys held down during bottons click (if any)
		/// </summary>
		/// <param name="methodName"></param>
		/// <param name="shiftKey"></param>
		/// <param name="controlKey"></param>
		/// <param name="altKey"></param>
		public static void LogKeys(string methodName, bool shiftKey, bool controlKey, bool altKey)
		{
			string logKeys = methodName + (shiftKey ? " <Shift>" : "") + (controlKey ? " <Ctrl>" : "") + (altKey ? " <Alt>" : "");
			Trace.TraceInformation("~~~ {0}", logKeys);
		}

		/// <summary>
		/// Common code to call a click method and check for unhandled exceptions. Many event
		/// handlers that deal with UI elements are supposed to be in the UI project. But they
		/// have internal calls that would drag in lots of other source files. Hence some of this
		/// common code now lives here.
		/// </summary>
		/// <param name="action"></param>
		public static void CatchClickExceptions(Action action)
		{
			try
			{
				action();
			}
			catch (PAException exception)
			{
				exception.ReportToUser();
			}
			catch (Exception exception)
			{
				Paratext.Data.ProblemReporter.ErrorReporter.Default.ReportException(exception);
			}
		}

		/// <summary>
		/// o must not be null. Plain COM wrappers report "System.__ComObject", so their real type
		/// name is read from the COM type information instead.
		/// </summary>
		public static string GetTypeName(object o)
		{
			if (o.GetType().FullName == "System.__ComObject")
			{
				return GetCOMObjectTypeName(o);
			}
			else
			{
				return o.GetType().Name;
			}
		}

		private static string GetCOMObjectTypeName(object comObject)
		{
			if (System.Runtime.Remoting.RemotingServices.IsTransparentProxy(comObject))
			{
				return ((TransparentProxy)(object)System.Runtime.Remoting.RemotingServices.GetRealProxy(comObject)).GetProxiedObjectType();
			}
			else
			{
				var o = comObject as IDispatch;
				if (o == null)
				{
					return null;
				}
				try
				{
					string name, helpString;
					int helpContext;
					string helpFile;
					// Index 0 and locale 0x409 select the first type info; -1 asks for the
					// documentation of the type itself, not one member.
					o.GetTypeInfo(0, 0x409).GetDocumentation(-1, out name, out helpString, out helpContext, out helpFile);
					string typeName = name;
					// A leading underscore, the usual prefix on default interfaces, is dropped so
					// the name matches the class. An empty name throws here and lands in the catch
					// below.
					if (typeName[0] == '_')
					{
						typeName = typeName.Substring(1);
					}
					return typeName;
				}
				catch (Exception e)
				{
					ErrorUtils.LogException(e);
					// The millisecond suffix keeps failed lookups from all sharing one name.
					return "UnknownType" + DateTime.Now.Millisecond;
				}
			}
		}

		/// <summary>
		/// This interface is defined in oaidl.idl. Presumably the .NET interface predates this and hence is
		/// not identical, but it is useful here for getting the type name of COM objects
		/// </summary>
		[ComImport, Guid("00020400-0000-0000-C000-000000000046")]
		[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
		private interface IDispatch
		{
			int GetTypeInfoCount();
			[return: MarshalAs(UnmanagedType.Interface)]
			System.Runtime.InteropServices.ComTypes.ITypeInfo GetTypeInfo([In, MarshalAs(UnmanagedType.U4)] int iTInfo, [In, MarshalAs(UnmanagedType.U4)] int lcid);
			void GetIDsOfNames([In] ref Guid riid, [In, MarshalAs(UnmanagedType.LPArray)] string[] rgszNames, [In, MarshalAs(UnmanagedType.U4)] int cNames, [In, MarshalAs(UnmanagedType.U4)] int lcid, [Out, MarshalAs(UnmanagedType.LPArray)] int[] rgDispId);
		}
	}
}
