using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Paratext.Base.StudyBible;
using Paratext.Base.Themes;
using Adaptor;
using HelpSystem;
using NetLoc;
using quavitra;
using Paratext.Data;
using Paratext.Data.StudyBible;
using Paratext.Data.Themes;
using Paratext.FormattedEditor;
using PtxUtils;
using PtxUtils.Progress;
using Paratext.InternalShared.ScriptureEditor;
using SIL.Scripture;

namespace Paratext.Base.ScriptureEditor.EditHandlers
{
	/// ----------------------------------------------------------------------------------------
	public class StudyBibleEditHandler : BasicEditHandler
	{
		#region Constructor
		/// ------------------------------------------------------------------------------------
		public StudyBibleEditHandler(UsfmSinglePaneControl editorControl, IHtmlEditorAdaptor htmlEditor,
			ScrText scrText, MarkerDropdownEditHandler markerDropdownEditHandler, EditHandlerContext context) :
			base(editorControl, htmlEditor)
		{
			_scrText = scrText;
			_formattedEditorControl = editorControl;
			_markerDropdownEditHandler = markerDropdownEditHandler;
			_context = context;
		}
		#endregion

		#region Data members
		/// ------------------------------------------------------------------------------------
		private ScrText _scrText;
		private UsfmSinglePaneControl _formattedEditorControl;
		private MarkerDropdownEditHandler _markerDropdownEditHandler;
		private EditHandlerContext _context;
		private static ContextMenuStrip _contextMenu;
		private List<AdditionUpdate> _studyBibleAdditionsThatNeedPersisting = new List<AdditionUpdate>();
		private SelectionRestorer _oldSelection;
		/// <summary>
		/// Used for capturing open project properties on the study bible tab from inside basex
		/// </summary>
		public static Action<ScrText> OpenProjectPropertiesOnStudyBibleTab;

		#endregion

		#region Properties
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Determines whether or not this edit handler is taking action on any edits or not
		/// </summary>
		/// ------------------------------------------------------------------------------------
		public bool Enabled { get; set; } = true;
		#endregion

		#region Events
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Event fired just before a project reference link is followed
		/// </summary>
		/// ------------------------------------------------------------------------------------
		public event ReadOnlyEditHandler.ReadonlyEnforcedDelegate BeforeReadOnlyEnforced =
			delegate { };
		#endregion

		#region Overrides
		/// ------------------------------------------------------------------------------------
		public override void Bind()
		{
			_formattedEditorControl.BeforeReformat += editorControl_BeforeReformat;
			_formattedEditorControl.FocusLost += editorControl_LostFocus;
			htmlEditor.HtmlEvent += HtmlEditor_HtmlEvent;
			_formattedEditorControl.LinkClicked += FormattedEditorControlOnLinkClicked;
			_formattedEditorControl.SourceChanged += FormattedEditorControlOnSourceChanged;
		}

		/// <summary>
		/// Removes any disconnect warnings that might be lingering around
		/// </summary>
		private void FormattedEditorControlOnSourceChanged(object sender, EventArgs eventArgs)
		{
			if (!(_formattedEditorControl.Usfm is StudyBibleSourceObject))
				return;

			var source = (StudyBibleSourceObject)_formattedEditorControl.Usfm;
			var modifyItems = source.Additions;
			// Syncing is deferred to the UI thread queue, so it runs after the source change has
			// finished. The additions list is captured now and used later.
			ProgressUtils.InvokeLaterOnUIThread(() =>
				_scrText.StudyBibleOperations.SyncCachedGlobalDisconnects(modifyItems));
		}

