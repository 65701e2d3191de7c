/*
 * Answers two Windows questions: whether the current user is in the built-in Administrators role,
 * and what a process's main module file name and product version are. Both process getters log any
 * Win32Exception, return an empty string when its HResult is 0x80004005, and rethrow any other.
 */
using System.Diagnostics;
using System.Security.Principal;
using System.Security.Cryptography;
using Microsoft.Win32;
using PublishingAssistant.PAForms;
using System.Windows.Forms;
using PtxUtils;
using Paratext.Data;
using Paratext.Data.Users;
using SIL.Extensions;

namespace PublishingAssistant.Utilities
{
	public static class WindowsUtilities
	{
		public static bool IsWindowsAdministrator()
		{
			// The identity is disposed by the using block once the role check returns.
			using (var identity = WindowsIdentity.GetCurrent())
			{
				var principle = new WindowsPrincipal(identity); //current
				return principle.IsInRole(WindowsBuiltInRole.Administrator);
			}
		}

		public static string SafeFileName(Process process)
		{
			try
			{
				return process.MainModule.FileName;
			}
			catch (System.ComponentModel.Win32Exception e)
			{
				ErrorUtils.LogException(e);
				// The unchecked cast is needed because 0x80004005 is above int.MaxValue as a
				// literal.
				if (e.HResult == unchecked((int) 0x80004005))
					return "";
				throw;
			}
		}

		public static string SafeProductVersion(Process process)
		{
			try
			{
				return process.MainModule.FileVersionInfo.ProductVersion;
			}
			catch (System.ComponentModel.Win32Exception e)
			{
				ErrorUtils.LogException(e);
				if (e.HResult == unchecked((int) 0x80004005))
					return "";
				throw;
			}
		}
	}
}
