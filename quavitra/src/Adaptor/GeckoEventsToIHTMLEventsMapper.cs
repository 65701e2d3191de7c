using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Adaptor.GeckoExtensions;
using Gecko;
using Gecko.DOM;
using Gecko.Events;
using quavitra;
using PtxUtils;
using PtxUtils.UI.Winforms;

namespace Adaptor
{
	/// <summary>
	/// Makes an object that watches a Gecko editor control and raises IHTML-named events
	/// that are equivalent.
	/// </summary>
	public class GeckoEventsToIHTMLEventsMapper : IHtmlEditorAdaptorEvents
	{
		private readonly FirefoxHtmlEditor _firefoxHtmlEditor;
		private readonly List<IHTMLEditDesigner> _editDesignerCollection = new List<IHTMLEditDesigner>();
		private NextEventDropper m_nextEventDropper = new NextEventDropper();
		private Keyman9KeyPressEmitterDetection _Keyman9KeyPressEmitterDetection;
		private DelayedLinuxContextMenuEvent _delayedLinuxContextMenuEvent;
		private bool _ignoreMenuKeyUp;

		public GeckoEventsToIHTMLEventsMapper(FirefoxHtmlEditor firefoxHtmlEditor)
		{
			_firefoxHtmlEditor = firefoxHtmlEditor;
			_firefoxHtmlEditor.DomCompositionStart += HandleDomCompositionStart;
			_firefoxHtmlEditor.DomCompositionEnd += HandleDomCompositionEnd;
			_firefoxHtmlEditor.DomContextMenu += HandleDomContextMenu;
			_firefoxHtmlEditor.DomKeyDown += HandleDomKeyDown;
			_firefoxHtmlEditor.DomKeyUp += HandleDomKeyUp;
			_firefoxHtmlEditor.DomKeyPress += HandleDomKeyPress;
			_firefoxHtmlEditor.DomMouseDown += HandleDomMouseDown;
			_firefoxHtmlEditor.DomMouseUp += HandleDomMouseUp;
			_firefoxHtmlEditor.DomMouseScroll += HandleDomMouseScroll;
			_firefoxHtmlEditor.DomClick += HandleDomClick;
			_firefoxHtmlEditor.DomFocus += HandleDomFocus;
			_firefoxHtmlEditor.DomBlur += HandleDomBlur;
			_firefoxHtmlEditor.DomMouseMove += HandleDomMouseMove;
			_firefoxHtmlEditor.DomDoubleClick += HandleDomDoubleClick;
			_firefoxHtmlEditor.DomDrag += HandleDomDrag;
			_firefoxHtmlEditor.DomDragEnd += HandleDomDragEnd;
			_firefoxHtmlEditor.DomDragEnter += HandleDomDragEnter;
			_firefoxHtmlEditor.DomDragLeave += HandleDomDragLeave;
			_firefoxHtmlEditor.DomDragOver += HandleDomDragOver;
			_firefoxHtmlEditor.DomDragStart += HandleDomDragStart;
			_firefoxHtmlEditor.DomDrop += HandleDomDrop;
			// When before-navigate is simulated from click events, the engine's Navigating event
			// is not hooked, so the two paths never both raise BeforeNavigate for one navigation.
			if (!_firefoxHtmlEditor.SimulateBeforeNaviage)
			{
				_firefoxHtmlEditor.Navigating += HandleNavigating;
			}
			// Keypress events built by the Keyman detector go through DoEvent, so they get the
			// same dropper and designer steps as real keypresses.
			_Keyman9KeyPressEmitterDetection = new Keyman9KeyPressEmitterDetection(_firefoxHtmlEditor, (e, c) => DoEvent(new AdaptorHTMLEventObj { keyCode = c, EventType = "keypress" }, e));
		}

		/// <summary>
		/// Only on Linux can this return false: when the form that owns the editor is disabled,
		/// input events are cancelled here. Everywhere else, and whenever any link in the chain is
		/// null, input stays enabled.
		/// </summary>
		private bool EnableGecko
		{
			get
			{
				if (!Gecko.Xpcom.IsLinux)
				{
					return true;
				}
				if (_firefoxHtmlEditor == null)
				{
					return true;
				}
				if (_firefoxHtmlEditor.AdaptorBackReference == null)
				{
					return true;
				}
				var parentForm = _firefoxHtmlEditor.AdaptorBackReference.FindForm();
				return parentForm == null || parentForm.Enabled;
			}
		}

		/// <summary>
		/// Prevents navigating away from the "current page" (page loaded via LoadDocument())
		/// </summary>
		private void HandleNavigating(object sender, GeckoNavigatingEventArgs geckoNavigatingEventArgs)
		{
			try
			{
				var target = ((FirefoxHtmlEditor)sender).LoadingDocumentsURL;
				if (target == "about:memory")
					return; // Allow user control over opening about:memory
				// A null Uri, or one that matches the document being loaded in any of its three
				// string forms, is allowed through without raising BeforeNavigate, so loading our
				// own page never asks listeners.
				if (geckoNavigatingEventArgs.Uri == null || target == geckoNavigatingEventArgs.Uri.AbsoluteUri
					|| target == geckoNavigatingEventArgs.Uri.ToString()
					|| target == geckoNavigatingEventArgs.Uri.LocalPath)
				{
					// This bug hit us around firefox5. See: https://sourceforge.net/tracker/index.php?func=detail&aid=3242301&group_id=96589&atid=615430
					// Why does LoadDocument() fire events for about:blank#blocked instead of just loading the darn thing?
					return;
				}
				// Before the editor is ready, every other navigation is cancelled outright,
				// without asking any listener.
				if (!((FirefoxHtmlEditor)sender).IsReady)
				{
					geckoNavigatingEventArgs.Cancel = true;
					return;
				}
				// navigation is only "before" if there's an actual destination to use
				geckoNavigatingEventArgs.Cancel = InvokeBeforeNavigate(geckoNavigatingEventArgs.Uri.AbsoluteUri, null) || !geckoNavigatingEventArgs.Uri.IsFile;
			}
			catch (Exception ex)
			{
				_firefoxHtmlEditor?.AdaptorBackReference?.ReportUnhandledException(ex);
				Trace.TraceError("Error in HandleNavigating: {0}", ex);
			}
		}

