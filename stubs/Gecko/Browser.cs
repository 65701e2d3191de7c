// Stand-in for the Geckofx embedded browser engine (not served here): a plain WinForms control that
// parses the HTML it is given into an in-memory DOM and raises the navigation events. It draws
// nothing, runs no script and reaches no network.
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Gecko.Events;

namespace Gecko
{
	public class GeckoWebBrowser : Control
	{
		private readonly Dictionary<string, Action<string>> messageListeners = new Dictionary<string, Action<string>>();
		private BrowserSite site;

		public event EventHandler<GeckoNavigatingEventArgs> Navigating;
		public event EventHandler<GeckoNavigatedEventArgs> Navigated;
		public event EventHandler<GeckoDocumentCompletedEventArgs> DocumentCompleted;
		public event EventHandler<GeckoNavigationErrorEventArgs> NavigationError;

		public event EventHandler<DomEventArgs> DomCompositionStart;
		public event EventHandler<DomEventArgs> DomCompositionEnd;
		public event EventHandler<DomMouseEventArgs> DomContextMenu;
		public event EventHandler<DomKeyEventArgs> DomKeyDown;
		public event EventHandler<DomKeyEventArgs> DomKeyUp;
		public event EventHandler<DomKeyEventArgs> DomKeyPress;
		public event EventHandler<DomMouseEventArgs> DomMouseDown;
		public event EventHandler<DomMouseEventArgs> DomMouseUp;
		public event EventHandler<DomMouseEventArgs> DomMouseScroll;
		public event EventHandler<DomMouseEventArgs> DomMouseMove;
		public event EventHandler<DomMouseEventArgs> DomClick;
		public event EventHandler<DomMouseEventArgs> DomDoubleClick;
		public event EventHandler<DomEventArgs> DomFocus;
		public event EventHandler<DomEventArgs> DomBlur;
		public event EventHandler<DomDragEventArgs> DomDrag;
		public event EventHandler<DomDragEventArgs> DomDragEnd;
		public event EventHandler<DomDragEventArgs> DomDragEnter;
		public event EventHandler<DomDragEventArgs> DomDragLeave;
		public event EventHandler<DomDragEventArgs> DomDragOver;
		public event EventHandler<DomDragEventArgs> DomDragStart;
		public event EventHandler<DomDragEventArgs> DomDrop;

		public bool NoDefaultContextMenu { get; set; }

		public NavigateFinishedNotifier NavigateFinishedNotifier { get; set; }

		/// <summary>The window of the loaded document; null before the first load.</summary>
		public GeckoWindow Window { get; private set; }

		public GeckoDocument Document => Window?.Document;

		/// <summary>The browser's focus, window and docshell interfaces; null until the handle exists.</summary>
		public nsIWebBrowserFocus WebBrowserFocus => site;

		/// <summary>The editor of the document, which keeps no undo history.</summary>
		public nsIEditor Editor => Window == null ? null : site;

		public new virtual bool Focused => base.Focused;

		protected override void OnHandleCreated(EventArgs e)
		{
			base.OnHandleCreated(e);
			site = site ?? new BrowserSite();
		}

		protected override void OnHandleDestroyed(EventArgs e)
		{
			site = null;
			base.OnHandleDestroyed(e);
		}

		/// <summary>Shows the given content: parses it into a new document of a new window.</summary>
		public void LoadContent(string content, string url, string contentType)
		{
			// The contentType argument is ignored and the content is always parsed as HTML.
			// Navigating, Navigated and DocumentCompleted all fire before this method returns,
			// whereas the real engine loads a document asynchronously and raises them later.
			var uri = new Uri(url);
			var navigating = new GeckoNavigatingEventArgs(uri);
			Navigating?.Invoke(this, navigating);
			if (navigating.Cancel)
				return;
			var document = new GeckoDocument();
			HtmlParser.ParseDocument(document, content);
			document.Changed += node => node.Dispatch("DOMSubtreeModified");
			Window = new GeckoWindow(this, document);
			Navigated?.Invoke(this, new GeckoNavigatedEventArgs(uri));
			DocumentCompleted?.Invoke(this, new GeckoDocumentCompletedEventArgs(uri));
		}

