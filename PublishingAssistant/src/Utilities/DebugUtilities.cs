/*
 * Gathers diagnostic helpers for InDesign documents and the desktop. It saves debug copies of
 * documents and files into a sibling Debug folder, captures and logs the combined bounds of all
 * displays, writes trace lines, and names COM objects by their type library name. MySaveACopy does
 * the version-dependent save, and DebugSave wraps it with a single retry when InDesign rejects the
 * call. CatchClickExceptions and CatchEventExceptions are layered wrappers for UI handlers. The
 * first blocks reentrant clicks through the shared CancelUtilities.BlockClicking flag, and the
 * second runs the action in the ID object cache and turns exceptions into reports instead of
 * letting them propagate.
 */
using System;
using System.Diagnostics;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Threading;
using System.Windows.Forms;
using DrawingImage = System.Drawing.Image;
using DrawingGraphics = System.Drawing.Graphics;
using DrawingRectangle = System.Drawing.Rectangle;
using DrawingBitmap = System.Drawing.Bitmap;
using InDesign;
using Paratext.Data;
using Paratext.Data.ProblemReporter;
using PtxUtils;
using NetLoc;
using IDApplication = InDesign.Application;

namespace PublishingAssistant.Utilities
{
	public static class DebugUtilities
	{
		public const string SUPPORT_EMAIL_ADDRESS = "support@helpdesk.example";
		public const string THREE_POUNDS = "###";

		/// <summary>
		/// True when a debugger is attached or the UI is in its test mode.
		/// </summary>
		public static bool TestingOrDebugging()
		{
			return Debugger.IsAttached || UI.TestMode;
		}
		public static void ViewTraceLog()
		{
			// Flushes pending trace output first so the log file opened next already holds it;
			// Process.Start opens the path with the program the shell associates with its file
			// type.
			Trace.Flush();
			Process.Start(PAGlobal.Logger.LogFilePath);
		}
		
		public static void ThrowException()
		{
			// Only a Yes answer throws; No and Cancel return without effect.
			if (UI.TestableMessageBox(
				    "Do you really want to trigger an exception?", "Do you really want to trigger an exception?".Localize(),
				    "Throw PA Exception".Localize(), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Hand) ==
			    DialogResult.Yes)
				throw new Exception("User triggered exception");
		}

		/// <summary>
		/// In IDS 8 and above, SaveCopy creates a temporary file that is the full size of the original document. This can
		/// overflow the capacity of the C: drive. The proper solution is to change the location of the temp directory where
		/// InDesign does its work. Since that is a privacy file outside of our code, we have to just use another save method. 
		/// </summary>
		public static void MySaveACopy(Document idDoc, string destinationName)
		{
			// Below script version 8 nothing is saved and the method returns at once. From 8 on,
			// stale files at the target name and at the target plus ".indd" are removed first, and
			// after the save the ".indd" file is copied to the requested name and deleted.
			if ((int)IDUtilities.IDScriptVersion >= 8)
			{
				string tempName = destinationName + ".indd";
				File.Delete(destinationName);
				File.Delete(tempName);

				try
				{
					idDoc.SaveACopy(destinationName, false);
				}
				catch (COMException ex)
				{
					// Every COM failure is logged before deciding: codes 25404 and 2 end the
					// method quietly with no copy made, 3604 becomes a user-facing disk-space
					// error, and any other code is rethrown unchanged.
					ErrorUtils.LogException(ex);

					if (ex.ErrorCode == 25404)
						return;

					// Changes error from InDesign's to something easier for users to deal with
					if (ex.ErrorCode == 3604)
						throw new InvalidPADataException(
							"You have run out of disk space. Free up some space and try again.",
							"You have run out of disk space. Free up some space and try again.".Localize());

					if (ex.ErrorCode == 2)
						return;

					throw;
				}

				File.Copy(tempName, destinationName);
				File.Delete(tempName);
			}
		}