		public void SetEditDesigner(IHTMLEditDesigner ds)
		{
			if (!_editDesignerCollection.Contains(ds))
			{
				_editDesignerCollection.Add(ds);
			}
		}

		public void ClearEditDesigners()
		{
			_editDesignerCollection.Clear();
		}

		#region Handle Events

		/// <summary>
		/// The order is fixed: the dropper may swallow the event first; keydown then offers
		/// accelerators before PreHandle; listeners run; the dropper learns the outcome; the Post
		/// hooks run last. Any designer returning 0 marks the engine event handled.
		/// </summary>
		private void DoEvent(AdaptorHTMLEventObj htmlEventObj, DomEventArgs geckoEvent)
		{
			if (m_nextEventDropper.BeforeEvent(htmlEventObj))
			{
				geckoEvent.Handled = true;
				return;
			}

			if (htmlEventObj.EventType == "keydown")
			{
				CallTranslateAcceleratorOnEditDesigners(htmlEventObj, geckoEvent);
				if (geckoEvent.Handled)
				{
					// Tells the dropper that this keydown was consumed as an accelerator, so it
					// can drop the event that follows from the same keystroke.
					m_nextEventDropper.KeyDownWasHandledByAccelerator(htmlEventObj);
				}
			}

			CallPreHandleEventOnEditDesigners(htmlEventObj, geckoEvent);
			InvokeHtmlEvent(htmlEventObj);
			m_nextEventDropper.AfterEvent(htmlEventObj, geckoEvent);
			CallPostHandleEventOnEditDesigners(htmlEventObj, geckoEvent);
			CallPostEditorEventNotifyOnEditDesigners(htmlEventObj, geckoEvent);
		}
		private void CallPreHandleEventOnEditDesigners(AdaptorHTMLEventObj htmlEventObj, DomEventArgs geckoEvent)
		{
			// Any() stops at the first designer that returns 0, so later designers are not called
			// for that step.
			if (_editDesignerCollection.Any(list => list.PreHandleEvent(0, htmlEventObj) == 0))
			{
				geckoEvent.Handled = true;
			}
		}

		private void CallPostHandleEventOnEditDesigners(AdaptorHTMLEventObj htmlEventObj, DomEventArgs geckoEvent)
		{
			if (_editDesignerCollection.Any(list => list.PostHandleEvent(0, htmlEventObj) == 0))
			{
				geckoEvent.Handled = true;
			}
		}

		private void CallPostEditorEventNotifyOnEditDesigners(AdaptorHTMLEventObj htmlEventObj, DomEventArgs geckoEvent)
		{
			if (_editDesignerCollection.Any(list => list.PostEditorEventNotify(0, htmlEventObj) == 0))
			{
				geckoEvent.Handled = true;
			}
		}

		private void CallTranslateAcceleratorOnEditDesigners(AdaptorHTMLEventObj htmlEventObj, DomEventArgs geckoEvent)
		{
			if (_editDesignerCollection.Any(list => list.TranslateAccelerator(0, htmlEventObj) == 0))
			{
				geckoEvent.Handled = true;
			}
		}

		/// <summary>
		/// Maps to the IHTML button mask: left 1, right 2, middle 4. Any other button throws, and
		/// the handler's catch reports and rethrows it.
		/// </summary>
		private static int ConvertGeckoButtonValueToIHTMLEventObjButtonValue(GeckoMouseButton button)
		{
			switch (button)
			{
				case GeckoMouseButton.Left:
					return 1;
				case GeckoMouseButton.Right:
					return 2;
				case GeckoMouseButton.Middle:
					return 4;
				default:
					throw new NotImplementedException(string.Format("Unexpected button value {0}", button));
			}
		}

		private static void ConvertMouseCoords(DomMouseEventArgs e, AdaptorHTMLEventObj htmlEventObj)
		{
			htmlEventObj.ScreenX = e.ScreenX;
			htmlEventObj.ScreenY = e.ScreenY;
			htmlEventObj.ClientX = e.ClientX;
			htmlEventObj.ClientY = e.ClientY;
		}

		private static void ConvertModifierKeys(DomMouseEventArgs e, AdaptorHTMLEventObj htmlEventObj)
		{
			htmlEventObj.AltKey = e.AltKey;
			htmlEventObj.CtrlKey = e.CtrlKey;
			htmlEventObj.ShiftKey = e.ShiftKey;
		}

		/// <summary>
		/// SrcElement stays null when there is no target or the document body is gone.
		/// </summary>
		private void SetSrcElement(DomEventArgs e, AdaptorHTMLEventObj htmlEventObj)
		{
			// It started raising exception when the window lost connection to the session
			// (because the Body was lost, and Document is gone).
			if (e.Target != null && _firefoxHtmlEditor.Document.Body != null)
			{
				htmlEventObj.SrcElement = HTMLElementAdaptor.CreateElementAdaptor(
					_firefoxHtmlEditor, (GeckoHtmlElement)e.Target.CastToGeckoElement());
			}
		}
		private static void ConvertModifierKeys(DomKeyEventArgs e, AdaptorHTMLEventObj htmlEventObj)
		{
			htmlEventObj.AltKey = e.AltKey;
			htmlEventObj.CtrlKey = e.CtrlKey;
			htmlEventObj.ShiftKey = e.ShiftKey;
		}

