// Stand-in for the Geckofx embedded browser engine (not served here): the XPCOM entry points, interfaces,
// DOM event arguments and script context that the editor adaptors name. There is no script engine: a
// script evaluates to undefined.
using System;
using System.Drawing;
using Gecko.DOM;

namespace Gecko
{
	public interface nsISupports
	{
	}

	public interface nsIDOMNode : nsISupports
	{
	}

	public interface nsIDOMElement : nsIDOMNode
	{
	}

	public interface nsIDOMDocument : nsIDOMNode
	{
	}

	public interface nsIDOMEvent : nsISupports
	{
	}

	public interface nsIDOMEventListener : nsISupports
	{
		void HandleEvent(nsIDOMEvent e);
	}

	public interface nsIDOMEventTarget : nsISupports
	{
		void AddEventListener(nsAString type, nsIDOMEventListener listener, bool useCapture, bool wantsUntrusted, int argc);

		void RemoveEventListener(nsAString type, nsIDOMEventListener listener, bool useCapture);
	}

	public interface mozIDOMWindowProxy : nsISupports
	{
	}

	public interface mozIDOMWindow : nsISupports
	{
	}

	public interface nsIWebBrowserFocus : nsISupports
	{
		void Activate();

		void Deactivate();
	}

	public interface nsIBaseWindow : nsISupports
	{
		void SetVisibilityAttribute(bool visible);
	}

	public interface nsIDocShell : nsISupports
	{
		uint GetBusyFlagsAttribute();
	}

	public interface nsIEditor : nsISupports
	{
		void CanUndo(ref bool isEnabled, ref bool canUndo);

		void Undo(uint count);
	}

	public interface nsISelection : nsISupports
	{
		void Modify(nsAString alter, nsAString direction, nsAString granularity);
	}

	public interface nsISelectionPrivate : nsISupports
	{
		bool GetInterlinePositionAttribute();
	}

	/// <summary>A window whose content can be printed; the stand-in has no printing service.</summary>
	public interface nsIWebBrowserPrintSource : nsISupports
	{
	}

	public interface nsIWebBrowserPrint : nsISupports
	{
		void Print(nsIPrintSettings settings, nsIWebProgressListener listener);
	}

	public interface nsIPrintSettingsService : nsISupports
	{
		nsIPrintSettings GetGlobalPrintSettingsAttribute();
	}

	public interface nsIPrintSettings : nsISupports
	{
		void SetPrintBGColorsAttribute(bool value);

		void SetPrintBGImagesAttribute(bool value);

		void SetHeaderStrRightAttribute(nsAString value);
	}

	public interface nsIRequest : nsISupports
	{
	}

	public interface nsIURI : nsISupports
	{
	}

	public interface nsIWebProgress : nsISupports
	{
	}

	public interface nsIWebProgressListener : nsISupports
	{
		void OnStateChange(nsIWebProgress aWebProgress, nsIRequest aRequest, uint aStateFlags, int aStatus);

		void OnProgressChange(nsIWebProgress aWebProgress, nsIRequest aRequest, int aCurSelfProgress, int aMaxSelfProgress, int aCurTotalProgress, int aMaxTotalProgress);

		void OnLocationChange(nsIWebProgress aWebProgress, nsIRequest aRequest, nsIURI aLocation, uint aFlags);

		void OnStatusChange(nsIWebProgress aWebProgress, nsIRequest aRequest, int aStatus, string aMessage);

		void OnSecurityChange(nsIWebProgress aWebProgress, nsIRequest aRequest, uint aState);
	}

	public interface nsITextInputProcessorNotification : nsISupports
	{
	}

	public interface nsITextInputProcessorCallback : nsISupports
	{
		bool OnNotify(nsITextInputProcessor aTextInputProcessor, nsITextInputProcessorNotification aNotification);
	}

	public interface nsITextInputProcessor : nsISupports
	{
		bool BeginInputTransaction(mozIDOMWindow window, nsITextInputProcessorCallback callback);

		bool Keydown(nsIDOMEvent keyEvent, uint flags, int argc);

		bool Keyup(nsIDOMEvent keyEvent, uint flags, int argc);
	}

	public interface nsIPromptService : nsISupports
	{
	}

	public static class PromptFactory
	{
		public static Func<nsIPromptService> PromptServiceCreator { get; set; }
	}

	public static class Xpcom
	{
		public static bool IsWindows => Environment.OSVersion.Platform == PlatformID.Win32NT;

		public static bool IsLinux => Environment.OSVersion.Platform == PlatformID.Unix;

		public static bool IsDotNet => Type.GetType("Mono.Runtime") == null;

		/// <summary>The stand-in's objects implement their interfaces directly: this is a cast (null when it fails).</summary>
		public static T QueryInterface<T>(object obj) where T : class => obj as T;

		/// <summary>No XPCOM services or components exist in the stand-in.</summary>
		public static T GetService<T>(string contractId) where T : class
		{
			throw new NotSupportedException("The Gecko stand-in has no service " + contractId);
		}

		public static T CreateInstance<T>(string contractId) where T : class
		{
			throw new NotSupportedException("The Gecko stand-in has no component " + contractId);
		}
	}

	public sealed class nsAString : IDisposable
	{
		private string data;

		public nsAString()
		{
			data = "";
		}

		public nsAString(string value)
		{
			data = value ?? "";
		}

		public void SetData(string value)
		{
			data = value ?? "";
		}

		public override string ToString() => data;

		public void Dispose()
		{
		}
	}

	/// <summary>A script value. Without a script engine every evaluation is undefined.</summary>
	public struct JsVal
	{
		public bool IsUndefined => true;