		public static void DebugSave(Document idDoc)
		{
			string idFilename = idDoc.FullName;
			int index = idFilename.LastIndexOf(Path.DirectorySeparatorChar);
			// Inserts a "Debug" folder before the file name and appends ".Bad"; for example
			// C:\Docs\Gen.indd gives C:\Docs\Debug\Gen.indd.Bad (at the system's folder separator).
			idFilename = idFilename.Substring(0, index + 1) + "Debug" + idFilename.Substring(index) + ".Bad";
			// sometimes the drive is locked and we get error (-2147417851) CO_E_CALL_REJECTED
			// This may have to do with generating an exception. In that case, we want to proceed.
			try
			{
				MySaveACopy(idDoc, idFilename);
			}
			catch (COMException ex)
			{
				ErrorUtils.LogException(ex);
				// The 500 ms pause comes before the code check, so errors that are rethrown are
				// delayed too.
				Thread.Sleep(500);
				// Only a rejected call earns one retry; a second rejection is logged and swallowed
				// so the method returns without a copy, while a different error from the retry is
				// rethrown.
				if (ex.ErrorCode == -2147417851) // call rejected by InDesign operation in progress
				{
					try
					{
						MySaveACopy(idDoc, idFilename);
					}
					catch (COMException ex2)
					{
						ErrorUtils.LogException(ex2);
						Thread.Sleep(500);
						if (ex2.ErrorCode != -2147417851) // call rejected by InDesign operation in progress
						{
							throw;
						}
					}
				}
				else
					throw;
			}
		}

		public static void DebugSave(string filePath)
		{
			int index = filePath.LastIndexOf(Path.DirectorySeparatorChar);
			// Same Debug-folder naming as the document overload; the path must contain a
			// separator, since with none the index is -1 and Substring(-1) throws.
			string debugFilePath = filePath.Substring(0, index + 1) + "Debug" + filePath.Substring(index) + ".Bad";
			// Overwrites an earlier .Bad copy, then the touch gives the copy the current time as
			// its last-write time.
			FileUtils.CopyFile(filePath, debugFilePath, true);
			FileUtilities.Touch(debugFilePath);
		}

		public static void ScreenCapture(string filename)
				{
						try
						{
								// Starts from inverted extremes so the first device with readable
								// settings sets all four edges and later devices only widen them.
								int left = int.MaxValue;
								int top = int.MaxValue;
								int right = int.MinValue;
								int bottom = int.MinValue;
								int devNum = 0;
								while (true)
								{
										NativeUtilities.DisplayDevice scrDev = new NativeUtilities.DisplayDevice();
										scrDev.cb = Marshal.SizeOf(typeof(NativeUtilities.DisplayDevice));
										// A zero return means no device at this index, which ends
										// the enumeration.
										if (NativeUtilities.EnumDisplayDevices(null, devNum, ref scrDev, 0) == 0)
												break;

										NativeUtilities.DEVMODE mod = new NativeUtilities.DEVMODE();
										if (NativeUtilities.EnumDisplaySettings(scrDev.DeviceName, NativeUtilities.ENUM_CURRENT_SETTINGS, ref mod))
										{
												// Union of monitor rectangles in virtual-screen
												// coordinates: for example 1920x1080 at (0,0) plus
												// 1280x1024 at (-1280,0) gives left -1280, top 0,
												// right 1920, bottom 1080, a 3200x1080 capture.
												left = Math.Min(left, mod.dmPositionX);
												top = Math.Min(top, mod.dmPositionY);
												right = Math.Max(right, mod.dmPositionX + mod.dmPelsWidth);
												bottom = Math.Max(bottom, mod.dmPositionY + mod.dmPelsHeight);
										}
										++devNum;
								}

								using (DrawingBitmap fsBmp = new DrawingBitmap(right - left, bottom - top))
								{
										using (DrawingGraphics fsGraphics = DrawingGraphics.FromImage(fsBmp))
										{
												// Copies screen pixels from the union's top-left
												// corner to the bitmap origin, so monitors placed
												// left of or above the primary, with negative
												// coordinates, are included.
												fsGraphics.CopyFromScreen(left, top, 0, 0, fsBmp.Size);
										}
										fsBmp.Save(filename, ImageFormat.Png);
								}
						}
						catch (ExternalException ex)
						{
								// An ExternalException with this one error code is swallowed,
								// leaving no file; other codes propagate.
								if (ex.ErrorCode != -2147467259)
										throw;
						}
				}

