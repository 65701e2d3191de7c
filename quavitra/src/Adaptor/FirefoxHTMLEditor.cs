/*
 * Hosts a Gecko browser control as an HTML editing surface behind the editor adaptor interfaces.
 * LoadDocument stores the HTML, and once a window handle exists LoadInitialDocument hands it to
 * the browser; navigation events move ReadyState from "loading" to "interactive". After
 * DocumentCompleted, an Application.Idle handler keeps polling until the docshell is idle and the
 * body, window and selection exist. It then turns on editing, puts the caret at the start, sets
 * ReadyState to "complete" and attaches the change monitor and selection listener. Gecko events
 * reach callers through an event mapper that is hooked on completion and unhooked on reload or
 * handle destruction. The rest covers key routing, Linux focus handling, printing through a hidden
 * copy, and running JavaScript.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using Adaptor.GeckoExtensions;
using Gecko;
using Gecko.DOM;
using Gecko.Events;
using Gecko.Interop;
using quavitra;
using quavitra.Tools;
using PtxUtils;
using PtxUtils.Progress;
using PtxUtils.UI;
using PtxUtils.UI.Winforms;
using ToolStrip = System.Windows.Forms.ToolStrip;

namespace Adaptor
{
	/// <summary>
	/// FirefoxHtmlEditor is fairly low level, look to FirefoxHtmlControl.cs, for some of the exported methods and objects
	/// </summary>
	public class FirefoxHtmlEditor : GeckoWebBrowser, IHtmlEditorAdaptor, IHtmlEditorAdaptorEvents, IZoomable
	{
		/// <summary>
		/// Raised on each idle poll once the document otherwise looks ready; any subscriber that
		/// leaves ContentReady false postpones completion to a later idle pass.
		/// </summary>
		public event EventHandler<ContentReadyEventArgs> CheckContentLoaded;

		/// <summary>
		/// ContentReady starts false, so a subscriber must set it to true explicitly for loading to
		/// finish.
		/// </summary>
		public class ContentReadyEventArgs : EventArgs
		{
			public bool ContentReady { get; set; }
		}

		/// <summary>
		/// Starts with an empty handler so InvokeDomSubtreeModified can raise it without a null
		/// check.
		/// </summary>
		public event EventHandler DOMSubtreeModified = (a, c) => { };

		/// <summary>
		/// Created only outside designer mode, so every use of it must allow for null.
		/// </summary>
		protected GeckoEventsToIHTMLEventsMapper m_eventMapper;

		/// <summary>
		/// Lazily built by HtmlDocument2 and dropped on completion and on handle destruction, so
		/// each loaded document gets a fresh adaptor.
		/// </summary>
		private HtmlDocumentAdaptor m_document;
		private IDocHTML m_docHtml;
		/// <summary>
		/// Set once per load by ChangeReadyStateToCompleteState and cleared by LoadDocument; gates
		/// bold, italic, the selection colours and the Linux focus code.
		/// </summary>
		private bool m_documentReady;
		/// <summary>
		/// Set by LoadInitialDocument and cleared by LoadDocument and OnHandleDestroyed, so content
		/// is pushed into the browser once per load and handle.
		/// </summary>
		private bool m_initialDocumentLoaded; // Was the content document loaded
		/// <summary>
		/// Refreshed from the live DOM when the handle is destroyed, so a re-created handle reloads
		/// the current content rather than the first version.
		/// </summary>
		private string m_documentVal; // The content of the document
		/// <summary>
		/// Holds "loading", "interactive" or "complete"; once it is "complete" the ReadyState
		/// setter ignores changes, and only LoadDocument resets it.
		/// </summary>
		private string m_readyState;
		private bool _alwaysCancelDefaultNavigation;
		private bool _preventScrollWhenVisible;
		private FirefoxChangeMonitor m_firefoxChangeMonitor;
		private FirefoxSelectionListener m_firefoxSelectionListener;
		private FirefoxHtmlEditorOptions m_adaptorOptions;
		private IHtmlEditorCopyPaste copyPasteBehaviour;
		/// <summary>
		/// The handler returned by InvokeLaterOnIdle, passed back into it on the next call to
		/// ScrollIntoViewWithContext.
		/// </summary>
		private EventHandler m_scrollIntoViewWithContextIdleHandler;

		/// <summary>
		/// Queried lazily from WebBrowserFocus in the idle check and used only to read the busy
		/// flags.
		/// </summary>
		private nsIDocShell _docShell;

		/// <summary>
		/// Counts the editors created so far; used to name debugging files and windows.
		/// </summary>
		private static ulong _windowCounter;

		/// <summary>
		/// This is the value of the window counter at the time the window is created. It is retained
		/// by the window.
		/// </summary>
		private ulong _windowCounterInstance;

		/// <summary>
		/// Kept between 0.05 and 20 by the Zoom setter; 1.0 means no scaling.
		/// </summary>
		private double _zoom = 1.0;

		/// <summary>
		/// Passed as the MIME type to LoadContent on every load.
		/// </summary>
		private string _contentType = "text/html";

		/// <summary>
		/// Hidden editor created by each Print call; the previous one is disposed on the next print
		/// and in Dispose.
		/// </summary>
		private FirefoxHtmlEditor _cachedPrintWindow;

		/// <summary>
		/// Simulate BeforeNavigate when an image inside an A element is clicked.
		/// </summary>
		internal bool SimulateBeforeNaviage { get; private set; }

		/// <summary>
		/// Always true once the constructor has run.
		/// </summary>
		internal bool SimulateShiftRightClickContextMenu { get; private set; }

		/// <summary>
		/// When true, the body gets white-space: pre-wrap after loading completes, so runs of
		/// spaces and line breaks in the stored HTML stay visible.
		/// </summary>
		internal bool WhiteSpacePreWrap { get; set; }

		internal bool MultiLineTextWraps { get; set; }

		private bool EnableFindDialog { get; set; }

		private bool EnablePrintDialog { get; set; }

		/// <summary>
		/// The setter hands this browser to the new implementation; OnHandleDestroyed sets it to
		/// null.
		/// </summary>
		public IHtmlEditorCopyPaste CopyPasteBehaviour
		{
			get => copyPasteBehaviour;
			private set
			{
				copyPasteBehaviour = value;
				// The null-conditional lets OnHandleDestroyed clear the behaviour without a call.
				copyPasteBehaviour?.SetBrowser(this);
			}
		}

		/// <summary>
		/// Cleared in OnHandleDestroyed, which is why BeginUpdateSelection and EndUpdateSelection
		/// use the null-conditional.
		/// </summary>
		internal SelectionUpdaterManager SelectionUpdaterManager { get; private set; }

		internal IManuallyInvokedEventForwarder AdaptorBackReference { get; set; }

		/// <summary>
		/// Base URL given to LoadContent so relative paths such as local images resolve;
		/// RefreshDebuggingFileName and LoadUrl replace it.
		/// </summary>
		internal string LoadingDocumentsURL { get; private set; }

		/// <summary>
		/// Runs once per type, before any instance, so every editor's prompts come from
		/// FilteredPromptService.
		/// </summary>
		static FirefoxHtmlEditor()
		{
			PromptFactory.PromptServiceCreator = () => new FilteredPromptService();
		}

		/// <summary>
		/// Default options for an editor with no caller-supplied settings.
		/// </summary>
		public FirefoxHtmlEditor() : this(new FirefoxHtmlEditorOptions
		{
			Debug = false, // don't allow a popup Firefox, paratext does not need it, and it could be a vulnerability
			Graphite = true,
			SimulatedBeforeNavigate = true, // always simulate beforenavigate, paratext needs to detect it
			WhiteSpacePreWrap = true,
			EnableFindDialog = false, // paratext does not currently need this
			EnablePrintDialog = false // paratext does not currently need this
		})
		{
		}

		/// <summary>
		/// inheritProps, when given, supplies the activation, scroll bar, active content and design
		/// mode flags; otherwise they default to true, true, true and false.
		/// </summary>
		public FirefoxHtmlEditor(FirefoxHtmlEditorOptions options, IHtmlEditorAdaptor inheritProps = null)
		{
			base.Name = "FirefoxHtmlEditor";

			_activeControlTracker = new ActiveControlTracker(this);

			// For the initial coding of this we will simply be using an absolute path, so we can load local image files
			LoadingDocumentsURL = "file:///c:/ParatextDocument.html/";

			// Each instance takes the next counter value starting at 1, so the third editor
			// created keeps 3 for its debug file and window names.
			_windowCounterInstance = _windowCounter = _windowCounter + 1ul;

			// Needs _windowCounterInstance set first, because the number is part of the debug file
			// name.
			RefreshDebuggingFileName();

			
			DefaultComposeSettings = new ComposeSettings(this);
			CopyPasteBehaviour = options.CopyPasteImplementation ?? new DefaultCopyPasteImplementation();

			m_adaptorOptions = options;

			NoDefaultContextMenu = true;

			// A new control reports "interactive" until LoadInitialDocument switches it to
			// "loading".
			m_readyState = "interactive";

			IsActivationEnabled = inheritProps != null ? inheritProps.IsActivationEnabled : true;
			IsScrollBarShown = inheritProps != null ? inheritProps.IsScrollBarShown : true;
			OptionKeyPath = null;
			IsActiveContentEnabled = inheritProps != null ? inheritProps.IsActiveContentEnabled : true;
			IsDesignMode = inheritProps != null ? inheritProps.IsDesignMode : false;

			SelectionUpdaterManager = new SelectionUpdaterManager(this);
			SingleHtmlRangeObjectDocumentSelection = new SingleHtmlRangeObjectDocumentSelection();

			// In designer mode no Gecko preferences are written and no event mapper exists, so
			// event forwarding stays off.
			if (!FirefoxHtmlControlCreator.DesignMode)
			{
				GeckoPreferenceSetter.SetPreferences(m_adaptorOptions);
				m_eventMapper = new GeckoEventsToIHTMLEventsMapper(this);
			}

			// Only an explicit false turns these two options off, while the find and print dialogs
			// below need an explicit true.
			if (options.SimulatedBeforeNavigate != false)
			{
				SimulateBeforeNaviage = true;
			}

			if (options.WhiteSpacePreWrap != false)
			{
				WhiteSpacePreWrap = true;
			}

			if (options.EnableFindDialog == true)
			{
				EnableFindDialog = true;
			}

			if (options.EnablePrintDialog == true)
			{
				EnablePrintDialog = true;
			}

			SimulateShiftRightClickContextMenu = true;
		}

		public SingleHtmlRangeObjectDocumentSelection SingleHtmlRangeObjectDocumentSelection { get; set; }

		/// <summary>
		/// Disposes the current monitor before attaching a new one; if AttachChangeMonitor finds no
		/// window or editor, the editor is left with none.
		/// </summary>
		public void ResetChangeMonitor()
		{
			if (m_firefoxChangeMonitor != null)
			{
				m_firefoxChangeMonitor.Dispose();
				m_firefoxChangeMonitor = null;
			}
			AttachChangeMonitor();
		}

		
		/// <summary>
		/// Weak references let a registered object be collected without this list keeping it alive;
		/// Dispose sets the list to null, after which registration does nothing.
		/// </summary>
		private List<Tuple<WeakReference, Action<FirefoxHtmlEditor, object>>> _resetActionList =
			new List<Tuple<WeakReference, Action<FirefoxHtmlEditor, object>>>();

		/// <summary>
		/// The action runs at most once, on the next FireDocumentResetEvent, and receives this
		/// editor and the still-live target.
		/// </summary>
		internal void WeaklyRegisterForReset(object t, Action<FirefoxHtmlEditor, object> a)
		{
			_resetActionList?.Add(new Tuple<WeakReference, Action<FirefoxHtmlEditor, object>>(new WeakReference(t), a));
		}

		/// <summary>
		/// Clears cached values, then calls the action for each registration whose target is still
		/// alive and removes every entry, live or not. Registrations are therefore one-shot: three
		/// entries of which one was collected give two calls and an empty list.
		/// </summary>
		internal void FireDocumentResetEvent()
		{
			ClearCachedValues();
			if (_resetActionList == null)
			{
				return;
			}
			// Iterates over a copy, so actions that register again or remove entries do not
			// disturb the loop.
			foreach (var tuple in _resetActionList.ToArray())
			{
				var target = tuple.Item1.Target;
				if (target != null)
				{
					tuple.Item2(this, target);
				}
				_resetActionList.Remove(tuple);
			}
		}

		/// <summary>
		/// Only the body length is cached; content changes, loads and reset events all call this so
		/// GetBodyLength asks the page again.
		/// </summary>
		internal void ClearCachedValues()
		{
			_cachedBodyLength = null;
		}

		/// <summary>
		/// Does nothing when a listener already exists or there is no selection yet; the idle
		/// completion path calls it after ResetSelectionListener to create the first one.
		/// </summary>
		private void AttachSelectionListener()
		{
			if (m_firefoxSelectionListener != null)
			{
				return;
			}
			if (Window == null || Window.Selection == null)
			{
				return;
			}
			m_firefoxSelectionListener = new FirefoxSelectionListener(this, Window.Selection);
		}

		/// <summary>
		/// Replaces only an existing listener, because the selection object can change when a
		/// document loads; with no listener it does nothing.
		/// </summary>
		public void ResetSelectionListener()
		{
			if (m_firefoxSelectionListener == null)
			{
				return;
			}
			m_firefoxSelectionListener.Dispose();
			m_firefoxSelectionListener = new FirefoxSelectionListener(this, Window.Selection);
		}

		/// <summary>
		/// Wraps a Gecko node in the matching adaptor: HTML elements through CreateElementAdaptor,
		/// comments as comment adaptors, and any other node as a plain DOM node adaptor; null maps
		/// to null.
		/// </summary>
		public IHTMLDOMNode ConvertGeckoNodeToIHTMLDomNode(GeckoNode node)
		{
			if (node == null)
			{
				return null;
			}

			if (node is GeckoHtmlElement)
			{
				return HTMLElementAdaptor.CreateElementAdaptor(this, node as GeckoHtmlElement);
			}

			if (node is GeckoComment)
			{
				return new HTMLCommentAdaptor(this, (GeckoComment)node);
			}
			return new HTMLDOMNodeAdaptor(this, node);
		}

		/// <summary>
		/// Calls a getBodyLength function that the loaded page must define, and caches the answer
		/// until ClearCachedValues runs. A null, empty or non-numeric result counts as 0 and is
		/// cached too, so "42" gives 42 and "abc" gives 0 until the next clear.
		/// </summary>
		public int GetBodyLength()
		{
			if (_cachedBodyLength.HasValue)
			{
				return _cachedBodyLength.Value;
			}
			var result = ExecuteJavascript("getBodyLength()");
			_cachedBodyLength = string.IsNullOrEmpty(result) || !int.TryParse(result, out var r) ? 0 : r;
			return _cachedBodyLength.Value;
		}

		/// <summary>
		/// Nulls the handler fields so HookupEventNotifications builds new forwarding lambdas the
		/// next time it runs.
		/// </summary>
		private void ClearEventHandlers()
		{
			NavigateHandler = null;
			UpdateUIHandler = null;
			HtmlEventHandler = null;
			BeforeNavigateHandler = null;
			BeforeShortcutHandler = null;
			BeforePasteHandler = null;
			ContentChangedHandler = null;
		}

		/// <summary>
		/// Builds the forwarding lambdas once, keyed on NavigateHandler being null, then subscribes
		/// them to the mapper. Keeping the same delegate instances in fields lets
		/// UnhookEventNotifications remove exactly these; ChangeReadyStateToCompleteState calls
		/// this only once per load because of its m_documentReady guard.
		/// </summary>
		private void HookupEventNotifications()
		{
			if (NavigateHandler == null)
			{
				NavigateHandler += (s, e) => Navigate?.Invoke(this, e);
				UpdateUIHandler += (s, e) => UpdateUI?.Invoke(this, e);
				HtmlEventHandler += (s, e) => HtmlEvent?.Invoke(this, e);

				// Cancel is preset from AlwaysCancelDefaultNavigation before subscribers run, so
				// they can still overrule it; usage tracking is recorded only when someone is
				// listening.
				BeforeNavigateHandler += (s, e) =>
				{
					e.Cancel = AlwaysCancelDefaultNavigation;
					if (BeforeNavigate != null)
					{
						UsageTrackingCallbacks.BeforeNavigateUsage(this, e.Target);
						BeforeNavigate?.Invoke(this, e);
					}
				};

				// Unlike the other forwarders this passes the mapper's sender through instead of
				// this editor.
				BeforeShortcutHandler += (s, e) => BeforeShortcut?.Invoke(s, e);
				BeforePasteHandler += (s, e) => BeforePaste?.Invoke(this, e);
				ContentChangedHandler += (s, e) => ContentChanged?.Invoke(this, e);
			}

			// Without a mapper, as in designer mode, the lambdas exist but nothing raises them.
			if (m_eventMapper == null)
			{
				return;
			}
			m_eventMapper.Navigate += NavigateHandler;
			m_eventMapper.UpdateUI += UpdateUIHandler;
			m_eventMapper.HtmlEvent += HtmlEventHandler;
			m_eventMapper.BeforeNavigate += BeforeNavigateHandler;
			m_eventMapper.BeforeShortcut += BeforeShortcutHandler;
			m_eventMapper.BeforePaste += BeforePasteHandler;
			m_eventMapper.ContentChanged += ContentChangedHandler;
		}

		private void UnhookEventNotifications()
		{
			if (m_eventMapper == null)
			{
				return;
			}

			m_eventMapper.Navigate -= NavigateHandler;
			m_eventMapper.UpdateUI -= UpdateUIHandler;
			m_eventMapper.HtmlEvent -= HtmlEventHandler;
			m_eventMapper.BeforeNavigate -= BeforeNavigateHandler;
			m_eventMapper.BeforeShortcut -= BeforeShortcutHandler;
			m_eventMapper.BeforePaste -= BeforePasteHandler;
			m_eventMapper.ContentChanged -= ContentChangedHandler;
		}

		/// <summary>
		/// Registers a capturing DOMSubtreeModified listener on the body so each DOM change reaches
		/// InvokeDomSubtreeModified; it does nothing when there is no body.
		/// </summary>
		private void AddDOMSubtreeModifiedListener()
		{
			// The editor hides Document behind a property that returns null, so the reference is
			// typed as GeckoWebBrowser to reach the Gecko document.
			GeckoWebBrowser browser = this;
			nsIDOMElement body = browser.Document?.Body?.DOMHtmlElement;
			if (body == null)
			{
				return;
			}

			_domSubtreeModifiedEventListener = new DOMSubtreeModifiedEventListener(this);
			nsIDOMEventTarget target = Xpcom.QueryInterface<nsIDOMEventTarget>(body);
			using (var eventName = new nsAString("DOMSubtreeModified"))
			{
				target.AddEventListener(eventName, _domSubtreeModifiedEventListener, true, false, 1);
			}
			// The event target came from a QueryInterface call, so its runtime wrapper is released
			// once the listener is added.
			if (Marshal.IsComObject(target))
				Marshal.ReleaseComObject(target);
		}

		/// <summary>
		/// Removes the listener from the current body and disposes it; if the body is already gone
		/// it returns early and the field keeps its value.
		/// </summary>
		private void RemoveDOMSubtreeModifedListener()
		{
			if (_domSubtreeModifiedEventListener == null)
			{
				return;
			}

			GeckoWebBrowser browser = this;
			nsIDOMElement body = browser.Document?.Body?.DOMHtmlElement;
			if (body == null)
			{
				return;
			}

			nsIDOMEventTarget target = Xpcom.QueryInterface<nsIDOMEventTarget>(body);
			using (var eventName = new nsAString("DOMSubtreeModified"))
			{
				target.RemoveEventListener(eventName, _domSubtreeModifiedEventListener, true);
			}

			_domSubtreeModifiedEventListener?.Dispose();
			if (Marshal.IsComObject(target))
				Marshal.ReleaseComObject(target);
			_domSubtreeModifiedEventListener = null;
		}

		/// <summary>
		/// On .NET the base handling is used; elsewhere the tracker is activated directly once the
		/// browser's focus object exists.
		/// </summary>
		protected override void OnEnter(EventArgs e)
		{
			if (Xpcom.IsDotNet)
			{
				base.OnEnter(e);
			}
			else if (WebBrowserFocus != null) // don't use if not installed yet
			{
				_activeControlTracker.Activate(false, false);
			}
		}

		/// <summary>
		/// Skips deactivation while this control's form is the last MDI window that
		/// Linux_EnsureFormIsActive activated, so leaving to a sibling control in the same form
		/// does not switch Gecko off.
		/// </summary>
		protected override void OnLeave(EventArgs e)
		{
			if (Xpcom.IsDotNet)
			{
				base.OnLeave(e);
			}
			else if (WebBrowserFocus != null && _lastActiveMdiWindow != FindForm()) // don't use if not installed yet
			{
				_activeControlTracker.Deactivate();
			}
		}

		/// <summary>
		/// The tracker is activated before the platform check so .NET also gets it, flagged with
		/// Xpcom.IsDotNet; the rest of the method runs only on other runtimes.
		/// </summary>
		protected override void OnGotFocus(EventArgs e)
		{
			base.OnGotFocus(e);

			// We are trying to avoid a first run problem - after clicking on html in a new window (first window),
			// widget focus is in html, but text cursor is not (need to click again)
			_activeControlTracker?.Activate(Xpcom.IsDotNet, false);

			if (Xpcom.IsDotNet /* leave WinForms / .NET alone */)
			{
				return;
			}

			// Temporary: force an update of the content active state. Should come up with a better solution.
			if (WebBrowserFocus != null)
			{
				WebBrowserFocus.Activate();
			}

			Linux_EnsureFormIsActive();
		}

		/// <summary>
		/// Counts focus in any child control as focus here; SetWinformFocus relies on this to avoid
		/// calling Focus again.
		/// </summary>
		public override bool Focused
		{
			get { return base.Focused || ContainsFocus; }
		}

		/// <summary>
		/// Runs once per load because of the m_documentReady guard. The stale document adaptor is
		/// dropped and events are hooked before ReadyState becomes "complete", so ReadyStateChanged
		/// subscribers see a fresh adaptor and live event forwarding.
		/// </summary>
		public void ChangeReadyStateToCompleteState()
		{
			if (m_documentReady)
			{
				return;
			}
			m_documentReady = true;
			// Drop the old document adaptor so it is re-created next time.
			m_document = null;
			HookupEventNotifications();
			ReadyState = "complete";
		}

		/// <summary>
		/// The Gecko window is created hidden and only shown by OnDocumentCompleted, so a
		/// half-loaded page is never painted; a stored document is loaded straight away.
		/// </summary>
		protected override void OnHandleCreated(EventArgs e)
		{
			if (IsDisposed)
			{
				return;
			}
			base.OnHandleCreated(e);

			// Kept from an earlier handle if one exists, otherwise taken from the browser focus
			// object.
			_baseWindow = _baseWindow ?? (nsIBaseWindow)WebBrowserFocus;
			_baseWindow.SetVisibilityAttribute(false);

			// Do we need to load a previously created document ?
			if (string.IsNullOrEmpty(m_documentVal))
			{
				return; // User will need to call LoadDocument if they want to use this control to show something.
			}

			LoadInitialDocument();
		}

		/// <summary>
		/// The DOM listener is removed and the mapper unhooked while the document can still be
		/// reached. The live HTML is saved into m_documentVal and m_initialDocumentLoaded is
		/// cleared, so a later OnHandleCreated reloads the same content.
		/// </summary>
		protected override void OnHandleDestroyed(EventArgs e)
		{
			RemoveDOMSubtreeModifedListener();
			if (m_eventMapper != null)
			{
				UnhookEventNotifications();
				m_eventMapper.ClearEditDesigners();
			}

			ClearEventHandlers();
			UnattachLoadingEventHandlers();
			SelectionUpdaterManager = null;
			m_eventMapper = null;
			CopyPasteBehaviour = null;
			NavigateFinishedNotifier = null;

			if (IsReady)
			{
				// Body.Parent is the root html element, so the whole document markup is saved, not
				// just the body.
				m_documentVal = base.Document?.Body.Parent.OuterHtml;
			}
			m_initialDocumentLoaded = false;

			_baseWindow = null;
			m_document = null;

			// On Windows the base destruction runs later on idle; on other platforms it runs
			// immediately. In both cases errors are ignored.
			if (Platform.IsWindows)
			{
				ProgressUtils.InvokeLaterOnIdle(
					() => ErrorUtils.IgnoreErrors("COM errors have been causing tests to hang",
						() => DoOnHandleDestroyed(e)), null);
			}
			else
			{
				ErrorUtils.IgnoreErrors("COM errors have been causing tests to hang", () => DoOnHandleDestroyed(e));
			}
		}

		/// <summary>
		/// Hidden from the debugger so COM errors swallowed by the caller's IgnoreErrors do not
		/// break into it.
		/// </summary>
		[DebuggerHidden]
		private void DoOnHandleDestroyed(EventArgs e)
		{
			base.OnHandleDestroyed(e);
		}

		/// <summary>
		/// Stops the idle poll and clears the static references that point at this editor: the last
		/// active MDI window if it is this form, and the last active tracker if it is this one. It
		/// then disposes the monitor, listener and print window and empties the reset list and
		/// adaptor cache before base disposal.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// PG-1080 - If added to IDle, and then destroyed, we still attempt to use it when idle - therefore
				// remove it on dispose.
				Application.Idle -= IdleCheckDocumentCompleted;

				// is this MDI window we're disposing off the last active window?
				var activeWindow = FindForm();

				if (activeWindow == _lastActiveMdiWindow)
				{
					_lastActiveMdiWindow = null;
				}

				// Clears the shared selection holder so it does not keep a range from this
				// document.
				SingleHtmlRangeObjectDocumentSelection.Set(null);
				DisposeHelper.Dispose(ref m_firefoxChangeMonitor);
				DisposeHelper.Dispose(ref m_firefoxSelectionListener);
				GtkFocusFixerSingleton.Get().Remove(this);

				AdaptorBackReference = null;

				if (_cachedPrintWindow != null && !_cachedPrintWindow.IsDisposed)
				{
					_cachedPrintWindow.Dispose();
					_cachedPrintWindow = null;
				}

				if (ActiveControlTracker.LastActiveInstance == _activeControlTracker)
				{
					ActiveControlTracker._lastActiveInstance = null;
				}

				_activeControlTracker = null;
				_resetActionList?.Clear();
				_resetActionList = null;
				Cache.Clear();
			}
			base.Dispose(disposing);
		}


		/// <summary>
		/// Maps each Gecko element to one adaptor instance through a cache, choosing the class by
		/// lower-cased tag. The order matters for input: an &lt;INPUT type="text"&gt; becomes
		/// "input" with type "text" and gets HTMLInputTextAdaptor, while any other input type falls
		/// through to HTMLInputAdaptor. The body always gets HTMLBodyAdaptor regardless of the
		/// element passed.
		/// </summary>
		internal readonly
			AdaptorWrapperCache<GeckoHtmlElement, HTMLElementAdaptor>
			Cache =
				new
					AdaptorWrapperCache<GeckoHtmlElement, HTMLElementAdaptor>(
						(editor, element) =>
						{
							string tag = element.TagName.ToLowerInvariant();
							if (tag == "body")
							{
								return new HTMLBodyAdaptor(editor);
							}
							if (tag == "form")
							{
								return new HTMLFormElementAdaptor(editor, element);
							}
							if (tag == "input" && element.GetAttribute("type") == "text")
							{
								return new HTMLInputTextAdaptor(editor, element);
							}
							if (tag == "input")
							{
								return new HTMLInputAdaptor(editor, element);
							}
							if (tag == "option")
							{
								return new HTMLOptionElement(editor, element);
							}
							if (tag == "textarea")
							{
								return new HTMLTextAreaElementAdaptor(editor, element);
							}
							if (tag == "select")
							{
								return new HTMLEnumerableHTMLElementAdaptor(editor, element);
							}
							return new HTMLElementAdaptor(editor, element);
						});

		/// <summary>
		/// Pushes m_documentVal into the browser once per load and subscribes the loading handlers
		/// that drive ReadyState and later the idle completion check.
		/// </summary>
		private void LoadInitialDocument()
		{
			// Once loaded cannot be done again unless control re-created.
			// DocumentCompleted  – document has been completely loaded. 
			if (m_initialDocumentLoaded)
			{
				return;
			}

			// Preloaded scripts belong to the old document, so their hashes are forgotten and
			// PreloadJavascript runs them again.
			_alreadyCompiledJs.Clear();

			m_initialDocumentLoaded = true;
			ReadyState = "loading";

			// The two lambdas are built once per editor and stored so UnattachLoadingEventHandlers
			// can remove the same instances.
			if (NavigatingHandler == null)
			{
				NavigatingHandler = (s, e) => { ReadyState = "loading"; };
				NavigatedHandler = (s, e) =>
				{
					// Navigating to about:blank disposes the editor instead of marking it
					// interactive.
					if (e.Uri.AbsoluteUri == "about:blank")
					{
						// this is likely occurs when the window is closed AND when print preview is created
						Dispose();
						return;
					}
					ReadyState = "interactive";
				};
			}
			// Removing first keeps a repeated load from subscribing each handler twice.
			UnattachLoadingEventHandlers();
			Navigating += NavigatingHandler;
			Navigated += NavigatedHandler;
			DocumentCompleted += OnDocumentCompleted;
			// A navigation error also finishes loading, so the editor does not wait forever;
			// OnDocumentCompleted then skips the DOM listener.
			NavigationError += OnDocumentCompleted;

			// it's possible the document no longer exists
			RemoveDOMSubtreeModifedListener();
			// Loads the stored HTML under LoadingDocumentsURL, so relative references resolve
			// against that base.
			LoadContent(m_documentVal, LoadingDocumentsURL, ContentType);
			// With remote debugging on, the loaded HTML is also written to the debug file that
			// LoadingDocumentsURL names.
			if (GeckoRemoteDebuggingServer.Debugging && _debuggingFileName != null && m_documentVal != null)
			{
				ErrorUtils.IgnoreErrors("Writing debug information is optional",
					() => { File.WriteAllText(_debuggingFileName, m_documentVal); });
			}
		}

		private void UnattachLoadingEventHandlers()
		{
			Navigating -= NavigatingHandler;
			Navigated -= NavigatedHandler;
			DocumentCompleted -= OnDocumentCompleted;
			NavigationError -= OnDocumentCompleted;
		}

		/// <summary>
		/// Reports nothing once the document is complete. Otherwise it shows the window, removes
		/// the loading handlers so later navigations do not come back here, and starts the idle
		/// poll that finishes setup.
		/// </summary>
		private void OnDocumentCompleted(object sender, EventArgs e)
		{
			if (IsReady)
			{
				return;
			}

			// One way or another, the browser has finished loading HTML, go ahead and stop buffering and
			// tell people we're ready to proceed
			_baseWindow?.SetVisibilityAttribute(true);
			// Removed here so a second DocumentCompleted from the same load cannot add the idle
			// handler twice.
			UnattachLoadingEventHandlers();

			Application.Idle += IdleCheckDocumentCompleted;
			if (!(e is GeckoNavigationErrorEventArgs))
			{
				AddDOMSubtreeModifiedListener();
			}
		}

		/// <summary>
		/// Checks on idle whether the loaded document is ready for editing, and finishes
		/// setting it up once it is.
		/// </summary>
		private void IdleCheckDocumentCompleted(object sender, EventArgs e1)
		{
			try
			{
				IdleCheckDocumentCompletedInternal();
			}
			catch (InvalidComObjectException)
			{
				// An invalid COM object means the browser has gone away, so polling stops instead
				// of failing on every idle pass.
				Application.Idle -= IdleCheckDocumentCompleted;
			}
		}

		/// <summary>
		/// Runs a browser editing command such as "bold" through the WebIDL HTMLDocument wrapper
		/// and returns its result, or false when there is no document.
		/// </summary>
		public bool ExecCommand(string command, bool showUI, string val)
		{
			GeckoDocument document = GetGeckoDocument();
			if (document == null)
			{
				return false;
			}

			var htmlDocument = new Gecko.WebIDL.HTMLDocument(Window.DomWindow, document.DomObject);
			return htmlDocument.ExecCommand(command, showUI, val);
		}

		/// <summary>
		/// Each early return leaves the idle handler subscribed, so the check repeats on the next
		/// idle pass until the editor is disposed or every condition holds.
		/// </summary>
		private void IdleCheckDocumentCompletedInternal()
		{
			if (IsDisposed)
			{
				return;
			}

			// Also can happen if the browser window is closed, which occurs
			// when generating print preview. Possibly this might occur when the parent
			// component is disposed?
			if (WebBrowserFocus == null)
			{
				return;
			}

			if (_docShell == null)
			{
				_docShell = Xpcom.QueryInterface<nsIDocShell>(WebBrowserFocus);
			}

			// A missing docshell counts as busy (1), so the poll waits instead of finishing early;
			// any non-zero flag means the browser is still working.
			var docShellBusyFlags = (_docShell?.GetBusyFlagsAttribute() ?? 1) != 0;
			if (docShellBusyFlags)
			{
				return;
			}

			GeckoDocument document = GetGeckoDocument();
			if (document == null || document.Body == null)
			{
				return;
			}

			if (Window == null)
			{
				return;
			}

			if (Window.Selection == null)
			{
				// voodoo - see AdaptorFirefoxHtmlDocumentTest.DocumentLoaded_With_selection_Works_Issue_FB20636
				return;
			}

			// External code gets the final say on whether content is ready, through
			// ContentReadyEventArgs.
			if (CheckContentLoaded != null)
			{
				var contentReadyEventArgs = new ContentReadyEventArgs();
				CheckContentLoaded(this, contentReadyEventArgs);
				if (!contentReadyEventArgs.ContentReady)
				{
					return;
				}
			}

			// Unsubscribed before the DOM is changed, so later setup steps cannot trigger a second
			// completion.
			Application.Idle -= IdleCheckDocumentCompleted;
			// A body already marked contentEditable="false" is left alone; any other body becomes
			// editable exactly when IsDesignMode is true.
			if (string.Equals(document.Body.GetAttribute("contentEditable"), "false") == false)
			{
				document.Body.SetAttribute("contentEditable", IsDesignMode ? "true" : "false");
			}

			// On Linux, drag starts from the content are cancelled by the page itself.
			if (Platform.IsLinux)
			{
				document.Body.SetAttribute("ondragstart", "return false;");
			}

			try
			{
				// Table editing handles and object resizing are turned off only when the body is
				// editable.
				if (document.Body.GetAttribute("contentEditable") == "true")
				{
					ExecCommand("enableInLineTableEditing", false, "false");
					ExecCommand("enableObjectResizing", false, "false");
				}
			}
			catch (COMException)
			{
				// Crashes the first time on firefox at this revision, doesn't happen at earlier revisions
			}

			// Select all content and collapse - i.e put the insert cursor at the beginning of the file
			// (The browser should recover this from the session, but it doesn't work in all cases)
			try
			{
				// The listener is renewed before the selection is read, since the loaded document
				// may have a new selection object.
				ResetSelectionListener();
				GeckoSelection selection = Window.Selection;

				// Selecting all body children and collapsing to the start puts the caret before
				// the first content.
				selection.SelectAllChildren(document.Body);
				selection.CollapseToStart();
			}
			catch (COMException)
			{
				Trace.TraceError("FB32097 - Body has childnodes {0}", document.Body.HasChildNodes);
			}

			// ReadyStateChanged subscribers run inside this call and may dispose the editor or
			// replace the document, hence the checks and the fresh document lookup below.
			ChangeReadyStateToCompleteState();

			if (IsDisposed)
			{
				return;
			}

			document = GetGeckoDocument();
			if (document == null || document.Body == null)
			{
				return;
			}

			// Applied as an inline style on the body, after completion, so it overrides the
			// document's own body rule.
			if (WhiteSpacePreWrap)
			{
				document.Body.Style.SetPropertyValue("white-space", "pre-wrap");
			}

			AttachChangeMonitor();
			AttachSelectionListener();

			if (Window != null)
			{
				// Naming the window by instance number, for example "FirefoxHtmlEditor Window 3",
				// tells editors apart when debugging.
				Window.Name = string.Format("FirefoxHtmlEditor Window {0}", _windowCounterInstance);
			}
		}

		/// <summary>
		/// base.Document throws COMException once the browser's window has been torn down; that
		/// case returns null.
		/// </summary>
		private GeckoDocument GetGeckoDocument()
		{
			try
			{
				// Avoid a COM crash
				return base.Document;
			}
			catch (COMException)
			{
				//document is gone, OleDisposed
			}
			return null;
		}

		/// <summary>
		/// If necessary attaches a change monitor.
		/// </summary>
		private void AttachChangeMonitor()
		{
			// Don't attach until Document & Editor & Window are available
			if (Window == null)
			{
				return;
			}

			if (m_firefoxChangeMonitor != null)
			{
				return; //already attached
			}
			// Editor can be null before editing has started; no monitor is created then and a
			// later call tries again.
			var geckoEditor = Editor;
			if (geckoEditor != null)
			{
				m_firefoxChangeMonitor = new FirefoxChangeMonitor(this, geckoEditor);
			}
		}

		/// <summary>
		/// Path of the HTML file written for remote debugging, rebuilt by RefreshDebuggingFileName.
		/// </summary>
		internal string _debuggingFileName;
		/// <summary>
		/// Temp file path created on first use and shared by all later debug file names of this
		/// instance.
		/// </summary>
		internal string _debuggingTempFileNameBase;
		/// <summary>
		/// Counts loads after the handle exists and is part of the debug file name, so each reload
		/// writes a new file.
		/// </summary>
		private int _reloadCount;
		/// <summary>
		/// Bumped for every DOMSubtreeModified event and exposed through ModificaitonCount.
		/// </summary>
		private ulong _modificaitonCount;
		private DOMSubtreeModifiedEventListener _domSubtreeModifiedEventListener;
		private int? _cachedBodyLength;
		private ActiveControlTracker _activeControlTracker;
		private nsIBaseWindow _baseWindow;
		/// <summary>
		/// Base64 MD5 hashes of scripts already run in the current document; LoadInitialDocument
		/// clears it.
		/// </summary>
		private List<string> _alreadyCompiledJs = new List<string>();
		/// <summary>
		/// Created on first use by GetSelectionDetails and reused afterwards.
		/// </summary>
		private ISelectionDetails _selectionDetails;
		private Color _selectionForeColor;
		private Color _selectionBackColor;
		/// <summary>
		/// Stored delegates so hooking and unhooking act on the same instances.
		/// </summary>
		private HtmlNavigateEventHandler NavigateHandler;
		private UpdateUIHandler UpdateUIHandler;
		private HtmlEventHandler HtmlEventHandler;
		private BeforeNavigateEventHandler BeforeNavigateHandler;
		private BeforeShortcutEventHandler BeforeShortcutHandler;
		private BeforePasteHandler BeforePasteHandler;
		private EventHandler ContentChangedHandler;
		private EventHandler<GeckoNavigatedEventArgs> NavigatedHandler;
		private EventHandler<GeckoNavigatingEventArgs> NavigatingHandler;

		internal FocusFixerIBus FocusFixerIBus { get; private set; }

		private void RefreshDebuggingFileName()
		{
			if (!GeckoRemoteDebuggingServer.Debugging)
			{
				return;
			}
			if (string.IsNullOrEmpty(_debuggingTempFileNameBase))
			{
				// Backslashes become forward slashes so the path can sit inside a file URL.
				_debuggingTempFileNameBase = Path.GetTempFileName().Replace("\\", "/");
			}
			_debuggingFileName = _debuggingTempFileNameBase + "." + _windowCounterInstance + "." + _reloadCount + ".html";
			LoadingDocumentsURL = "file:///" + _debuggingFileName + "/";
		}

		public event HtmlNavigateEventHandler Navigate;
		public event ReadyStateChangedHandler ReadyStateChanged;

		public event UpdateUIHandler UpdateUI;
		public event HtmlEventHandler HtmlEvent;
		public event BeforeNavigateEventHandler BeforeNavigate;
		public event BeforeShortcutEventHandler BeforeShortcut;
		public event BeforePasteHandler BeforePaste;
		public event EventHandler ContentChanged;
		public event EventHandler PriorityContentChanged;

		public event DragDropStartedHandler DragDropStarted;
		public event DragEnteredHandler DragEntered;
		public event GetDropTypeHandler GetDropType;
		public event DragLeavedHandler DragLeaved;
		public event DragDroppedHandler DragDropped;

		public void BeginUpdateSelection()
		{
			SelectionUpdaterManager?.BeginUpdateSelection();
		}

		/// <summary>
		/// After the batch ends, the current selection is scrolled into view; nothing scrolls when
		/// there is no document adaptor or selection.
		/// </summary>
		public void EndUpdateSelection()
		{
			SelectionUpdaterManager?.EndUpdateSelection();

			// Should we scroll the selection into view if it exists ?
			if (HtmlDocument2 == null)
			{
				return;
			}
			IHTMLSelectionObject selection = HtmlDocument2.GetSelection();
			if (selection == null)
			{
				return;
			}

			// The range returned by the adaptor is cast back to HtmlRangeObjectAdaptor to reach
			// its own ScrollIntoView.
			var range = (HtmlRangeObjectAdaptor)selection.createRange();
			if (range != null)
			{
				range.ScrollIntoView(false);
			}
		}

		/// <summary>
		/// Walks from the selection anchor up through its ancestors; the nearest explicit
		/// contentEditable of "true" or "false" decides. For text in a contenteditable="false" span
		/// inside a contenteditable="true" div the span is met first, so the answer is true.
		/// Reaching the body, the root or having no anchor falls back to IsDocumentReadonly.
		/// </summary>
		public bool IsSelectionInReadonlyBlock()
		{
			GeckoSelection selection = Window.Selection;
			if (selection.AnchorNode == null)
			{
				return this.IsDocumentReadonly();
			}

			GeckoElement element;

			// A text anchor starts the walk at its parent element, since only elements carry
			// contentEditable.
			if (selection.AnchorNode.NodeType == Gecko.NodeType.Element)
			{
				element = (GeckoHtmlElement)selection.AnchorNode;
			}
			else
			{
				element = selection.AnchorNode.ParentElement;
			}

			while (element != null)
			{
				if (element.TagName.ToLowerInvariant() == "body")
				{
					return this.IsDocumentReadonly();
				}

				if (element.HasAttribute("contentEditable") && element.GetAttribute("contentEditable").ToLowerInvariant() == "true")
				{
					return false;
				}

				if (element.HasAttribute("contentEditable") && element.GetAttribute("contentEditable").ToLowerInvariant() == "false")
				{
					return true;
				}

				element = element.ParentElement;
			}

			return this.IsDocumentReadonly();
		}

		/// <summary>
		/// Does nothing without an event mapper, as in designer mode.
		/// </summary>
		public void SetEditDesigner(IHTMLEditDesigner ds)
		{
			m_eventMapper?.SetEditDesigner(ds);
		}

		#region IHtmlEditorAdaptor

		public bool IsDesignMode { get; set; }

		public bool IsActivationEnabled { get; set; }

		public bool NeedsActivation { get; set; }

		public uint ChangeCookie { get; set; }

		public bool IsContextMenuEnabled { get; set; }

		public bool IsDivOnEnter { get; set; }

		public IHTMLElement CurrentElement { get; set; }

		public string OptionKeyPath { get; set; }


		public bool OpenLinksInNewWindow { get; set; }

		public bool AcceptsReturn { get; set; }

		/// <summary>
		/// Resets all per-load state and unhooks events so the mapper stops forwarding during the
		/// reload. With a handle the document loads now; otherwise OnHandleCreated loads it later.
		/// </summary>
		public void LoadDocument(string documentVal)
		{
			m_documentVal = documentVal;
			m_initialDocumentLoaded = false;
			m_documentReady = false;
			m_readyState = "interactive";

			ClearCachedValues();
			if (m_eventMapper != null)
			{
				UnhookEventNotifications();
				m_eventMapper.ClearEditDesigners();
			}

			if (IsHandleCreated)
			{
				LoadInitialDocument();
				// Incremented after the load, so this load's debug file keeps the old name and the
				// next load gets a new one.
				_reloadCount++;
				RefreshDebuggingFileName();
			}
		}

		/// <summary>
		/// Returns null when disposed, when there is no document, or when the root element is not
		/// an HTML element.
		/// </summary>
		public string GetDocument()
		{
			if (IsDisposed)
			{
				return null;
			}

			// If the document is not loaded, it will return null.

			return (GetGeckoDocument()?.DocumentElement as GeckoHtmlElement)?.OuterHtml;
		}

		public bool IsFirefox => true;

		/// <summary>
		/// Read by the BeforeNavigate forwarder to preset the Cancel flag.
		/// </summary>
		public bool AlwaysCancelDefaultNavigation
		{
			get { return _alwaysCancelDefaultNavigation; }
			set { _alwaysCancelDefaultNavigation = value; }
		}

		/// <summary>
		/// Read by ScrollIntoViewWithContextInternal to skip scrolling targets already on screen.
		/// </summary>
		public bool PreventScrollWhenVisible
		{
			get { return _preventScrollWhenVisible; }
			set { _preventScrollWhenVisible = value; }
		}

		/// <summary>
		/// Returns null when disposed, when called off the UI thread, or when the control has a
		/// parent but no document; otherwise it returns one cached adaptor per document.
		/// </summary>
		public IHTMLDocument2 HtmlDocument2
		{
			get
			{
				if (IsDisposed)
				{
					return null;
				}
				if (!ProgressUtils.OnMainUiThread)
				{
					return null;
				}
				// An unparented control still gets an adaptor even without a document, since the
				// document check applies only when Parent is set.
				if (Parent != null && GetGeckoDocument() == null)
				{
					// document is gone
					return null;
				}
				if (m_document == null)
				{
					m_document = new HtmlDocumentAdaptor(this);
				}
				return m_document;
			}
		}

		/// <summary>
		/// Hides the base Gecko document, so code here reaches it through base.Document or a
		/// GeckoWebBrowser-typed reference.
		/// </summary>
		public HTMLDocument Document => null;

		/// <summary>
		/// Activates Gecko and, on Linux, its form; returns false when activation is disabled or
		/// the browser's focus object does not exist yet.
		/// </summary>
		public bool ActivateDocument()
		{
			if (!IsActivationEnabled)
				return false;

			if (WebBrowserFocus == null)
			{
				return false;
			}

			_activeControlTracker.Activate(false, false);
			Linux_EnsureFormIsActive();
			return true;
		}

		/// <summary>
		/// The opposite of ActivateDocument, with the same two reasons for returning false.
		/// </summary>
		public bool DeactivateDocument()
		{
			if (!IsActivationEnabled)
				return false;

			if (WebBrowserFocus == null)
				return false;

			_activeControlTracker.Deactivate();

			return true;
		}

		/// <summary>
		/// Cut, Copy, Paste and DeleteSelection all go through the pluggable behaviour set in the
		/// constructor.
		/// </summary>
		public bool Cut()
		{
			return CopyPasteBehaviour.Cut();
		}

		public bool Copy()
		{
			return CopyPasteBehaviour.Copy();
		}

		public bool Paste()
		{
			return CopyPasteBehaviour.Paste();
		}

		public void DeleteSelection()
		{
			CopyPasteBehaviour.DeleteSelection();
		}

		/// <summary>
		/// Returns null-terminated HTML. An empty stored value gives "&lt;HTML&gt;&lt;/HTML&gt;"
		/// plus '\0'; otherwise the live DOM from the root element is preferred, and the stored
		/// string is used only when the DOM is not reachable.
		/// </summary>
		public string GetDocumentSource()
		{
			var documentVal = m_documentVal;

			if (string.IsNullOrEmpty(documentVal))
			{
				string emptyDocument = "<HTML></HTML>" + '\0';
				return emptyDocument;
			}
			GeckoWebBrowser browser = this;
			if (browser.Document != null && browser.Document.Body != null && browser.Document.Body.Parent != null)
				documentVal = browser.Document.Body.Parent.OuterHtml;
			return documentVal + '\0';
		}

		public ComposeSettings DefaultComposeSettings { get; private set; }

		public EncodingType DefaultPreamble { get; set; }

		public EncodingType DocumentEncoding { get; set; }

		public HorizontalAlignment SelectionAlignment { get; set; }

		/// <summary>
		/// Reading before the document is complete throws COMException unless in designer mode; the
		/// value itself is only stored and returned.
		/// </summary>
		public Color SelectionBackColor
		{
			get
			{
				if (!m_documentReady && !FirefoxHtmlControlCreator.DesignMode)
				{
					throw new COMException();
				}
				return _selectionBackColor;
			}
			set { _selectionBackColor = value; }
		}

		public bool SelectionBullets { get; set; }

		public Font SelectionFont
		{
			get
			{
				if (Window == null)
				{
					return null;
				}
				if (Window.Selection == null)
				{
					return null;
				}
				if (Window.Selection.AnchorNode == null)
				{
					return null;
				}

				IHTMLSelectionObject selection = HtmlDocument2.GetSelection();
				if (selection == null)
				{
					return null;
				}

				IHTMLTxtRange textSelection;
				// Range creation and text reads run inside an active JS context for the window.
				using (new AutoJSContext(Window, true))
				{
					textSelection = ((IHTMLTxtRange)selection.createRange()).duplicate();
					if (string.IsNullOrEmpty(textSelection.text))
					{
						textSelection.moveStart("character", -1);
					}
					Func<string, IHTMLElement> getElement = x => GetElementAncestorOfTextRange(textSelection, x);
					var fontStyle = FontStyle.Regular;
					foreach (var ancestorElement in new[] { "B", "I" }.Select(getElement).Where(ancestorElement => ancestorElement != null))
					{
						switch (ancestorElement.tagName.ToLowerInvariant())
						{
							case "b":
								fontStyle |= FontStyle.Bold;
								break;

							case "i":
								fontStyle |= FontStyle.Italic;
								break;

							// Only "B" and "I" are searched, so only those two cases can arrive
							// here.
							default:
								throw new NotImplementedException();
						}
					}

					// Builds a styled copy of the control's font only when at least one style was
					// found.
					return fontStyle == FontStyle.Regular ? null : new Font(this.Font, fontStyle);
				}
			}
			set
			{
			}
		}

		public Color SelectionForeColor
		{
			get
			{
				if (!m_documentReady && !FirefoxHtmlControlCreator.DesignMode)
				{
					throw new COMException();
				}
				return _selectionForeColor;
			}
			set { _selectionForeColor = value; }
		}

		public bool SelectionNumbering { get; set; }

		public double Zoom {
			get => _zoom;
			set
			{
				// Zoom changes are ignored until a document body exists, so _zoom keeps its old
				// value.
				if (HtmlDocument2 == null || HtmlDocument2.GetBody() == null)
				{
					return;
				}
				// Clamps the value: 0.01 becomes 0.05, 25 becomes 20, and 1.5 stays 1.5.
				_zoom = Math.Min(Math.Max(0.05, value), 20);
				// Written with the invariant culture so the CSS value always uses a dot, for
				// example "1.5" and not "1,5".
				HtmlDocument2.GetBody().style.SetAttribute("zoom", _zoom.ToString(CultureInfo.InvariantCulture), 0);
			}
		}

		public string ContentType
		{
			get => _contentType;
			set => _contentType = value;
		}

		/// <summary>
		/// Prints the loaded document by loading a copy of it into a hidden editor and
		/// printing that once it is ready. Print preview is not supported.
		/// </summary>
		/// <param name="bPreview">Requests a print preview, which is not supported</param>
		/// <param name="finishedPrinting">Called when printing has finished</param>
		public void Print(bool bPreview, Action finishedPrinting = null)
		{
			// A preview request is only logged; printing goes ahead as usual.
			if (bPreview)
			{
				Trace.TraceError("Print preview is not yet implemented in Firefox Adaptor.");
			}

			// Although it can't hurt to make this protected in other ways,
			// it's important that the method call to Print always happen
			// on the UI thread.
			ProgressUtils.InvokeLaterOnUIThread(() =>
			{
				// The HTML is read inside the UI-thread callback, so it reflects the document at
				// that moment.
				var r = GetGeckoDocument();
				if (IsDisposed || r == null || r.Body == null)
				{
					return;
				}

				var documentVal = r.Body.Parent.OuterHtml;

				// clear cached print window
				if (_cachedPrintWindow != null && !_cachedPrintWindow.IsDisposed)
				{
					_cachedPrintWindow.Dispose();
				}

				// A fresh hidden editor with the same options prints a copy, so the visible
				// editor's view and selection stay as they are.
				_cachedPrintWindow = new FirefoxHtmlEditor(m_adaptorOptions);

				_cachedPrintWindow.Parent = this;
				_cachedPrintWindow.ReadyStateChanged += (sender, args) =>
				{
					// ReadyStateChanged also fires for "loading" and "interactive"; printing waits
					// for "complete".
					if (!_cachedPrintWindow.IsReady)
					{
						return;
					}

					// onload method
					var @interface = Xpcom.QueryInterface<nsIWebBrowserPrint>(_cachedPrintWindow.Window.Content);
					var printSettingsService = Xpcom.GetService<nsIPrintSettingsService>("@mozilla.org/gfx/printsettings-service;1");
					var printSettings = printSettingsService.GetGlobalPrintSettingsAttribute();
					// The global print settings are changed to include background colours and
					// images.
					printSettings.SetPrintBGColorsAttribute(true);
					printSettings.SetPrintBGImagesAttribute(true);

					// suppress the header text on the right.
					using (var nsstrRight = new nsAString(string.Empty)) printSettings.SetHeaderStrRightAttribute(nsstrRight);

					// Errors from printing are swallowed. The print window is detached in finally,
					// but it stays cached until the next print or Dispose.
					try
					{
						Gecko.nsIWebProgressListener nsIWebProgressListener = new PrintProgressListener(finishedPrinting);
						@interface.Print(printSettings, nsIWebProgressListener);
					}
					catch
					{
					}
					finally
					{
						if (_cachedPrintWindow != null)
							_cachedPrintWindow.Parent = null;
					}
					Marshal.ReleaseComObject(printSettingsService);
				};
				// The document is stored first, so when CreateControl makes the handle,
				// OnHandleCreated loads it.
				_cachedPrintWindow?.LoadDocument(documentVal);
				_cachedPrintWindow?.CreateControl();

			} );
		}

		/// <summary>
		/// Returns the caret or selection position in screen coordinates, or Point.Empty without a
		/// selection. A collapsed caret with the interline position flag set and not at offsets 0/0
		/// sits at the start of the next line, so the point moves to x = 0 below the range: a rect
		/// at (120, 40) with height 18 gives (0, 58) before conversion.
		/// </summary>
		public Point SelectionScreenLocation
		{
			get
			{
				if (Window == null || Window.Selection == null)
					return Point.Empty;

				GeckoRange range = Window.Selection.GetSafeRange();
				if (range is null)
					return Point.Empty;
				var selectionPrivate = Window.Selection.DomSelection as nsISelectionPrivate;
				if (selectionPrivate is null || !range.Collapsed || !selectionPrivate.GetInterlinePositionAttribute() || (range.StartOffset == 0 && range.EndOffset == 0))
				{
					return PointToScreen(range.BoundingClientRect.Location);
				}
				Point newPoint = range.BoundingClientRect.Location;
				newPoint.X = 0;
				newPoint.Y += range.BoundingClientRect.Height;
				return PointToScreen(newPoint);
			}
		}

		/// <summary>
		/// Returns 0 without a selection. For a non-collapsed selection a collapsed clone gives the
		/// height at its start without changing the real selection.
		/// </summary>
		public int LineHeight
		{
			get
			{
				if (Window == null || Window.Selection == null)
					return 0;

				GeckoRange range = Window.Selection.GetSafeRange();
				if (range is null)
					return 0;

				if (range.Collapsed)
					return range.BoundingClientRect.Height;

				GeckoRange clonedRange = range.CloneRange();
				clonedRange.Collapse(true);

				return clonedRange.BoundingClientRect.Height;
			}
		}

		public bool AcceptsTab { get; set; }

		/// <summary>
		/// Created on first use and kept for the editor's lifetime.
		/// </summary>
		public IDocHTML DocumentHTML => m_docHtml ?? (m_docHtml = new DocHTMLAdaptor(this));

		/// <summary>
		/// Starts at the range's own parent element and climbs, matching tag names
		/// case-insensitively; returns null when no ancestor matches.
		/// </summary>
		private IHTMLElement GetElementAncestorOfTextRange(IHTMLTxtRange tr, params string[] elementTags)
		{
			IHTMLElement element = tr.parentElement();
			while (element != null)
			{
				if (elementTags.Any(elementTag => element.tagName.ToLowerInvariant() == elementTag.ToLowerInvariant()))
				{
					return element;
				}
				element = element.parentElement;
			}
			return null;
		}

		/// <summary>
		/// Text and other non-element nodes are judged by their parent element. With no element
		/// from GetFirstContentEditableElement the node is not editable; otherwise it is editable
		/// unless that element's ContentEditable is "false".
		/// </summary>
		protected internal bool IsNodeEditable(GeckoNode startNode)
		{
			if (startNode == null)
			{
				return false;
			}

			GeckoHtmlElement element;
			if (startNode is GeckoHtmlElement)
			{
				element = (GeckoHtmlElement)startNode;
			}
			else
			{
				element = (GeckoHtmlElement)startNode.ParentElement;
			}

			var ancestor = element.GetFirstContentEditableElement();
			if (ancestor == null)
			{
				return false;
			}

			return ancestor.ContentEditable != "false";
		}

		/// <summary>
		/// If the text insertion point is within a stretch of non-whitespace characters,
		/// expand it to a full word by setting the selection range to the word boundaries,
		/// and return the text insertion point's original location. Otherwise, return -1.
		/// </summary>
		/// <returns>The offset of the start of the range, or -1.</returns>
		private int ExpandToWordBoundaryIfIPInWord()
		{
			var offset = -1;
			if (Window == null || Window.Selection == null)
			{
				return offset;
			}

			GeckoSelection selection = Window.Selection;
			var selectionDetails = GetSelectionDetails();
			if (selectionDetails.DoesSelectionRangeExist())
			{
				return offset;
			}

			GeckoRange range = selection.GetSafeRange();
			if (range is null)
			{
				return offset;
			}

			GeckoNode startNode = range.StartContainer;
			if (startNode.NodeType != Gecko.NodeType.Text)
			{
				return offset;
			}

			string text = startNode.TextContent;
			var rangeOffset = (int)range.StartOffset;
			// At a node edge the neighbouring text node decides; any offset outside 0..length
			// returns -1.
			if (rangeOffset <= 0 || rangeOffset >= text.Length)
			{
				if (rangeOffset == text.Length)
				{
					GeckoNode nextTextNode = startNode.GetDocumentOrderNextTextNode();
					if (nextTextNode == null || char.IsWhiteSpace(nextTextNode.TextContent.FirstOrDefault()))
					{
						return offset;
					}
				}
				else if (rangeOffset == 0)
				{
					GeckoNode previousTextNode = startNode.GetDocumentOrderPreviousTextNode();
					if (previousTextNode == null || char.IsWhiteSpace(previousTextNode.TextContent.LastOrDefault()))
					{
						return offset;
					}
				}
				else
				{
					return offset;
				}
			}

			if (rangeOffset != 0 && rangeOffset != text.Length)
			{
				// Inside the node both characters next to the caret must be non-whitespace.
				if (char.IsWhiteSpace(text[rangeOffset - 1]) || char.IsWhiteSpace(text[rangeOffset]))
				{
					return offset;
				}
			}

			// The anchor offset is kept so the caller can put the caret back after formatting the
			// word.
			offset = this.GetAnchorOffset();

			selection.StartBatchChanges();
			var domSelection = selection.DomSelection as nsISelection;
			using (var stMove = new nsAString("move"))
			using (var stBackward = new nsAString("backward"))
			using (var stWord = new nsAString("word"))
			{
				// Moving back one word and then extending forward one word selects the word around
				// the caret.
				domSelection.Modify(stMove, stBackward, stWord);
			}
			using (var stExtend = new nsAString("extend"))
			using (var stForward = new nsAString("forward"))
			using (var stWord = new nsAString("word"))
			{
				domSelection.Modify(stExtend, stForward, stWord);
			}
			return offset;
		}

		/// <summary>
		/// Formats the word around a bare caret: the caret is expanded to the word, bold is
		/// applied, and the caret returns to its old offset before the batch started in
		/// ExpandToWordBoundaryIfIPInWord is ended.
		/// </summary>
		public bool SetSelectionBold()
		{
			// special case crash work around for Linux (Mono)
			if (!m_documentReady)
				return false;

			int startOffset = ExpandToWordBoundaryIfIPInWord();

			var result = ExecCommand("bold", false, null);

			if (startOffset != -1)
			{
				this.SetInsertionPoint(startOffset);
				GeckoSelection selection = Window.Selection;

				selection.EndBatchChanges();
			}

			return result;
		}

		/// <summary>
		/// Same steps as SetSelectionBold, using the "italic" command.
		/// </summary>
		public bool SetSelectionItalic()
		{
			// special case crash work around for Linux (Mono)
			if (!m_documentReady)
				return false;

			int startOffset = ExpandToWordBoundaryIfIPInWord();

			var result = ExecCommand("italic", false, null);

			if (startOffset != -1)
			{
				this.SetInsertionPoint(startOffset);
				GeckoSelection selection = Window.Selection;

				selection.EndBatchChanges();
			}

			return result;
		}

		/// <summary>
		/// Not supported here; it always reports false.
		/// </summary>
		public bool SetDefaultFont()
		{
			return false;
		}

		/// <summary>
		/// Without a subscriber no drop is offered.
		/// </summary>
		public DragDropEffects OnDragEntered(DataObject dataObject, Point screenPoint)
		{
			if (DragEntered == null)
			{
				return DragDropEffects.None;
			}
			return DragEntered(dataObject, screenPoint);
		}

		public DragDropEffects OnGetDropType(DataObject dataObject, Point screenPoint)
		{
			if (GetDropType == null)
			{
				return DragDropEffects.None;
			}
			return GetDropType(dataObject, screenPoint);
		}

		/// <summary>
		/// Without a subscriber the drop reports all effects, unlike DragEntered and GetDropType,
		/// which report none.
		/// </summary>
		public DragDropEffects OnDragDropped(DataObject dataObject, Point screenPoint)
		{
			if (DragDropped == null)
			{
				return DragDropEffects.All;
			}
			return DragDropped(dataObject, screenPoint);
		}

		/// <summary>
		/// A drag starts only when a subscriber exists and returns true.
		/// </summary>
		public bool OnDragStarted()
		{
			return DragDropStarted != null && DragDropStarted();
		}

		public void OnDragLeave()
		{
			DragLeaved?.Invoke();
		}

		public void SetupWndProc()
		{
		}

		public void ReleaseWndProc()
		{
		}

		/// <summary>
		/// Disposes the control completely, including the managed resources released in Dispose.
		/// </summary>
		public void Uninitialize()
		{
			Dispose(true);
		}


		public void InvokeUpdateUI(IHTMLElement ae)
		{
			throw new NotImplementedException();
		}

		virtual public void OnBeforePaste(BeforePasteArgs e)
		{
			throw new NotImplementedException();
		}

		virtual public void OnBeforeNavigate(BeforeNavigateEventArgs e)
		{
			throw new NotImplementedException();
		}

		public void ReadyStateChangeActions()
		{
			throw new NotImplementedException();
		}

		public void InvokeHtmlKeyPress(ref IHTMLEventObj eobj)
		{
			throw new NotImplementedException();
		}

		/// <summary>
		/// The cache is cleared first so handlers read a fresh body length; PriorityContentChanged
		/// subscribers run before ContentChanged ones.
		/// </summary>
		public void InvokeContentChanged()
		{
			ClearCachedValues();
			PriorityContentChanged?.Invoke(this, new EventArgs());
			ContentChanged?.Invoke(this, new EventArgs());
		}

		/// <summary>
		/// Counts each DOM change before notifying subscribers, so they already see the new count.
		/// </summary>
		internal void InvokeDomSubtreeModified()
		{
			_modificaitonCount++;
			DOMSubtreeModified(this, EventArgs.Empty);
		}

		/// <summary>
		/// Navigates without LoadInitialDocument and shows the window at once; it relies on
		/// _baseWindow, which OnHandleCreated sets.
		/// </summary>
		public void LoadUrl(string url)
		{
			LoadingDocumentsURL = url;
			base.Navigate(url);
			_baseWindow.SetVisibilityAttribute(true);
		}

		public bool IsScrollBarShown { get; set; }

		/// <summary>
		/// Once the state is "complete" the setter ignores further changes, so stray navigation
		/// events cannot move a finished document back; LoadDocument resets the field directly
		/// without raising the event.
		/// </summary>
		public string ReadyState
		{
			get => m_readyState;
			protected set
			{
				if (IsReady)
				{
					return;
				}
				m_readyState = value;
				// Populate the event arguments with the state.
				ReadyStateChanged?.Invoke(this, new ReadyStateChangedEventArgs(value));
			}
		}

		/// <summary>
		/// True only for the "complete" state set by ChangeReadyStateToCompleteState.
		/// </summary>
		public bool IsReady => ReadyState == "complete";

		public bool IsAutoCompleteEnabled { get; set; }

		public bool IsActiveContentEnabled { get; set; }

		/// <summary>
		/// Follows HtmlDocument2, so it is also false when called off the UI thread.
		/// </summary>
		public bool IsDocumentLoaded => HtmlDocument2 != null;

		public ulong ModificaitonCount => _modificaitonCount;

		#endregion

		#region IPerformAfterPaint

		public Control Control => this;


		/// <summary>
		/// Only one after-paint action is pending at a time.
		/// </summary>
		private PerformAfterPaint _performAfterPaint;
		/// <summary>Runs the action now when the document is ready, else once it has loaded.</summary>
		public void Perform(Action action)
		{
			// When not ready, the action runs once, on the first change to "complete", and the
			// handler then removes itself; if the document never completes it stays subscribed.
			if (IsReady)
			{
				action();
				return;
			}
			ReadyStateChangedHandler whenReady = null;
			whenReady = (s, e) =>
			{
				if (!IsReady)
					return;
				ReadyStateChanged -= whenReady;
				action();
			};
			ReadyStateChanged += whenReady;
		}

		public void PerformAfterPainted(Action action)
		{
			// A new request disposes the pending one, so only the latest action runs.
			_performAfterPaint?.Dispose();
			_performAfterPaint = new PerformAfterPaint(Window, action);
		}

		#endregion

		/// <summary>
		/// Does nothing without a body; otherwise it turns off inline table editing and object
		/// resizing.
		/// </summary>
		public void DisableTableResize()
		{
			GeckoDocument document = GetGeckoDocument();
			if (document == null || document.Body == null)
			{
				return;
			}
			DisableInlineEditing_ErrorMasked();
		}

		/// <summary>
		/// Accepts SendKeys-style modifiers anywhere in the string: ^ for Ctrl, % for Alt and + for
		/// Shift, leaving exactly one character. "^+a" sends Ctrl+Shift+a; "+" alone throws because
		/// only modifiers remain, and "ab" throws NotImplementedException.
		/// </summary>
		public void SendKey(string key)
		{
			bool altKey = false, ctrlKey = false, shiftKey = false;

			if (key.Length == 0)
			{
				throw new ArgumentException("key");
			}

			if (key.Contains("^"))
			{
				ctrlKey = true;
				key = key.Replace("^", string.Empty);
			}

			if (key.Contains("%"))
			{
				altKey = true;
				key = key.Replace("%", string.Empty);
			}

			if (key.Contains("+"))
			{
				shiftKey = true;
				key = key.Replace("+", string.Empty);
			}

			if (key.Length == 0)
			{
				throw new ArgumentException("key only contains modifiers");
			}

			if (key.Length > 1)
			{
				throw new NotImplementedException();
			}
			try
			{
				SendKeyEvent("keypress", key[0].ToString(), altKey, ctrlKey, shiftKey);
			}
			catch (COMException e)
			{
				// COM failures while sending keys are logged instead of thrown.
				Trace.TraceError("FB37901 - SendKeyEvent produced COMException {0}", e);
			}

		}

		/// <summary>
		/// Builds a KeyboardEvent in the page and has Gecko's text input processor send a keydown
		/// and a keyup for it. Backslashes are escaped before quotes so the key fits a
		/// single-quoted JS literal; in the other order the backslash added for a quote would be
		/// doubled. A quote key ' becomes \'.
		/// </summary>
		private void SendKeyEvent(string type, string key, bool alt, bool ctrl, bool shift)
		{
			key = key.Replace(@"\", @"\\");
			key = key.Replace("'", @"\'");

			var jse = Xpcom.CreateInstance<nsITextInputProcessor>("@mozilla.org/text-input-processor;1");
			using (var jsapi = new AutoJSContext(Window, false))
			{
				JsVal ev = jsapi.EvaluateScript("new KeyboardEvent('', { key: '" + key + "', code: '', keyCode: 0, ctrlKey : " +
												(ctrl ? "true" : "false") +
												", shiftKey : " + (shift ? "true" : "false") +
												", altKey : " + (alt ? "true" : "false") + " });");
				// The input transaction is bound to the document's window, so the key events go to
				// this editor's content.
				jse.BeginInputTransaction((mozIDOMWindow)((GeckoDomDocument)base.Document).DefaultView.DomWindow, new TextInputProcessorCallback());
				jse.Keydown((nsIDOMEvent)ev.ToObject(), 0u, 1);
				jse.Keyup((nsIDOMEvent)ev.ToObject(), 0u, 1);
			}

			// The processor came from CreateInstance, so its runtime wrapper is released after
			// use.
			Marshal.ReleaseComObject(jse);
		}

		/// <summary>
		/// Accepts every notification from the text input processor.
		/// </summary>
		public class TextInputProcessorCallback : nsITextInputProcessorCallback
		{
			public bool OnNotify(nsITextInputProcessor aTextInputProcessor, nsITextInputProcessorNotification aNotification)
			{
				return true;
			}
		}

		/// <summary>
		/// Reports the end of a print job through the caller's callback; all other progress
		/// notifications are ignored.
		/// </summary>
		private sealed class PrintProgressListener : nsIWebProgressListener
		{
			private const uint STATE_STOP = 0x10;

			private readonly Action finishedPrinting;

			public PrintProgressListener(Action finishedPrinting)
			{
				this.finishedPrinting = finishedPrinting;
			}

			public void OnStateChange(nsIWebProgress aWebProgress, nsIRequest aRequest, uint aStateFlags, int aStatus)
			{
				// Any state change that has the STATE_STOP bit set counts as the job having
				// finished.
				if ((aStateFlags & STATE_STOP) != 0)
				{
					finishedPrinting?.Invoke();
				}
			}

			public void OnProgressChange(nsIWebProgress aWebProgress, nsIRequest aRequest, int aCurSelfProgress, int aMaxSelfProgress, int aCurTotalProgress, int aMaxTotalProgress)
			{
			}

			public void OnLocationChange(nsIWebProgress aWebProgress, nsIRequest aRequest, nsIURI aLocation, uint aFlags)
			{
			}

			public void OnStatusChange(nsIWebProgress aWebProgress, nsIRequest aRequest, int aStatus, string aMessage)
			{
			}

			public void OnSecurityChange(nsIWebProgress aWebProgress, nsIRequest aRequest, uint aState)
			{
			}
		}

		/// <summary>
		/// The generic XPCOM failure code, the only error that DisableInlineEditing_ErrorMasked
		/// tolerates.
		/// </summary>
		private const int NS_ERROR_FAILURE = unchecked((int)0x80004005);

		[DebuggerNonUserCode]
		private void DisableInlineEditing_ErrorMasked()
		{
			try
			{
				ExecCommand("enableInLineTableEditing", false, "false");
				ExecCommand("enableObjectResizing", false, "false");
			}
			catch (COMException ex)
			{
				// Only NS_ERROR_FAILURE is swallowed; any other COM error is rethrown.
				if (ex.ErrorCode != NS_ERROR_FAILURE)
				{
					throw;
				}
			}
		}

		/// <summary>
		/// Created once and reused for the editor's lifetime.
		/// </summary>
		public ISelectionDetails GetSelectionDetails()
		{
			return _selectionDetails ?? (_selectionDetails = new SelectionDetails(this));
		}

		/// <summary>
		/// Evaluates the script in the window and returns its string result, or null when there is
		/// no window.
		/// </summary>
		public string ExecuteJavascript(string javascript)
		{
			if (Window == null)
			{
				return null;
			}
			using (var context = new AutoJSContext(Window, false))
			{
				string result;
				context.EvaluateScript(javascript, Window.DomWindow, out result);
				return result;
			}
		}

		/// <summary>
		/// Executes an arbitrary javascript, and return the results as a JSObject Dictionary
		/// </summary>
		/// <param name="js">set an arbitrary javascript to run in the Window context returning a JSObject</param>
		/// <param name="methods">List of methods which expect results to be returned initially as Jsvals but converted into the type specified in the tuple</param>
		public Dictionary<string, object> ExecuteJavascriptThatReturnsJSObject(string js, params Tuple<string, Type>[] methods)
		{
			if (Window == null)
			{
				return null;
			}

			return ExecuteJavascriptThatReturnsJSObject(js, Window.DomWindow, methods);
		}

		public Dictionary<string, object> ExecuteJavascriptThatReturnsJSObject(string js, object thisContext, params Tuple<string, Type>[] methods)
		{
			if (Window == null)
			{
				return null;
			}

			using (var context = new AutoJSContext(Window, false))
			{
				try
				{
					// The script runs in the editor's window with thisContext as its this object.
					var result = context.EvaluateScript(js, Window.DomWindow, (nsISupports)thisContext);

					return ProcessArguments(context, result, methods);
				}
				catch (Exception ex)
				{
					// Failures are logged with at most the first 100 characters of the script, and
					// null is returned.
					ErrorUtils.LogException(ex, "Error calling " + js.Substring(0, Math.Min(100, js.Length)));
					return null;
				}
			}
		}

		/// <summary>
		/// Copies the named properties of a JS object into a dictionary, converting each by the
		/// requested type: string, int, GeckoNode or GeckoElement. Undefined properties are left
		/// out, null ones are stored as null, and other types are not stored. For {start: 4} with
		/// ("start", int) and ("node", GeckoNode) the result holds only "start" = 4.
		/// </summary>
		private Dictionary<string, object> ProcessArguments(AutoJSContext context, JsVal jsVal, Tuple<string, Type>[] methods)
		{
			// A JS null result becomes a null dictionary, and a non-object result throws.
			if (jsVal.IsNull)
			{
				return null;
			}

			if (!jsVal.IsObject)
			{
				throw new ArgumentException(nameof(jsVal));
			}
			var jsObject = new Dictionary<string, object>();

			var obj = SpiderMonkey.JS_ValueToObject(context.ContextPointer, jsVal);
			var intervenors = new Dictionary<string, JsVal>();

			foreach (var jsvalueItem in methods)
			{
				var key = jsvalueItem.Item1;
				// A dotted key such as "a.b" reads object "a" once, cached in intervenors for
				// later keys, and recurses to read "b" from it.
				if (key.Contains("."))
				{
					var index = key.IndexOf(".", StringComparison.Ordinal);
					var tree = key.Substring(0, index);
					if (!intervenors.ContainsKey(tree))
					{
						intervenors[tree] = SpiderMonkey.JS_GetProperty(context.ContextPointer, obj, tree);
					}

					if (intervenors[tree].IsUndefined)
					{
						continue;
					}

					if (intervenors[tree].IsNull)
					{
						jsObject[key] = null;
						continue;
					}

					var treeProp = key.Substring(index + 1);
					var treeVal = ProcessArguments(context, intervenors[tree], new[]
					{
						new Tuple<string, Type>(treeProp, jsvalueItem.Item2)
					});
					if (treeVal.ContainsKey(treeProp))
					{
						jsObject[key] = treeVal[treeProp];
					}
				}

				var jsval = SpiderMonkey.JS_GetProperty(context.ContextPointer, obj, jsvalueItem.Item1);
				if (jsval.IsUndefined)
				{
					continue;
				}

				// A null value is stored as null and ends the step. The type checks below do not
				// run on it.
				if (jsval.IsNull)
				{
					jsObject[key] = null;
					continue;
				}

				if (jsvalueItem.Item2.Name == typeof(string).Name)
				{
					jsObject[key] = jsval.ToString();
					continue;
				}

				if (jsvalueItem.Item2.Name == typeof(int).Name)
				{
					jsObject[key] = jsval.ToInteger();
					continue;
				}

				if (jsvalueItem.Item2.Name == typeof(GeckoNode).Name)
				{
					// GeckoNode.Create is non-public, so reflection is used to wrap the DOM node
					// with the right Gecko node class.
					var methodInfo = typeof(GeckoNode).GetMethod("Create",
						BindingFlags.Static | BindingFlags.NonPublic, Type.DefaultBinder,
						new[] { typeof(mozIDOMWindowProxy), typeof(nsIDOMNode) }, null);

					if (methodInfo == null)
					{
						throw new NotImplementedException("I guess Gecko API has changed");
					}

					var v = (nsIDOMNode)jsval.ToObject<nsIDOMNode>();
					GeckoNode d = v.Wrap(Window.DomWindow, (proxy, domNode) => (GeckoNode)methodInfo.Invoke(null, new object[] { proxy, domNode }));
					jsObject[key] = d;
					continue;
				}

				if (jsvalueItem.Item2.Name == typeof(GeckoElement).Name)
				{
					var v = (nsIDOMElement)jsval.ToObject<nsIDOMElement>();
					// Elements are wrapped through GeckoElement.CreateDomElementWrapper and stored
					// as HTML elements.
					var d = (GeckoHtmlElement)v.Wrap(Window.DomWindow, GeckoElement.CreateDomElementWrapper);
					jsObject[key] = d;
				}
			}
			return jsObject;
		}

		/// <summary>
		/// The scroll is deferred to an idle pass, and failures there are ignored.
		/// </summary>
		public void ScrollIntoViewWithContext(IHTMLTxtRange range, int contextLines)
		{
			// Note, Zorn bug FB 11278 test is not working (probably a timing issue) if this is set to once initial screen is loaded
			// A better way - particularly if only doing this once the document is loaded would be to only scroll to a span marked for scroll
			m_scrollIntoViewWithContextIdleHandler = ProgressUtils.InvokeLaterOnIdle((() => ErrorUtils.IgnoreErrors("Minor problem if scrolling fails",
				() => ScrollIntoViewWithContextInternal(range, 1))), m_scrollIntoViewWithContextIdleHandler);
		}

		public void ScrollSelectionIntoView()
		{
			Window.Selection?.ScrollIntoView(0, true, -1, -1);
		}

		/// <summary>
		/// Not supported here; it always returns an empty string.
		/// </summary>
		public string GetUsedFontFaces()
		{
			return string.Empty;
		}

		/// <summary>
		/// Scrolls the range into view, leaving some lines of context above it.
		/// </summary>
		private void ScrollIntoViewWithContextInternal(IHTMLTxtRange range, int contextLines)
		{
			if (Window == null || Window.DomWindow == null)
			{
				return;
			}

			var rangeAdaptor = (HtmlRangeObjectAdaptor)range;
			if (!rangeAdaptor.RangeExistsInDocument)
			{
				return;
			}

			// The maximum is read before scrolling so the code can tell whether the scroll stopped
			// at the bottom.
			var originalScrollMaxY = Window.ScrollMaxY;
			var metrics = (IHTMLTextRangeMetrics)range;
			var scrollDelta = metrics.offsetTop;

			// Don't scroll if target is already visible
			if (PreventScrollWhenVisible && scrollDelta > 0 && scrollDelta < Height - 75)
			{
				return;
			}

			Window.ScrollBy(0, scrollDelta);

			if (Window.ScrollY < 30)
			{
				Window.ScrollTo(0, 0);
				return;
			}

			var rangeOffset = metrics.offsetTop;

			// A scroll that ended at the bottom while the range is still more than 30 pixels down
			// cannot bring it higher, so the context step is skipped.
			if (Math.Abs(Window.ScrollY - originalScrollMaxY) < 2 && rangeOffset > 30)
			{
				Window.ScrollTo(0, originalScrollMaxY);
				return;
			}
			Window.ScrollByLines(-contextLines - 1);
		}

		/// <summary>
		/// Raises a synthetic HTML event of the given type through the mapper, if one exists.
		/// </summary>
		internal void InvokeHtmlEvent(string type)
		{
			m_eventMapper?.InvokeHtmlEvent(new AdaptorHTMLEventObj
			{
				EventType = type
			});
		}

		#region Workarounds for Firefox keyboard/focus issues on Linux

		/// <summary>
		/// Shared by all editors, so only a change of form triggers the active-content notification
		/// and form activation.
		/// </summary>
		private static Form _lastActiveMdiWindow;

		/// <summary>
		/// On Linux only, and only for a finished, activatable document, it makes the form, the
		/// WinForms control and the X11 input focus agree on this editor. Without a form it just
		/// focuses when the parent has a handle. A changed form first gets the active-content
		/// notification and is activated.
		/// </summary>
		internal void Linux_EnsureFormIsActive()
		{
			if (!Xpcom.IsLinux)
			{
				return;
			}
			if (!IsActivationEnabled)
			{
				return;
			}

			if (!m_documentReady)
			{
				return;
			}

			Form parentForm = FindForm();
			if (parentForm == null)
			{
				if (Parent != null && Parent.IsHandleCreated)
				{
					SetWinformFocus();
					SetX11InputFocus();
				}
				return;
			}

			if (!parentForm.IsHandleCreated)
				return;

			// Keep out of recursion
			if (_inEnsureFormIsActive)
			{
				// Activating the form can lead back here through focus events, so the flag stops
				// re-entry.
				return;
			}
			_inEnsureFormIsActive = true;

			if (!ReferenceEquals(_lastActiveMdiWindow, parentForm))
			{
				_lastActiveMdiWindow = parentForm;

				try
				{
					// PG-1011 - give the parent (where appropriate) - i.e. not for free translation!
					Control parent = parentForm.Parent;

					if (parent == null ||
						!UIFrameworkHelper.FireActiveContentChanged(parentForm, parent))
					{
						Trace.TraceWarning(
							string.Format(
								"Failed to emit OnActiveContentChanged. dp : {0} pf : {1}",
								parent,
								parentForm));
					}
				}
				catch (Exception ex)
				{
					Trace.TraceError(ex.ToString());
				}

				parentForm.Activate();
			}

			SetWinformFocus();
			SetX11InputFocus();
			_inEnsureFormIsActive = false;
		}

		private bool _inEnsureFormIsActive;

		/// <summary>
		/// Records this control with the GTK focus fixer unless it already holds input focus.
		/// </summary>
		private void SetX11InputFocus()
		{
			if (!Xpcom.IsLinux)
			{
				return;
			}
			if (GtkFocusFixerSingleton.HasInputFocus(this))
			{
				return;
			}
			GtkFocusFixerSingleton.Get().RecordInputFocus(this);
		}

		/// <summary>
		/// Gives this control WinForms focus and makes it the container's active control on Linux.
		/// </summary>
		private void SetWinformFocus()
		{
			if (!Xpcom.IsLinux)
			{
				return;
			}

			if (!Focused)
			{
				base.Focus();
			}

			if (GetContainerControl().ActiveControl != this)
			{
				GetContainerControl().ActiveControl = this; // PG-877
			}
		}

		#endregion

		/// <summary>
		/// A click on an image puts a collapsed caret just after the preceding node. A left click
		/// on an image inside a link also raises a simulated BeforeNavigate with the link target.
		/// The browser's default handling and propagation are then stopped. On Linux, open menus
		/// are closed and the form is activated before the base handler runs.
		/// </summary>
		protected override void OnDomMouseDown(DomMouseEventArgs e)
		{
			if (e.Target.CastToGeckoElement() is GeckoImageElement)
			{
				// this selects an image properly:
				// place the selection just after the node preceding the image
				var w = e.Target.CastToGeckoElement().GetDocumentOrderPreviousNode();
				GeckoDocument d = base.Document;
				GeckoRange r = d.CreateRange();
				r.SetStartAfter(w);
				r.SetEndAfter(w);
				GeckoSelection s = Window.Selection;
				s.RemoveAllRanges();
				s.AddRange(r);
				GeckoHtmlElement src = ((GeckoHtmlElement)e.Target.CastToGeckoElement()).Parent;
				if (e.Button == GeckoMouseButton.Left && src is GeckoAnchorElement && SimulateBeforeNaviage)
				{
					var anchor = (GeckoAnchorElement)src;
					m_eventMapper.InvokeBeforeNavigate(anchor.Href,
						HTMLElementAdaptor.CreateElementAdaptor(this, (GeckoHtmlElement)e.Target.CastToGeckoElement()));
				}
				e.PreventDefault();
				e.StopPropagation();
			}

			if (Xpcom.IsLinux)
			{
				Linux_CheckForOpenMenus(e);
				if (WebBrowserFocus != null) // don't use if not installed yet
				{
					_activeControlTracker.Activate(false, false);
				}
				Linux_EnsureFormIsActive();
			}

			base.OnDomMouseDown(e);
		}

		/// <summary>
		/// Double clicks go only to the event mapper; the base handler is not called.
		/// </summary>
		protected override void OnDomDoubleClick(DomMouseEventArgs e)
		{
			m_eventMapper.HandleDomDoubleClick(this, e);
		}

		private void Linux_CheckForOpenMenus(DomMouseEventArgs e)
		{
			if (!Xpcom.IsLinux)
			{
				return;
			}
			FirefoxMenuFixer.CloseAnyOpenContextOrApplicationMenus(this, e);
		}

		/// <summary>
		/// Find and print shortcuts are checked first. On Windows, valid shortcuts go to the
		/// WinForms command key path and Ctrl-C/V/X act as a fallback. Elsewhere, a menu holding
		/// keyboard capture gets the message, Escape closes menus, and shortcuts known to the form
		/// run later on the UI thread while the key is reported as handled.
		/// </summary>
		public bool DoProcessCmdKey(DomKeyEventArgs args, GeckoKeyConverterMode mode)
		{
			var key = new GeckoKeyConverter(Handle, mode, args);
			var msg = key.Message;
			var keyData = key.Keys;

			//These are keys that are significant shortcuts (and trigger paratext events) but don't go
			//to any form menu that I can find, so we create custom handlers.
			if (HandleFind(args))
			{
				return true;
			}
			if (HandlePrint(args))
			{
				return true;
			}

			if (Platform.IsWindows)
			{
				// As a winforms control we want to see anything that may turn up as a shortcut.
				// Only valid shortcuts are passed on, so other keys keep the browser's own handling.
				var cmdFound = ToolStripManager.IsValidShortcut(keyData) && base.ProcessCmdKey(ref msg, keyData);

				return cmdFound || HandleCopyPasteShortCutKeys(args);
			}

			var toolStrip = FirefoxMenuFixer.GetKeyboardCapture();

			if (toolStrip != null && FindForm() != null)
			{
				return toolStrip.PreProcessMessage(ref msg);
			}

			HandleEscape(args);

			if (ToolStripManager.IsValidShortcut(keyData) && WouldProcessCmdKey(keyData))
			{
				// Deferred to the UI thread's queue, while true is returned at once so Gecko does
				// not also act on the key.
				ProgressUtils.InvokeLaterOnUIThread(
					() => { ProcessCmdKey(ref msg, keyData); });
				return true;
			}

			return HandleCopyPasteShortCutKeys(args);
		}

		/// <summary>
		/// Dialog characters such as Alt mnemonics are tried before key preview; both return true
		/// when consumed.
		/// </summary>
		public bool DoProcessKeyPreview(DomKeyEventArgs args, GeckoKeyConverterMode mode)
		{
			var key = new GeckoKeyConverter(Handle, mode, args);
			var msg = key.Message;

			if (ProcessDialogChar((char)args.KeyChar))
			{
				return true;
			}

			if (this.ProcessKeyPreview(ref msg))
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Acts only when Alt is the only modifier. On .NET, after a mnemonic is processed, the
		/// control that now has focus is told to show its focus cues.
		/// </summary>
		protected override bool
			ProcessDialogChar(char charCode)
		{
			if (PtxUtils.UI.Winforms.ControlExtensions.PortableModifierKeys == Keys.Alt)
			{
				var processed = base.ProcessDialogChar(charCode);

				if (!processed)
					return false;

				if (!Platform.IsDotNet)
					return true;

				var windowWithFocus = Control.FromHandle(NativeReplacements.GetFocus());

				if (windowWithFocus != null && windowWithFocus != this)
				{
					// WM_UPDATEUISTATE with UIS_CLEAR | UISF_HIDEFOCUS
					NativeReplacements.SendMessage(windowWithFocus.Handle, 296u, 65538, 0);
				}

				return true;
			}

			return false;
		}

		/// <summary>
		/// With the find dialog enabled, Ctrl+F toggles a search bar at the top of the body. When
		/// opening, the current selection text, trimmed, fills the search field, which gets focus;
		/// a second Ctrl+F removes the bar.
		/// </summary>
		private bool HandleFind(DomKeyEventArgs args)
		{
			if (!EnableFindDialog)
			{
				return false;
			}
			if (args.CtrlKey)
			{
				if (args.KeyChar == 'f' || args.KeyChar == 'F')
				{
					GeckoWebBrowser browser = this;
					using (new AutoJSContext(Window, true))
					{
						// toggle the toolbar div off if it is already displayed
						GeckoElement findDiv = browser.Document.GetElementById("FindOverlay");
						if (findDiv == null)
						{
							// show the toolbar and focus on the input
							string currentTextSelection = null;
							// Reading the selection can fail when there is no range, so the field
							// is then left empty.
							ErrorUtils.IgnoreErrors("Getting selection not critical",
								() =>
								{
									currentTextSelection = Window.Selection.GetRangeAt(0).CloneContents()
										.TextContent;

									return currentTextSelection;
								}, true
								);

							// The overlay markup is prepended by reassigning the whole body HTML,
							// so every existing body node is replaced by a re-parsed copy.
							browser.Document.Body.InnerHtml = @"<div 
                            id=""FindOverlay""
                            class=""finder""
                            style=""position: sticky; top: 0; margin-left: 19px; display: grid; grid-template-columns: 10fr 20px 20px; background-color:white;"">
                                <input 
                                    id=""searchvalue""
                                    type=""text""
                                    style=""margin: 8px 0px 8px 2px;""
                                    onblur=""this.nextElementSibling.focus()"">
                                <input 
                                    type=""image""
                                    src=""data:image/svg+xml;base64,PD94bWwgdmVyc2lvbj0iMS4wIiA/PjwhRE9DVFlQRSBzdmcgIFBVQkxJQyAnLS8vVzNDLy9EVEQgU1ZHIDEuMS8vRU4nICAnaHR0cDovL3d3dy53My5vcmcvR3JhcGhpY3MvU1ZHLzEuMS9EVEQvc3ZnMTEuZHRkJz48c3ZnIGhlaWdodD0iNTEycHgiIGlkPSJMYXllcl8xIiBzdHlsZT0iZW5hYmxlLWJhY2tncm91bmQ6bmV3IDAgMCA1MTIgNTEyOyIgdmVyc2lvbj0iMS4xIiB2aWV3Qm94PSIwIDAgNTEyIDUxMiIgd2lkdGg9IjUxMnB4IiB4bWw6c3BhY2U9InByZXNlcnZlIiB4bWxucz0iaHR0cDovL3d3dy53My5vcmcvMjAwMC9zdmciIHhtbG5zOnhsaW5rPSJodHRwOi8vd3d3LnczLm9yZy8xOTk5L3hsaW5rIj48cG9seWdvbiBwb2ludHM9IjM1MiwxMjguNCAzMTkuNyw5NiAxNjAsMjU2IDE2MCwyNTYgMTYwLDI1NiAzMTkuNyw0MTYgMzUyLDM4My42IDIyNC43LDI1NiAiLz48L3N2Zz4=""
                                    style=""display: inline; top: 5px; width: 20px; height:20px; position: relative; margin: 3px 0px 0px 0px;"" 
                                    onclick=""window.find(document.getElementById('searchvalue').value, false, true, true, false, true); return false;"">
                                <input 
                                    type=""image""
                                    src=""data:image/svg+xml;base64,PD94bWwgdmVyc2lvbj0iMS4wIiA/PjwhRE9DVFlQRSBzdmcgIFBVQkxJQyAnLS8vVzNDLy9EVEQgU1ZHIDEuMS8vRU4nICAnaHR0cDovL3d3dy53My5vcmcvR3JhcGhpY3MvU1ZHLzEuMS9EVEQvc3ZnMTEuZHRkJz48c3ZnIGhlaWdodD0iNTEycHgiIGlkPSJMYXllcl8xIiBzdHlsZT0iZW5hYmxlLWJhY2tncm91bmQ6bmV3IDAgMCA1MTIgNTEyOyIgdmVyc2lvbj0iMS4xIiB2aWV3Qm94PSIwIDAgNTEyIDUxMiIgd2lkdGg9IjUxMnB4IiB4bWw6c3BhY2U9InByZXNlcnZlIiB4bWxucz0iaHR0cDovL3d3dy53My5vcmcvMjAwMC9zdmciIHhtbG5zOnhsaW5rPSJodHRwOi8vd3d3LnczLm9yZy8xOTk5L3hsaW5rIj48cG9seWdvbiBwb2ludHM9IjE2MCwxMjguNCAxOTIuMyw5NiAzNTIsMjU2IDM1MiwyNTYgMzUyLDI1NiAxOTIuMyw0MTYgMTYwLDM4My42IDI4Ny4zLDI1NiAiLz48L3N2Zz4="" 
                                    style=""display: inline; top: 5px; width: 20px; height:20px; position: relative; margin: 3px 0px 0px 0px;""
                                    onclick=""
                                            /* doing a forward window.find while selection is in inputElement doesn't work - so ensure this isn't the case. */
                                            if (document.getElementById('searchvalue').selectionEnd != document.getElementById('searchvalue').selectionStart)
                                            {
                                                document.getElementById('searchvalue').selectionStart = document.getElementById('searchvalue').selectionEnd;
                                                document.getElementById('searchvalue').nextElementSibling.focus();
                                            }
                                            window.find(document.getElementById('searchvalue').value, false, false, true, false, true); return false;
                                    "">
                        </div>" + browser.Document.Body.InnerHtml;

							var input = browser.Document.GetElementById("searchvalue") as GeckoInputElement;
							if (currentTextSelection != null && input != null)
							{
								input.Value = currentTextSelection.Trim();
							}
							input?.Focus();
						}
						else
						{
							browser.Document.Body.RemoveChild(findDiv);
						}
					}
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// With the print dialog enabled, Ctrl+P prints the document; the key is consumed even when
		/// no window exists to print.
		/// </summary>
		private bool HandlePrint(DomKeyEventArgs args)
		{
			if (!EnablePrintDialog)
			{
				return false;
			}
			if (args.CtrlKey)
			{
				if (args.KeyChar == 'p' || args.KeyChar == 'P')
				{
					if (Window != null && Window.DomWindow != null)
					{
						Print(false);
					}
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Letters match in either case. Paste and cut also raise ContentChanged because they
		/// change the document, while copy does not.
		/// </summary>
		public bool HandleCopyPasteShortCutKeys(DomKeyEventArgs args)
		{
			// Ctrl-C (this will be copy)
			if (args.CtrlKey)
			{
				if (args.KeyChar == 'c' || args.KeyChar == 'C')
				{
					Copy();
					return true;
				}
			}

			// Ctrl-V (this will be paste)
			if (args.CtrlKey)
			{
				if (args.KeyChar == 'v' || args.KeyChar == 'V')
				{
					Paste();
					InvokeContentChanged();
					return true;
				}
			}

			// Ctrl-X (this will be cut)
			if (args.CtrlKey)
			{
				if (args.KeyChar == 'x' || args.KeyChar == 'X')
				{
					Cut();
					InvokeContentChanged();
					return true;
				}
			}

			return false;
		}

		/// <summary>
		/// Escape reported with no character closes any open menus; the key is not consumed.
		/// </summary>
		private static void HandleEscape(DomKeyEventArgs args)
		{
			if (args.KeyCode == 27 && args.KeyChar == 0) // Escape key
			{
				FirefoxMenuFixer.CloseOpenMenus();
			}
		}

		/// <summary>
		/// Always true off Linux. On Linux it asks the form's non-public shortcutHelper field,
		/// through reflection, whether the keys are a shortcut or accelerator; a missing field or
		/// method gives false.
		/// </summary>
		private bool WouldProcessCmdKey(Keys keyData)
		{
			if (!Platform.IsLinux)
				return true;

			var parentControl = FindForm();
			var field = parentControl?.GetType().GetField("shortcutHelper", BindingFlags.Instance | BindingFlags.NonPublic);

			var shortcutHelper = field != null ? field.GetValue(parentControl) : null;
			var method = shortcutHelper?.GetType().GetMethod("ShortCutExists", new Type[] { typeof(Keys) });
			var mnemonicMethod = shortcutHelper?.GetType().GetMethod("AcceleratorExists", new Type[] { typeof(Keys) });

			return (bool?)(method?.Invoke(shortcutHelper, new object[] { keyData })) == true ||
				   (bool?)(mnemonicMethod?.Invoke(shortcutHelper, new object[] { keyData })) == true;
		}

		/// <summary>
		/// Losing focus deactivates Gecko, except on Linux. Gaining focus activates the tracker on
		/// other platforms and, on Linux, activates the form when WParam is non-zero. The base
		/// procedure always runs afterwards.
		/// </summary>
		protected override void WndProc(ref Message m)
		{
			switch (m.Msg)
			{
				case PLATFORM_WINDOW_NOT_IN_FOCUS:
					// PG-29, when we lose focus, we must ask Gecko to deactivate
					if (IsActivationEnabled && !Xpcom.IsLinux)
					{
						var factory = WebBrowserFocus;
						factory?.Deactivate();
					}
					break;

				case PLATFORM_WINDOW_ACTIVATED:
					if (IsActivationEnabled)
					{
						if (Xpcom.IsLinux)
						{
							if (m.WParam != IntPtr.Zero)
							{
								Linux_EnsureFormIsActive();
							}
						}
						else
						{
							var factory = WebBrowserFocus;
							if (factory != null)
							{
								_activeControlTracker?.Activate(false, false);
							}
						}
					}
					break;

				default:
					break;
			}

			base.WndProc(ref m);
		}

		private const int PLATFORM_WINDOW_NOT_IN_FOCUS = 0x0008; // WM_KILLFOCUS
		private const int PLATFORM_WINDOW_ACTIVATED = 0x0007; // WM_SETFOCUS

		/// <summary>
		/// Undoes the last change if the editor can undo.
		/// </summary>
		public void Undo(int i)
		{
			// CanUndo fills both flags; one step is undone only when both come back true, and
			// nothing happens without an editor.
			var backward = false;
			var forward = false;
			Editor?.CanUndo(ref backward, ref forward);
			if (backward && forward)
			{
				Editor.Undo(1);
			}
		}

		/// <summary>
		/// Keys each script by the Base64 MD5 of its UTF-8 text, so the same script runs only once
		/// per loaded document; LoadInitialDocument clears the list.
		/// </summary>
		public void PreloadJavascript(string js)
		{
			var md5hash = Convert.ToBase64String(System.Security.Cryptography.MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(js)));
			if (_alreadyCompiledJs.Contains(md5hash))
			{
				return;
			}
			_alreadyCompiledJs.Add(md5hash);
			ExecuteJavascript(js);
		}

		/// <summary>
		/// The caller owns and must dispose the returned context.
		/// </summary>
		public IDisposable CreateJSContext()
		{
			return new AutoJSContext(Window, true);
		}

		/// <summary>
		/// Replaces the CSS text of the first style sheet only; nothing changes without a document
		/// or style sheets. The index is a boxed object because Item takes it by reference.
		/// </summary>
		public void ChangeCss(string newCss)
		{
			object selectedSheetIndex = 0;
			if (HtmlDocument2 == null)
			{
				return;
			}

			IHTMLStyleSheetsCollection styleSheets = HtmlDocument2.GetStyleSheets();
			if (styleSheets == null || styleSheets.length == 0)
			{
				return;
			}

			var sheet = styleSheets.Item(ref selectedSheetIndex) as IHTMLStyleSheet;
			sheet?.SetCssText(newCss);
		}

		/// <summary>
		/// Explicit implementation forwarding to the browser's own message listener method.
		/// </summary>
		void IHtmlEditorAdaptor.AddMessageEventListener(string eventLabel, Action<string> action)
		{
			AddMessageEventListener(eventLabel, action);
		}

		void IHtmlEditorAdaptor.RemoveMessageEventListener(string eventLabel)
		{
			RemoveMessageEventListener(eventLabel);
		}
	}
}
