using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Linq;
using NetLoc;
using quavitra;
using Paratext;
using Paratext.Base;
using Paratext.Base.ScriptureEditor;
using Paratext.Base.ScriptureEditor.EditHandlers;
using Paratext.Base.SafeMode;
using Paratext.Base.StudyBible;
using Paratext.Base.Themes;
using Paratext.Data;
using Paratext.Data.BibleModule;
using Paratext.Data.StudyBible;
using Paratext.Data.Themes;
using Paratext.FormattedEditor;
using Paratext.InternalShared.ScriptureEditor;
using SIL.Scripture;
using PtxUtils;
using PtxUtils.Progress;

namespace Paratext.Base.ScriptureEditor
{
	/// <summary>
	/// This wraps a UsfmMultiPaneControl and a UsfmEditorTextLoader. It translates references and
	/// selections into the project's versification, loads text on demand, and builds the context
	/// menu.
	/// </summary>
	public class ScriptureEditorControl : UserControl, RightClickMenuItemContext, UsfmSelectable, ISaveRequested,
			IDisconnectScriptureViewSource
	{
		Paratext.Data.ScrText scrText;															/// Paratext.Data.ScrText which provides scripture text edited.
		IGetText getText;																		/// Function which provides text for this editing pane.
		IPutText putText;																		/// Function which loads text for this editing pane.
		bool byChapter;																			/// True if only full chapter editing is permitted.
		UsfmEditorTextLoader textLoader;														/// Text loader object which handles fetching and saving the loaded text.
		readonly List<IScriptureEditorRightClickMenuItem> rightClickMenuItems =
				new List<IScriptureEditorRightClickMenuItem>();

		/// <summary>
		/// Hold the previous reference value.
		/// </summary>
		private VerseRef previousRef;

		#region Initialization functions

		/// <summary>
		/// Creates a new UsfmEditorControl instance, which is a WinForms control which
		/// can be used to display and edit USFM scripture text.  The text must be loaded
		/// before it can be displayed by calling the LoadText function.
		/// </summary>
		public ScriptureEditorControl()
		{
			InitializeComponent();

			// Pane events are re-raised with this control as the sender.
			uiMultiPaneControl.ReferenceChanged += (s, e) => ReferenceChanged(this, EventArgs.Empty);
			uiMultiPaneControl.SelectionChanged += (s, e) =>
			{
				// The cached UsfmSelection is cleared on every selection change, before listeners
				// run, so they never read a stale value.
				_cachedUsfmSelection = null;
				SelectionChanged(this, e);
			};
			uiMultiPaneControl.EditableChanged += (s, e) => EditableChanged(this, EventArgs.Empty);
			uiMultiPaneControl.CreateContextMenu += (s, e) => CreateContextMenu(this, e);
			uiMultiPaneControl.LinkClicked += (s, e) => LinkClicked(this, e);
			uiMultiPaneControl.BeforeCopy += (s, e) => BeforeCopy(this, e);
			uiMultiPaneControl.BeforeCut += (s, e) => BeforeCut(this, e);
			uiMultiPaneControl.BeforePaste += (s, e) => BeforePaste(this, e);
			uiMultiPaneControl.TaskButtonClicked += (s, e) => TaskButtonClicked(this, e);
			uiMultiPaneControl.FocusNotify += (s, e) => FocusNotify(this, e);
		}

		/// <summary>
		/// If true, determines whether saves happen automatically after a delay, when
		/// the visible part of the text is changed.  If false, saves must happen manually.
		/// For example, if the user moves to another chapter, or another window, the
		/// text currently edited will not be saved unless someone calls the Save function.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool AutoSaveChanges { get; set; } = false;

		/// <summary>
		/// True if some other window should handle save events if possible.  This is recommended for
		/// controls to which the user may need to following the scripture reference.  For example,
		/// if the edit pane is showing area you are translating, if the user goes to a place which
		/// should not yet be translated, you would prefer it if the area edited is cleared rather
		/// than saved when the user moves away.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool AutoDoNotSaveChanges
		{
			// This is true only while no reference has ever been set, which is before LoadText or
			// while loading never produced a reference.
			get { return Reference.IsDefault; }
		}

		/// <summary>
		/// Subject to be used when a save requested event happens because the user is attempting
		/// to close the editor without saving changes.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public string SaveRequestedMessageSubject
		{
			get
			{
				return UsfmEditorTextLoader.GetSaveRequestedMessageSubject( this.scrText, this.Reference );
			}
		}

		/// <summary>
		/// Return a code identifying this pane.  This is unique for each kind of pane, and not shared
		/// between threads.
		/// </summary>
		public int PaneCode
		{
			// The code is the hash code of the inner pane object.
			get { return UsfmPane.GetHashCode(); }
		}

		/// <summary>
		/// Load text into the editor.  This function initializes the edit control for the particular text
		/// to be loaded.  It does not actually load any text; it just sets things up to load text as the
		/// user views it.  To display text, just use the EnsureLoaded() function every so often.  For
		/// example, at the start of paint, Idle, or a user function.  Any of those functions will the
		/// correct text to load.
		/// </summary>
		public void LoadText( Paratext.Data.ScrText scrText, IGetText getText,
			IPutText putText, ScriptureView view, VerseRef initialVerseRef, bool byChapter )
		{
			this.scrText = scrText;
			this.getText = getText;
			this.putText = putText;

			var protectedTextProject = scrText.IsProtectedText;
			var editingVerseByVerseOfRubyProject = view.IsRubyView;
			var mustEditByChapter = scrText.Permissions.MustEditByChapter(
				initialVerseRef.BookNum, scrText.Settings.Versification);
			var inverseTransformEnabled = view.XsltReverse != null;

			// Once forced here, byChapter stays true for this load whatever the caller asked for.
			// SetView passes the current value back in, so a forced by-chapter mode carries over
			// to later views.
			if (protectedTextProject ||
				editingVerseByVerseOfRubyProject ||
				(mustEditByChapter && inverseTransformEnabled))
			{
				// A protected book must always be edited by chapter even if normal text editing is verse by verse
				// Ruby book have verse-end markers, which are used to divide chapters into small sections,
				//   and rendering them byverse view will cause multiple verse-end markers. So edit by chapter.
				// However, proper rendering of multi-verse sections
				//    can depend on text in previous chapters, so editing by chapter is really necessary.
				byChapter = true;
			}
			this.byChapter = byChapter;
			// LoadText runs again on every SetView, so the previous loader is disposed before a
			// new one replaces it.
			DisposeHelper.Dispose( ref textLoader );

			uiMultiPaneControl.Setup( this, scrText, view );

			IGetText workingGetText = new NormalizingGetText( getText, scrText, view.Settings.PreserveWhitespace );
			// The provider replaces both the reader and the writer, but only for this load. The
			// putText field keeps the caller's writer, so a later SetView starts from the original
			// again.
			if ( view.IsModuleSpecification )
			{
				// Module specification must wrap raw text so that attributes are preserved, even for unknown markers
				var bibleModuleUsfmProvider = new BibleModuleUsfmProvider( scrText );
				workingGetText = bibleModuleUsfmProvider;
				putText = bibleModuleUsfmProvider;
			}

			// A writer is handed to the loader only when the view has a reverse transform.
			// Otherwise null is passed.
			textLoader = new UsfmEditorTextLoader(
					uiMultiPaneControl,
					workingGetText,
					view.XsltReverse != null ? putText : null,
					scrText,
					view.Settings.DoMapping,
					new UsfmEditorTextLoader.SaveRequested( SaveRequested ),
					view.IsModuleSpecification );

			textLoader.EditBlocked += textLoader_EditBlocked;
			textLoader.SaveError += textLoader_SaveError;
			textLoader.BeforeSave += textLoader_BeforeSave;
			// Handlers of TextPresentChanged always run on the UI thread, whichever thread the
			// loader raises it from.
			textLoader.TextPresentChanged += ( s, e ) => ProgressUtils.InvokeOnUIThread( () => TextPresentChanged( this, e ) );

			// This must come last. The Reference setter does nothing while textLoader is null, and
			// it relies on the loader's events and the pane Setup already being in place.
			Reference = initialVerseRef;
		}

		/// <summary>
        /// A method to use to ensure the editor has the text source that it expects.  This method is
        /// used only in the test environment, so it has no usefulness at shipping.  It may however
        /// be useful to keep the function around, in case it can be of future use.
        /// </summary>
        public void VerifyEditorLoadsExpectedDataSource( ScrText scrText, VerseRef chapter, Action failureCallback )
        {
			if (failureCallback == null)
				throw new ArgumentNullException( "failureCallback" );
			if (scrText == null)
				throw new ArgumentNullException( "scrText" );
			// A default reference is rejected the same way as a null argument.
			if (chapter.IsDefault)
				throw new ArgumentNullException( "chapter" );

			// The comparison runs only once the pane has loaded its text, so the callback may fire
			// later.
			uiMultiPaneControl.Perform(() =>
            {
                string loadedText = UsfmPane.Usfm.ToString();
                string expectedText = scrText.GetText( chapter, true, true );
                if ( loadedText != expectedText )
                {
                    Trace.TraceInformation( "### {0}", "(FB 33002) Unexpected Content Loaded:" );
                    Trace.TraceInformation( "Loaded = {0}", loadedText );
                    Trace.TraceInformation( "Expected = {0}", expectedText );
                    failureCallback();
                }
            } );
        }

		#endregion

		#region Load / Save / Revert functions

		void textLoader_EditBlocked( object sender, EditBlockedEventArgs e )
		{
			DisplayReadonlyMessage( e.EditableState );
		}

		void textLoader_SaveError( object sender, SaveErrorEventArgs e )
		{
			Trace.TraceInformation( "~~~ {0}", e.Message );
			Alert.Show( e.Message, Localizer.Str( "Paratext" ) );
		}

		void textLoader_BeforeSave( object sender, BeforeSaveEventArgs e )
		{
			// Returns unless editing by chapter and the new USFM is at least 50 characters shorter
			// than the old. For example, with old text of 1000 characters, new text of 960 gives
			// 1010 > 1000 and no check, while new text of 940 gives 990 and goes on to count
			// verses.
			if ( ( e.NewUsfm.Length + 50 ) > e.OldUsfm.Length || !byChapter )
			{
				// Only warn if by chapter, and if new text is substantially smaller than old text
				return;
			}

			// Warn if by chapter, and new text movechapter is substantially smaller than old text

			VerseRef vref = uiMultiPaneControl.BaseReference;
			// The verses in both versions are counted, using the base reference's book.
			var newVerseText = ScriptureText.Parser.VerseText( e.NewUsfm, vref.BookNum ).ToList();
			var oldVerseText = ScriptureText.Parser.VerseText( e.OldUsfm, vref.BookNum ).ToList();
			// Asks only when at least 4 verses were lost. With 30 old verses, 26 new verses gives
			// 30 <= 30 and a prompt, while 27 new verses gives 31 and no prompt. Answering Yes
			// sets Revert so the loader restores the old text instead of saving.
			if ( newVerseText.Count + 4 <= oldVerseText.Count )
			{
				string desc = string.Format( Localizer.Str(
					"Recent changes caused {0} {1} in project {2} to go from {3} verses to only {4} verses.\n\n" +
					"Would you like these verses to be restored?" ), vref.Book, vref.Chapter,
					this.ScriptureText.Name, oldVerseText.Count, newVerseText.Count );
				if ( Alert.Show( desc, Localizer.Str( "Paratext" ),
					AlertButtons.YesNo, AlertLevel.Warning ) == AlertResult.Yes )
				{
					e.Revert = true;
				}
			}
		}

		/// <summary>
		/// Display a message saying the editor is in read-only mode.
		/// </summary>
		private void DisplayReadonlyMessage( UsfmEditorTextLoader.EditableStates editableState )
		{
			int timeoutDelay = -1;
			string message = null;

			switch ( editableState )
			{
				case UsfmEditorTextLoader.EditableStates.Readonly:
					message = string.Format( Localizer.Str( "The current view ({0}) is not editable." ), Localizer.Default[ View.NameLocKey ] );
					timeoutDelay = 4000;
					break;

				case UsfmEditorTextLoader.EditableStates.ProjectReadonly:
				case UsfmEditorTextLoader.EditableStates.OutsideLimitedProjectBounds:

					// When the project itself is not editable, the project-level message is shown
					// whatever the user's role.
					if ( scrText.Settings.Editable )
					{
						// Project permits editing, but this chapter of this book does not.
						if ( scrText.Permissions.HaveRoleNotObserver )
						{
							// The unlicensed case is only reached for users with a role other than
							// observer.
							if ( editableState == UsfmEditorTextLoader.EditableStates.OutsideLimitedProjectBounds )
							{
								message = string.Format(
									Localizer.Str( "The project {0} is unlicensed and can not be edited past chapter {1}." ),
									this.scrText.Name, 1000 );
								timeoutDelay = 5000;
								break;
							}
							message = string.Format(
								Localizer.Str(
									"You do not have permission to edit this chapter or book.\r\n\r\nAsk the {0} project administrator to give you permission or use Insert > Note to record the change you would like to make so that it can be made later." ),
								this.scrText.Name );
							timeoutDelay = 0;
						}
						else
						{
							message = string.Format( Localizer.Str(
								"Your role on the {0} project does not allow you to do any editing.\r\n\r\n" +
								"Ask the {0} project administrator to change your role if you need to do any editing." ),
								this.scrText.Name );
							timeoutDelay = 0;
						}
					} else {
						message = Localizer.Str(
							"The project you are viewing is not editable. It may be a resource text or '" +
							"Editing Enabled' may not be ticked under the 'Advanced' tab in the Project > Project " +
							"settings > Project properties dialog.");
						timeoutDelay = 20000;
					}
					break;
			}

			if ( message != null )
			{
				WarningEventArgs args = new WarningEventArgs( message, (uint)timeoutDelay );
				args.ShowDismissCountdownForWarnings = true;
				WarningEvent( args );
				// The handler attached at construction never sets Handled. A modal alert is shown
				// unless a subscriber marks the warning as handled.
				if ( !args.Handled )
					Alert.Show( message, Localizer.Str( "Paratext" ),
						AlertButtons.OK, AlertLevel.Info );
			}
		}

		private SaveRequestedServices.SaveRequestedResult SaveRequested()
		{
			var result = SaveRequestedServices.HandleSaveRequested( this );
			return result;
		}

		public IGetText CurrentGetText { get { return getText; } }

		#endregion Load / Save / Revert functions

		#region VerseRef Control functions

		/// <summary>
		/// Corrects references to master versification for display.
		/// </summary>
		private VerseRef CorrectVersification( VerseRef verseRef )
		{
			verseRef = verseRef.Clone();
			verseRef.ChangeVersificationWithRanges( scrText.Settings.Versification );
			// Only the first verse of a bridge is kept, for example "5-7" becomes "5".
			verseRef.Verse = verseRef.Verse.Split( '-' )[ 0 ];
			return verseRef;
		}

		/// <summary>
		/// Returns true if the entire control has completed being loaded.
		/// </summary>
		public bool IsFullyLoaded
		{
			get
			{
				bool fullyLoaded = false;
				// fullyLoaded becomes true only if Perform runs the action before returning. An
				// action deferred until loading finishes leaves the result false.
				uiMultiPaneControl.Perform( () => fullyLoaded = true );
				return fullyLoaded;
			}
		}

		public ScrText ScriptureText
		{
			get { return scrText; }
		}

		/// <summary>
		/// Return true if the editing control is editing a chapter at a time, so that only full chapters
		/// can be saved.
		/// </summary>
		public bool ByChapter
		{
			get { return byChapter; }
		}

		/// <summary>
		/// Takes the reference to be viewed.  The actual verse viewed may be adjusted
		/// to verse-bridges, or by chapter if edit by chapter is turned off.  Therefore,
		/// the verse set back may be slightly different from the reference sent in.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public VerseRef Reference
		{
			get
			{
				VerseRef verseRef = uiMultiPaneControl.Reference;
				// The pane reports a default reference until its text is ready. In that case the
				// last requested reference is returned.
				return verseRef.IsDefault ? previousRef : verseRef;
			}

			set
			{
				// Default references are ignored, as is any set before LoadText or after disposal.
				if ( value.IsDefault ) { return; }
				if ( textLoader == null || IsDisposed ) { return; }

				VerseRef newVerseRef = CorrectVersification( value );
				// This is false on the first reference after construction, because previousRef is
				// still default. It is true only when the book or chapter differs.
				bool changedChapter =
						( !previousRef.IsDefault ) &&
						( ( previousRef.BookNum != newVerseRef.BookNum ) ||
						( previousRef.ChapterNum != newVerseRef.ChapterNum ) );
				// previousRef is updated before loading is attempted. If EnsureLoaded fails, the
				// Reference getter still reports the requested verse while the pane has none.
				previousRef = newVerseRef.Clone();

				var mustEditByChapter = scrText.Permissions.MustEditByChapter(
					newVerseRef.BookNum, scrText.Settings.Versification);
				var inverseTransformEnabled = View.XsltReverse != null;

				// This keeps byChapter at true for the rest of this load once any book requires
				// whole-chapter editing. A later book that does not require it will not switch it
				// back.
				if(mustEditByChapter && inverseTransformEnabled) {
					// Projects that require whole-chapter editing (Protected projects and chapter-by-chapter projects)
					// can have a significant amount of context outside the chapter that must be evaluated to get the
					// formatting of a section. Force loading and display chapter by chapter.
					byChapter = true;
				}

				// When the text is not loaded, the pane reference is left unchanged, but listeners
				// are still told the reference changed.
				if ( !EnsureLoaded( newVerseRef ) )
				{
					// Don't change View when paused, but send event so help system content shows
					if ( ReferenceChanged != null ) ReferenceChanged( this, EventArgs.Empty );
					return;
				}

				// The ruby recount runs only on a book or chapter change, and never on the first
				// reference.
				if ( View.IsRubyView && changedChapter )
				{
					// On ruby chapter change, recount counts (counts don't happen automatically in ruby unlike others)
					ProgressUtils.Execute( Localizer.Str( "Updating counts" ), CancelModes.None, () =>
							scrText.RubyGlossing.RecalculateCounts( false ) );
				}

				// Perform applies the reference once the pane has loaded the text.
				uiMultiPaneControl.Perform( () =>
				{
					uiMultiPaneControl.Reference = newVerseRef;
				} );
			}
		}

		#endregion VerseRef Control functions

		#region Selection Control functions

		/// <summary>
		/// Takes the selection to be viewed.  The actual selection may be adjusted
		/// if the reference viewed has been corrected to by chapter, or a verse bridge.
		/// Therefore, the selection set back may be slightly different from the one
		/// set.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public ScriptureSelection Selection
		{
			get
			{
				return uiMultiPaneControl.Selection;
			}

			set
			{
				SetSelection( value, true, true );
			}
		}

		public void SetTaskButtonState( bool visible, bool rightToLeft )
		{
			uiMultiPaneControl.SetTaskButtonState( visible, rightToLeft );
		}

		/// <summary>
		/// Select text in the usfm editor control.  Optionally, the control will not grab the focus
		/// (useful if adding a highlight temporarily.)
		/// </summary>
		public void SetSelection( ScriptureSelection selection, bool allowFocus, bool scrollIntoView )
		{
			if ( selection == null ) { return; }
			if ( textLoader == null ) { return; }

			// The selection is converted to the project's versification before loading and
			// matching.
			ScriptureSelection scrSel = selection.ChangeVersification( scrText.Settings.Versification );

			// The selection is ignored until its verse is loaded, but listeners are still
			// notified.
			if ( !EnsureLoaded( scrSel.VerseRef ) )
			{
				if ( SelectionChanged != null ) SelectionChanged( this, EventArgs.Empty );
				return;
			}
			uiMultiPaneControl.Perform( () =>
			{
				SetLoadedSelection( scrSel, allowFocus, scrollIntoView );
			} );
		}

		/// <summary>
		/// Ensures that the selection is scrolled into view on all panes.
		/// </summary>
		public void ScrollSelectionIntoView()
		{
			uiMultiPaneControl.ScrollSelectionIntoView();
		}

		public void SelectItemByGuid( Guid guid, bool atStart = true )
		{
			uiMultiPaneControl.Perform( () => uiMultiPaneControl.SelectItemByGuid( guid, atStart ) );
		}

		public void Perform( ThreadStart action )
		{
			uiMultiPaneControl.Perform( action );
		}

		/// <summary>
		/// This function actually sets the selection once the data has been loaded.
		/// </summary>
		private void SetLoadedSelection( ScriptureSelection scrSel, bool allowFocus, bool scrollIntoView )
		{
			string usfm;
			// In a Study Bible additions project the pane holds source plus additions. The merged
			// text is built so that token positions match what is displayed.
			if ( scrText.Settings.IsStudyBibleAdditions &&
				 uiMultiPaneControl.Usfm is StudyBibleSourceObject )
			{
				var studyBibleSource = (StudyBibleSourceObject)uiMultiPaneControl.Usfm;
				usfm = StudyBibleMergedUsfmProvider.GetMergedText( scrText,
						studyBibleSource.ToString(), studyBibleSource.Additions, scrSel.VerseRef.BookNum );
			}
			else
				usfm = uiMultiPaneControl.Usfm.ToString();

			var tokens = UsfmToken.Tokenize( scrText, uiMultiPaneControl.BaseReference.BookNum, usfm );

			// Unfortunately, we cannot select the specific range (consider "5-7" or multiple verses within "6-7"
			//   within the displayed verses because the specific text being edited may have higher priority in
			//   the stylesheet, causing that text not to display at all (such as #768). So instead we'll determine
			//   what verses are displayed and select those.
			StringBuilder selections = new StringBuilder();
			var state = new ScrParserState( scrText, uiMultiPaneControl.BaseReference );
			bool selStarted = false;
			for ( int i = 0; i < tokens.Count; i++ )
			{
				state.UpdateState( tokens, i );
				// Tokens are collected from the first one that overlaps the selection. Later
				// non-overlapping tokens are also collected until one lies past the selection's
				// end verse.
				if ( state.VerseRef.OverlapsAny( scrSel.VerseRef ) )
				{
					selStarted = true;
				}
				else
				{
					// We don't want to stop checking once past the selection because if the stylesheet gives priority
					// to this other text, we need to keep looking for the actual range to highlight.
					if ( selStarted && state.VerseRef > scrSel.EndVerseRef ) break;
				}

				if ( selStarted )
				{
					selections.Append( tokens[ i ].ToUsfm( false, true ) );
				}
			}

			// No displayed token overlaps the selection's verses, so the pane simply moves to the
			// start verse.
			if ( !selStarted )
			{
				// Didn't find any start position. This verse-ref must have been made invalid. We do not need to select,
				// but go to the start of the starting verse
				uiMultiPaneControl.Reference = scrSel.VerseRef;
			}
			else
			{
				int startPos = scrSel.StartPosition;
				string verseUsfm = selections.ToString();
				int endPos;
				// The selection is located inside the collected USFM by its surrounding context.
				// startPos is adjusted in place and endPos is returned, so the length is endPos -
				// startPos.
				PtxUtils.StringUtils.MatchContexts( verseUsfm, scrSel.ContextBefore,
						scrSel.SelectedText, scrSel.ContextAfter, null, ref startPos, out endPos );
				uiMultiPaneControl.SetSelection( scrSel.VerseRef, startPos, endPos - startPos,
						allowFocus, scrollIntoView );
			}
		}

		#endregion Selection Control functions

		#region Event handler functions

		private void uiMultiPaneControl_ScriptureSelectionGoto(object sender, ScriptureSelectionGotoEventArgs e)
		{
			Selection = e.ScriptureSelection;
		}

		private void uiMultiPaneControl_OpenSidebar(object sender, Guid guid)
		{
			OpenSidebar(sender, guid);
		}

		#endregion


#region Access to UI elements

		public UsfmPane UsfmPane
		{
			get
			{
				return uiMultiPaneControl;
			}
		}

		/// <summary>
		/// Returns the editing control edit operations object (which implements cut, copy, paste, etc.)
		/// If there is no edit control currently running, of if the window is not in editable mode,
		/// it returns a "no-how" EditOps object which always returns false for all Can and Do
		/// functions.
		/// </summary>
		public EditOps EditOps
		{
			get
			{
				EditOps rv = uiMultiPaneControl.EditOps;
				// A new no-op instance is returned on each call while the pane has none.
				if ( rv == null )
					rv = new NullOpEditOps();
				return rv;
			}
		}

		/// <summary>
		/// Give the edit control the focus
		/// </summary>
		public void SetFocus()
		{
			uiMultiPaneControl.SetFocus();
		}

		/// <summary>
		/// Adds an annotation source to be rendered during the AnnotateAssembledDocFragments event.
		/// </summary>
		public void AddAnnotationSource( AnnotationSource annotationSource )
		{
			uiMultiPaneControl.AddAnnotationSource( annotationSource );
		}

		/// <summary>
		/// Inserts an annotation source to be rendered during the AnnotateAssembledDocFragments event.
		/// </summary>
		public void InsertAnnotationSource( AnnotationSource annotationSource, int index )
		{
			uiMultiPaneControl.InsertAnnotationSource( annotationSource, index );
		}

		/// <summary>
		/// Removes an annotation source from being rendered during the AnnotateAssembledDocFragments event.
		/// </summary>
		public void RemoveAnnotationSource( AnnotationSource annotationSource )
		{
			uiMultiPaneControl.RemoveAnnotationSource( annotationSource );
		}

		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool KeyboardZoomEnabled { get { return uiMultiPaneControl.KeyboardZoomEnabled; } set { uiMultiPaneControl.KeyboardZoomEnabled = value; } }
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public double[] SecondaryViewZooms { get { return uiMultiPaneControl.SecondaryViewZooms; } set { uiMultiPaneControl.SecondaryViewZooms = value; } }
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool[] SecondaryViewCollapsed { get { return uiMultiPaneControl.SecondaryViewCollapsed; } set { uiMultiPaneControl.SecondaryViewCollapsed = value; } }
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public double[] SecondaryViewProportions { get { return uiMultiPaneControl.SecondaryViewProportions; } set { uiMultiPaneControl.SecondaryViewProportions = value; } }
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool UseMarkerPopup { get { return uiMultiPaneControl.UseMarkerPopup; } set { uiMultiPaneControl.UseMarkerPopup = value; } }

		/// <summary>
		/// Returns the view of the focused usfm pane.
		/// </summary>
		public ScriptureView FocusedPaneView
		{
			get { return uiMultiPaneControl.FocusedPaneView; }
		}

		/// <summary>
		/// Refreshes annotations if annotationSources were added during the AnnotateAssembledDocFragments event.
		/// </summary>
		public void RefreshAnnotations()
		{
			uiMultiPaneControl.RefreshAnnotations();
		}

		/// <summary>
		/// Gets or sets the Zoom level for the editor.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public double Zoom
		{
			get
			{
				return uiMultiPaneControl.Zoom;
			}
			set
			{
				uiMultiPaneControl.Zoom = value;
			}
		}

		/// <summary>
		/// Gets or sets the Zoom level for the focused pane.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public double FocusedPaneZoom
		{
			get
			{
				return uiMultiPaneControl.FocusedPaneZoom;
			}
			set
			{
				uiMultiPaneControl.FocusedPaneZoom = value;
			}
		}

		/// <summary>
		/// Enables or disables Drag and Drop on all panes
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool EnableDragAndDrop
		{
			get
			{
				return uiMultiPaneControl.EnableDragAndDrop;
			}
			set
			{
				uiMultiPaneControl.EnableDragAndDrop = value;
			}
		}

		/// <summary>
		/// Gets or sets the show notes feature on all panes
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public ShowNotes ShowNotes
		{
			get { return uiMultiPaneControl.ShowNotes; }
			set { uiMultiPaneControl.ShowNotes = value; }
		}

		/// <summary>
		/// Provides style tags about the current selection.
		/// </summary>
		public SelectionStyleTags SelectionStyleTags => uiMultiPaneControl.SelectionStyleTags;

		/// <summary>
		/// True if we allow the user to modify the selected range.  False otherwise.
		/// </summary>
		public bool UserCanEdit
		{
			get { return uiMultiPaneControl.UserCanEdit; }
		}

		/// <summary>
		/// True if the editor has received the appropriate locks to permit editing.
		/// </summary>
		public bool LockHeld
		{
			get { return uiMultiPaneControl.LockHeld; }
		}

		/// <summary>
		/// Gets or sets the default vertical splitter ratio
		/// <see cref="UsfmMultiPaneControl.DefaultVerticalSplitterRatio"/>
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public double DefaultVerticalSplitterRatio
		{
			get { return uiMultiPaneControl.DefaultVerticalSplitterRatio; }
			set { uiMultiPaneControl.DefaultVerticalSplitterRatio = value; }
		}

		/// <summary>
		/// Gets or sets the default horizontal splitter ratio
		/// <see cref="UsfmMultiPaneControl.DefaultHorizontalSplitterRatio"/>
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public double DefaultHorizontalSplitterRatio
		{
			get { return uiMultiPaneControl.DefaultHorizontalSplitterRatio; }
			set { uiMultiPaneControl.DefaultHorizontalSplitterRatio = value; }
		}
#endregion

		#region Public interface

		/// <summary>
		/// Returns true if the text has been modified and should be saved, false otherwise.
		/// </summary>
		public bool Modified
		{
			get { return textLoader != null && textLoader.Modified; }
		}

		/// <summary>
		/// Returns true if text is in the editor.
		/// </summary>
		public bool TextPresent
		{
			get { return textLoader != null && textLoader.TextPresent; }
		}

		/// <summary>
		/// If the text has been edited since the last save, prompt the user to see if they would
		/// like to save their changes.  If the user presses Yes, it will save changes.  Otherwise,
		/// it will do nothing.  The method returns true if the save succeeded or the data did not
		/// need to save, or false if the user canceled the save operation because they did not
		/// want to stop current activities to switch to save.
		/// </summary>
		public bool PromptAndSave()
		{
			// With nothing loaded there is nothing to save, so this counts as success.
			if ( textLoader == null )
				return true;
			// Only a cancelled lock request returns false. Any other save result counts as
			// success.
			return textLoader.Save( true, false ) != LockRequestResult.Cancel;
		}

		/// <summary>
		/// Save the edited text.  Will not prompt the user if they want to stop to save their
		/// changes, or cancel.  If save fails, this function will also return without saving.
		///
		/// CAREFUL in the test environment: Saves the contents of the edit window to the data source,
		///   even if the edit window has not been changed.
		/// </summary>
		public bool Save()
		{
			if ( textLoader == null )
				return true;
			// Same as PromptAndSave but without prompting. A failed save that is not a cancel
			// still returns true.
			return textLoader.Save( false, false ) != LockRequestResult.Cancel;
		}

		/// <summary>
		/// Load original text cancelling all edits
		/// </summary>
		public void Revert()
		{
			// This requires LoadText to have been called.
			textLoader.Revert();
		}

		UsfmSelection _cachedUsfmSelection = null;

		/// <summary>
		/// The usfm of the current selection, with the text before and after it.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public UsfmSelection UsfmSelection
		{
			get
			{
				if ( _cachedUsfmSelection != null )
					return _cachedUsfmSelection;

				// Outside Study Bible additions, and in editable Study Bible parts, the selection
				// is rebuilt on every call and never cached.
				if ( !ScriptureText.Settings.IsStudyBibleAdditions || ScriptureText.IsEditableStudyBiblePart( Reference.BookNum ) )
					return UsfmSelection.CreateFromUsfmPane( UsfmPane, ScriptureText );

				// This is null while the HTML editor is not ready.
				IHTMLTxtRange range = GetTextRangeSelection();
				if ( range == null )
					return null;

				IHTMLElement verseElement = VerseRefHtmlUtilities.FindVerseRefElement( HtmlUtilities.GetStartPointer( range ) );
				// If no verse element encloses the selection start, the verse start is passed as
				// null.
				IMarkupPointer verseStart = verseElement == null ? null : HtmlUtilities.GetStartPointer( verseElement );
				IMarkupPointer verseEnd = VerseRefHtmlUtilities.FindVerseEndPointer( HtmlUtilities.GetStartPointer( range ) );
				_cachedUsfmSelection = UsfmSelection.StudyBibleCreateFromPointers( HtmlUtilities.GetStartPointer( range ),
						HtmlUtilities.GetEndPointer( range ), verseStart, verseEnd );
				return _cachedUsfmSelection;
			}
			set
			{
				UsfmSelection.ApplyToUsfmPane( value, UsfmPane, scrText );
			}
		}

		/// <summary>
		/// When we know specifically that the cached usfm selection is no longer valid we clear it by calling
		/// this method with ignoreCache = true. This happens when we would proceed to regenerate it but wish
		/// to focus on something else to not get or report the cached selection.
		///
		/// If ignoreCache = false (the default), we behave exactly like UsfmSelection property,
		/// generating it if we don't have it cached.
		/// </summary>
		public UsfmSelection GetUsfmSelection( bool ignoreCache )
		{
			// Clearing the cache forces the selection to be rebuilt from the current HTML.
			if ( ignoreCache )
			{
				_cachedUsfmSelection = null;
			}
			return UsfmSelection;
		}

		/// <summary>
		/// Reports whether the current selection is editable
		/// </summary>
		/// <returns>True if not editable (and we've queried TextLoader for why) and false otherwise.</returns>
		public bool ShowNotEditableWarningIfNeeded()
		{
			// This requires LoadText to have been called, because it reads textLoader without a
			// null check.
			UsfmEditorTextLoader.EditableStates editableState = textLoader.EditableState;
			if ( editableState == UsfmEditorTextLoader.EditableStates.Editable )
			{
				return false;
			}
			DisplayReadonlyMessage( editableState );
			return true;
		}

		/// <summary>
		/// Show a warning that they cannot insert project notes in lower roles
		/// </summary>
		/// <returns>True if notes are not allowed (and we've displayed a corresponding message)</returns>
		public bool ShowNotesNotAllowedIfNeeded()
		{
			if ( this.scrText.Permissions.HaveRoleNotObserver )
				return false;

			var message = string.Format( Localizer.Str(
					"Your role on the {0} project does not allow you to insert project notes.\r\n\r\n" +
					"Ask the {0} project administrator to change your role if you need to insert project notes."),
					scrText.Name);
			// Unlike the read-only message, no dismiss countdown is requested here.
			var args = new WarningEventArgs( message, 0 );
			WarningEvent( args );
			if ( !args.Handled )
				Alert.Show( message, Localizer.Str( "Paratext" ), AlertButtons.OK, AlertLevel.Info );

			return true;
		}

		public void DoPrint()
		{
			uiMultiPaneControl.ActivePaneControl?.HtmlEditor.Print();
		}

		/// <summary>
		/// Inserts a footnote or another note at the current selection point.
		/// </summary>
		public void InsertNote( string marker, bool includeReference = true )
		{
			// This is a no-op before LoadText or after disposal.
			if ( IsDisposed || textLoader == null )
				return;

			if ( ShowNotEditableWarningIfNeeded() )
				return;

			// The default caller depends on the project and the marker, for example a footnote
			// versus a cross-reference.
			string defaultCaller = DefaultCallerMapper.GetDefaultCaller( ScriptureText, marker );
			UsfmSnippetInserter.InsertNote( ScrStylesheet, uiMultiPaneControl.Reference, EditorControl, marker,
					ScriptureText, defaultCaller, includeReference );
		}

		/// <summary>
		/// Inserts a verse number at the current selection point.
		/// </summary>
		public void InsertVerseNumber()
		{
			if ( ShowNotEditableWarningIfNeeded() )
				return;

			UsfmSnippetInserter.InsertVerseNumber( ScrStylesheet, uiMultiPaneControl.BaseReference, this );
		}

		/// <summary>
		/// Inserts a figure at the current selection point.
		/// </summary>
		public void InsertFigure()
		{
			if ( ShowNotEditableWarningIfNeeded() )
				return;

			string nextAvailableFigData = FigurePropertiesForm.CreateFigureData( ScriptureText, this.Reference );
			if ( nextAvailableFigData != null )
			{
				if ( ScriptureText.Settings.IsStudyBibleAdditions )
				{
					// The figure markup is padded with a space on each side of the inserted text.
					string figureUsfm = $@" \fig {nextAvailableFigData}\fig* ";
					// The anchor is captured before inserting, because the insert changes the
					// selection.
					var anchorElement = EditorControl.HtmlEditor.GetSelectionDetails().GetSelectionAnchorElement();
					uiMultiPaneControl.ActivePaneControl.Insert( figureUsfm );
					if ( anchorElement != null )
						EditorControl.ApplySelectionChangesToStudyBibleSource( anchorElement );
				}
				else
				{
					// This relies on the editability check above having passed.
					UsfmSelection usfmSelection = UsfmSelection; // note: this should not be null as we've passed through ShowNotEditableWarningIfNeeded
					UsfmSnippetInserter.InsertFigure( ScrStylesheet, uiMultiPaneControl.BaseReference, this, usfmSelection, nextAvailableFigData );
				}
			}
		}

		/// <summary>
		/// Inserts a Study Bible sidebar at the current selection point.
		/// </summary>
		public void InsertStudyBibleSidebar()
		{
			// The sidebar is inserted only into editable Study Bible parts of the current book.
			if ( ShowNotEditableWarningIfNeeded()
					|| !ScriptureText.IsEditableStudyBiblePart( this.Reference.BookNum ) )
				return;

			UsfmSnippetInserter.InsertStudyBibleSidebar( ScrStylesheet, uiMultiPaneControl.BaseReference, this );
		}

		/// <summary>
		/// Returns true if the selection is in a sidebar or study note.
		/// </summary>
		public bool IsInSideBarOrStudyNote()
		{
			return InsertStudyBibleCategoryEditHandler.IsInSideBarOrStudyNote( this, UsfmPane.Usfm );
		}

		/// <summary>
		/// Works with Study Bible translated sections only. Returns true if the translated section contains
		/// Study Bible only content (not Bible overlaid in Study Bible additions project), with a default
		/// selection.
		/// </summary>
		public bool ContainsSidebarContent()
		{
			if ( scrText.Settings.IsStudyBibleAdditions )
			{
				var studyBibleAdditionsSource = UsfmPane.Usfm as StudyBibleSourceObject;
				if ( studyBibleAdditionsSource != null )
				{
					// For a Study Bible additions source, any AddSidebar modification counts. The
					// selection is not consulted.
					return studyBibleAdditionsSource.Additions.Exists(
							usfmModify => usfmModify.Type == ModificationType.AddSidebar );
				}
			}

			UsfmSelection sel = UsfmSelection.CreateFromUsfmPane( UsfmPane, scrText );
			// This is true when the text before, within or after the selection contains an esb
			// marker. A null part compares as false.
			return sel != null && ( sel.After?.LastIndexOf( "\\esb " ) >= 0 || sel.Before?.LastIndexOf( "\\esb " ) >= 0 || sel.Selection?.LastIndexOf( "\\esb " ) >= 0 );
		}
#endregion

		#region View Access functions

		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public ScriptureView View
		{
			get { return uiMultiPaneControl.View; }
		}

		/// <summary>
		/// Switch the editing display.  It will prompt the user to save before switching to a new view.
		///
		/// <param name="value"/> New view type.
		/// <c/> false - the edit control has not yet been loaded, so this setting cannot take yet.
		/// </summary>
		public bool SetView( ScriptureView value )
		{
			// Nothing is loaded yet, so there is no project or view to switch.
			if ( scrText == null )
			{
				// If called before being loaded (from nav entry), then no-op; can't set view
				return false;
			}
			// The view is not switched if the user cancels the save.
			if ( !PromptAndSave() )
			{
				return false;
			}
			// The first available reference is used: the current one, then the last requested one,
			// then 1:1:1 in the project's versification.
			VerseRef fallbackRef = !Reference.IsDefault ? Reference :
				!previousRef.IsDefault ? previousRef :
				new VerseRef( 1, 1, 1, scrText.Settings.Versification );

			LoadText( scrText, getText, putText, value, fallbackRef, byChapter );
			return true;
		}

		/// <summary>
		///  Returns true if the view's secondary view setting is true, false if it is false or
		/// the view doesn't provide a secondary view setting at all. If this property is irrelevant,
		/// assume it is disabled and provide some other kind of affordance to the user for the view.
		/// </summary>
		public bool HasSecondaryView( SecondaryViewCategories category )
		{
			return uiMultiPaneControl.HasSecondaryView( category );
		}

		/// <summary>
		/// Returns true if the view currently has a pane shown for the category.
		/// </summary>
		public bool IsSecondaryViewShowing( SecondaryViewCategories category )
		{
			return uiMultiPaneControl.IsSecondaryViewShowing( category );
		}

		/// <summary>
		/// Toggles whether or not the secondary pane is shown
		///
		/// param name="category"/>The category to toggle
		/// </summary>
		public void ToggleSecondaryView( SecondaryViewCategories category )
		{
			uiMultiPaneControl.ToggleSecondaryView( category );
		}

		/// <summary>
		/// Sets whether or not the secondary pane is shown
		///
		/// param name="category"/>The category to set
		/// param name="value"/>If true, show the pane, otherwise don't
		/// </summary>
		public void SetSecondaryView( SecondaryViewCategories category, bool shown )
		{
			uiMultiPaneControl.SetSecondaryView( category, shown );
		}

		public UsfmSinglePaneControl GetPrimaryView()
		{
			return uiMultiPaneControl.GetPrimaryView();
		}

		public UsfmSinglePaneControl GetSecondaryView( SecondaryViewCategories category )
		{
			return uiMultiPaneControl.GetSecondaryView( category );
		}

		/// <summary>
		/// Reloads the secondary pane for the given category.
		/// This usually needs to be called after making an edit to the pane into which the changes will
		/// be needed in order to display correctly. Doesn't ask for confirmation.
		///
		/// <param name="category"/>The category to reload
		/// </summary>
		public void ReloadSecondaryPane( SecondaryViewCategories category )
		{
			uiMultiPaneControl.ReloadSecondaryPane( category );
		}

		/// <summary>
		/// Gets the secondary view's index for the given category.
		/// Not all secondary views are controlled by the categories, so be careful with this routine.
		/// </summary>
		/// <param name="category">Category for which to retrieve the index</param>
		/// <returns>Index or -1 if not known.</returns>
		public int GetSecondaryViewIndex( SecondaryViewCategories category )
		{
			return uiMultiPaneControl.GetSecondaryViewIndex( category );
		}

		public ScrStylesheet ScrStylesheet
		{
			get
			{
				// This is null until a reference exists. Callers such as the footnote helpers
				// check for it.
				if ( !Reference.IsDefault )
					return scrText.ScrStylesheet( Reference.BookNum );
				return null;
			}
		}
#endregion

		#region Right click menu support

		public void AddRightClickMenuItem(IScriptureEditorRightClickMenuItem contextItem)
		{
			rightClickMenuItems.Add(contextItem);
		}

		public void RemoveRightClickMenuItem(Type type)
		{
			// This removes every item whose runtime type is exactly the given type. Subclasses are
			// kept.
			rightClickMenuItems.RemoveAll(m => m.GetType() == type);
		}

		ScrText RightClickMenuItemContext.ScriptureText => scrText;
		/// <summary>
		/// For menu items the reference is taken from the selection rather than from the Reference
		/// property.
		/// </summary>
		VerseRef RightClickMenuItemContext.Reference => Selection.VerseRef;
		ScriptureSelection RightClickMenuItemContext.Selection => Selection;
		IHTMLTxtRange RightClickMenuItemContext.HtmlSelection => GetTextRangeSelection();
		ScriptureEditorControl RightClickMenuItemContext.ScriptureEditorControl => this;

		internal IHTMLTxtRange GetTextRangeSelection()
		{
			// This is null until the HTML editor is ready.
			if ( !EditorControl.HtmlEditor.IsReady )
				return null;
			return HtmlUtilities.GetSelection(EditorControl.HtmlEditor.HtmlDocument2);
		}

		private void uiMultiPaneControl_CreateContextMenu(object sender, CreateContextMenuEventArgs e)
		{
			e.ContextMenuStrip.Name = "ScrEditorContextMenu";
			AddStandardContextMenuItems(e.ContextMenuStrip);

			// Registered items all get the same cached context, which is also stored on the event
			// args. The separator is added whenever any item is registered, even if none is
			// visible.
			if (rightClickMenuItems.Count > 0)
			{
				var cachedRightClickMenuItemContext = new CachedRightClickMenuItemContext(this);
				e.CachedData = cachedRightClickMenuItemContext;
				foreach (var menuItem in rightClickMenuItems)
				{
					menuItem.Setup(cachedRightClickMenuItemContext);
					if (menuItem.Visible)
					{
						var toolStripMenuItem = new ToolStripMenuItem(menuItem.Text, menuItem.Icon);

						// An item with sub-items gets one drop-down entry per name, all sharing
						// its Execute handler, and no shortcut. A plain item gets the click
						// handler and shortcut directly.
						var menuItemWithSubItems = menuItem as IScriptureEditorRightClickMenuItemWithSubItems;
						if (menuItemWithSubItems != null)
						{
							foreach (var subItemName in menuItemWithSubItems.SubMenuItemNames)
								toolStripMenuItem.DropDownItems.Add(subItemName, null, menuItemWithSubItems.Execute);
						}
						else
						{
							toolStripMenuItem.Click += menuItem.Execute;
							toolStripMenuItem.ShortcutKeys = menuItem.Shortcut;
						}

						toolStripMenuItem.Enabled = menuItem.Enabled;
						toolStripMenuItem.Name = menuItem.Name;
						e.ContextMenuStrip.Items.Add(toolStripMenuItem);
					}
				}

				e.ContextMenuStrip.Items.Add(new ToolStripSeparator { Name = "PostCustomSeparator" });
			}

			AddScriptureInsertContextMenuItems(e.ContextMenuStrip);

			// Items which are only valid in the notes views
			if (FocusedPaneView.Name == "StandardNotes" || FocusedPaneView.Name == "FormattedNotes")
				AddFootnoteContextMenuItems(e.ContextMenuStrip);

			// Safe mode is applied after every item is added, so it covers all of them.
			SafeModeManager.Default.SetupControl(e.ContextMenuStrip);
		}

		private void AddFootnoteContextMenuItems(ContextMenuStrip menu)
		{
			var convertFootnoteTypeItem = new ToolStripMenuItem(
					Localizer.Str("Convert Footnote Type"), null,
					(s, ev) => ConvertFootnoteType(), Keys.None);
			convertFootnoteTypeItem.Name = "ContextMenuConvertFootnoteType";
			convertFootnoteTypeItem.Enabled = IsConvertableNote();
			menu.Items.Add(convertFootnoteTypeItem);

			if (!ScriptureText.Settings.IsStudyBibleAdditions)
			{
				var deleteFootnoteItem = new ToolStripMenuItem(
					Localizer.Str("Delete Footnote"), null,
					(s, ev) => DeleteFootnote(), Keys.None);
				deleteFootnoteItem.Name = "ContextMenuDeleteFootnote";
				menu.Items.Add(deleteFootnoteItem);
			}
		}

		private bool IsConvertableNote()
		{
			if (ScrStylesheet == null)
				return false;

			var applicator = new StyleApplicator(ScrStylesheet);
			return applicator.IsConvertableNote(UsfmSelection);
		}

		private void ConvertFootnoteType()
		{
			if (ScrStylesheet == null)
				return;

			var applicator = new StyleApplicator(ScrStylesheet);
			try
			{
				UsfmSelection = applicator.ConvertNote(UsfmSelection);
			}
			catch (UnhandledNoteMarkerException ex)
			{
				Alert.Show(this, String.Format(Localizer.Str(
					"Unable to convert the following marker because it has no corresponding marker in the new type: {0}\nTo convert this note, remove this marker and try again."), ex.Marker),
					Localizer.Str("Paratext"), AlertButtons.OK, AlertLevel.Info);
			}
		}

		private void DeleteFootnote()
		{
			if (ScrStylesheet == null)
				return;

			var applicator = new StyleApplicator(ScrStylesheet);
			UsfmSelection = applicator.DeleteNote(UsfmSelection);
		}

		private void AddScriptureInsertContextMenuItems(ContextMenuStrip menu)
		{
			// The enabled state comes from the view and project settings only, not from
			// per-chapter permission. InsertNote and InsertVerseNumber check permission again when
			// run. The Study Bible items below are left enabled.
			bool editable = View.Editable && ScriptureText.Settings.Editable;
			if (FocusedPaneView.Settings.AllowsInsertVerseNumbers && FocusedPaneView.Settings.AllowsUsfmInsert)
			{
				menu.Items.Add(new ToolStripSeparator { Name = "PreInsertVerseSeparator" });
				var item = new ToolStripMenuItem(Localizer.Str("Insert verse number"), null,
					(s, ev) => InsertVerseNumber(), Keys.Control | Keys.K);
				item.Name = "ContextMenuInsertVerseNumber";
				item.Enabled = editable;
				menu.Items.Add(item);
			}

			if (FocusedPaneView.Settings.AllowsInsertNotes && FocusedPaneView.Settings.AllowsUsfmInsert)
			{
				menu.Items.Add(new ToolStripSeparator { Name = "PreInsertNoteSeparator" });
				var item = new ToolStripMenuItem(Localizer.Str("Insert footnote"), null,
					(s, ev) => { InsertNote( "f" ); }, Keys.Control | Keys.T);
				item.Name = "ContextMenuInsertFootnote";
				item.Enabled = editable;
				menu.Items.Add(item);

				var item2 = new ToolStripMenuItem(Localizer.Str("Insert cross-reference"),
					null, (s, ev) => { InsertNote( "x" ); }, Keys.Control | Keys.Shift | Keys.T);
				item2.Name = "ContextMenuInsertCrossRef";
				item2.Enabled = editable;
				menu.Items.Add(item2);

				var insertEndNote = new ToolStripMenuItem( Localizer.Str( "Insert end note" ),
						null, ( s, ev ) => { InsertNote( "fe" ); }, Keys.None );
				insertEndNote.Name = "ContextMenuInsertEndNote";
				insertEndNote.Enabled = editable;
				menu.Items.Add( insertEndNote );

				if ( ScriptureText.Settings.IsStudyBible )
				{
					var eItem = new ToolStripMenuItem(Localizer.Str("Insert Study Bible extended footnote"),
						null, (s, ev) => { InsertNote( "ef" ); }, Keys.Shift | Keys.Control | Keys.F);
					eItem.Name = "ContextMenuInsertExtendedFootnote";
					menu.Items.Add(eItem);

					var eItem2 = new ToolStripMenuItem(Localizer.Str("Insert Study Bible cross-reference"),
						null, (s, ev) => { InsertNote( "ex" ); }, Keys.Shift | Keys.Control | Keys.X);
					eItem2.Name = "ContextMenuInsertExtendedCrossRef";
					menu.Items.Add(eItem2);

					var eItemEndNote = new ToolStripMenuItem(Localizer.Str("Insert Study Bible extended end note"),
							null, (s, ev) => { InsertNote("efe"); }, Keys.None);
					eItemEndNote.Name = "ContextMenuInsertExtendedEndNote";
					menu.Items.Add(eItemEndNote);

					var insertSidebarItem = new ToolStripMenuItem(Localizer.Str("Insert Study Bible sidebar"), null,
							(s, ev) => InsertStudyBibleSidebar(), Keys.None);
					insertSidebarItem.Name = "ContextMenuInsertStudyBibleSidebar";
					menu.Items.Add(insertSidebarItem);
				}
			}

		}

		private void AddStandardContextMenuItems(ContextMenuStrip menu)
		{
			menu.Items.Add(new ToolStripSeparator { Name = "PreStandardSeparator" });
			var cutItem = new ToolStripMenuItem(Localizer.Str("Cut"), null,
				(a, b) => HandleCut(), Keys.Control | Keys.X);
			// Cut and Copy are disabled when the selection is empty, even if the edit operations
			// allow them.
			cutItem.Enabled = EditOps.CanCut && !String.IsNullOrEmpty(Selection.SelectedText);
			cutItem.Name = "ContextMenuCut";
			cutItem.Image = ThemeEx.GetImage(Theme.Current, "cut");
			menu.Items.Add(cutItem);
			var copyItem = new ToolStripMenuItem(Localizer.Str("Copy"), null,
				(a, b) => EditOps.Copy(), Keys.Control | Keys.C);
			copyItem.Enabled = EditOps.CanCopy && !String.IsNullOrEmpty(Selection.SelectedText);
			copyItem.Name = "ContextMenuCopy";
			copyItem.Image = ThemeEx.GetImage(Theme.Current, "copy");
			menu.Items.Add(copyItem);
			var pasteItem = new ToolStripMenuItem(Localizer.Str("Paste"), null,
				(a, b) => EditOps.Paste(), Keys.Control | Keys.V);
			pasteItem.Enabled = EditOps.CanPaste;
			pasteItem.Image = ThemeEx.GetImage(Theme.Current, "paste");
			menu.Items.Add(pasteItem);
			pasteItem.Name = "ContextMenuPaste";
			menu.Items.Add(new ToolStripSeparator { Name = "PostStandardSeparator" });
		}

		private void HandleCut()
		{
			// In a Study Bible additions project its own cut handling runs first. The normal cut
			// runs only when that handler returns false.
			if (ScriptureText.Settings.IsStudyBibleAdditions
					&& StudyBibleUtilsUI.HandleCut(this.EditorControl, this.EditorControl.HtmlEditor))
				return;

			EditOps.Cut();
		}

		#endregion

		#region Private helper functions

		/// <summary>
		/// The UsfmSinglePaneControl within the MultiPaneControl that has focus.
		/// </summary>
		public UsfmSinglePaneControl EditorControl
		{
			get
			{
				return uiMultiPaneControl.ActivePaneControl;
			}
		}

		/// <summary>
		/// Loads the text for the reference, retrying verse by verse in module specification
		/// views whose sections are not chapterized.
		/// </summary>
		private bool EnsureLoaded( VerseRef verseRef )
		{
			try
			{
				// A ChapterizationException is retried verse by verse only in a module
				// specification view that was loading by chapter. Any other case rethrows it.
				return textLoader.EnsureLoaded( verseRef, byChapter );
			}
			catch ( ChapterizationException )
			{
				// If we threw chapterization exception, then we were in Module Specification View (specifically for
				//  The Study Bible Articles and Maps Index section) and the project indeed was in fact chapterized
				//  and we need to reload in verse-by-verse mode as those sections are not chapterized.
				if ( View.IsModuleSpecification && byChapter )
				{
					// byChapter stays false afterwards, so later loads in this view also go verse
					// by verse.
					byChapter = false;
					return textLoader.EnsureLoaded( verseRef, byChapter );
				}
				else
					throw;
			}
		}
#endregion

		#region Windows Form Handlers

		private System.ComponentModel.IContainer components = null;
		private UsfmMultiPaneControl uiMultiPaneControl;

		protected override void Dispose( bool disposing )
		{
			if ( disposing && ( components != null ) )
			{
				components.Dispose();
			}
			// The loader is disposed whether or not disposing is true, and it is cleared so later
			// calls see it as unloaded.
			if ( textLoader != null )
			{
				textLoader.Dispose();
				textLoader = null;
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			this.uiMultiPaneControl = new Paratext.Base.ScriptureEditor.UsfmMultiPaneControl();
			this.SuspendLayout();
			//
			// uiMultiPaneControl
			//
			this.uiMultiPaneControl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiMultiPaneControl.Location = new System.Drawing.Point( 0, 0 );
			this.uiMultiPaneControl.Name = "uiMultiPaneControl";
			this.uiMultiPaneControl.Size = new System.Drawing.Size( 269, 267 );
			this.uiMultiPaneControl.TabIndex = 0;
			this.uiMultiPaneControl.ScriptureSelectionGoto += new EventHandler<ScriptureSelectionGotoEventArgs>(this.uiMultiPaneControl_ScriptureSelectionGoto);
			this.uiMultiPaneControl.CreateContextMenu += new EventHandler<CreateContextMenuEventArgs>(this.uiMultiPaneControl_CreateContextMenu);
			this.uiMultiPaneControl.OpenSidebar += new EventHandler<Guid>(this.uiMultiPaneControl_OpenSidebar);
			//
			// ScriptureEditorControl
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add( this.uiMultiPaneControl );
			this.Name = "ScriptureEditorControl";
			this.Size = new System.Drawing.Size(269, 267);
			this.ResumeLayout(false);
		}
#endregion

		#region ScriptureEditorControl events

		/// <summary>
		/// Every event starts with an empty handler, so raising it never needs a null check.
		/// </summary>
		public event Action<WarningEventArgs> WarningEvent = a => { };
		public event EventHandler TaskButtonClicked = (a, b) => { };
		public event EventHandler ReferenceChanged = (a, b) => { };
		public event EventHandler SelectionChanged = (a, b) => { };
		public event EventHandler EditableChanged = (a, b) => { };
		public event EventHandler<CreateContextMenuEventArgs> CreateContextMenu = (a, b) => { };
		public event EventHandler<LinkClickedEventArgs> LinkClicked = (a, b) => { };
		public event EventHandler<Guid> OpenSidebar = (a, b) => { };
		public event HandledEventHandler BeforeCopy = (s, e) => { };
		public event HandledEventHandler BeforeCut = (s, e) => { };
		public event HandledEventHandler BeforePaste = (s, e) => { };
		public event EventHandler<FocusNotifyEventArgs> FocusNotify = (s, e) => { };
		public event EventHandler<TextPresentChangedEventArgs> TextPresentChanged = (a, b) => { };

		#endregion
	}
}