		public static void LogScreenSize()
		{
			try
			{
				int left = int.MaxValue;
				int top = int.MaxValue;
				int right = int.MinValue;
				int bottom = int.MinValue;
				int devNum = 0;
				NativeUtilities.DisplayDevice scrDev;
				string traceStr;
				while (true)
				{
					scrDev = new NativeUtilities.DisplayDevice();
					scrDev.cb = Marshal.SizeOf(typeof(NativeUtilities.DisplayDevice));
					if (NativeUtilities.EnumDisplayDevices(null, devNum, ref scrDev, 0) == 0)
						break;

					// Each physical device gets a line even when its settings can't be read; in
					// that case position and size are left off and it does not count toward the
					// full-screen union.
					traceStr = "Physical Device Name: " + scrDev.DeviceString;

					NativeUtilities.DEVMODE mod = new NativeUtilities.DEVMODE();
					if (NativeUtilities.EnumDisplaySettings(scrDev.DeviceName, NativeUtilities.ENUM_CURRENT_SETTINGS, ref mod))
					{
						traceStr += ": X==" + mod.dmPositionX.ToString();
						traceStr += "; Y==" + mod.dmPositionY.ToString();
						traceStr += "; W==" + mod.dmPelsWidth.ToString();
						traceStr += "; H==" + mod.dmPelsHeight.ToString();
						left = Math.Min(left, mod.dmPositionX);
						top = Math.Min(top, mod.dmPositionY);
						right = Math.Max(right, mod.dmPositionX + mod.dmPelsWidth);
						bottom = Math.Max(bottom, mod.dmPositionY + mod.dmPelsHeight);
					}
					Trace.WriteLine("   " + traceStr);
					++devNum;
				}
				// The union is computed exactly as in ScreenCapture.
				traceStr = "Full Screen: X==" + left.ToString() +
					"; Y==" + top.ToString() +
					"; W==" + (right - left).ToString() +
					"; H==" + (bottom - top).ToString();
				Trace.WriteLine("   " + traceStr);
			}
			catch (ExternalException ex)
			{
				if (ex.ErrorCode != -2147467259)
					throw;
			}
			// Runs outside the try, so the logical screens reported by Windows Forms are logged
			// even if the enumeration above ended with the swallowed error.
			foreach (Screen scr in Screen.AllScreens)
			{
				string traceStr = "Logical Device Name: " + scr.DeviceName;
				traceStr += ": X==" + scr.Bounds.X.ToString();
				traceStr += "; Y==" + scr.Bounds.Y.ToString();
				traceStr += "; W==" + scr.Bounds.Width.ToString();
				traceStr += "; H==" + scr.Bounds.Height.ToString();
				Trace.WriteLine(traceStr);
			}
		}

		/// <summary>
		/// Log keyboard modifier keys pressed while a command is executed.
		/// </summary>
		/// <param name="methodName">Name of the method executed</param>
		/// <param name="shiftKey">True if <Shift> key is pressed</param>
		/// <param name="controlKey">True if <Ctrl> key is pressed</param>
		/// <param name="altKey">True if <Alt> key is pressed</param>
		public static void LogKeys(string methodName, bool shiftKey = false, bool controlKey = false, bool altKey = false)
		{
			// Produces one line such as "~~~ Save <Shift> <Alt>", with modifiers always in Shift,
			// Ctrl, Alt order.
			Trace.TraceInformation("~~~ {0}", methodName +
												(shiftKey ? " <Shift>" : "") +
												(controlKey ? " <Ctrl>" : "") +
												(altKey ? " <Alt>" : ""));
		}

