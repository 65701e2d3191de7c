using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Gecko;

namespace Adaptor
{
	/// <summary>The editor's default look for new content.</summary>
	public class ComposeSettings
	{
		internal ComposeSettings(FirefoxHtmlEditor editor)
		{
		}

		public Color BackColor { get; set; }

		public Color ForeColor { get; set; }

		public Font DefaultFont { get; set; }

		public bool Enabled { get; set; }
	}

	/// <summary>Counts nested selection updates, so listeners can tell an update is under way.</summary>
	internal class SelectionUpdaterManager
	{
		internal SelectionUpdaterManager(FirefoxHtmlEditor editor)
		{
		}

		public int UpdateDepth { get; private set; }

		public void BeginUpdateSelection() => UpdateDepth++;

		public void EndUpdateSelection() => UpdateDepth = Math.Max(0, UpdateDepth - 1);
	}

	/// <summary>Holds the one text range that stands for the document selection.</summary>
	public class SingleHtmlRangeObjectDocumentSelection
	{
		public HtmlRangeObjectAdaptor Current { get; private set; }

		public void Set(HtmlRangeObjectAdaptor range) => Current = range;
	}

	/// <summary>Raises the editor's ContentChanged whenever its document changes.</summary>
	internal sealed class FirefoxChangeMonitor : IDisposable
	{
		private FirefoxHtmlEditor editor;

		internal FirefoxChangeMonitor(FirefoxHtmlEditor editor, nsIEditor geckoEditor)
		{
			this.editor = editor;
			editor.DOMSubtreeModified += OnModified;
		}

		private void OnModified(object sender, EventArgs e) => editor.InvokeContentChanged();

		public void Dispose()
		{
			if (editor != null)
				editor.DOMSubtreeModified -= OnModified;
			editor = null;
		}
	}

	/// <summary>Keeps the selection an editor watches; the engine sends no selection notifications here.</summary>
	internal sealed class FirefoxSelectionListener : IDisposable
	{
		internal FirefoxSelectionListener(FirefoxHtmlEditor editor, GeckoSelection selection)
		{
			Selection = selection;
		}

		public GeckoSelection Selection { get; private set; }

		public void Dispose() => Selection = null;
	}

	/// <summary>Passes the document's DOMSubtreeModified events to the editor.</summary>
	internal sealed class DOMSubtreeModifiedEventListener : nsIDOMEventListener, IDisposable
	{
		private FirefoxHtmlEditor editor;

		internal DOMSubtreeModifiedEventListener(FirefoxHtmlEditor editor)
		{
			this.editor = editor;
		}

		public void HandleEvent(nsIDOMEvent e) => editor?.InvokeDomSubtreeModified();

		public void Dispose() => editor = null;
	}

	/// <summary>The prompt service of the editors: it offers no prompts.</summary>
	internal class FilteredPromptService : nsIPromptService
	{
	}

	/// <summary>Engine preferences for the editor options; the engine here takes no preferences.</summary>
	internal static class GeckoPreferenceSetter
	{
		public static FirefoxHtmlEditorOptions LastOptions { get; private set; }

		public static void SetPreferences(FirefoxHtmlEditorOptions options) => LastOptions = options;
	}

	internal static class FirefoxHtmlControlCreator
	{
		/// <summary>True inside a forms designer, where no engine is started.</summary>
		public static bool DesignMode => LicenseManager.UsageMode == LicenseUsageMode.Designtime;
	}

	internal static class GeckoRemoteDebuggingServer
	{
		/// <summary>When set, each loaded document is also written to a temporary file for inspection.</summary>
		public static bool Debugging { get; set; }
	}

	/// <summary>Tells the engine which editor has the focus.</summary>
	internal class ActiveControlTracker
	{
		internal static ActiveControlTracker _lastActiveInstance;
		private readonly FirefoxHtmlEditor editor;

		internal ActiveControlTracker(FirefoxHtmlEditor editor)
		{
			this.editor = editor;
		}

		public static ActiveControlTracker LastActiveInstance => _lastActiveInstance;

		public void Activate(bool focusControl, bool force)
		{
			if (_lastActiveInstance != null && _lastActiveInstance != this)
				_lastActiveInstance.Deactivate();
			_lastActiveInstance = this;
			editor.WebBrowserFocus?.Activate();
			if (focusControl && editor.CanFocus)
				editor.Focus();
		}