		/// <summary>
		/// Simulates a click to the cancel button in the Study Bible item being edited (if any)
		/// </summary>
		private void SimulateCancelClick()
		{
			if (!(_formattedEditorControl.Usfm is StudyBibleSourceObject))
				return;

			StudyBibleSourceObject source = (StudyBibleSourceObject)_formattedEditorControl.Usfm;
			UsfmModify addition = _scrText.StudyBibleOperations.AdditionBeingCut;
			if (addition == null)
				return;

			HandleStudyBibleLinks(_scrText, ref source, _context,
				new LinkClickedEventArgs("cancel?" + addition.Guid.ToString(), null), _formattedEditorControl, _oldSelection, htmlEditor);
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Handles clicks on Study Bible links
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private void FormattedEditorControlOnLinkClicked(object sender, LinkClickedEventArgs linkClickedEventArgs)
		{
			if (linkClickedEventArgs.RawArg == null)
				return;

			var source = _formattedEditorControl.Usfm as StudyBibleSourceObject;
			if (source == null)
				return;

			// Project-reference links first give listeners a chance to block them through
			// BeforeReadOnlyEnforced.
			if (linkClickedEventArgs.RawArg.StartsWith("link:ref:prj:", StringComparison.OrdinalIgnoreCase))
			{
				var eeArgs = new ReadonlyEnforcedEventArgs(true);
				BeforeReadOnlyEnforced(this, eeArgs);
				if (eeArgs.EventBlocked)
					return;
			}
			if (HandleStudyBibleLinks(_scrText, ref source, _context,
				linkClickedEventArgs, _formattedEditorControl, _oldSelection, htmlEditor))
			{
				_formattedEditorControl.Usfm = source;
			}
		}

		// Determins wether the srcElement is a child element of a footnote within a Study Bible addition
		private static bool IsNote(IHTMLElement srcElement)
		{
			IHTMLElement iterator = srcElement;
			while (iterator != null)
			{
				if (iterator.className != null)
				{
					if (iterator.className.Split(' ').Any(x => x.Equals("note")))
					{
						return true;
					}
				}
				iterator = iterator.parentElement;
			}
			return false;
		}

		// Updates collapsed caret selection given anchor element of the link
		private static void UpdateSelectionOnLinkClick(EditHandlerContext context, IHTMLElement srcElement)
		{
			if (srcElement == null)
				return;
			IHTMLTxtRange range = HtmlUtilities.GetSelection(srcElement.document as IHTMLDocument2);
			if (range == null) return;

			// Position at the start of the parent element (the content after the link indicator)
			range.moveToElementText(srcElement.parentElement.parentElement);
			if (!IsNote(srcElement))
			{
				// Selection[0] is 0 here, so moving the end puts it *after* the start
				// Three is used instead of moveEnd("character",1) because space is represented
				// as charCode 160 instead of charCode 32. Therefore a ' ' keypress from the
				// start position will not get overwritten by a second space when the document
				// is reformatted.
				range.collapse(true);
				// Moves three characters past the start of the paragraph's content, which is the
				// grandparent of the link.
				range.move("character", 3);
			}
			else
			{
				// On extended footnotes you want to insert the caret where there is no
				// text selected. For example in this footnote:
				//  text: "the \xo 1:13 \xt on \xt*\xq The kingdom of Heaven ...
				// ... you really don't want to write inside the existing content, it
				// should be added after that.
				range.collapse(true);
				ScriptureSelection scrSel = VerseRefHtmlUtilities.ConvertRangeToScriptureSelection(context.Reference, range);
				int exIndex = scrSel.ContextAfter.IndexOf("\\ex*", StringComparison.Ordinal);
				int efIndex = scrSel.ContextAfter.IndexOf("\\ef*", StringComparison.Ordinal);
				if (exIndex != -1 || efIndex != -1)
					range.move("character", (int)Math.Min((uint)exIndex, (uint)efIndex));
			}

			range.select();
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Updates the study bible source object in response to a url event.
		/// </summary>
		/// <returns>True if the incoming source object has been modified and requires
		/// reformatting.</returns>
		/// ------------------------------------------------------------------------------------
		internal static bool HandleStudyBibleLinks(ScrText scrText, ref StudyBibleSourceObject source,
			EditHandlerContext context,
			LinkClickedEventArgs linkClickedEventArgs, FormattedEditorControl formattedEditorControl = null,
			SelectionRestorer restorer = null, IHtmlEditorAdaptor htmlEditor = null)
		{
			string[] arg = linkClickedEventArgs.RawArg.Split('?');
			// Links need a "option?guid" form; plain http links, and anything without "?", are
			// left to other handlers.
			if (arg.Length < 2 || linkClickedEventArgs.RawArg.StartsWith("http:", StringComparison.OrdinalIgnoreCase))
				return false;

			string option = arg[0];
			// quick and dirty help URL replacement hack
			if (option == "help")
			{
				if (arg[1] == "missingreplace" || arg[1] == "missinghidden" ||
					arg[1] == "missingreplacenote" || arg[1] == "missinghiddennote")
				{
					Form f = formattedEditorControl?.FindForm();
					if (f != null)
						HelpSystemAccess.ShowHelpBrowserWindow(f, "c1c3b6f39d5b");
				}

				return false;
			}

			Guid usfmModifyId;
			if (!Guid.TryParse(arg[1], out usfmModifyId))
			{
				Trace.TraceError("SB Link contains an invalid addition guid: {0}",
					linkClickedEventArgs.RawArg);

				return false;
			}

			var additions = source.Additions;
			var item = FindTargetItem(scrText, usfmModifyId, ref additions);
			if (item == null)
			{
				Trace.TraceError("SB Link references an addition not found in document {0}",
					usfmModifyId);

				return false;
			}

			var updateConnectingTarget = false;

			// Paste and the menu links keep the current caret, because paste restores a saved
			// selection and the menus do not move the caret. Every other link moves the caret next
			// to the clicked addition first.
			if (option != "paste" && option != "footnotemenu" && option != "sidebarmenu")
				UpdateSelectionOnLinkClick(context, linkClickedEventArgs.SrcElement);
			switch (option)
			{
				case "cut":
					scrText.StudyBibleOperations.AdditionBeingCut = item;
					break;
				case "cutreplace":
					// A cut-and-replace turns the addition into a hide of its attachment, a
					// paragraph or a note, and clears its USFM content.
					item.Type = item.Attachment.Type == AttachmentType.Paragraph
						? ModificationType.HideParagraph : ModificationType.HideNote;
					item.SetUsfmContent(null, scrText, item.Attachment.BookNum);
					break;
				case "delete":
				case "unhide":
					item.Deleted = true;
					break;
				case "approve":
					var disconnectedEntry = scrText.StudyBibleOperations.GetCachedDisconnectEntryForUsfmModify(item, false);
					if (disconnectedEntry == null)
					{
						// This should never happen. But, apparently it does. SWOP-1186
						// Generate exception to capture information
						var vRef = item.Attachment.GetVerseRef(scrText);
						StudyBibleUtils.ReportStudyBibleException(scrText.Settings.TranslationInfo.BaseScrText, true, vRef, additions, item,
							"disconnectedEntry not found.");
						// Returns without changes when the disconnect entry is missing, so the
						// source is not rebuilt.
						return false;
					}

					StudyBibleUtilsUI.ApproveDisconnectedEntry(scrText, additions, disconnectedEntry);
					updateConnectingTarget = true;
					break;
				case "cancel":
					// Cancel cut operation
					scrText.StudyBibleOperations.AdditionBeingCut = null;
					(formattedEditorControl as UsfmSinglePaneControl)?.ReformatNow();
					break;
				case "paste":
					if (formattedEditorControl != null)
					{
						// Restore caret so that we can paste where we're expecting to.
						restorer.Restore(htmlEditor);
						formattedEditorControl.Paste();
						// Paste rebuilds the document itself, so false is returned to stop the
						// caller from assigning the source again.
						return false;
					}
					break;
				case "footnotemenu":
					DisplayFullFootnoteMenu(item, scrText, formattedEditorControl, source);
					return false;
				case "sidebarmenu":
					DisplayFullSidebarMenu(item, scrText, formattedEditorControl, source);
					return false;
				default:
					// An unknown option throws, so every link action produced for additions must
					// have a case here.
					throw new NotImplementedException(option);
			}

			// A new source object is built from the possibly copied additions list, because the
			// caller only reformats when Usfm is assigned a new object.
			source = new StudyBibleSourceObject(source.ToString(), additions, source.Pane);
			if (updateConnectingTarget)
				scrText.StudyBibleOperations.SyncCachedGlobalDisconnects(additions);
			return true;
		}

		/// ------------------------------------------------------------------------------------
		public override void Unbind()
		{
			_formattedEditorControl.BeforeReformat -= editorControl_BeforeReformat;
			_formattedEditorControl.FocusLost -= editorControl_LostFocus;
			htmlEditor.HtmlEvent -= HtmlEditor_HtmlEvent;
			_formattedEditorControl.LinkClicked -= FormattedEditorControlOnLinkClicked;
			_formattedEditorControl.SourceChanged -= FormattedEditorControlOnSourceChanged;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// This is pretty drastic, and applies all modify items to the source, whether or not
		/// the user has moved away from the current item. However, it is the perfect way to
		/// ensure the source matches what is on the canvas- as when scrolling around and
		/// using undo/redo it is possible to get into a state where things are out of step.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private void editorControl_LostFocus(object sender, EventArgs eventArgs)
		{
			ApplyDocumentChangesToStudyBibleSourceObject();
		}

		private void editorControl_BeforeReformat(object sender, EventArgs e)
		{
			if (!Enabled)
				return;

			var anchorElement = htmlEditor.GetSelectionDetails().GetSelectionAnchorElement();
			ApplySelectionChangesToSBSource(anchorElement);
		}

		public void ApplySelectionChangesToSBSource(IHTMLElement element)
		{
			if (element == null)
				return;
			// If we detected and sbaddition then ensure changes are applied
			Guid usfmModifyId;
			string content;
			if (StudyBibleUtilsUI.IsEditableElementStudyBibleAddition(element, out usfmModifyId, out content)
				&& usfmModifyId != Guid.Empty)
			{
				// Only add if it's needed
				if (_studyBibleAdditionsThatNeedPersisting.All(x => x.Guid != usfmModifyId))
				{
					_studyBibleAdditionsThatNeedPersisting.Add(new AdditionUpdate(
						AdditionUpdateAction.UpdateFromHtml, usfmModifyId, content));
				}
			}
			ApplyDocumentChangesToStudyBibleSourceObject();
		}

		#endregion

		#region Private methods
		/// ------------------------------------------------------------------------------------
		private static UsfmModify FindTargetItem(ScrText scrText, Guid id,
			ref List<UsfmModify> additions)
		{
			// Deleted additions are skipped here, so a link to one falls back to the
			// StudyBibleOperations lookup.
			var item = additions.FirstOrDefault(x => x.Guid == id && !x.Deleted);
			if (item != null)
				return item;

			// item not found, so try StudyBibleAdditions.
			item = scrText.StudyBibleOperations.FindById(id);
			if (item == null)
				return null;

			// The list is copied before the external item is added, so the caller's source object
			// never sees the addition until a new StudyBibleSourceObject is built from the
			// returned list.
			additions = new List<UsfmModify>(additions); // avoid modifying original usfmSource list
			additions.Add(item);
			return item;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Updates the usfmModify object's UsfmContent if the HTML has changed
		/// </summary>
		/// ------------------------------------------------------------------------------------
		public void ApplyDocumentChangesToStudyBibleSourceObject(Guid? addition = null, string id = null)
		{
			if (!_formattedEditorControl.IsReformatEnabled())
				return;
			if (!(_formattedEditorControl.Usfm is StudyBibleSourceObject))
				return;
			var source = (StudyBibleSourceObject)_formattedEditorControl.Usfm;
			// Without both an addition guid and an element id, the queued updates are applied and
			// the queue is cleared only when something was applied. With both, only that single
			// addition is updated and the queue is left alone.
			if (!addition.HasValue || id == null)
			{
				if (!ApplyDocumentChangesToStudyBibleSourceObjectInternal(_scrText, htmlEditor,
					_studyBibleAdditionsThatNeedPersisting, ref source))
				{
					return;
				}

				_studyBibleAdditionsThatNeedPersisting.Clear();
			}
			else if (!ApplyDocumentChangesToStudyBibleSourceObjectInternal(_scrText, htmlEditor,
				new List<AdditionUpdate>{ new AdditionUpdate(AdditionUpdateAction.UpdateFromHtml, addition.Value, id) }
			, ref source))
			{
				return;
			}

			_formattedEditorControl.Usfm = source;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Updates the specified sourceObject depending on what has changed (indicated by the
		/// value of the studyBibleAdditionsThatNeedPersisting list).
		/// </summary>
		/// <returns>True if the incoming source object has been modified and requires
		/// reformatting.</returns>
		/// ------------------------------------------------------------------------------------
		internal static bool ApplyDocumentChangesToStudyBibleSourceObjectInternal(ScrText scrText,
			IHtmlEditorAdaptor htmlEditor, List<AdditionUpdate> studyBibleAdditionsThatNeedPersisting,
			ref StudyBibleSourceObject sourceObject)
		{
			var sourceObjectAdditions = sourceObject.Additions;
			if (!studyBibleAdditionsThatNeedPersisting.Any())
				return false;

			// The loop runs over a copy, so the list passed in is not changed while it is being
			// iterated.
			var temp = new List<AdditionUpdate>(studyBibleAdditionsThatNeedPersisting);
			foreach (AdditionUpdate adjustment in temp)
			{
				var id = adjustment.Guid;
				var modifyItem = sourceObjectAdditions.FirstOrDefault(x => x.Guid == id);
				// ignore modifications to additions that are already deleted.
				if (modifyItem == null || modifyItem.Deleted)
					continue;

				switch(adjustment.Action)
				{
					// Delete and ReplaceContent updates change the model directly; only
					// UpdateFromHtml updates read their content back from the HTML.
					case (AdditionUpdateAction.Delete):
						{
							modifyItem.Deleted = true;
							continue;
						}
					case (AdditionUpdateAction.ReplaceContent):
						{
							modifyItem.SetUsfmContent(adjustment.NewContent, scrText, modifyItem.Attachment.BookNum);
							continue;
						}
				}

				var element = htmlEditor.DocumentHTML.GetElementByID(adjustment.Guid.ToString())
							  ?? htmlEditor.DocumentHTML.GetElementByID(adjustment.ElementId);
				// An addition whose element is no longer in the HTML, found by neither its guid
				// nor its element id, is taken to have been removed from the page and is marked
				// deleted.
				if (element == null)
				{
					modifyItem.Deleted = true;
					continue;
				}

				var startElement = HtmlUtilities.GetStartPointer(element);
				var startPointer = HtmlUtilities.GetStartPointer(element);
				MARKUP_CONTEXT_TYPE contextType = default(MARKUP_CONTEXT_TYPE);
				IHTMLElement checkElem = null;
				int machar;
				string pNext = null;
				// Walks the pointer right until it enters an element whose class contains
				// "replaced", or leaves the addition's own element. The USFM is read between the
				// start and that point, so replaced text shown inside an addition is not saved.
				do
				{
					machar = -1;
					HtmlUtilities.IMarkupPointer_Right(startPointer, true, ref contextType, ref checkElem, ref machar, ref pNext);
					if (contextType == MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_ExitScope
						&& !string.IsNullOrEmpty(checkElem.id)
						&& (checkElem.id == adjustment.Guid.ToString() || checkElem.id == adjustment.ElementId))
					{
						break;
					}
				}
				while (contextType != MARKUP_CONTEXT_TYPE.CONTEXT_TYPE_EnterScope
						|| string.IsNullOrEmpty(checkElem.className)
						|| !checkElem.className.Contains("replaced"));

				var usfmContent = UsfmHtmlUtilitiesUI.GetUsfmAfter(startElement, startPointer).TrimStart();

				// An attachmentOffset attribute means the element shows one footnote inside a
				// larger addition. The content then goes back at that offset rather than replacing
				// the whole addition.
				var attachmentOffsetObj = element.GetAttribute("attachmentOffset");
				ApplyChangesToUsfmModifyItem(scrText, modifyItem, usfmContent,
					attachmentOffsetObj != null && attachmentOffsetObj != DBNull.Value
					? (int?)int.Parse((string)attachmentOffsetObj) : null);
			}

			sourceObject = new StudyBibleSourceObject(sourceObject.ToString(), sourceObjectAdditions, sourceObject.Pane);
			return true;
		}

		/// ------------------------------------------------------------------------------------
		internal static void ApplyChangesToUsfmModifyItem(ScrText scrText, UsfmModify item, string newUsfmContent, int? attachmentOffset)
		{
			if (item.Type == ModificationType.AddSidebar)
			{
				if (!attachmentOffset.HasValue)
				{
					newUsfmContent = newUsfmContent?.Trim();
					// An empty sidebar deletes the addition and clears its content, instead of
					// saving empty markers.
					if (StudyBibleUtils.IsEmptySidebar(newUsfmContent))
					{
						item.Deleted = true;
						item.SetUsfmContent(string.Empty, scrText, item.Attachment.BookNum);
					}
					else
					{
						// Ensure the sidebar markers are present
						StudyBibleUtils.EnsureSidebarMarkersPresent(ref newUsfmContent);
						item.SetUsfmContent(newUsfmContent, scrText, item.Attachment.BookNum);
					}
				}
				else
				{
					UpdateFootnoteAtAttachmentOffset(scrText, item, newUsfmContent, attachmentOffset);
				}
			}
			else if (item.Type == ModificationType.AddUsfm || item.Type == ModificationType.ReplaceNote)
			{
				var usfmTokens = UsfmToken.Tokenize(scrText.DefaultStylesheet, newUsfmContent);
				// Check for empty content
				if (usfmTokens.Count <= 1)
				{
					item.Deleted = true;
					item.SetUsfmContent(string.Empty, scrText, item.Attachment.BookNum);
				}
				else
				{
					var startMarker = usfmTokens.FirstOrDefault();
					// Content whose first marker has no end marker is left unsaved.
					if (startMarker == null || string.IsNullOrEmpty(startMarker.EndMarker))
						return;

					// Appends the matching end marker when the edited text lost it. For example,
					// "\f + \ft text" becomes "\f + \ft text \f*".
					if (usfmTokens.Last().Marker != startMarker.EndMarker)
						newUsfmContent = newUsfmContent + " \\" + startMarker.EndMarker;
					item.SetUsfmContent(newUsfmContent, scrText, item.Attachment.BookNum);
				}
			}
			else if (item.Type == ModificationType.AddParagraph || item.Type == ModificationType.ReplaceParagraph)
			{
				if (!attachmentOffset.HasValue)
				{
					// Paragraph additions containing only whitespace are deleted rather than kept
					// as empty paragraphs.
					if (string.IsNullOrWhiteSpace(newUsfmContent))
					{
						item.Deleted = true;
						item.SetUsfmContent(string.Empty, scrText, item.Attachment.BookNum);
					}
					else
					{
						item.SetUsfmContent(newUsfmContent, scrText, item.Attachment.BookNum);
					}
				}
				else
				{
					UpdateFootnoteAtAttachmentOffset(scrText, item, newUsfmContent, attachmentOffset);
				}
			}
			else
			{
				throw new NotImplementedException(item.Type.ToString());
			}
		}

		/// ------------------------------------------------------------------------------------
		// Assumes the tag of the footnote can be expressed in less than 3 charaters '\cat'
		internal static void UpdateFootnoteAtAttachmentOffset(ScrText scrText, UsfmModify item, string usfm, int? attachmentOffset)
		{
			var offset = attachmentOffset ?? 0;
			var content = item.UsfmContent;
			// Tokenizes only the first three characters at the offset to find the note's opening
			// marker, so this requires at least three characters after the offset. A marker such
			// as "\cat" longer than that is cut short, and a shorter content makes Substring
			// throw.
			var endFootnoteString = $"\\{UsfmToken.Tokenize(scrText, item.Attachment.BookNum, content.Substring(offset, 3)).First().EndMarker}";
			var checkIndexOfClosingFootnote = content.IndexOf(endFootnoteString, offset, StringComparison.Ordinal);
			if (checkIndexOfClosingFootnote == -1)
				return;
			// String.Replace swaps every occurrence of the old note text, not only the one at the
			// offset. The new text is the edited usfm followed by a space and the closing marker.
			item.SetUsfmContent(content.Replace(content.Substring(offset, checkIndexOfClosingFootnote - offset + endFootnoteString.Length), $"{usfm} {endFootnoteString}"), scrText, item.Attachment.BookNum);
		}

		#endregion

		#region Event responses
		/// ------------------------------------------------------------------------------------
		public override int PreHandleEvent(int inEvtDispId, IHTMLEventObj e)
		{
			if (!Enabled || !(_formattedEditorControl.Usfm is StudyBibleSourceObject))
				return (int)HTMLEventObjConst.S_FALSE;

			// Keypresses and Enter are handled here. Enter outside an addition creates a new
			// paragraph addition and reports the event as handled.
			if (e.EventType == "keypress"
				|| (e.EventType == "keydown" && e.keyCode == 13))
			{
				if (!ReadOnlyEditHandler.IsEditEvent(e))
					return (int)HTMLEventObjConst.S_FALSE;

				Guid usfmModifyId;
				string content;
				var anchorElement = htmlEditor.GetSelectionDetails().GetSelectionAnchorElement();
				if (!StudyBibleUtilsUI.IsEditableElementStudyBibleAddition(anchorElement, out usfmModifyId, out content))
				{
					if (e.keyCode == 13)
						AddNewParagraph();
					return (int)HTMLEventObjConst.S_OK;
				}

				// Each addition is queued at most once; later keystrokes in it reuse the existing
				// entry.
				if (usfmModifyId != Guid.Empty &&
					_studyBibleAdditionsThatNeedPersisting.All(x => x.Guid != usfmModifyId))
				{
					_studyBibleAdditionsThatNeedPersisting.Add(new AdditionUpdate(
						AdditionUpdateAction.UpdateFromHtml, usfmModifyId, content));
				}

				// Cancel ongoing edit if user begins typing text in the current element
				if (ReadOnlyEditHandler.IsEditEvent(e))
				{
					SimulateCancelClick();
				}

				// If backspace or delete, starts the edit without any content, we need to return
				// from this function AFTERWARDS, so we simply ignore the event
				if ((e.keyCode == 8  || e.keyCode == 46) && SuppressBackspaceOrDelete(e.keyCode, usfmModifyId))
				{
					e.CancelBubble = true;
					return (int)HTMLEventObjConst.S_OK;
				}
			}
			// With control key and "a" key
			else if (e.EventType == "keydown" && e.keyCode == 65 && !e.AltKey && e.CtrlKey)
			{
				Guid usfmModifyId;
				string content;
				var anchorElement = htmlEditor.GetSelectionDetails().GetSelectionAnchorElement();
				if (StudyBibleUtilsUI.IsEditableElementStudyBibleAddition(anchorElement, out usfmModifyId, out content))
				{
					var id = GetAdditionElement(anchorElement, usfmModifyId);
					// Ctrl+A selects the whole addition element, except for notes, which fall
					// through to the default handling.
					if (id == null || id.className.Contains(" note "))
						return (int)HTMLEventObjConst.S_FALSE;
					var range = htmlEditor.HtmlDocument2.GetSelection().createRange() as
						HtmlRangeObjectAdaptor;
					if (range != null)
					{
						range.moveToElementText(id);
						range.select();
					}
				}
				return (int)HTMLEventObjConst.S_OK;
			}
			// With (only) the escape key...
			else if (e.EventType == "keydown" && e.keyCode == 27)
			{
				SimulateCancelClick();
			}
			else if (e.EventType == "keydown" && e.keyCode == 46 && AffectedElementIsNoteCaller(true, out var noteGuid, out var embeddedNoteText))
			{
				if (embeddedNoteText == null)
					MarkNoteAsDeleted(noteGuid);
				else
					RemoveNoteContent(noteGuid, embeddedNoteText, true);
				return (int)HTMLEventObjConst.S_OK;
			}
			else if (e.EventType == "keydown" && e.keyCode == 46 && WholeFootnoteSelected(out var guid, out var selectedText))
			{
				// If the whole note cannot be marked deleted, because it is not an extended
				// footnote, only the selected text is removed.
				if (!MarkNoteAsDeleted(guid))
					RemoveNoteContent(guid, selectedText, false);
				return (int)HTMLEventObjConst.S_OK;
			}
			else if (e.EventType == "keydown" && e.keyCode == 8 && AffectedElementIsNoteCaller(false, out var previousNoteGuid, out var previousEmbeddedNoteText))
			{
				if (previousEmbeddedNoteText == null)
					MarkNoteAsDeleted(previousNoteGuid);
				else
					RemoveNoteContent(previousNoteGuid, previousEmbeddedNoteText, true);
				return (int)HTMLEventObjConst.S_OK;
			}
			// With control key and shift key and "y" key
			else if (e.EventType == "keydown" && e.keyCode == 89 && e.ShiftKey && e.CtrlKey && !e.AltKey)
			{
				// Opens full footnote context menu if in an extended footnote
				Guid usfmModifyId;
				string content;
				var srcElement = htmlEditor.GetSelectionDetails().GetSelectionAnchorElement();
				if (StudyBibleUtilsUI.IsEditableElementStudyBibleAddition(srcElement, out usfmModifyId, out content))
				{
					var source = (StudyBibleSourceObject)_formattedEditorControl.Usfm;
					var addition = source.Additions.FirstOrDefault(a => a.Guid == usfmModifyId);
					if (addition != null && StudyBibleUtils.IsUsfmForExtendedFootnote(addition.UsfmContent))
						DisplayContextMenuWithCategory(addition, _scrText, _formattedEditorControl, (StudyBibleSourceObject)_formattedEditorControl.Usfm, isFootnote: true);
					if (addition?.IsSidebar() == true)
						DisplayContextMenuWithCategory(addition, _scrText, _formattedEditorControl, (StudyBibleSourceObject)_formattedEditorControl.Usfm, isFootnote: false);
				}

				// The event is handled even outside an addition, so Ctrl+Shift+Y never reaches the
				// editor.
				e.CancelBubble = true;
				return (int)HTMLEventObjConst.S_OK;
			}
			else if (e.EventType == "keydown")
			{
				if (e.keyCode == 8 || e.keyCode == 46) // backspace or delete
				{
					if (SuppressBackspaceOrDelete(e.keyCode))
					{
						e.CancelBubble = true;
						return (int)HTMLEventObjConst.S_OK;
					}
				}
			}

			return (int)HTMLEventObjConst.S_FALSE;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Determines whether or not a backspace or delete key press should be ignored if it
		/// starts the editing of an addition without any content.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private bool SuppressBackspaceOrDelete(int keyCode, Guid usfmModifyId = default(Guid))
		{
			var sel = _formattedEditorControl.UsfmSelection;
			// A backspace or delete over a non-empty selection is never suppressed.
			if (!string.IsNullOrEmpty(sel.Selection))
				return false;


			if (usfmModifyId == default(Guid))
			{
				var anchorElement = htmlEditor.GetSelectionDetails().GetSelectionAnchorElement();
				string id;
				if (!StudyBibleUtilsUI.IsEditableElementStudyBibleAddition(anchorElement, out usfmModifyId, out id))
					return false;
			}

			StudyBibleSourceObject studyBibleSourceObject;
			var obj = _formattedEditorControl.Usfm;
			if (obj is StudyBibleSourceObject)
				studyBibleSourceObject = (StudyBibleSourceObject)obj;
			else
				return false;

			var addition = studyBibleSourceObject.Additions.Find(a => a.Guid == usfmModifyId);
			if (addition == null)
				return false;

			// An empty addition suppresses both Delete and Backspace.
			if (string.IsNullOrEmpty(addition.UsfmContent))
				return true;

			if (addition.Type != ModificationType.AddParagraph
				&& addition.Type != ModificationType.ReplaceParagraph)
			{
				return false;
			}

			if (keyCode == 8) // backspace
				return sel.After.StartsWith(addition.UsfmContent, StringComparison.Ordinal);

			// Trailing whitespace before the caret is ignored unless the content itself ends with
			// whitespace.
			var textBefore = Char.IsWhiteSpace(addition.UsfmContent.Last()) ? sel.Before :
				sel.Before.TrimEnd();

			return textBefore.EndsWith(addition.UsfmContent, StringComparison.Ordinal);
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Adds a new paragraph attachment at the current selection stealing content if needed
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private void AddNewParagraph()
		{
			var selection = _formattedEditorControl.Selection;
			var newAddition = StudyBibleUtilsUI.CreateNewParagraphAtSelection(_scrText,
				_formattedEditorControl.UsfmSelection, selection);
			if (newAddition == null)
				return;

			// Add new paraIndex element to current additions
			StudyBibleSourceObject studyBibleSourceObject;
			var obj = _formattedEditorControl.Usfm;
			if (obj is StudyBibleSourceObject)
				studyBibleSourceObject = (StudyBibleSourceObject)obj;
			else
				return;

			var source = studyBibleSourceObject.Additions;
			// The new paragraph is selected after the reformat that assigning Usfm triggers,
			// through Perform.
			StudyBibleUtils.Replace(source, newAddition, null); // Not passing old addition since it isn't in the source and therefore just listed for no reason
			_formattedEditorControl.Usfm =
				new StudyBibleSourceObject(studyBibleSourceObject.ToString(), source, studyBibleSourceObject.Pane);
			_formattedEditorControl.Perform(() => _formattedEditorControl.SelectItemByGuid(newAddition.Guid, false));
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// We need to capture the HTMLEvent so that we know when the selection has changed.
		/// in the editor control.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		void HtmlEditor_HtmlEvent(object s, HtmlEventArgs e)
		{
			if (e.Event.EventType == "selectionchange")
			{
				// I couldn't find a better way of capturing whether a paste was currently being
				// processed, because when the user is trying to paste, the selection will always have
				// changed (trivially) to the 'Paste Here' div element.
				IHTMLElement pasteDivStyleVisibility = htmlEditor.DocumentHTML.GetElementByID("paste");
				// A visible "paste" element means a paste is in progress, so the selection from
				// before it is saved for the paste link to restore.
				if (pasteDivStyleVisibility != null
					&& pasteDivStyleVisibility.style.GetVisibility() != "hidden")
				{
					_oldSelection = _formattedEditorControl.CreateSelectionRestorer();
				}
				var anchorElement = htmlEditor.GetSelectionDetails().GetSelectionAnchorElement();
				Guid usfmModifyId;
				string content;
				// The marker dropdown is enabled only while the caret is inside an editable
				// addition.
				_markerDropdownEditHandler.Enabled =
					StudyBibleUtilsUI.IsEditableElementStudyBibleAddition(anchorElement, out usfmModifyId, out content);
			}
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Determines whether the whole footnote is selected by comparing the selection range
		/// and the text of a selected footnote/sidebar
		/// </summary>
		/// <returns>True if the selection is one and it's the whole footnote</returns>
		/// ------------------------------------------------------------------------------------
		private bool WholeFootnoteSelected(out Guid usfmModifyId, out string selectedText)
		{
			usfmModifyId = Guid.Empty;
			selectedText = null;
			var selection = htmlEditor.HtmlDocument2.GetSelection();
			if (!(selection?.createRange() is HtmlRangeObjectAdaptor range))
				return false;

			if (string.IsNullOrEmpty(range.text))
				return false;

			var selectedElement = htmlEditor.GetSelectionDetails();
			var element = selectedElement.GetSelectionAnchorElement();
			if (!StudyBibleUtilsUI.IsEditableElementStudyBibleAddition(element, out usfmModifyId, out _))
				return false;
			var noteElement = GetAdditionElement(element, usfmModifyId);
			var elementText = noteElement?.InnerText;
			if (elementText == null)
				return false;
			var isExtended = elementText.Contains("\\ex");
			var isFootnote = elementText.Contains("\\fe");
			// Exit if is not footnote/sidebar
			if (!(isExtended || isFootnote) && !elementText.Contains("\\ef"))
				return false;
			// Extended notes are compared from their \xo marker, and others from \fr.
			var noteContentStartIndex = isExtended ? elementText.IndexOf("\\xo", StringComparison.Ordinal) :
				elementText.IndexOf("\\fr", StringComparison.Ordinal);
			// Exit if no note content has been found yet
			if (noteContentStartIndex == -1)
				return false;
			selectedText = range.text;
			// Non-breaking spaces in the element text are turned into spaces so they match the
			// selected range text.
			var normalizedContent = elementText.Substring(noteContentStartIndex).Replace('\u00A0', ' ');
			return selectedText?.Contains(normalizedContent) ?? false;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Removes the specified text from the footnote and stores the new content to persist it
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private void RemoveNoteContent(Guid usfmModifyId, string selectedText, bool fullNote)
		{
			var sourceObject = (StudyBibleSourceObject)_formattedEditorControl.Usfm;
			var targetItem = sourceObject.Additions.Find(a => a.Guid == usfmModifyId);
			if (targetItem == null)
				return;

			var normalizedContent = StringUtils.NormalizeSpaces(targetItem.UsfmContent);
			var elementIndex = normalizedContent.IndexOf(selectedText, StringComparison.Ordinal);
			if (elementIndex == -1)
				return;

			int startIndex;
			string textToRemove;
			if (!fullNote)
			{
				// No selection of NoteCaller at index one so keep first word
				if (elementIndex == 0)
					return;
				// Extends the removal back to the marker before the selected text. The removal
				// only goes ahead if that span is still an extended footnote.
				startIndex = normalizedContent.LastIndexOf('\\', elementIndex - 1);
				if (startIndex <= 0)
					return;

				textToRemove = normalizedContent.Substring(startIndex, elementIndex - startIndex + selectedText.Length);
				if (!StudyBibleUtils.IsUsfmForExtendedFootnote(textToRemove))
					return;
			}
			else
			{
				textToRemove = selectedText;
				startIndex = elementIndex;
			}

			// For example, content "\ef - \fr 1:1 \ft abc" with selection "abc" at index 17
			// becomes "\ef - \fr 1:1 \ft ", plus whatever text followed "abc".
			var newContent = normalizedContent.Substring(0, startIndex) + normalizedContent.Substring(startIndex + textToRemove.Length);
			_studyBibleAdditionsThatNeedPersisting.Add(new AdditionUpdate(AdditionUpdateAction.ReplaceContent, usfmModifyId, newContent));
			_formattedEditorControl.ReformatLater();
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Checks whether the currently selection is a note caller (to the start if wantNext is
		/// true and to the end if false) and sets the usfmModifyId of that caller to the
		/// usfmModifyId variable. In case the caller also contains rich text embedded within the
		/// note then the note content is returned too.
		/// NOTE: HTML selection objects have 0 length when the caret is not within a selection
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private bool AffectedElementIsNoteCaller(bool wantNext, out Guid usfmModifyId, out string embeddedNoteText)
		{
			usfmModifyId = Guid.Empty;
			embeddedNoteText = null;
			var selection = htmlEditor.HtmlDocument2.GetSelection();
			if (!(selection?.createRange() is HtmlRangeObjectAdaptor range))
				return false;
			var isAnchorElement = wantNext ? HtmlUtilities.GetNextElement(range) : HtmlUtilities.GetPreviousElement(range);
			if (isAnchorElement == null)
				return false;

			// When the element match the wanted format (meaning its an anchor of a note marker or the end marker) we have the correct element
			// (e.g. "\\ft Cities the other way around the island\\ft*" has two matches)
			if (!wantNext)
			{
				// If the difference is because the backspace key was pressed fetch the note caller instead of the anchor element
				if (isAnchorElement.tagName != "SPAN" || isAnchorElement.className == null || !isAnchorElement.className.Contains("usfmModify_note"))
				{
					// Check if the paramter is even a span, otherwise use the parent
					if (isAnchorElement.tagName != "SPAN")
						isAnchorElement = isAnchorElement.parentElement;
					else
					{
						// fetch the previous elements
						foreach (var previousElement in HtmlUtilities.PreviousElements(HtmlUtilities.GetStartPointer(isAnchorElement)))
						{
							// If there is a note
							if (previousElement.tagName == "SPAN" && previousElement.className != null && previousElement.className.Contains("usfmModify_note"))
							{
								// Use this element and break, there could be more notes before this, but they are od no interest
								isAnchorElement = previousElement;
								break;
							}
							// If we hit a div then we are either not in a note, or we are at the start of it
							if (previousElement.tagName == "DIV")
							{
								return false;
							}
						}
					}

					// Most likely an odd use case, but make sure we get a span if we have one
					if (isAnchorElement == null || isAnchorElement.tagName != "SPAN")
						return false;
				}
			}
			// If the element have the class note it the caller and hence we have what we need to return
			if (isAnchorElement.className != null
				&& isAnchorElement.className.Contains("usfmModify_note"))
			{
				var result = Guid.TryParse(isAnchorElement.GetAttribute("attachmentId")?.ToString(), out usfmModifyId);
				return result;
			}
			// If the element is a anchor to the end marker, we need to select the parent element too, but make sure that it contains a note
			if (isAnchorElement.className != null
				&& isAnchorElement.className.Contains("caller"))
			{
				if (!Guid.TryParse(isAnchorElement.GetAttribute("attachmentId")?.ToString(), out usfmModifyId))
					return false;
				var endFootnoteMarkerUsfm = UsfmHtmlUtilitiesUI.GetUsfmAfter(HtmlUtilities.GetStartPointer(isAnchorElement), HtmlUtilities.GetEndPointer(isAnchorElement));
				if (StudyBibleUtils.IsUsfmForExtendedFootnote(endFootnoteMarkerUsfm))
				{
					embeddedNoteText = endFootnoteMarkerUsfm;
					return true;
				}
			}

			return false;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Marks note modify item as deleted if note extended exists
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private bool MarkNoteAsDeleted(Guid usfmModifyId)
		{
			if (!(_formattedEditorControl.Usfm is StudyBibleSourceObject))
				return false;

			var sourceObject = (StudyBibleSourceObject)_formattedEditorControl.Usfm;
			var targetItem = sourceObject.Additions.Find(a => a.Guid == usfmModifyId);
			if (targetItem != null && StudyBibleUtils.IsUsfmForExtendedFootnote(targetItem.UsfmContent))
			{
				// Only extended footnotes are marked deleted here; the flag is also queued as a
				// Delete update so that applying pending updates keeps it.
				targetItem.Deleted = true;
				_studyBibleAdditionsThatNeedPersisting.Add(new AdditionUpdate(AdditionUpdateAction.Delete, usfmModifyId));
				// Collapse the caret so that we don't end up with half a highlighted additon
				HtmlRangeObjectAdaptor range = htmlEditor.HtmlDocument2.GetSelection().createRange() as HtmlRangeObjectAdaptor;
				if (range != null)
				{
					range.collapse(true);
					range.select();
				}
				_formattedEditorControl.ReformatLater();
				return true;
			}
			return false;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Gets the root element for a given addition
		/// </summary>
		/// ------------------------------------------------------------------------------------
		private static IHTMLElement GetAdditionElement(IHTMLElement elememt, Guid usfmModifyId)
		{
			var iterator = elememt;
			while (iterator != null)
			{
				// Compares string forms of the guid, so the attribute must be written in the same
				// default "D" format.
				if (iterator.GetAttribute("attachmentId")?.ToString() == usfmModifyId.ToString())
					return iterator;

				iterator = iterator.parentElement;
			}
			return null;
		}

		/// ------------------------------------------------------------------------------------
		private static void DisplayFullFootnoteMenu(UsfmModify item, ScrText scrText, Control formattedEditorControl, StudyBibleSourceObject source)
		{
			CreateContextMenu(true);
			var quotedText = GetQuotedText(item);
			var heading = new HeadingMenuItem(Localizer.Str("Quoted text:") + " " + (!string.IsNullOrEmpty(quotedText) ? quotedText : Localizer.Str("*none*")));
			heading.BackColor = ThemeEx.GetColor(Theme.Current, "background_dark_gray");
			_contextMenu.Items.Add(heading);

			AddCategoryItems(scrText, item, source, formattedEditorControl as UsfmSinglePaneControl, true);

			// Replaced notes get Delete instead of Cut.
			if (item.Type == ModificationType.ReplaceNote)
			{
				var savedSource = source;
				_contextMenu.Items.Add(new ToolStripMenuItem(Localizer.Str("Delete"), null, delegate
				{
					DeleteReplacedNote(item.Guid, savedSource, formattedEditorControl as UsfmSinglePaneControl);
				}));
			}
			else
			{
				_contextMenu.Items.Add(new ToolStripMenuItem(Localizer.Str("Cut"), null, delegate
				{
					scrText.StudyBibleOperations.AdditionBeingCut = item;
					var usfmPane = formattedEditorControl as UsfmSinglePaneControl;
					if (usfmPane != null)
					{
						// Reformat page, remove when this is no longer needed
						usfmPane.ReformatNow();
						usfmPane.Perform(() => usfmPane.Focus());
					}
				}));
			}
			AddOrderingMenuItems(item, scrText, formattedEditorControl, source);
			ShowContextMenu(formattedEditorControl);
		}

		private static void AddOrderingMenuItems(UsfmModify item, ScrText scrText, Control formattedEditorControl, StudyBibleSourceObject source)
		{
		    if (scrText.StudyBibleOperations.SupportsAdjacentNotes && AdditionCanBeOrdered(item))
			{
			    var additionGroups = scrText.StudyBibleOperations.GetAdjacentAdditions(source.Additions);
			    var groupWithCurrentItem = additionGroups.FirstOrDefault(g => g.AdditionIds.Contains(item.Guid));
			    if (groupWithCurrentItem != null)
			    {
			        int itemsAdded = 0;
			        var itemIndex = groupWithCurrentItem.AdditionIds.IndexOf(item.Guid);
			        // "Move before" is offered only when the item is not first in its adjacent
			        // group, and "Move after" only when it is not last.
			        if (itemIndex > 0)
			        {
			            itemsAdded += 1;
			            var menuItemText = item.Type == ModificationType.AddSidebar
			                ? Localizer.Str("Move before previous sidebar")
			                : Localizer.Str("Move before previous content");
			            _contextMenu.Items.Add(new ToolStripMenuItem(menuItemText, null, delegate
			            {
			                SwapNotes(groupWithCurrentItem, itemIndex - 1, itemIndex, source,
			                    formattedEditorControl as UsfmSinglePaneControl);
			            }));
			        }

			        if (itemIndex < groupWithCurrentItem.AdditionIds.Length - 1)
			        {
			            itemsAdded += 1;
			            var menuItemText = item.Type == ModificationType.AddSidebar
			                ? Localizer.Str("Move after following sidebar")
			                : Localizer.Str("Move after following content");
			            _contextMenu.Items.Add(new ToolStripMenuItem(menuItemText, null, delegate
			            {
			                SwapNotes(groupWithCurrentItem, itemIndex, itemIndex + 1, source,
			                    formattedEditorControl as UsfmSinglePaneControl);
			            }));
			        }

			        if (itemsAdded > 0)
			        {
			            // Inserts the separator in front of the one or two ordering items that
			            // were just added, keeping them apart from the items above.
			            _contextMenu.Items.Insert(_contextMenu.Items.Count - itemsAdded, new ToolStripSeparator());
			        }
			    }
			}
		}

		private static bool AdditionCanBeOrdered(UsfmModify addition)
		{
		    // Only selection-attached AddUsfm notes and word-attached sidebars take part in
		    // adjacent ordering.
		    return addition.Type == ModificationType.AddUsfm && addition.Attachment.Type == AttachmentType.Selection ||
		           addition.Type == ModificationType.AddSidebar && addition.Attachment.Type == AttachmentType.Word;
		}

		private static void DisplayFullSidebarMenu(UsfmModify item, ScrText scrText, Control formattedEditorControl, StudyBibleSourceObject source)
		{
			CreateContextMenu(true);

			AddCategoryItems(scrText, item, source, formattedEditorControl as UsfmSinglePaneControl, true, false);

			_contextMenu.Items.Add(new ToolStripMenuItem(Localizer.Str("Cut"), null, delegate
			{
				scrText.StudyBibleOperations.AdditionBeingCut = item;
				var usfmPane = formattedEditorControl as UsfmSinglePaneControl;
				if (usfmPane != null)
				{
					// Reformat page, remove when this is no longer needed
					usfmPane.ReformatNow();
					usfmPane.Perform(() => usfmPane.Focus());
				}
			}));

			AddOrderingMenuItems(item, scrText, formattedEditorControl, source);

			// Approve is offered only for sidebars that are not connected.
			if (!scrText.StudyBibleOperations.IsConnected(item))
			{
				_contextMenu.Items.Add(new ToolStripMenuItem(Localizer.Str("Approve"), null, delegate
				{
					var usfmPane = formattedEditorControl as UsfmSinglePaneControl;
					if (usfmPane != null)
					{
						ApproveClicked(item, scrText, source, usfmPane);
						// Reformat page, remove when this is no longer needed
						usfmPane.ReformatNow();
						usfmPane.Perform(() => usfmPane.Focus());
					}
				}));
			}

			ShowContextMenu(formattedEditorControl);
		}

		private static void ApproveClicked(UsfmModify item, ScrText scrText,
			StudyBibleSourceObject source, UsfmSinglePaneControl usfmPane)
		{
			var additions = source.Additions;
			// The result is discarded; the call only matters because it can append an item found
			// outside the source to the local additions list before approval.
			FindTargetItem(scrText, item.Guid, ref additions);
			var disconnectedEntry = scrText.StudyBibleOperations.GetCachedDisconnectEntryForUsfmModify(item, false);
			if (disconnectedEntry == null)
			{
				// This should never happen. But, apparently it does. SWOP-1186
				// Generate exception to capture information
				var vRef = item.Attachment.GetVerseRef(scrText);
				StudyBibleUtils.ReportStudyBibleException(scrText.Settings.TranslationInfo.BaseScrText, true, vRef, additions, item,
					"disconnectedEntry not found.");
				return;
			}
			StudyBibleUtilsUI.ApproveDisconnectedEntry(scrText, additions, disconnectedEntry);
			// Reassigning the parameter only affects the local variable; the pane gets the new
			// object through usfmPane.Usfm below.
			source = new StudyBibleSourceObject(source.ToString(), additions, source.Pane);
			scrText.StudyBibleOperations.SyncCachedGlobalDisconnects(additions);
			usfmPane.Usfm = source;
		}

		private static void CreateContextMenu(bool hideMargin)
		{
			// _contextMenu is static, so every handler instance shares one menu. Each new menu
			// replaces and disposes the previous one.
			_contextMenu?.Dispose();
			_contextMenu = new ContextMenuStrip();
			if (hideMargin)
			{
				_contextMenu.ShowCheckMargin = false;
				_contextMenu.ShowImageMargin = false;
			}
		}

		private static void ShowContextMenu(Control formattedEditorControl)
		{
			if (formattedEditorControl != null)
				formattedEditorControl.ContextMenuStrip = _contextMenu;
			// The handler is attached to each new menu, and CreateContextMenu disposes the
			// previous one, so handlers never pile up on a single instance.
			_contextMenu.Opened += _contextMenu_Opened;
			_contextMenu.Show(Control.MousePosition);
		}

		private static void DisplayContextMenuWithCategory(UsfmModify item, ScrText scrText, Control formattedEditorControl, StudyBibleSourceObject source, bool isFootnote)
		{
			CreateContextMenu(false);
			AddCategoryItems(scrText, item, source, formattedEditorControl as UsfmSinglePaneControl, false, isFootnote: isFootnote);
			ShowContextMenu(formattedEditorControl);
		}

		private static Regex categoryRegex = new Regex(@"\\cat (\S+).*?\\cat\*", RegexOptions.Compiled);
		/// Retrieves the quoted text of the footnote
		private static string GetQuotedText(UsfmModify addition)
		{
			int quoteIndex = addition.UsfmContent.IndexOf("\\fq", StringComparison.Ordinal);
			if (quoteIndex < 0)
				quoteIndex = addition.UsfmContent.IndexOf("\\xq", StringComparison.Ordinal);
			if (quoteIndex < 0)
				return null;
			// Skips the four characters of "\fq " or "\xq "; this relies on a single space after
			// the marker.
			quoteIndex += 4;
			int nextMarkerIndex = addition.UsfmContent.IndexOf('\\', quoteIndex);
			if (nextMarkerIndex < 0)
				return null;

			string quotedText = addition.UsfmContent.Substring(quoteIndex, nextMarkerIndex - quoteIndex).Trim();
			if (quotedText.Length == 0)
				return null;

			// Splitting on single spaces counts empty entries when spaces repeat, so three words
			// separated by double spaces can still be shortened.
			string[] wordList = quotedText.Split(' ');
			if (wordList.Length <= 3)
				return quotedText;

			// Only the first three space-separated words are kept, with an ellipsis added. For
			// example, "the kingdom of heaven" becomes "the kingdom of …".
			return string.Join(" ", wordList.Take(3)) + " …";
		}

		private static void AddCategoryItems(ScrText scrText, UsfmModify footnoteAddition, StudyBibleSourceObject source, UsfmSinglePaneControl formattedEditor, bool createSubMenu, bool isFootnote = true)
		{

			string footnoteCategory = null;
			var categoryMatch = categoryRegex.Match(footnoteAddition.UsfmContent);
			if (categoryMatch.Success)
				footnoteCategory = categoryMatch.Groups[1].Value;

			ToolStripItemCollection targetMenu;
			if (createSubMenu)
			{
				// Create submenu for categories
				var categoryString = Localizer.Str("Category") + ": " + (footnoteCategory ?? Localizer.Str("*none*"));
				var categoryMenu = new ToolStripMenuItem(categoryString);
				_contextMenu.Items.Add(categoryMenu);
				targetMenu = categoryMenu.DropDownItems;
			}
			else // Do not create submenu for categories, place them in the main menu itself
			{
				targetMenu = _contextMenu.Items;
			}

			// Add categories to targetMenu
			foreach (var category in StudyBibleCategory.GetCategories(scrText).Where(c => isFootnote ? c.ShowInFootnotes : c.ShowInSidebars))
			{
				var item = new ToolStripMenuItem(category.Name, null, (sender, e) =>
				{
					AssignCategory(sender, scrText, footnoteAddition.Guid, source, formattedEditor);
				});
				item.Checked = category.Name == footnoteCategory;
				targetMenu.Add(item);
			}
			var noneItem = new ToolStripMenuItem("*none*", null, (sender, e) =>
			{
				AssignCategory(sender, scrText, footnoteAddition.Guid, source, formattedEditor);
			});
			noneItem.Checked = footnoteCategory == null;
			targetMenu.Add(noneItem);

			// Add additional item to editcategories
			targetMenu.Add(new ToolStripSeparator());
			targetMenu.Add(new ToolStripMenuItem(Localizer.Str("Edit..."), null, delegate { EditCategories(scrText); }));
		}

		/// <summary>
		/// Assigns the selected category to the footnote
		/// </summary>
		private static void AssignCategory(object sender, ScrText scrText, Guid additionGuid, StudyBibleSourceObject source, UsfmSinglePaneControl formattedEditor)
		{
			// Remove all categories using regex
			if (formattedEditor == null)
				return;
			var additions = source.Additions;
			var addition = additions.Find(a => a.Guid == additionGuid);
			if (addition == null)
				return;
			// Every \cat...\cat* span is stripped first so at most one category remains after the
			// change. This pattern is non-greedy and, unlike categoryRegex, does not require a
			// non-space name.
			var removedCategories = Regex.Replace(addition.UsfmContent, @"\\cat .*?\\cat\*", "");
			var selectedCategory = (ToolStripMenuItem)sender;
			// A click on the item that is already checked, or on "*none*", leaves the content with
			// all categories removed. Any other item inserts a single new \cat.
			if (selectedCategory.Checked || selectedCategory.Text == "*none*") // If already checked, it means we are doing a TOGGLE operations, i.e. we want to remove the category
			{
				addition.SetUsfmContent(removedCategories, scrText, addition.Attachment.BookNum);
			}
			else
			{
				// Searching from index 1 skips the backslash of the opening marker, so the
				// category goes straight after the first marker and its text. If no later marker
				// exists, nextMarkerIndex is -1 and Substring throws.
				var nextMarkerIndex = removedCategories.IndexOf('\\', 1);
				var category = selectedCategory.Text;
				addition.SetUsfmContent(removedCategories.Substring(0, nextMarkerIndex) + $@"\cat {category}\cat*" + removedCategories.Substring(nextMarkerIndex), scrText, addition.Attachment.BookNum);
			}
			formattedEditor.Usfm = new StudyBibleSourceObject(source.ToString(), additions, source.Pane);
		}
		/// <summary>
		/// Swaps two addition notes by modifying the attachment offset index. Does not store the sorted group when done.
		/// </summary>
		private static void SwapNotes(AdjacentAdditions additionGroup, int swapIndex1, int swapIndex2, StudyBibleSourceObject source, UsfmSinglePaneControl pane)
		{
			if (pane == null)
				return;

			var list = source.Additions;

			// Perform swap of items in group list
			additionGroup.AdditionIds.Swap(swapIndex1, swapIndex2);

			// Set new attachment offsets on additions in group
			for (int i = 0; i < additionGroup.AdditionIds.Length; i++)
			{
				var addition = list.FirstOrDefault(a => a.Guid.Equals(additionGroup.AdditionIds[i]));
				if (addition == null)
				{
					// An id missing from source.Additions stops the renumbering, so the members
					// after it keep their previous indexes.
					break;
				}
				addition.Attachment.AdjacentIndex = i;
				addition.Attachment.AdjacentCount = additionGroup.AdditionIds.Length;
			}
			pane.Usfm = new StudyBibleSourceObject(source.ToString(), list, source.Pane);
		}

		private static void DeleteReplacedNote(Guid noteGuid, StudyBibleSourceObject source, UsfmSinglePaneControl formattedEditor)
		{
			if (formattedEditor == null)
				return;
			var list = source.Additions;
			var note = list.Find(a => a.Guid == noteGuid);
			if (note == null)
				return;
			note.Deleted = true;

			formattedEditor.Usfm = new StudyBibleSourceObject(source.ToString(), list, source.Pane);
		}

		/// <summary>
		/// Open Project Properties on the Study Bible Categories tab
		/// </summary>
		private static void EditCategories(ScrText scrText)
		{
			OpenProjectPropertiesOnStudyBibleTab?.Invoke(scrText);
		}

		private static void _contextMenu_Opened(object sender, EventArgs e)
		{
			// Adjust to make sure the menu is always visible within the current screen
			Rectangle monitorRect = Screen.FromControl(_contextMenu).Bounds;
			// Opens the menu to the left of the cursor, but not past the monitor's left edge, and
			// moves it up so its bottom stays on the monitor. For example, with the cursor at
			// X=100 and a 300-wide menu on a monitor whose Left is 0, X becomes 0.
			_contextMenu.Location = new Point(Math.Max(Control.MousePosition.X - _contextMenu.Width, monitorRect.Left),
				Math.Min(Control.MousePosition.Y, monitorRect.Bottom - _contextMenu.Height));
		}

		#endregion
	}
}
