using System;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;

namespace PtxUtils.UI.Winforms
{
	/// <summary>
	/// Clipboard access that never throws: the clipboard may be held by another program for a
	/// moment, so each call retries a few times and then gives up (reading gives "").
	/// </summary>
	public static class ClipboardEx
	{
		private const int tries = 5;

		public static string GetText()
		{
			return Retry(() => Clipboard.ContainsText() ? Clipboard.GetText() : "", "");
		}

		public static bool ContainsText()
		{
			return Retry(() => Clipboard.ContainsText(), false);
		}

		public static bool SetText(string text, TextDataFormat format = TextDataFormat.UnicodeText)
		{
			if (string.IsNullOrEmpty(text))
				return Retry(() => { Clipboard.Clear(); return true; }, false);
			return Retry(() => { Clipboard.SetText(text, format); return true; }, false);
		}

		public static bool SetDataObject(object data)
		{
			return Retry(() => { Clipboard.SetDataObject(data, true); return true; }, false);
		}

		private static T Retry<T>(Func<T> action, T failed)
		{
			for (int i = 1; ; i++)
			{
				try
				{
					return action();
				}
				catch (Exception e) when (e is ExternalException || e is ThreadStateException)
				{
					if (i == tries)
					{
						ErrorUtils.LogException(e, "Clipboard not available");
						return failed;
					}
					Thread.Sleep(50);
				}
			}
		}
	}
}