		public void Deactivate()
		{
			editor.WebBrowserFocus?.Deactivate();
			if (_lastActiveInstance == this)
				_lastActiveInstance = null;
		}
	}

	/// <summary>Input method focus handling for IBus; not needed where no IBus runs.</summary>
	internal class FocusFixerIBus
	{
	}

	/// <summary>Drops events that would repeat one already handled.</summary>
	internal class NextEventDropper
	{
		private int? keyCodeHandled;
		private DateTime lastClick;

		/// <summary>True when the event should be dropped: the keypress of a keydown already handled, or a second click in the same instant.</summary>
		public bool BeforeEvent(AdaptorHTMLEventObj e)
		{
			switch (e.EventType)
			{
				case "keydown":
					keyCodeHandled = null;
					return false;
				case "keypress":
					bool drop = keyCodeHandled != null;
					keyCodeHandled = null;
					return drop;
				case "click":
					var now = DateTime.Now;
					bool repeated = (now - lastClick).TotalMilliseconds < 10;
					lastClick = now;
					return repeated;
				default:
					return false;
			}
		}

		public void KeyDownWasHandledByAccelerator(AdaptorHTMLEventObj e) => keyCodeHandled = e.keyCode;

		public void AfterEvent(AdaptorHTMLEventObj e, DomEventArgs geckoEvent)
		{
			if (e.EventType == "keydown" && geckoEvent.Handled)
				keyCodeHandled = e.keyCode;
		}
	}

	/// <summary>Keyman 9 types through compositions; this records when one is under way.</summary>
	internal class Keyman9KeyPressEmitterDetection
	{
		private readonly Action<DomEventArgs, int> emitKeyPress;

		internal Keyman9KeyPressEmitterDetection(FirefoxHtmlEditor editor, Action<DomEventArgs, int> emitKeyPress)
		{
			this.emitKeyPress = emitKeyPress;
		}

		public bool InComposition { get; private set; }

		public void RecordCompositionStart(DomEventArgs e) => InComposition = true;

		public void RecordCompositionEnd(DomEventArgs e) => InComposition = false;
	}

	/// <summary>Runs an action once the window has painted, that is on the next idle; disposing cancels it.</summary>
	internal sealed class PerformAfterPaint : IDisposable
	{
		private Action action;

		internal PerformAfterPaint(GeckoWindow window, Action action)
		{
			this.action = action;
			Application.Idle += OnIdle;
		}

		private void OnIdle(object sender, EventArgs e)
		{
			var a = action;
			Dispose();
			a?.Invoke();
		}

		public void Dispose()
		{
			Application.Idle -= OnIdle;
			action = null;
		}
	}

	public enum GeckoKeyConverterMode
	{
		KeyDown,
		KeyUp,
		KeyPress
	}

	/// <summary>Turns a DOM key event into the WinForms message and key data of the same key.</summary>
	public class GeckoKeyConverter
	{
		private const int WM_KEYDOWN = 0x100;
		private const int WM_KEYUP = 0x101;

		public GeckoKeyConverter(IntPtr handle, GeckoKeyConverterMode mode, DomKeyEventArgs args)
		{
			var key = FirefoxVKtoWinVK(args.KeyCode);
			var keys = key != 0 ? (Keys)key : ConvertKeyCharCodeToKeys(args.KeyChar);
			if (args.CtrlKey)
				keys |= Keys.Control;
			if (args.AltKey)
				keys |= Keys.Alt;
			if (args.ShiftKey)
				keys |= Keys.Shift;
			Keys = keys;
			Message = Message.Create(handle, mode == GeckoKeyConverterMode.KeyUp ? WM_KEYUP : WM_KEYDOWN, (IntPtr)(int)(keys & Keys.KeyCode), IntPtr.Zero);
		}

		public Message Message { get; }

		public Keys Keys { get; }

		/// <summary>DOM key codes are the Windows virtual keys except for some punctuation keys.</summary>
		public static uint FirefoxVKtoWinVK(uint keyCode)
		{
			switch (keyCode)
			{
				case 59: return 186; // ;
				case 61: return 187; // =
				case 173: return 189; // -
				case 224: return 91; // meta
				default: return keyCode;
			}
		}

		public static Keys ConvertKeyCharCodeToKeys(uint charCode)
		{
			char c = char.ToUpperInvariant((char)charCode);
			if ((c >= 'A' && c <= 'Z') || (c >= '0' && c <= '9'))
				return (Keys)c;
			return c == ' ' ? Keys.Space : Keys.None;
		}
	}