		public static bool CatchClickExceptions(System.Action action)
		{
			// A click arriving while an earlier one is still being handled is dropped and reported
			// as not run.
			if (CancelUtilities.BlockClicking)
				return false;

			CancelUtilities.BlockClicking = true;
			try
			{
				return CatchEventExceptions(action);
			}
			finally
			{
				// The flag is expected to stay set for the whole action; finding it cleared is
				// reported through ErrorUtils.FirstTimeTraceFail, and the flag is cleared either
				// way so later clicks are accepted.
				if (!CancelUtilities.BlockClicking)
					ErrorUtils.FirstTimeTraceFail("BlockClicking should be true. #3");
				CancelUtilities.BlockClicking = false;
			}

		}

		public static bool CatchEventExceptions(System.Action action)
		{
			// The action runs inside IDObjectCacheContext.ProcessInSafeIDCache, and the result
			// says whether it completed without throwing.
			return IDObjectCacheContext.ProcessInSafeIDCache(() =>
			{
				try
				{
					action();
					return true;
				}
				catch (PAException ex)
				{
					// PAException is caught first so it reports itself through ReportToUser; every
					// other exception goes to the default error reporter instead.
					ex.ReportToUser();
				}
				catch (Exception ex)
				{
					ErrorReporter.Default.ReportException(ex);
				}

				return false;
			});
		}

		public static string GetTypeName(object o)
		{
			// COM wrappers and transparent proxies have no useful CLR type name, so their COM type
			// name is looked up; a COM object without IDispatch yields null.
			if (o.GetType().FullName == "System.__ComObject" || System.Runtime.Remoting.RemotingServices.IsTransparentProxy(o))
				return GetCOMObjectTypeName(o);

			return o.GetType().Name;
		}

		/// <summary>
		/// If the object is shadowing a real COM object, return the COM type. Otherwise return null.
		/// </summary>
		private static string GetCOMObjectTypeName(object comObject)
		{
			if (System.Runtime.Remoting.RemotingServices.IsTransparentProxy(comObject))
			{
				// For a proxy, the RealProxy behind it is treated as the TransparentProxy type and
				// asked for the type it stands for.
				var transparentProxy = (TransparentProxy)(object)System.Runtime.Remoting.RemotingServices.GetRealProxy(comObject);
				return transparentProxy.GetProxiedObjectType();
			}

			IDispatch idispatch = comObject as IDispatch;
			if (idispatch == null)
				return null;

			string typeName;

			try
			{
				string typeLibName, helpfileName;
				int helpContext;
				// Asks for the first type info; GetDocumentation with member id -1 returns the
				// name of the type itself rather than of one of its members.
				ITypeInfo typeInfo = idispatch.GetTypeInfo(0, 0x0409);
				typeInfo.GetDocumentation(-1, out typeName, out helpfileName, out helpContext, out typeLibName);
				// Drops one leading underscore, so "_Document" becomes "Document"; an empty name
				// throws here and lands in the catch.
				if (typeName[0] == '_')
					typeName = typeName.Substring(1);
			}
			catch (Exception e)
			{
				ErrorUtils.LogException(e);
				// A failed lookup yields "UnknownType" plus the current millisecond (0 to 999), so
				// names from separate failures usually differ.
				int hrefType = System.DateTime.Now.Millisecond;
				typeName = "UnknownType" + hrefType;
			};

			return typeName;
		}

		/// <summary>
		/// Declares IDispatch locally by its interface id; COM calls go by vtable slot, so these
		/// members must keep this order, and only the leading methods need declaring.
		/// </summary>
		[ComImport]
		[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
		[Guid("00020400-0000-0000-C000-000000000046")]
		interface IDispatch
		{
			int GetTypeInfoCount();

			[return: MarshalAs(UnmanagedType.Interface)]
			ITypeInfo GetTypeInfo(
				[MarshalAs(UnmanagedType.U4), In] int iTInfo,
				[MarshalAs(UnmanagedType.U4), In] int lcid);

			void GetIDsOfNames(
				[In] ref Guid riid,
				[In, MarshalAs(UnmanagedType.LPArray)]
				string[] rgszNames,
				[MarshalAs(UnmanagedType.U4), In] int cNames,
				[MarshalAs(UnmanagedType.U4), In] int lcid,
				[Out, MarshalAs(UnmanagedType.LPArray)]
				int[] rgDispId);
		}
	}
}
