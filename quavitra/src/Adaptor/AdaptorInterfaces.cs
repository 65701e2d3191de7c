using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using quavitra;

namespace Adaptor
{
	/// <summary>What an HTML editor offers to the controls that host it.</summary>
	public interface IHtmlEditorAdaptor
	{
		Control Control { get; }

		IDocHTML DocumentHTML { get; }

		IHTMLDocument2 HtmlDocument2 { get; }

		bool IsDocumentLoaded { get; }

		bool IsDesignMode { get; set; }

		bool IsActivationEnabled { get; set; }

		bool IsActiveContentEnabled { get; set; }

		bool IsScrollBarShown { get; set; }

		event HtmlEventHandler HtmlEvent;

		event ReadyStateChangedHandler ReadyStateChanged;

		string GetDocumentSource();

		ISelectionDetails GetSelectionDetails();

		string ExecuteJavascript(string javascript);

		Dictionary<string, object> ExecuteJavascriptThatReturnsJSObject(string js, params Tuple<string, Type>[] methods);

		void SetEditDesigner(IHTMLEditDesigner designer);

		void AddMessageEventListener(string eventLabel, Action<string> action);

		void RemoveMessageEventListener(string eventLabel);
	}

	/// <summary>The events an HTML editor raises in the browser object model's terms.</summary>
	public interface IHtmlEditorAdaptorEvents
	{
		event HtmlNavigateEventHandler Navigate;
		event HtmlEventHandler HtmlEvent;
		event ReadyStateChangedHandler ReadyStateChanged;
		event UpdateUIHandler UpdateUI;
		event BeforeShortcutEventHandler BeforeShortcut;
		event BeforePasteHandler BeforePaste;
		event BeforeNavigateEventHandler BeforeNavigate;
		event EventHandler ContentChanged;
		event EventHandler DOMSubtreeModified;
		event DragEnteredHandler DragEntered;
		event GetDropTypeHandler GetDropType;
		event DragDropStartedHandler DragDropStarted;
		event DragLeavedHandler DragLeaved;
		event DragDroppedHandler DragDropped;
	}

	/// <summary>The copy, cut and paste behaviour an editor uses.</summary>
	public interface IHtmlEditorCopyPaste
	{
		event HandledEventHandler BeforeCopy;
		event HandledEventHandler BeforeCut;
		event HandledEventHandler BeforePaste;

		void SetBrowser(FirefoxHtmlEditor browser);

		bool Copy();

		bool Cut();

		bool Paste();

		void DeleteSelection();
	}

	public interface IZoomable
	{
		double Zoom { get; set; }
	}

	/// <summary>The control that hosts an editor: the editor hands it the mouse events it does not handle.</summary>
	public interface IManuallyInvokedEventForwarder
	{
		Form FindForm();

		void InvokeOnMouseDown(MouseEventArgs e);

		void InvokeOnMouseUp(MouseEventArgs e);

		void InvokeOnMouseMove(MouseEventArgs e);

		void InvokeOnDoubleClick();

		void ReportUnhandledException(Exception ex);
	}

	/// <summary>Element lookups on the loaded document.</summary>
	public interface IDocHTML
	{
		IHTMLElement GetElementByID(string id);

		IHTMLElementCollection GetElementsByTagName(string tagName);
	}

	/// <summary>Facts about the selection or insertion point.</summary>
	public interface ISelectionDetails
	{
		bool DoesSelectionOrInsertionPointExist();

		bool DoesSelectionRangeExist();

		bool IsIPBeforeNewLine();

		/// <summary>The element holding the start of the selection; null when there is none.</summary>
		IHTMLElement GetSelectionAnchorElement();

		string GetContextAfterSelection(int length, Func<string, string> fromWordBreakRulesWithin, Func<string, string> thisRoutineFailsForGecko);
	}

	/// <summary>Options of a Gecko-based editor; an option left null keeps its default.</summary>
	public class FirefoxHtmlEditorOptions
	{
		public bool? Debug { get; set; }

		public bool? Graphite { get; set; }

		public bool? SimulatedBeforeNavigate { get; set; }

		public bool? WhiteSpacePreWrap { get; set; }

		public bool? EnableFindDialog { get; set; }

		public bool? EnablePrintDialog { get; set; }

		public IHtmlEditorCopyPaste CopyPasteImplementation { get; set; }

		/// <summary>Takes over every option that <paramref name="other"/> sets; returns this.</summary>
		public FirefoxHtmlEditorOptions ApplyOptions(FirefoxHtmlEditorOptions other)
		{
			if (other == null)
				return this;
			Debug = other.Debug ?? Debug;
			Graphite = other.Graphite ?? Graphite;
			SimulatedBeforeNavigate = other.SimulatedBeforeNavigate ?? SimulatedBeforeNavigate;
			WhiteSpacePreWrap = other.WhiteSpacePreWrap ?? WhiteSpacePreWrap;
			EnableFindDialog = other.EnableFindDialog ?? EnableFindDialog;
			EnablePrintDialog = other.EnablePrintDialog ?? EnablePrintDialog;
			CopyPasteImplementation = other.CopyPasteImplementation ?? CopyPasteImplementation;
			return this;
		}
	}
}