		private static MouseButtons ConvertGeckoButtonValueToMouseButtonsValue(GeckoMouseButton button)
		{
			switch (button)
			{
				case GeckoMouseButton.Left:
					return MouseButtons.Left;
				case GeckoMouseButton.Right:
					return MouseButtons.Right;
				case GeckoMouseButton.Middle:
					return MouseButtons.Middle;
				default:
					throw new NotImplementedException(string.Format("Unexpected button value {0}", button));
			}
		}

		#endregion

		/// <returns><c>true</c> if event was canceled</returns>
		private bool CancelEventIfDisabled(DomEventArgs arg)
		{
			if (!EnableGecko)
			{
				arg.StopPropagation();
				arg.PreventDefault();
				return true;
			}
			return false;
		}

		[SuppressMessage("Gendarme.Rules.Exceptions", "DoNotSwallowErrorsCatchingNonSpecificExceptionsRule",
			Justification="The Xpcom COM object calling code may throw random COM exceptions that we can't do anything about.")]
		[DebuggerNonUserCode]
		private static DataObject CreateDataObject(nsISupports window, DomDragEventArgs arg)
		{
			// The DataObject needs a non-null initial value; a failed or empty read leaves it
			// holding the empty string.
			var dataObject = new DataObject(string.Empty); // can't set this to null in .NET (get NRE in Set)
			using (var data = new nsAString())
			{
				data.SetData("Text");
				// Only the COM error with this HRESULT is ignored while reading the drag text; any
				// other error propagates.
				ErrorUtils.IgnoreCOMException(() =>
				{
					var text = new Gecko.WebIDL.DataTransfer((mozIDOMWindowProxy)window, (nsISupports)arg.GetDataTransfer()).GetData("Text");
					if (!string.IsNullOrEmpty(text))
						dataObject.SetText(text);
				}, unchecked((int)0x80530012));
			}
			return dataObject;
		}

		/// <summary>
		/// Work around Firefox editor which deletes forward instead of backward (LT-15470).
		/// So copy it (partially) from OnKeyDown().
		/// Should be fixed in http://forum.geckofx.org/index.php?topic=1697.0
		/// and fix merged into Firefox 18 http://www.geckofx.org/viewtopic.php?id=1932&p=1.
		/// </summary>
		private void WorkaroundFirefoxDeleteKeyBug(DomKeyEventArgs e)
		{
			GeckoSelection selection = _firefoxHtmlEditor.Window.Selection;
			if (!selection.IsCollapsed)
				return;
			if (!_firefoxHtmlEditor.IsNodeEditable(selection.AnchorNode))
				return;
			if (selection.AnchorNode.IsTextNode() && selection.AnchorOffset < selection.AnchorNode.GetNodeLength())
				return;
			GeckoNode nextNode;
			if (!(selection.AnchorNode is GeckoHtmlElement) || selection.AnchorOffset == 0)
				nextNode = selection.AnchorNode.GetDocumentOrderNextNode();
			else
			{
				var start = (GeckoHtmlElement)selection.AnchorNode;
				// AnchorOffset in an element counts child nodes, so the node just before the caret
				// is child AnchorOffset - 1. Offset 0 takes the branch above.
				GeckoNode n = start.ChildNodes[(uint)selection.AnchorOffset - 1];
				nextNode = n.GetDocumentOrderNextNode();
			}
			if (nextNode == null)
				return;
			if (_firefoxHtmlEditor.IsNodeEditable(nextNode))
				return;
			if (!_firefoxHtmlEditor.IsNodeEditable(nextNode.ParentNode))
				return;
			// Plugin is not editable (at least in Firefox; actually Gecko does not even
			// generate the key event for some reason).
			// Select and delete it.
			nextNode.ParentElement.RemoveChild(nextNode);
			// The node is removed directly through the DOM, so content listeners are told here.
			_firefoxHtmlEditor.InvokeContentChanged();
			e.PreventDefault();
		}

		/// <summary>
		/// Work around for Geckofx bug #3332578.  Make moving over the text clean for ZWNJ and ZWJ chars.
		/// </summary>
		private void WorkaroundFirefoxZWNJAndZWJBehaviour(DomKeyEventArgs e, bool left)
		{
			GeckoSelection selection = _firefoxHtmlEditor.Window.Selection;
			if (!selection.IsCollapsed)
				return;
			if (!_firefoxHtmlEditor.IsNodeEditable(selection.AnchorNode))
				return;
			if (!selection.AnchorNode.IsTextNode())
				return;
			var node = selection.AnchorNode;
			int offset = selection.AnchorOffset;
			var text = node.TextContent;
			var textLen = node.TextContent.Length;
			var direction = ((GeckoHtmlElement)node.ParentElement).ComputedStyle.GetPropertyValue("direction");
			// Based on the PUA bug affecting RtoL texts, we swap left and right here
			// Re: https://bugzilla.mozilla.org/show_bug.cgi?id=1211481
			if (!String.IsNullOrEmpty(direction) && direction.ToLowerInvariant().Contains("rtl"))
			{
				// Inside right-to-left text the arrow direction is inverted before the
				// neighbouring character is chosen.
				left = !left;
			}
			if (left)
			{
				if (offset < 1)
					return;
				char c = text[offset - 1];
				if (AdjustOffsetForHiddenChars(c, selection, node, offset - 1))
				{
					e.PreventDefault();
					return;
				}
			}
			else
			{
				// Looks at the character just after the caret; for example, in "ab" with the caret
				// at 0 it checks 'a', and at the end of the text it does nothing.
				if (offset >= textLen)
					return;
				char c = text[offset];
				if (AdjustOffsetForHiddenChars(c, selection, node, offset + 1))
					e.PreventDefault();
			}
		}