		/// <summary>Only local files can be shown; any other address ends in a navigation error.</summary>
		public void Navigate(string url)
		{
			var uri = new Uri(url);
			if (uri.IsFile && File.Exists(uri.LocalPath))
			{
				LoadContent(File.ReadAllText(uri.LocalPath), url, "text/html");
				return;
			}
			var navigating = new GeckoNavigatingEventArgs(uri);
			Navigating?.Invoke(this, navigating);
			if (!navigating.Cancel)
				NavigationError?.Invoke(this, new GeckoNavigationErrorEventArgs(uri));
		}

		public void AddMessageEventListener(string eventName, Action<string> action)
		{
			// Listeners are only stored here. No script runs, so no page message ever reaches
			// them.
			messageListeners[eventName] = action;
		}

		public void RemoveMessageEventListener(string eventName)
		{
			messageListeners.Remove(eventName);
		}

		public bool HasInputFocus() => ContainsFocus;

		public void SetInputFocus()
		{
			if (CanFocus)
				Focus();
		}

		protected virtual void OnDomMouseDown(DomMouseEventArgs e) => DomMouseDown?.Invoke(this, e);

		protected virtual void OnDomDoubleClick(DomMouseEventArgs e) => DomDoubleClick?.Invoke(this, e);

		/// <summary>The interfaces the browser hands out for its focus, window, docshell and editor.</summary>
		private class BrowserSite : nsIWebBrowserFocus, nsIBaseWindow, nsIDocShell, nsIEditor
		{
			public bool Visible { get; private set; }

			public void Activate()
			{
			}

			public void Deactivate()
			{
			}

			public void SetVisibilityAttribute(bool visible) => Visible = visible;

			public uint GetBusyFlagsAttribute() => 0;

			public void CanUndo(ref bool isEnabled, ref bool canUndo)
			{
				isEnabled = true;
				canUndo = false;
			}

			public void Undo(uint count)
			{
			}
		}
	}

	public class GeckoWindow : mozIDOMWindowProxy, mozIDOMWindow, nsIWebBrowserPrintSource
	{
		internal GeckoWindow(GeckoWebBrowser browser, GeckoDocument document)
		{
			Document = document;
			document.DefaultView = this;
			Selection = new GeckoSelection(document);
		}

		public GeckoDocument Document { get; }

		public GeckoSelection Selection { get; }

		public mozIDOMWindowProxy DomWindow => this;

		public nsISupports Content => this;

		public string Name { get; set; }

		/// <summary>Nothing is laid out, so nothing scrolls.</summary>
		public int ScrollY => 0;

		public int ScrollMaxY => 0;

		public void ScrollBy(int x, int y)
		{
		}

		public void ScrollTo(int x, int y)
		{
		}

		public void ScrollByLines(int lines)
		{
		}
	}

	public class NavigateFinishedNotifier
	{
	}
}

namespace Gecko.Events
{
	public class GeckoNavigatingEventArgs : EventArgs
	{
		public GeckoNavigatingEventArgs(Uri uri)
		{
			Uri = uri;
		}

		public Uri Uri { get; }

		public bool Cancel { get; set; }
	}

	public class GeckoNavigatedEventArgs : EventArgs
	{
		public GeckoNavigatedEventArgs(Uri uri)
		{
			Uri = uri;
		}

		public Uri Uri { get; }
	}

	public class GeckoDocumentCompletedEventArgs : EventArgs
	{
		public GeckoDocumentCompletedEventArgs(Uri uri)
		{
			Uri = uri;
		}

		public Uri Uri { get; }
	}

	public class GeckoNavigationErrorEventArgs : EventArgs
	{
		public GeckoNavigationErrorEventArgs(Uri uri)
		{
			Uri = uri;
		}

		public Uri Uri { get; }
	}
}