		public bool IsNull => false;

		public bool IsObject => false;

		public object ToObject() => null;

		public T ToObject<T>() where T : class => null;

		public int ToInteger() => 0;

		public override string ToString() => "undefined";
	}

	public sealed class AutoJSContext : IDisposable
	{
		public AutoJSContext(GeckoWindow window, bool unused)
		{
		}

		/// <summary>
		/// Gecko gives the native context here; this stub gives a zero pointer, so nothing can be
		/// called through it.
		/// </summary>
		public IntPtr ContextPointer => IntPtr.Zero;

		public JsVal EvaluateScript(string script) => new JsVal();

		public JsVal EvaluateScript(string script, mozIDOMWindowProxy window, nsISupports thisObject) => new JsVal();

		/// <summary>Returns false: no script was run, and the result is null.</summary>
		public bool EvaluateScript(string script, mozIDOMWindowProxy window, out string result)
		{
			result = null;
			return false;
		}

		public void Dispose()
		{
		}
	}

	public static class SpiderMonkey
	{
		/// <summary>
		/// SpiderMonkey would convert and read real script values; this stub gives a zero pointer
		/// and undefined for every input.
		/// </summary>
		public static IntPtr JS_ValueToObject(IntPtr context, JsVal value) => IntPtr.Zero;

		public static JsVal JS_GetProperty(IntPtr context, IntPtr obj, string name) => new JsVal();
	}

	public enum GeckoMouseButton
	{
		None = -1,
		Left = 0,
		Middle = 1,
		Right = 2
	}

	/// <summary>The target of a DOM event.</summary>
	public class DomEventTarget
	{
		private readonly GeckoNode node;

		public DomEventTarget(GeckoNode node)
		{
			this.node = node;
		}

		public GeckoElement CastToGeckoElement() => node as GeckoElement;
	}

	public class DomEventArgs : EventArgs
	{
		public DomEventArgs(DomEventTarget target)
		{
			Target = target;
		}

		public DomEventTarget Target { get; }

		public bool Handled { get; set; }

		public bool DefaultPrevented { get; private set; }

		public bool PropagationStopped { get; private set; }

		/// <summary>
		/// Geckofx passes these calls to the engine's DOM event; in this stub they only set the
		/// flags below, and no default action or propagation exists to stop.
		/// </summary>
		public void PreventDefault() => DefaultPrevented = true;

		public void StopPropagation() => PropagationStopped = true;
	}

	public class DomKeyEventArgs : DomEventArgs
	{
		public DomKeyEventArgs(DomEventTarget target, uint keyCode, uint keyChar, bool alt, bool ctrl, bool shift) : base(target)
		{
			KeyCode = keyCode;
			KeyChar = keyChar;
			AltKey = alt;
			CtrlKey = ctrl;
			ShiftKey = shift;
		}

		public uint KeyCode { get; }

		public uint KeyChar { get; }

		public bool AltKey { get; }

		public bool CtrlKey { get; }

		public bool ShiftKey { get; }
	}

	public class DomMouseEventArgs : DomEventArgs
	{
		public DomMouseEventArgs(DomEventTarget target, GeckoMouseButton button, Point client, Point screen) : base(target)
		{
			Button = button;
			ClientX = client.X;
			ClientY = client.Y;
			ScreenX = screen.X;
			ScreenY = screen.Y;
		}

		public GeckoMouseButton Button { get; }

		public int ClientX { get; }

		public int ClientY { get; }

		public int ScreenX { get; }

		public int ScreenY { get; }

		public bool AltKey { get; set; }

		public bool CtrlKey { get; set; }

		public bool ShiftKey { get; set; }

		public int Detail { get; set; }
	}

	public class DomDragEventArgs : DomMouseEventArgs
	{
		private readonly nsISupports dataTransfer;

		public DomDragEventArgs(DomEventTarget target, Point client, Point screen, nsISupports dataTransfer)
			: base(target, GeckoMouseButton.Left, client, screen)
		{
			this.dataTransfer = dataTransfer;
		}

		public nsISupports GetDataTransfer() => dataTransfer;
	}
}

namespace Gecko.Interop
{
	public static class DomNodeExtensions
	{
		/// <summary>Wraps a DOM node with the given factory.</summary>
		public static T Wrap<T>(this nsIDOMNode node, mozIDOMWindowProxy window, Func<mozIDOMWindowProxy, nsIDOMElement, T> wrapper)
		{
			return wrapper(window, (nsIDOMElement)node);
		}

		public static T Wrap<T>(this nsIDOMNode node, mozIDOMWindowProxy window, Func<mozIDOMWindowProxy, nsIDOMNode, T> wrapper)
		{
			return wrapper(window, node);
		}
	}
}

namespace Gecko.WebIDL
{
	/// <summary>The document's command interface. Editing commands need the engine's editor: none is run.</summary>
	public class HTMLDocument
	{
		public HTMLDocument(mozIDOMWindowProxy window, nsISupports document)
		{
		}

		public bool ExecCommand(string command, bool showUI, string value) => false;
	}

	/// <summary>Drag data: a stand-in drag carries a plain text, if any.</summary>
	public class DataTransfer
	{
		private readonly nsISupports data;

		public DataTransfer(mozIDOMWindowProxy window, nsISupports data)
		{
			this.data = data;
		}

		/// <summary>
		/// The format argument is ignored in this stub, unlike the DOM's getData, which gives data
		/// of that format only and an empty string where there is none; here a drag without data
		/// gives null.
		/// </summary>
		public string GetData(string format) => data?.ToString();
	}
}