	/// <summary>Reading and writing the clipboard's HTML format (a header of offsets, then the page).</summary>
	public static class HtmlAdaptorUtils
	{
		private const string StartFragment = "<!--StartFragment-->";
		private const string EndFragment = "<!--EndFragment-->";

		/// <summary>The clipboard's HTML format text, or null when it holds none.</summary>
		public static string GetConvertedHtmlStringFromClipboard()
		{
			try
			{
				var data = Clipboard.GetData(DataFormats.Html);
				if (data is MemoryStream stream)
					return Encoding.UTF8.GetString(stream.ToArray()).TrimEnd('\0');
				return data as string;
			}
			catch (Exception)
			{
				return null;
			}
		}

		/// <summary>The markup between the fragment markers (or the whole body); null for no input.</summary>
		public static string ExtractHtmlContentFromClipboardFormattedHtml(string clipboardHtml, bool fragmentOnly)
		{
			if (string.IsNullOrEmpty(clipboardHtml))
				return null;
			int start = clipboardHtml.IndexOf(StartFragment, StringComparison.OrdinalIgnoreCase);
			int end = clipboardHtml.IndexOf(EndFragment, StringComparison.OrdinalIgnoreCase);
			if (fragmentOnly && start >= 0 && end > start)
				return clipboardHtml.Substring(start + StartFragment.Length, end - start - StartFragment.Length);
			int html = clipboardHtml.IndexOf("<html", StringComparison.OrdinalIgnoreCase);
			return html >= 0 ? clipboardHtml.Substring(html) : null;
		}

		/// <summary>The clipboard HTML format of a fragment, as UTF-8 bytes.</summary>
		public static byte[] FormatAsHtml(string fragment)
		{
			const string header = "Version:0.9\r\nStartHTML:{0:D10}\r\nEndHTML:{1:D10}\r\nStartFragment:{2:D10}\r\nEndFragment:{3:D10}\r\n";
			string pre = "<html><body>" + StartFragment;
			string post = EndFragment + "</body></html>";
			int headerLength = Encoding.UTF8.GetByteCount(string.Format(header, 0, 0, 0, 0));
			int startFragment = headerLength + Encoding.UTF8.GetByteCount(pre);
			int endFragment = startFragment + Encoding.UTF8.GetByteCount(fragment);
			int endHtml = endFragment + Encoding.UTF8.GetByteCount(post);
			return Encoding.UTF8.GetBytes(string.Format(header, headerLength, endHtml, startFragment, endFragment) + pre + fragment + post);
		}
	}
}

namespace quavitra.Tools
{
	/// <summary>Closes menus that stay open while the user clicks into an editor (the engine keeps the mouse).</summary>
	public static class FirefoxMenuFixer
	{
		private static int autoCloseDisabled;

		private static System.Collections.Generic.IEnumerable<ToolStripItem> OpenMenuItems()
		{
			foreach (Form form in Application.OpenForms)
				if (form.MainMenuStrip != null)
					foreach (ToolStripItem item in form.MainMenuStrip.Items)
						if (item is ToolStripDropDownItem dropDownItem && dropDownItem.DropDown.Visible)
							yield return item;
		}

		public static void CloseOpenMenus()
		{
			foreach (var item in System.Linq.Enumerable.ToList(OpenMenuItems()))
				((ToolStripDropDownItem)item).HideDropDown();
		}

		public static void CloseAnyOpenContextOrApplicationMenus(Control editor, DomMouseEventArgs e)
		{
			if (autoCloseDisabled == 0)
				CloseOpenMenus();
		}

		/// <summary>The menu strip whose drop-down is open, which then takes the keyboard; null when none is.</summary>
		public static ToolStrip GetKeyboardCapture()
		{
			foreach (var item in OpenMenuItems())
				return item.Owner;
			return null;
		}

		/// <summary>While the returned object is not disposed, clicks into an editor leave menus open.</summary>
		public static IDisposable DisableAutoMenuClose()
		{
			autoCloseDisabled++;
			return new AutoCloseRestorer();
		}

		private sealed class AutoCloseRestorer : IDisposable
		{
			private bool disposed;

			public void Dispose()
			{
				if (!disposed)
					autoCloseDisabled--;
				disposed = true;
			}
		}
	}
}