		private bool AdjustOffsetForHiddenChars(char c, GeckoSelection selection, GeckoNode node, int offset)
		{
			if (c == '\x200C' || c == '\x200D')
			{
				GeckoRange range = selection.GetSafeRange().CloneRange();
				if (range == null)
					return false;
				range = SplitTextNodeAndSetOffset(range, node, offset);
				selection.RemoveAllRanges();
				selection.AddRange(range);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Splits the text node at offset. The head goes into a new node inserted before it, and
		/// the caret collapses at the end of that new node. For example, "abc" split at 1 gives "a"
		/// | "bc" with the caret after "a".
		/// </summary>
		private GeckoRange SplitTextNodeAndSetOffset(GeckoRange range, GeckoNode node, int offset)
		{
			GeckoNode n = _firefoxHtmlEditor.Document.CreateTextNode(node.TextContent.Substring(0, offset));
			node.TextContent = node.TextContent.Substring(offset);
			node.ParentElement.InsertBefore(n, node);
			range.SetEnd(n, (uint)offset);
			range.SetStart(n, (uint)offset);
			return range;
		}

		/// <summary>
		/// Work around for Gecko bug (GeckoFx bug #?  Geckofx bug #253?)  Selecting whole words with double-click.
		/// </summary>
		internal void WorkaroundFirefoxDoubleClickTextSelectionBug()
		{
			GeckoSelection selection = _firefoxHtmlEditor.Window.Selection;
			if (selection.IsCollapsed)
				return;
			if (!selection.AnchorNode.IsTextNode() && !selection.FocusNode.IsTextNode())
			{
				return;
			}

			GeckoNode anchorNode = selection.AnchorNode;
			GeckoNode focusNode = selection.FocusNode;
			GeckoRange range = selection.GetSafeRange();
			if (range == null)
				return;
			GeckoNode selectionTextNode = anchorNode;
			int startOffset = (int)range.StartOffset;
			int endOffset = (int)range.EndOffset;
			if (!anchorNode.Equals(focusNode))
			{
				// What a mess!  The damn double-click often selects adjoining text nodes
				// but sets the start/end offsets wrongly, perhaps because the two nodes
				// are touching without a space.
				if (selection.AnchorOffset == anchorNode.GetNodeLength() && focusNode.IsTextNode()
					&& Equals(anchorNode.GetDocumentOrderNextTextNode(), focusNode))
				{
					selectionTextNode = focusNode;
					startOffset = 0;
				}
				else if (selection.AnchorOffset == anchorNode.GetNodeLength())
				{
					// The anchor sits at the end of its node, so word extension is done in the
					// next text node from its start; if there is none, the method returns at the
					// null check below.
					selectionTextNode = anchorNode.GetDocumentOrderNextTextNode();
					startOffset = 0;
				}
				else if (focusNode.IsTextNode() && selection.FocusOffset != 0)
				{
					// Too complicated to extend.
					return;
				}
				else
				{
					endOffset = selectionTextNode.GetNodeLength();
				}
			}
			if (selectionTextNode == null)
				return;

			// Extend the start and end offsets of the range.
			string nodeTextContent = selectionTextNode.TextContent;
			var newStartOffset = ExtendStartOffset(startOffset, nodeTextContent);
			var newEndOffset = ExtendEndOffset(endOffset, nodeTextContent);

			// Set the extended range values.
			if (newStartOffset != range.StartOffset && newStartOffset >= 0 && newStartOffset <= nodeTextContent.Length)
			{
				ErrorUtils.IgnoreErrors("Setting start for range is not critical", () =>
					range.SetStart(selectionTextNode, (uint) newStartOffset));
			}
			if (newEndOffset != range.EndOffset && newEndOffset >= 0 && newEndOffset <= nodeTextContent.Length)
			{
				ErrorUtils.IgnoreErrors("Setting end for range is not critical", () =>
					range.SetEnd(selectionTextNode, (uint) newEndOffset));
			}
		}

		/// <summary>
		/// Moves left while the previous character is word-forming. For example, "hello world" with
		/// start 8 becomes 6.
		/// </summary>
		private int ExtendStartOffset(int startOffset, string nodeTextContent)
		{
			// Words can't start beyond the end of the nodeTextContent, so limit the start to the end of the nodeTextContent.
			if (startOffset >= nodeTextContent.Length)
				startOffset = nodeTextContent.Length;

			while (startOffset > 0 && IsWordForming(nodeTextContent, startOffset - 1))
				startOffset--;
			return startOffset;
		}

		/// <summary>
		/// Moves right over word-forming characters, then takes in one trailing whitespace. For
		/// example, "hello world" with end 2 becomes 6, the space included. An end at or past the
		/// length returns the length.
		/// </summary>
		private int ExtendEndOffset(int endOffset, string nodeTextContent)
		{
			// Words can't end beyond the end of the nodeTextContent, so return the length of the nodeTextContent string in that case.
			if (endOffset >= nodeTextContent.Length)
				return nodeTextContent.Length;

			while (endOffset <= nodeTextContent.Length - 1 && !(endOffset != 0 && char.IsWhiteSpace(nodeTextContent, endOffset - 1)) && IsWordForming(nodeTextContent, endOffset))
				endOffset++;

			// If we reached whitespace at the end of a stream of word forming and its not the first whitespace character move forward 1 position to include the whitespace in the selection.
			if (endOffset <= nodeTextContent.Length - 1 && (endOffset == 0 || !char.IsWhiteSpace(nodeTextContent, endOffset - 1)) && char.IsWhiteSpace(nodeTextContent, endOffset))
				endOffset++;

			return endOffset;
		}

		/// <summary>
		/// Letters, modifier symbols and modifier letters, combining marks (non-spacing and
		/// spacing) and the apostrophe count as part of a word.
		/// </summary>
		private bool IsWordForming(string nodeTextContent, int offset)
		{
			if (Char.IsLetter(nodeTextContent, offset))
				return true;
			var unicodeCategory = Char.GetUnicodeCategory(nodeTextContent[offset]);
			// Technically, we need to worrying about more unicode category types, but let's not for now.
			if (unicodeCategory == System.Globalization.UnicodeCategory.ModifierSymbol ||
				unicodeCategory == System.Globalization.UnicodeCategory.ModifierLetter ||
				unicodeCategory == System.Globalization.UnicodeCategory.NonSpacingMark ||
				unicodeCategory == System.Globalization.UnicodeCategory.SpacingCombiningMark || // Keyman gets here
				nodeTextContent[offset] == '\'')
			{
				return true;
			}
			return false;
		}

		#region Handle DomEvents

		// Handle DomEvents and generate EventObj events for various Editor events.
		#region Composition Events
		private void HandleDomCompositionStart(object sender, DomEventArgs e)
		{
			try
			{
				// Recorded before DoEvent so the Keyman detector sees the composition state before
				// any listener runs.
				_Keyman9KeyPressEmitterDetection.RecordCompositionStart(e);
				DoEvent(new AdaptorHTMLEventObj { EventType = "startComposition" }, e);
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}

		private void HandleDomCompositionEnd(object sender, DomEventArgs e)
		{
			try
			{
				_Keyman9KeyPressEmitterDetection.RecordCompositionEnd(e);
				DoEvent(new AdaptorHTMLEventObj { EventType = "endComposition" }, e);
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}
		#endregion

		#region Mouse Events
		private void HandleDomMouseDown(object sender, DomMouseEventArgs e)
		{
			try
			{
				if (CancelEventIfDisabled(e))
				{
					return;
				}

				var application = _firefoxHtmlEditor;
				var htmlEventObj = new AdaptorHTMLEventObj { EventType = "mousedown" };
				SetSrcElement(e, htmlEventObj);
				htmlEventObj.Button = ConvertGeckoButtonValueToIHTMLEventObjButtonValue(e.Button);
				ConvertMouseCoords(e, htmlEventObj);
				ConvertModifierKeys(e, htmlEventObj);
				DoEvent(htmlEventObj, e);
				// The WinForms MouseDown is raised only when no designer or listener marked the
				// event handled; the same rule holds for MouseUp and MouseMove.
				if (!e.Handled && application.AdaptorBackReference != null)
				{
					var wfea = new MouseEventArgs(ConvertGeckoButtonValueToMouseButtonsValue(e.Button),
						0, e.ClientX, e.ClientY, 0);
					application.AdaptorBackReference.InvokeOnMouseDown(wfea);
				}
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}

		private void HandleDomMouseUp(object sender, DomMouseEventArgs e)
		{
			try
			{
				if (CancelEventIfDisabled(e))
				{
					return;
				}
				var application = _firefoxHtmlEditor;
				var htmlEventObj = new AdaptorHTMLEventObj { EventType = "mouseup" };
				SetSrcElement(e, htmlEventObj);
				htmlEventObj.Button = ConvertGeckoButtonValueToIHTMLEventObjButtonValue(e.Button);
				ConvertMouseCoords(e, htmlEventObj);
				ConvertModifierKeys(e, htmlEventObj);
				DoEvent(htmlEventObj, e);
				// Handling LinuxContextMenuEvent differently due to a bug in XulRunner
				if (_delayedLinuxContextMenuEvent != null)
				{
					_delayedLinuxContextMenuEvent.Run();
					_delayedLinuxContextMenuEvent = null;
				}
				if (!e.Handled && application.AdaptorBackReference != null)
				{
					var mouseEventArgs = new MouseEventArgs(ConvertGeckoButtonValueToMouseButtonsValue(e.Button),
						0, e.ClientX, e.ClientY, 0);
					application.AdaptorBackReference.InvokeOnMouseUp(mouseEventArgs);
				}
				// When this option is on, shift + right-button release also opens the context menu
				// through the normal context-menu path.
				if (application.SimulateShiftRightClickContextMenu && e.ShiftKey && e.Button == GeckoMouseButton.Right)
					HandleDomContextMenu(sender, e);
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}

		private void HandleDomMouseScroll(object sender, DomMouseEventArgs e)
		{
			try
			{
				var geckoElement = e?.Target?.CastToGeckoElement();
				if (geckoElement?.ParentElement?.IsSelectElement() == true)
				{
					// do not track wheel scrolling over the drop-down of a ComboBox, ComboBox.Select method
					// won't fire event SelectedIndexChanged otherwise
					return;
				}
				// Scales the engine's scroll detail by -40, so a detail of 3 gives a wheel delta
				// of -120. Only PreHandle and the listeners run here; the dropper and the Post
				// hooks are skipped.
				var delta = -(e.Detail * 40);
				var htmlEventObj = new AdaptorHtmlEventObj4(delta);
				ConvertModifierKeys(e, htmlEventObj);
				ConvertMouseCoords(e, htmlEventObj);
				CallPreHandleEventOnEditDesigners(htmlEventObj, e);
				InvokeHtmlEvent(htmlEventObj);
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}
		#endregion

		#region KeyEvent handlers

		private void HandleDomKeyUp(object sender, DomKeyEventArgs e)
		{
			try
			{
				if (CancelEventIfDisabled(e))
				{
					return;
				}
				// Swallows the Alt key-up once after Alt was used as a modifier in a chord, then
				// clears the flag.
				if (_ignoreMenuKeyUp && e.KeyCode == 18u /*VK_MENU*/)
				{
					e.PreventDefault();
					_ignoreMenuKeyUp = false;
					return;
				}
				// When the sender is not a Control, execution continues into normal key-up
				// handling, with default already prevented.
				if (e.CtrlKey && !e.AltKey && !e.ShiftKey && e.KeyCode == 115u /*VK_F4*/)
				{
					// prevent closing browser window with CTRL+F4 in VirtualKeyboard
					e.PreventDefault();
					var control = sender as Control;
					if (control != null)
					{
						control.FindForm()?.Close();
						return;
					}
				}
				if (_firefoxHtmlEditor.DoProcessKeyPreview(e, GeckoKeyConverterMode.KeyUp))
				{
					e.PreventDefault();
					return;
				}
				var htmlEventObj = new AdaptorHTMLEventObj
				{
					keyCode = (int)GeckoKeyConverter.FirefoxVKtoWinVK(e.KeyCode)
				};
				// Keys that have no Windows virtual-key mapping fall back to the character code.
				if (htmlEventObj.keyCode == 0)
					htmlEventObj.keyCode = (int)e.KeyChar;
				htmlEventObj.EventType = "keyup";
				ConvertModifierKeys(e, htmlEventObj);
				DoEvent(htmlEventObj, e);
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}

		private void HandleDomKeyDown(object sender, DomKeyEventArgs e)
		{
			try
			{
				if (CancelEventIfDisabled(e))
				{
					return;
				}

				// Sets the flag when another key is pressed while Alt is held, so that the later
				// Alt key-up is dropped. It is only ever cleared in HandleDomKeyUp.
				if ((ControlExtensions.PortableModifierKeys & Keys.Alt) != 0)
					_ignoreMenuKeyUp |= e.KeyCode != 18u;	// VK_MENU
				if (e.KeyCode == 46u)
					WorkaroundFirefoxDeleteKeyBug(e);
				// left-right (37, 39)
				// adjust position for ZWNJ/ZWJ.
				if (e.KeyCode == 37 || e.KeyCode == 39)
					ErrorUtils.IgnoreErrors(
						"Adjustment for ZWJ/ZWNJ has failed, but adjustment is not critical",
						() => WorkaroundFirefoxZWNJAndZWJBehaviour(e, e.KeyCode == 37));
				var htmlEventObj = new AdaptorHTMLEventObj
				{
					keyCode = (int)GeckoKeyConverter.FirefoxVKtoWinVK(e.KeyCode)
				};
				if (htmlEventObj.keyCode == 0)
					htmlEventObj.keyCode = (int)e.KeyChar;
				htmlEventObj.EventType = "keydown";
				ConvertModifierKeys(e, htmlEventObj);

				// When the command key is handled, DoEvent and the designers never see this
				// keydown.
				if (_firefoxHtmlEditor.DoProcessCmdKey(e, GeckoKeyConverterMode.KeyDown))
				{
					e.PreventDefault();
					return;
				}

				DoEvent(htmlEventObj, e);
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}

		private void HandleDomKeyPress(object sender, DomKeyEventArgs e)
		{
			try
			{
				if (CancelEventIfDisabled(e))
				{
					return;
				}

				if (_firefoxHtmlEditor.IsDisposed)
				{
					return;
				}

				// Handle Key Preview first.
				if (_firefoxHtmlEditor.DoProcessKeyPreview(e, GeckoKeyConverterMode.KeyPress))
				{
					e.PreventDefault();
					return;
				}

				var htmlEventObj = new AdaptorHTMLEventObj
				{
					keyCode = (int)GeckoKeyConverter.FirefoxVKtoWinVK(e.KeyCode),
					Qualifier = Char.ToString((char) e.KeyChar)
				};
				if (htmlEventObj.keyCode == 0)
					htmlEventObj.keyCode = (int)GeckoKeyConverter.ConvertKeyCharCodeToKeys(e.KeyChar);
				htmlEventObj.EventType = "keypress";
				SetSrcElement(e, htmlEventObj);
				ConvertModifierKeys(e, htmlEventObj);

				// attempt to fix the bug we have opened on bugzilla:
				// https://bugzilla.mozilla.org/show_bug.cgi?id=1071256
				// This issue may or may not be solved in Firefox 34.
				if (m_nextEventDropper.BeforeEvent(htmlEventObj))
				{
					return;
				}

				// The Firefox team decided (in their infinite wisdom) to make mozilla
				// generate key combinations that correspond to accelerators (i.e., Ctrl-C)
				// or SHIFT+HOME keys with keypress events (which generally get ignored)
				// instead of doing what it did before (i.e., sending them to keydown events
				// where we can handle them).  Thus, we need to double-check the key to see
				// if it's a key command before doing anything else with it.
				if (_firefoxHtmlEditor.DoProcessCmdKey(e, GeckoKeyConverterMode.KeyPress))
				{
					// Eat event, since it's handled.
					e.PreventDefault();
					return;
				}

				// Do other common processing.
				DoEvent(htmlEventObj, e);
				// Default handling is cancelled when a designer marked the event handled, or when
				// the editor handled a copy or paste shortcut.
				if (e.Handled || _firefoxHtmlEditor.HandleCopyPasteShortCutKeys(e))
				{
					e.PreventDefault();
				}
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}
		#endregion

		#region Context Menu

		private void HandleDomContextMenu(object sender, DomMouseEventArgs e)
		{
			try
			{
				if (CancelEventIfDisabled(e))
				{
					return;
				}

				var htmlEventObj = new AdaptorHTMLEventObj { EventType = "contextmenu" };
				ConvertModifierKeys(e, htmlEventObj);
				ConvertMouseCoords(e, htmlEventObj);
				SetSrcElement(e, htmlEventObj);
				// Firefox handles mouse events in XUL, and strips us of mouse capture
				// when it gives us a context menu event.  Defer it until we receive the
				// next mouse event.
				if (Platform.IsLinux)
				{
					_delayedLinuxContextMenuEvent = new DelayedLinuxContextMenuEvent(htmlEventObj, e, DoEvent);
				}
				else
				{
					DoEvent(htmlEventObj, e);
				}
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}
		#endregion

		#region FocusEvents
		private void HandleDomFocus(object sender, DomEventArgs e)
		{
			try
			{
				if (CancelEventIfDisabled(e))
				{
					return;
				}
				var htmlEventObj = new AdaptorHTMLEventObj { EventType = "focusin" };
				SetSrcElement(e, htmlEventObj);
				// Focus events go straight to listeners and skip the dropper and the designers.
				// Blur is handled the same way, and it is not cancelled when the form is disabled.
				InvokeHtmlEvent(htmlEventObj);
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}

		private void HandleDomBlur(object sender, DomEventArgs e)
		{
			try
			{
				var htmlEventObj = new AdaptorHTMLEventObj { EventType = "focusout" };
				SetSrcElement(e, htmlEventObj);
				InvokeHtmlEvent(htmlEventObj);
			}
			catch (GeckoException e1)
			{
				Trace.TraceWarning(string.Format("Exception process Blur event {0} {1}",
					 e1.Message, e1));
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}
		#endregion

		#region Click
		/// <remarks>LT-8337 finding double-clicks being reported as clicks.
		/// Avoiding this is not simple, because Firefox generates "click" events
		/// when we would prefer it to generate "mouseup" events.</remarks>
		private void HandleDomClick(object sender, DomEventArgs e)
		{
			try
			{
				if (CancelEventIfDisabled(e))
				{
					return;
				}

				var htmlEventObj = new AdaptorHTMLEventObj { EventType = "click" };
				// Try to avoid multiple click events.
				// attempt to fix the bug we have opened on bugzilla:
				// https://bugzilla.mozilla.org/show_bug.cgi?id=1071256
				// This issue may or may not be solved in Firefox 34
				if (m_nextEventDropper.BeforeEvent(htmlEventObj))
				{
					return;
				}
				bool canceled = false;

				// Left clicks can raise BeforeNavigate for an anchor, for a submit input's form
				// action, or for the nearest ancestor anchor. The click event is still dispatched,
				// and its default is cancelled only when a listener cancels the navigation.
				GeckoHtmlElement target = (GeckoHtmlElement)e.Target.CastToGeckoElement();
				if (_firefoxHtmlEditor.SimulateBeforeNaviage && e.Target != null && target is GeckoAnchorElement
					&& ((DomMouseEventArgs)e).Button == GeckoMouseButton.Left)
				{
					var anchor = target as GeckoAnchorElement;
					string target1 = anchor.Href;
					canceled = InvokeBeforeNavigate(target1, HTMLElementAdaptor.CreateElementAdaptor(_firefoxHtmlEditor, target));
				}
				else if (_firefoxHtmlEditor.SimulateBeforeNaviage && e.Target != null && target is GeckoInputElement
					&& ((DomMouseEventArgs)e).Button == GeckoMouseButton.Left)
				{
					var input = (GeckoInputElement)target;
					if (input.Type.ToLower() == "submit")
					{
						var form = input.Form;
						if (form != null)
							canceled = InvokeBeforeNavigate(form.Action, HTMLElementAdaptor.CreateElementAdaptor(_firefoxHtmlEditor, target));
					}
				}
				else if (_firefoxHtmlEditor.SimulateBeforeNaviage && e.Target != null && !(target is GeckoAnchorElement)
					&& !(target is GeckoImageElement) && ((DomMouseEventArgs)e).Button == GeckoMouseButton.Left)
				{
					GeckoHtmlElement elm = target;
					while (elm != null)
					{
						// Starts from the parent, since the target itself is already known not to
						// be an anchor.
						elm = elm.Parent;
						if (elm is GeckoAnchorElement)
						{
							var parent = elm as GeckoAnchorElement;
							string target1 = parent.Href;
							canceled = InvokeBeforeNavigate(target1, HTMLElementAdaptor.CreateElementAdaptor(_firefoxHtmlEditor, elm));
							break;
						}
					}
				}

				DoEvent(htmlEventObj, e);
				if (canceled)
				{
					// Eat event, since it's handled.
					e.StopPropagation();
					e.PreventDefault();
				}
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}
		#endregion

		#region MouseMove
		private void HandleDomMouseMove(object sender, DomEventArgs e)
		{
			try
			{
				if (CancelEventIfDisabled(e))
				{
					return;
				}

				var application = _firefoxHtmlEditor;
				var htmlEventObj = new AdaptorHTMLEventObj { EventType = "mousemove" };
				SetSrcElement(e, htmlEventObj);
				DoEvent(htmlEventObj, e);
				if (!e.Handled && application.AdaptorBackReference != null)
				{
					var gme = (DomMouseEventArgs) e;
					var wfea = new MouseEventArgs(MouseButtons.None, 0, gme.ClientX, gme.ClientY, 0);
					application.AdaptorBackReference.InvokeOnMouseMove(wfea);
				}
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}
		#endregion

		#region DoubleClick

		internal void HandleDomDoubleClick(object sender, DomEventArgs e)
		{
			try
			{
				if (CancelEventIfDisabled(e))
				{
					return;
				}
				// Runs before OnDoubleClick so the handler sees the selection already widened to
				// whole words. The HTML double-click event is not dispatched.
				WorkaroundFirefoxDoubleClickTextSelectionBug();
				if (_firefoxHtmlEditor.AdaptorBackReference != null)
				{
					_firefoxHtmlEditor.AdaptorBackReference.InvokeOnDoubleClick();
				}
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}
		#endregion

		#region DragDrop
		private void HandleDomDrag(object sender, DomEventArgs e)
		{
			try
			{
				// Drag, drag-end and drag-over are only cancelled when the form is disabled;
				// nothing else is mapped for them.
				CancelEventIfDisabled(e);
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}

		private void HandleDomDragEnd(object sender, DomEventArgs e)
		{
			try
			{
				CancelEventIfDisabled(e);
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}

		private void HandleDomDragEnter(object sender, DomEventArgs e)
		{
			try
			{
				if (CancelEventIfDisabled(e))
				{
					return;
				}
				var evt = (DomDragEventArgs) e;
				var data = CreateDataObject(_firefoxHtmlEditor.Window.DomWindow, evt);
				if (data == null)
					return;
				var effect = _firefoxHtmlEditor.OnDragEntered(data,
					new Point((int) evt.ScreenX, (int) evt.ScreenY));
				if (effect == DragDropEffects.None)
				{
					// Eat event, since it's handled.
					e.StopPropagation();
					// Prevent Gecko from crashing.
					e.PreventDefault();
				}
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}

		private void HandleDomDragLeave(object sender, DomEventArgs e)
		{
			try
			{
				if (CancelEventIfDisabled(e))
				{
					return;
				}
				_firefoxHtmlEditor.OnDragLeave();
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}

		private void HandleDomDragOver(object sender, DomEventArgs e)
		{
			try
			{
				CancelEventIfDisabled(e);
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}

		private void HandleDomDragStart(object sender, DomEventArgs e)
		{
			try
			{
				if (CancelEventIfDisabled(e))
				{
					return;
				}
				if (!_firefoxHtmlEditor.OnDragStarted())
				{
					e.StopPropagation();
					e.PreventDefault();
					return;
				}
				// A drag that is allowed to start is then handled like a drag entering the editor.
				HandleDomDragEnter(sender, e);
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}

		private void HandleDomDrop(object sender, DomEventArgs e)
		{
			try
			{
				if (CancelEventIfDisabled(e))
				{
					return;
				}
				var evt = (DomDragEventArgs) e;
				var data = CreateDataObject(_firefoxHtmlEditor.Window.DomWindow, evt);
				var effect = _firefoxHtmlEditor.OnDragDropped(data,
					new Point((int) evt.ScreenX, (int) evt.ScreenY));
				// Returning None cancels the drop so the engine does not run its own default drop.
				if (effect == DragDropEffects.None)
				{
					// Eat event, since it's handled.
					e.StopPropagation();
					// Prevent Gecko from crashing.
					e.PreventDefault();
				}
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
				throw;
			}
		}
		#endregion
		#endregion // Handle DomEvents

		#region IHtmlEditorEvents Members

		/// <summary>raised when the document navigates. navigation can be canceled
		/// </summary>
		public event HtmlNavigateEventHandler Navigate
		{
			// These events do nothing on add or remove, so subscribers are never called; only
			// HtmlEvent and BeforeNavigate are raised.
			add {}
			remove {}
		}

		public event HtmlEventHandler HtmlEvent;

		/// <summary>raised when the control's readyState changes. "complete" and "loading" are guaranteed notifications</summary>
		public event ReadyStateChangedHandler ReadyStateChanged
		{
			add {}
			remove {}
		}

		/// <summary>raised when the browser's "current selection status" changes.</summary>
		public event UpdateUIHandler UpdateUI
		{
			add {}
			remove {}
		}

		/// <summary>raised when the ParatextHtmlEditor receives a Keyboard accelerator that it doesn't handle</summary>
		public event BeforeShortcutEventHandler BeforeShortcut
		{
			add {}
			remove {}
		}

		public event BeforePasteHandler BeforePaste
		{
			add {}
			remove {}
		}

		/// <summary>Navigates to a new page</summary>
		public event BeforeNavigateEventHandler BeforeNavigate;

		/// <summary>Document content is modified</summary>
		public event EventHandler ContentChanged
		{
			add {}
			remove {}
		}

		public event EventHandler DOMSubtreeModified
		{
			add {}
			remove {}
		}

		/// <summary>User draged over the control</summary>
		public event DragEnteredHandler DragEntered
		{
			add {}
			remove {}
		}

		public event GetDropTypeHandler GetDropType
		{
			add {}
			remove {}
		}

		/// <summary>User started a drag</summary>
		public event DragDropStartedHandler DragDropStarted
		{
			add {}
			remove {}
		}

		/// <summary>User draged away the content</summary>
		public event DragLeavedHandler DragLeaved
		{
			add {}
			remove {}
		}

		public event DragDroppedHandler DragDropped
		{
			add {}
			remove {}
		}
		#endregion


		internal void InvokeHtmlEvent(AdaptorHTMLEventObj e)
		{
			try
			{
				// Listener exceptions are reported, not rethrown, so one failing listener does not
				// end the engine event.
				if (HtmlEvent != null)
					HtmlEvent.Invoke(this, new HtmlEventArgs(e));
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference.ReportUnhandledException(e1);
			}
		}

		internal bool InvokeBeforeNavigate(string target, IHTMLElement srcElement)
		{
			// Starts from the editor's always-cancel setting, which a listener can turn on but
			// never turn off. If a listener throws, that starting value is returned.
			bool cancel = _firefoxHtmlEditor.AlwaysCancelDefaultNavigation;
			try
			{
				if (BeforeNavigate != null)
				{
					var arg = new BeforeNavigateEventArgs(target, srcElement);
					BeforeNavigate.Invoke(this, arg);
					if (arg.Cancel)
						cancel = true;
				}
			}
			catch (Exception e1)
			{
				_firefoxHtmlEditor.AdaptorBackReference?.ReportUnhandledException(e1);
			}

			return cancel;
		}
	}
}
