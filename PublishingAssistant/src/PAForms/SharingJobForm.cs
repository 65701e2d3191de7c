/*
 * Shows the shared sets of a job and lets the user choose which ones to send/receive. On load it
 * first deals with the open InDesign documents that belong to the job's book: it saves them,
 * discards them or closes them, and refuses to go on while any stay open. It then merges the
 * results of local and remote change detection into one entry per set, filters those entries by
 * the combo box, and draws them as HTML rows in a virtual list. The chosen set names live in
 * namesToSync, and "Always" is put back after every selection change. The set list is cached and
 * is rebuilt by RefreshDocumentList, which runs on activation and on filter changes. After a
 * send/receive the documents that were open beforehand are reopened.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Adaptor;
using InDesign; 
using SIL.Extensions;
using LibGit2Sharp;
using quavitra;
using Paratext.Base;
using PtxUtils;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using Color = System.Drawing.Color;


namespace PublishingAssistant.PAForms
{
	public class SharingJobForm : Form
	{
		/// <summary>
		/// Each value is stored as the Key of a ListItem in the filter combo box, and the Filter
		/// property casts that key back.
		/// </summary>
		enum FormFilter
		{
			All,
			LocalChanges,
			RemoteChanges,
			Unchanged
		}

		private readonly SharedJob job;
		/// <summary>
		/// Cache behind Sets; null means the list must be rebuilt from fresh change detection the
		/// next time Sets is read.
		/// </summary>
		private List<SharedSetChangeInformation> sets;
		/// <summary>
		/// Set inside GetFilteredSetList when repairing the cloud repository fails; Load and
		/// Activated then stop their work.
		/// </summary>
		private bool closeAndExit;

		/// <summary>
		/// Builds the list lazily, so the first read after sets is cleared runs both
		/// DetectLocalChanges and DetectRemoteChanges.
		/// </summary>
		private List<SharedSetChangeInformation> Sets {
			get {
				return sets ?? ( sets = GetFilteredSetList() );
			}
		}

		private FormFilter Filter
		{
			get
			{
				// Nothing is selected until PopulateFilterComboBox runs, so the first list built
				// during Load is unfiltered.
				if ( uiFilterComboBox.SelectedIndex < 0 )
					return FormFilter.All;
				return (FormFilter)( (ListItem)uiFilterComboBox.SelectedItem ).Key;
			}
		}

		/// <summary>
		/// Holds set names, not row indexes, so a choice survives filter changes and list rebuilds;
		/// adding a name twice has no effect.
		/// </summary>
		private readonly HashSet<string> namesToSync = new HashSet<string>();
		private IContainer components;
		private TableLayoutPanel tableLayoutPanelSendRecieveBooks;
		private HtmlVirtualListControl htmlVirtualListControlSendReceiveBooks;
		private TableLayoutPanel tableLayoutPanelSendReceiveBooksButtons;
		private Button buttonSendReceiveBooks;
		private TableLayoutPanel tableLayoutPanelFilter;
		private ComboBox uiFilterComboBox;
		private Label labelFilter;
		private FlowLayoutPanel flowLayoutPanelSrCancel;
		private Button buttonCancel;
		private FlowLayoutPanel flowLayoutPanelSelectAllNone;
		private Button buttonSelectAll;
		private Button buttonSelectNone;

		// included only here because Windows Forms Designer requires a parameterless constructor.
		private SharingJobForm()
		{
			InitializeComponent();
			NetLoc.ParatextLocalizer.Ctrl( this );
		}

		/// <summary>
		/// Chains to the private constructor so that InitializeComponent and localization run
		/// before the icon and job are set.
		/// </summary>
		public SharingJobForm( SharedJob job ) :
			this()
		{
			Icon = ResourceUtilities.GetIconResource( "PA7" );
			this.job = job;
			this.closeAndExit = false;
		}

		private List<SharedSetChangeInformation> GetFilteredSetList()
		{
			var locals = this.job.DetectLocalChanges();

			// Starts empty so that, if remote detection throws, only local changes are merged into
			// the list.
			Dictionary<string, SharedFileChangeInformation> remotes = new Dictionary<string, SharedFileChangeInformation>();
			try {
				remotes = this.job.DetectRemoteChanges();
			} catch ( Exception ) {
				try {
					// Offers a repair of the cloud repository. If that raises a PAException it is
					// reported and closeAndExit is set. Close is requested in both cases, and the
					// method still goes on to build the list from local changes.
					SharingUtilities.OptionallyFixCloudRepository( this.job );
				} catch ( PAException exception ) {
					exception.ReportToUser();
					this.closeAndExit = true;
				}
				this.Close();
			}

			var dictionary = new Dictionary<string, SharedSetChangeInformation>();

			// Merges file-level changes into one entry per set name. The first file seen for a set
			// creates its entry. Flags are only ever set to true, so a set is flagged if any of
			// its files changed. Example: a set whose first file is unchanged locally and whose
			// second is modified without permission, with a set type other than Always, ends with
			// UnpermittedLocalChanges true.
			void SetOutput( Dictionary<string, SharedFileChangeInformation> changes, bool local )
			{
				foreach ( var change in changes )
				{
					var name = change.Value.SetName;
					if ( !dictionary.ContainsKey( name ) )
						dictionary[name] = change.Value.CreateSetChangeInformation;
					if ( change.Value.Status != SharedDocumentStatus.Unchanged )
					{
						if ( local )
						{
							// A local change counts as permitted when the job grants permission
							// for that file or when the set type is Always.
							if ( this.job.HasPermissions( change.Value ) || change.Value.SetType == SharedSetType.Always )
								dictionary[name].PermittedLocalChanges = true;
							else
								dictionary[name].UnpermittedLocalChanges = true;
						}
						else
						{
							dictionary[name].RemoteChanges = true;
						}
					}
				}
			}

			// Local changes go first, so a set that has local files gets its entry created from a
			// local change record.
			SetOutput( locals, true );
			SetOutput( remotes, false );

			// The LocalChanges, RemoteChanges and NoChanges properties of each entry decide which
			// filter keeps it; the All filter returns every entry.
			if ( this.Filter == FormFilter.LocalChanges )
				return dictionary.Values.Where( x => x.LocalChanges ).ToList();
			if ( this.Filter == FormFilter.RemoteChanges )
				return dictionary.Values.Where( x => x.RemoteChanges ).ToList();
			if ( this.Filter == FormFilter.Unchanged )
				return dictionary.Values.Where( x => x.NoChanges ).ToList();
			return dictionary.Values.ToList();
		}

		private void SharedJobForm_Load( object sender, EventArgs e )
		{
			var success = DebugUtilities.CatchEventExceptions( () => {
				Text = NetLoc.Localizer.Str( "Send/Receive Job" ) + ": " + job.FriendlyName;

				// delete the chapters that need to be deleted
				if ( this.job.Job.JobBook != null )
				{
					// Book documents are verified and saved before the list is built. Exceptions
					// from SaveChangedDocuments, such as QuietPACancel on Cancel, go to
					// CatchEventExceptions; when it reports failure, the form closes.
					this.job.VerifyBookDocuments( this.job.Job.JobBook.IdBook );
					this.SaveChangedDocuments();
				}

				try {
					SetupSendReceiveList();
					// SetupSendReceiveList reads Sets, and that read is where a failed repair sets
					// closeAndExit; the default selection and filter setup are then skipped.
					if ( this.closeAndExit ) {
						return;
					}
					SelectDefaultBooks();
					PopulateFilterComboBox();
				} catch (RepositoryNotFoundException exception) {
					ErrorUtils.LogException( exception );
					if ( exception.Message.Contains( "Local" ) ) {
						SharingUtilities.OptionallyFixLocalRepository( this.job );
					} else if ( exception.Message.Contains( "Remote" ) ) {
						SharingUtilities.OptionallyFixCloudRepository( this.job );
					} else {
						throw;
					}
				}
				
			} );
			if ( !success )
				this.Close();
		}

		/// <summary>
		/// Makes four passes over the open documents of the job's book. Modified writable ones are
		/// offered for saving and closing. Modified read-only ones are offered for discarding.
		/// Unmodified ones are closed without asking. Any that are still open raise
		/// InvalidPADataException. Cancel at either prompt throws QuietPACancel.
		/// </summary>
		private void SaveChangedDocuments()
		{
			if ( IDUtilities.IsIDAppRunning() )
			{
				var unsavedDocuments =
					PAGlobal.IDApp.Documents
					.IDToEnumerable()
					.Where( d => IsInterestingFunction( d, true, false, false, true ) )
					.Select( d => d.Name ).ToList();
				var unsavedCount = unsavedDocuments.Count;
				if ( unsavedCount > 0 )
				{
					string names = "\r\n\r\n" + string.Join( ", ", unsavedDocuments );
					string message = string.Format("You have {0} unsaved documents, listed below. Would you like Publishing Assistant to save them?", unsavedCount) + names;
					string message2 = string.Format(NetLoc.Localizer.Str("You have {0} unsaved documents, listed below. Would you like Publishing Assistant to save them?"), unsavedCount) + names;
					DialogResult result = UI.TestableMessageBox(
						message,
						message2,
						NetLoc.Localizer.Str( "Save Changes?" ),
						MessageBoxButtons.YesNoCancel,
						MessageBoxIcon.Question );
					if ( result == DialogResult.Cancel )
						throw new QuietPACancel();
					var success = true;
					if ( result == DialogResult.Yes )
					{
						// If saving or closing fails with one of the listed COM error codes, the
						// failure is logged and recorded instead of rethrown. After the loop, that
						// recorded failure raises InvalidPADataException.
						foreach ( InDesign.Document doc in PAGlobal.IDApp.Documents.IDToList() )
							try
							{
								if ( IsInterestingFunction(doc, true, false, false, true) )
								{
									doc.Save();
									doc.Close( idSaveOptions.idAsk );
								}
							}
							catch ( System.Runtime.InteropServices.COMException e )
							{
								ErrorUtils.LogException( e );
								ErrorUtils.LogParameters( "PAE-13097" );
								PADebug.LogObject( doc );
								if ( e.ErrorCode != 2
									&& e.ErrorCode != 25345
									&& e.ErrorCode != 3598
									&& e.ErrorCode != 5 )
									throw;
								success = false;
							}
					}
					if ( !success )
						throw new InvalidPADataException( "Publishing Assistant was unable to save your files. You must close them before you can do a send/receive.",
							NetLoc.Localizer.Str( "Publishing Assistant was unable to save your files. You must close them before you can do a send/receive." ) );
				}

				unsavedDocuments =
					PAGlobal.IDApp.Documents
					.IDToEnumerable()
					.Where( d => IsInterestingFunction(d, true, false, true, false) )
					.Select( d => d.Name ).ToList();
				unsavedCount = unsavedDocuments.Count;
				if ( unsavedCount > 0 )
				{
					string names = "\r\n\r\n" + string.Join( ", ", unsavedDocuments );
					string message = string.Format("You have {0} unsaved read-only documents, listed below. It is likely that they have small changes automatically introduced by InDesign when they were open. Would you like Publishing Assistant to throw them away?", unsavedCount) + names;
					string message2 = string.Format(NetLoc.Localizer.Str("You have {0} unsaved read-only documents, listed below. It is likely that they have small changes automatically introduced by InDesign when they were open. Would you like Publishing Assistant to throw them away?"), unsavedCount) + names;
					DialogResult result = UI.TestableMessageBox(
						message,
						message2,
						NetLoc.Localizer.Str( "Throw away unsaved documents?" ),
						MessageBoxButtons.YesNoCancel,
						MessageBoxIcon.Question );
					if ( result == DialogResult.Cancel )
						throw new QuietPACancel();
					// Only a Yes answer closes the read-only documents without saving; a No answer
					// leaves them open, and the final pass then rejects them.
					if ( result == DialogResult.Yes )
						foreach ( InDesign.Document doc in PAGlobal.IDApp.Documents.IDToList() )
							try
							{
								if ( IsInterestingFunction(doc, true, false, true, false) )
									doc.Close( idSaveOptions.idNo );
							}
							catch ( System.Runtime.InteropServices.COMException e )
							{
								ErrorUtils.LogException( e );
								throw;
							}
				}

				// Book documents that are not modified are closed without saving and without
				// asking.
				foreach ( InDesign.Document doc in PAGlobal.IDApp.Documents.IDToList() )
					try
					{
						if ( IsInterestingFunction(doc, false, true, false, false) )
							doc.Close( idSaveOptions.idNo );
					}
					catch ( System.Runtime.InteropServices.COMException e )
					{
						ErrorUtils.LogException( e );
						throw;
					}

				// With every flag false, this matches any remaining book document, for example
				// modified documents the user chose not to save.
				var openDocuments =
					PAGlobal.IDApp.Documents
					.IDToEnumerable()
					.Where( d => IsInterestingFunction( d, false, false, false, false ) )
					.Select( d => d.Name ).ToList();
				if ( openDocuments.Count > 0 )
				{
					string docsList = "\r\n\r\n" + string.Join( ", ", openDocuments );
					string message = string.Format("You have {0} open documents for this job, listed below. They must all be closed before you can do a send/receive.", openDocuments.Count) + docsList;
					string message2 = string.Format(NetLoc.Localizer.Str("You have {0} open documents for this job, listed below. They must all be closed before you can do a send/receive."), openDocuments.Count) + docsList;
					throw new InvalidPADataException( message, message2 );
				}
			}
		}

		/// <summary>
		/// A document qualifies only if its full name matches a book content entry, ignoring case;
		/// each true flag then adds one more condition. Example: (true, false, true, false) selects
		/// documents that are modified and whose file is read-only.
		/// </summary>
		bool IsInterestingFunction( InDesign.Document document, bool onlyModified, bool onlyNotModified, bool onlyReadOnly, bool onlyNotReadOnly )
		{
			if ( !job.Job.JobBook.BookContents.IDToEnumerable().Any( c => String.Equals( c.FullName, document.FullName, StringComparison.InvariantCultureIgnoreCase ) ) )
				return false;
			if ( onlyModified && !document.Modified )
				return false;
			if ( onlyNotModified && document.Modified )
				return false;
			if ( onlyReadOnly && !new FileInfo( document.IDFullName() ).IsReadOnly )
				return false;
			if ( onlyNotReadOnly && new FileInfo( document.IDFullName() ).IsReadOnly )
				return false;
			return true;
		}

		private void PopulateFilterComboBox()
		{
			// Populate the Filter ComboBox
			var itemAll = NetLoc.Localizer.Str( "All" );
			var itemLocal = NetLoc.Localizer.Str( "Local Changes" );
			var itemRemote = NetLoc.Localizer.Str( "Remote Changes" );
			var itemUnchanged = NetLoc.Localizer.Str( "Unchanged" );

			uiFilterComboBox.BeginUpdate();
			uiFilterComboBox.Items.Clear();
			uiFilterComboBox.Items.Add( new ListItem( itemAll, FormFilter.All ) );
			uiFilterComboBox.Items.Add( new ListItem( itemLocal, FormFilter.LocalChanges ) );
			uiFilterComboBox.Items.Add( new ListItem( itemRemote, FormFilter.RemoteChanges ) );
			uiFilterComboBox.Items.Add( new ListItem( itemUnchanged, FormFilter.Unchanged ) );
			// Setting the index raises SelectedIndexChanged, which rebuilds the list through
			// RefreshDocumentList using the All filter.
			uiFilterComboBox.SelectedIndex = 0;
			uiFilterComboBox.EndUpdate();
		}

		private void SetupSendReceiveList()
		{
			// repeat manual setting of properties from the designer, since they won't hold across uses of our form constructor
			htmlVirtualListControlSendReceiveBooks.BackColor = Color.White;
			htmlVirtualListControlSendReceiveBooks.BorderStyle = BorderStyle.FixedSingle;
			htmlVirtualListControlSendReceiveBooks.MinItemHeight = 15;
			htmlVirtualListControlSendReceiveBooks.SelectionMode = SelectionMode.None;
			htmlVirtualListControlSendReceiveBooks.Css = ResourceUtilities.GetStringResource( "SendReceiveCss" );
			htmlVirtualListControlSendReceiveBooks.ForceArrowCursor = false;
			// Uses the first letter of each localized word. The appended "S" or "R" makes sure
			// index 0 exists even if the localized word is empty. Example: "Send" gives "SendS"[0]
			// = 'S', so the header reads "S/R?".
			var sendReceiveQuestion = ( NetLoc.Localizer.Str( "Send" ) + "S" ) [0] + "/" + ( NetLoc.Localizer.Str( "Receive" ) + "R" ) [0] + "?";
			htmlVirtualListControlSendReceiveBooks.HeaderHtml = "<th>" + sendReceiveQuestion + "</th>" +
				"<th>" + NetLoc.Localizer.Str( "Type" ) + "</th>" + "<th>" + NetLoc.Localizer.Str( "Name" ) + "</th>" +
				"<th>" + NetLoc.Localizer.Str( "User" ) + "</th>" + "<th>" + NetLoc.Localizer.Str( "Changes?" ) + "</th>";
			// Reading Sets here builds the set list for the first time.
			htmlVirtualListControlSendReceiveBooks.ItemCount = Sets.Count;
			htmlVirtualListControlSendReceiveBooks.BorderStyle = BorderStyle.None; // do this after setting the initial html; otherwise there's a big gap between header and list.

			// handle the navigate event, so the checkbox also toggles when the row is clicked
			htmlVirtualListControlSendReceiveBooks.HtmlEditor.BeforeNavigate += HtmlVirtualListControlSendReceiveBooks_BeforeNavigate;
			
		}

		/// <summary>
		/// Link targets come from RenderItem as "Index:n"; the text after the colon is parsed as
		/// the row index to toggle.
		/// </summary>
		private void HtmlVirtualListControlSendReceiveBooks_BeforeNavigate( object sender, quavitra.BeforeNavigateEventArgs e )
		{
			DebugUtilities.CatchEventExceptions( () => {
				var s = e.Target.Split( new char[] { ':' } );
				int index = int.Parse( s [1] );
				SelectBook( index );
			} );
		}

		private void htmlVirtualListControlSendReceiveBooks_RenderItem( object sender, HtmlVirtualListItemRenderEventArgs e )
		{
			DebugUtilities.CatchEventExceptions( () => {
				var setName = Sets [e.Index];
				// The checkbox is a link, so clicking it goes through BeforeNavigate and toggles
				// the row.
				var checkbox = string.Format( "<a href='Index:{0}'>{1}</a>", e.Index, namesToSync.Contains( setName.SetName ) ? '☑' : '☐' );

				var changesHtml = new HashSet<string>();
				if ( setName.RemoteChanges )
					changesHtml.Add( "<span class='status_remote'>" + NetLoc.Localizer.Str( "Remote" ) + "</span>" );
				// Unpermitted local changes take precedence, so a row shows at most one local
				// label.
				if ( setName.UnpermittedLocalChanges )
					changesHtml.Add( "<span class='status_local'>" + NetLoc.Localizer.Str( "Local (unpermitted)" ) + "</span>" );
				else if ( setName.PermittedLocalChanges )
					changesHtml.Add( "<span class='status_local'>" + NetLoc.Localizer.Str( "Local" ) + "</span>" );
				if ( setName.NoChanges )
					changesHtml.Add( "<span class='status_none'>" + NetLoc.Localizer.Str( "None" ) + "</span>" );

				var editor = job.GetPermissions().GetEditor( setName );
				// The up arrow marks permitted local changes. The down arrow marks remote changes,
				// and also local changes without permission, since those will be overwritten. The
				// "!" marks local changes without permission.
				var hasLocalOnly = setName.LocalChanges && job.HasPermissions( setName ) ? "<span>&#8593;</span>" : "";
				var hasRemote = setName.RemoteChanges || ( !job.HasPermissions( setName ) && setName.LocalChanges ) ? "<span>&#8595;</span>" : "";
				var hasLocalUnpermitted = setName.LocalChanges && !job.HasPermissions( setName ) ? "<span>!</span>" : "";
				e.Html = "<td>" + checkbox + hasLocalOnly + hasRemote + hasLocalUnpermitted + "</td><td>" + setName.TypeName + "</td><td>" + setName.DocumentName + "</td><td>" + editor + "</td>"
					+ "<td>" + string.Join( "", changesHtml ) + "</td>";
			} );
		}

		private void htmlVirtualListControlSendReceiveBooks_DoubleClick( object sender, EventArgs e )
		{
			SelectBook( htmlVirtualListControlSendReceiveBooks.SelectedIndex );
		}

		/// <summary>
		/// Preselects every set the user has permission for that has some change, plus "Always".
		/// </summary>
		private void SelectDefaultBooks()
		{
			this.namesToSync.Clear();
			foreach ( var set in this.Sets ) {
				if ( this.job.HasPermissions( set ) && !set.NoChanges ) {
					this.namesToSync.Add( set.SetName );
				}
			}
			this.namesToSync.Add( "Always" );
		}

		private void SelectBook( int index )
		{
			var setName = Sets[index].SetName;
			if ( !namesToSync.Contains( setName ) )
				namesToSync.Add( setName );
			else
				namesToSync.Remove( setName );
			// "Always" is added back after every toggle, so it cannot stay deselected.
			namesToSync.Add( "Always" );
			// Setting ItemCount again is how the list is redrawn with the new checkbox states.
			htmlVirtualListControlSendReceiveBooks.ItemCount = Sets.Count;
		}

		private void buttonSendReceiveBooks_Click( object sender, EventArgs e )
		{
			DebugUtilities.CatchClickExceptions( SendReceiveClick );
		}

		/// <summary>
		/// Records the full names of the open documents and the active one before syncing, then
		/// reopens them afterwards, with the active document opened last.
		/// </summary>
		void SendReceiveClick()
		{
			List<string> ids = new List<string>();
			String active = null;
			if ( IDUtilities.IsIDAppRunning() )
			{
				foreach ( InDesign.Document doc in PAGlobal.IDApp.Documents.IDToList() )
				{
					try
					{
						ids.Add( doc.FullName );
					}
					catch ( System.Runtime.InteropServices.COMException cex )
					{
						// A document whose name lookup fails with this COM error code is skipped;
						// any other error is rethrown.
						if ( cex.ErrorCode != 25402 )
							throw;
					}
				}

				if ( ids.Count > 0 )
				{
					try
					{
						active = PAGlobal.IDApp.ActiveDocument.FullName;
					}
					catch ( System.Runtime.InteropServices.COMException cex )
					{
						if ( cex.ErrorCode != 25402 && cex.ErrorCode != 25348 )
							throw;
					}
				}
			}

			var books = Sets.Where( s => namesToSync.Contains( s.SetName ) ).ToList();

			// if user is sending or receiving a chapter that belongs to another user's set, they risk overwriting that user's
			// changes but might not be aware they are doing that. So give them a confirmation prompt.
			List<String> booksWithoutPermission = new List<string>();
			// Asks for confirmation when a selected non-Always set without permission has local
			// changes; answering No keeps the form open without syncing.
			foreach ( var book in books )
				if ( book.SetName != "Always" && !this.job.HasPermissions( book ) && Sets.Any( x => x.SetName == book.SetName && x.LocalChanges ) )
					booksWithoutPermission.Add( book.SetName );
			if ( booksWithoutPermission.Count > 0 &&
				 UI.TestableMessageBox(
					String.Format( "You have requested an update of books you do not have permission to edit. Your local changes to the following books will be overwritten. Are you sure? {0}", String.Join( " ", booksWithoutPermission ) ),
					String.Format( NetLoc.Localizer.Str( "You have requested an update of books you do not have permission to edit. Your local changes to the following books will be overwritten. Are you sure?" ) + "\r\n\r\n{0}", String.Join( "\r\n", booksWithoutPermission ) ),
					NetLoc.Localizer.Str( "Overwrite Books?" ), MessageBoxButtons.YesNo, MessageBoxIcon.Warning )
				 == DialogResult.No )
				return; // abandon the action, keep the wizard open

			// Only sets that are in the current filtered list and are selected are passed on;
			// selected sets hidden by the filter are not synced.
			this.job.SendReceiveWithProgressBar(Sets.Where(s => namesToSync.Contains(s.SetName)).ToList());

			foreach ( var id in ids )
				PAGlobal.IDApp.IDOpenDocument( id );
			if ( active != null )
				PAGlobal.IDApp.IDOpenDocument( active );

			// Close runs only when the send/receive returns normally; an exception leaves it to
			// CatchClickExceptions.
			Close();
		}

		/// <summary>
		/// Clears the cache and reads Sets again, which re-detects changes and applies the current
		/// filter before the list is redrawn.
		/// </summary>
		private void RefreshDocumentList()
		{
			sets = null;
			htmlVirtualListControlSendReceiveBooks.ItemCount = Sets.Count;
		}

		private void buttonCancel_Click( object sender, EventArgs e )
		{
			DialogResult = DialogResult.Cancel;
			Close();
		}

		private void comboBoxFilter_SelectedIndexChanged( object sender, EventArgs e )
		{
			DebugUtilities.CatchClickExceptions( RefreshDocumentList );
		}

		/// <summary>
		/// Runs each time the form gains focus, so changes made in other windows show up. It is
		/// skipped after a failed repository repair.
		/// </summary>
		private void SharedJobForm_Activated( object sender, EventArgs e )
		{
			if ( closeAndExit )
				return;
			DebugUtilities.CatchEventExceptions( RefreshDocumentList );
		}

		private void buttonSelectAll_Click( object sender, EventArgs e )
		{
			DebugUtilities.CatchClickExceptions( () => {
				// Adds only the sets in the currently filtered list.
				namesToSync.AddRange( this.Sets.Select( x => x.SetName ) );
				RefreshDocumentList();
			} );
		}

		private void buttonSelectNone_Click( object sender, EventArgs e )
		{
			DebugUtilities.CatchClickExceptions( () => {
				namesToSync.Clear();
				// "Always" stays selected even after clearing.
				namesToSync.Add( "Always" );
				RefreshDocumentList();
			} );
		}

		/// <summary>
		///     Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if ( disposing && ( components != null ) )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code

		/// <summary>
		///     Required method for Designer support - do not modify the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.tableLayoutPanelSendRecieveBooks = new System.Windows.Forms.TableLayoutPanel();
			this.htmlVirtualListControlSendReceiveBooks = new Paratext.Base.HtmlVirtualListControl();
			this.tableLayoutPanelSendReceiveBooksButtons = new System.Windows.Forms.TableLayoutPanel();
			this.flowLayoutPanelSelectAllNone = new System.Windows.Forms.FlowLayoutPanel();
			this.buttonSelectAll = new System.Windows.Forms.Button();
			this.buttonSelectNone = new System.Windows.Forms.Button();
			this.flowLayoutPanelSrCancel = new System.Windows.Forms.FlowLayoutPanel();
			this.buttonSendReceiveBooks = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.tableLayoutPanelFilter = new System.Windows.Forms.TableLayoutPanel();
			this.uiFilterComboBox = new System.Windows.Forms.ComboBox();
			this.labelFilter = new System.Windows.Forms.Label();
			this.tableLayoutPanelSendRecieveBooks.SuspendLayout();
			this.tableLayoutPanelSendReceiveBooksButtons.SuspendLayout();
			this.flowLayoutPanelSelectAllNone.SuspendLayout();
			this.flowLayoutPanelSrCancel.SuspendLayout();
			this.tableLayoutPanelFilter.SuspendLayout();
			this.SuspendLayout();
			// 
			// tableLayoutPanelSendRecieveBooks
			// 
			this.tableLayoutPanelSendRecieveBooks.ColumnCount = 1;
			this.tableLayoutPanelSendRecieveBooks.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelSendRecieveBooks.Controls.Add(this.htmlVirtualListControlSendReceiveBooks, 0, 1);
			this.tableLayoutPanelSendRecieveBooks.Controls.Add(this.tableLayoutPanelSendReceiveBooksButtons, 0, 2);
			this.tableLayoutPanelSendRecieveBooks.Controls.Add(this.tableLayoutPanelFilter, 0, 0);
			this.tableLayoutPanelSendRecieveBooks.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelSendRecieveBooks.Location = new System.Drawing.Point(10, 10);
			this.tableLayoutPanelSendRecieveBooks.Name = "tableLayoutPanelSendRecieveBooks";
			this.tableLayoutPanelSendRecieveBooks.RowCount = 3;
			this.tableLayoutPanelSendRecieveBooks.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
			this.tableLayoutPanelSendRecieveBooks.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 90F));
			this.tableLayoutPanelSendRecieveBooks.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10F));
			this.tableLayoutPanelSendRecieveBooks.Size = new System.Drawing.Size(780, 430);
			this.tableLayoutPanelSendRecieveBooks.TabIndex = 1;
			// 
			// htmlVirtualListControlSendReceiveBooks
			// 
			this.htmlVirtualListControlSendReceiveBooks.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.htmlVirtualListControlSendReceiveBooks.BackColor = System.Drawing.Color.White;
			this.htmlVirtualListControlSendReceiveBooks.FollowHtml = null;
			this.htmlVirtualListControlSendReceiveBooks.FooterHtml = "";
			this.htmlVirtualListControlSendReceiveBooks.HeaderHtml = "";
			this.htmlVirtualListControlSendReceiveBooks.Location = new System.Drawing.Point(2, 37);
			this.htmlVirtualListControlSendReceiveBooks.Margin = new System.Windows.Forms.Padding(2);
			this.htmlVirtualListControlSendReceiveBooks.Name = "htmlVirtualListControlSendReceiveBooks";
			this.htmlVirtualListControlSendReceiveBooks.Size = new System.Drawing.Size(776, 351);
			this.htmlVirtualListControlSendReceiveBooks.SmallChange = 0;
			this.htmlVirtualListControlSendReceiveBooks.TabIndex = 0;
			this.htmlVirtualListControlSendReceiveBooks.RenderItem += new System.EventHandler<Paratext.Base.HtmlVirtualListItemRenderEventArgs>(this.htmlVirtualListControlSendReceiveBooks_RenderItem);
			this.htmlVirtualListControlSendReceiveBooks.DoubleClick += new System.EventHandler(this.htmlVirtualListControlSendReceiveBooks_DoubleClick);
			// 
			// tableLayoutPanelSendReceiveBooksButtons
			// 
			this.tableLayoutPanelSendReceiveBooksButtons.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.tableLayoutPanelSendReceiveBooksButtons.ColumnCount = 2;
			this.tableLayoutPanelSendReceiveBooksButtons.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelSendReceiveBooksButtons.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelSendReceiveBooksButtons.Controls.Add(this.flowLayoutPanelSelectAllNone, 0, 0);
			this.tableLayoutPanelSendReceiveBooksButtons.Controls.Add(this.flowLayoutPanelSrCancel, 1, 0);
			this.tableLayoutPanelSendReceiveBooksButtons.Location = new System.Drawing.Point(0, 390);
			this.tableLayoutPanelSendReceiveBooksButtons.Margin = new System.Windows.Forms.Padding(0);
			this.tableLayoutPanelSendReceiveBooksButtons.Name = "tableLayoutPanelSendReceiveBooksButtons";
			this.tableLayoutPanelSendReceiveBooksButtons.RowCount = 1;
			this.tableLayoutPanelSendReceiveBooksButtons.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelSendReceiveBooksButtons.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40F));
			this.tableLayoutPanelSendReceiveBooksButtons.Size = new System.Drawing.Size(780, 40);
			this.tableLayoutPanelSendReceiveBooksButtons.TabIndex = 1;
			// 
			// flowLayoutPanelSelectAllNone
			// 
			this.flowLayoutPanelSelectAllNone.Anchor = System.Windows.Forms.AnchorStyles.Left;
			this.flowLayoutPanelSelectAllNone.AutoSize = true;
			this.flowLayoutPanelSelectAllNone.Controls.Add(this.buttonSelectAll);
			this.flowLayoutPanelSelectAllNone.Controls.Add(this.buttonSelectNone);
			this.flowLayoutPanelSelectAllNone.Location = new System.Drawing.Point(0, 5);
			this.flowLayoutPanelSelectAllNone.Margin = new System.Windows.Forms.Padding(0);
			this.flowLayoutPanelSelectAllNone.Name = "flowLayoutPanelSelectAllNone";
			this.flowLayoutPanelSelectAllNone.Size = new System.Drawing.Size(149, 29);
			this.flowLayoutPanelSelectAllNone.TabIndex = 3;
			// 
			// buttonSelectAll
			// 
			this.buttonSelectAll.AutoSize = true;
			this.buttonSelectAll.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.buttonSelectAll.Location = new System.Drawing.Point(3, 3);
			this.buttonSelectAll.Name = "buttonSelectAll";
			this.buttonSelectAll.Size = new System.Drawing.Size(61, 23);
			this.buttonSelectAll.TabIndex = 0;
			this.buttonSelectAll.Text = "Select All";
			this.buttonSelectAll.UseVisualStyleBackColor = true;
			this.buttonSelectAll.Click += new System.EventHandler(this.buttonSelectAll_Click);
			// 
			// buttonSelectNone
			// 
			this.buttonSelectNone.AutoSize = true;
			this.buttonSelectNone.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.buttonSelectNone.Location = new System.Drawing.Point(70, 3);
			this.buttonSelectNone.Name = "buttonSelectNone";
			this.buttonSelectNone.Size = new System.Drawing.Size(76, 23);
			this.buttonSelectNone.TabIndex = 1;
			this.buttonSelectNone.Text = "Select None";
			this.buttonSelectNone.UseVisualStyleBackColor = true;
			this.buttonSelectNone.Click += new System.EventHandler(this.buttonSelectNone_Click);
			// 
			// flowLayoutPanelSrCancel
			// 
			this.flowLayoutPanelSrCancel.Anchor = System.Windows.Forms.AnchorStyles.Right;
			this.flowLayoutPanelSrCancel.AutoSize = true;
			this.flowLayoutPanelSrCancel.Controls.Add(this.buttonSendReceiveBooks);
			this.flowLayoutPanelSrCancel.Controls.Add(this.buttonCancel);
			this.flowLayoutPanelSrCancel.Location = new System.Drawing.Point(631, 5);
			this.flowLayoutPanelSrCancel.Margin = new System.Windows.Forms.Padding(0);
			this.flowLayoutPanelSrCancel.Name = "flowLayoutPanelSrCancel";
			this.flowLayoutPanelSrCancel.Size = new System.Drawing.Size(149, 29);
			this.flowLayoutPanelSrCancel.TabIndex = 2;
			// 
			// buttonSendReceiveBooks
			// 
			this.buttonSendReceiveBooks.AutoSize = true;
			this.buttonSendReceiveBooks.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.buttonSendReceiveBooks.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonSendReceiveBooks.Location = new System.Drawing.Point(3, 3);
			this.buttonSendReceiveBooks.Name = "buttonSendReceiveBooks";
			this.buttonSendReceiveBooks.Size = new System.Drawing.Size(87, 23);
			this.buttonSendReceiveBooks.TabIndex = 0;
			this.buttonSendReceiveBooks.Text = "Send/Receive";
			this.buttonSendReceiveBooks.UseVisualStyleBackColor = true;
			this.buttonSendReceiveBooks.Click += new System.EventHandler(this.buttonSendReceiveBooks_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.AutoSize = true;
			this.buttonCancel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(96, 3);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new System.Drawing.Size(50, 23);
			this.buttonCancel.TabIndex = 1;
			this.buttonCancel.Text = "Cancel";
			this.buttonCancel.UseVisualStyleBackColor = true;
			this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
			// 
			// tableLayoutPanelFilter
			// 
			this.tableLayoutPanelFilter.ColumnCount = 2;
			this.tableLayoutPanelFilter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelFilter.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150F));
			this.tableLayoutPanelFilter.Controls.Add(this.uiFilterComboBox, 1, 0);
			this.tableLayoutPanelFilter.Controls.Add(this.labelFilter, 0, 0);
			this.tableLayoutPanelFilter.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelFilter.Location = new System.Drawing.Point(0, 0);
			this.tableLayoutPanelFilter.Margin = new System.Windows.Forms.Padding(0);
			this.tableLayoutPanelFilter.Name = "tableLayoutPanelFilter";
			this.tableLayoutPanelFilter.RowCount = 1;
			this.tableLayoutPanelFilter.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelFilter.Size = new System.Drawing.Size(780, 35);
			this.tableLayoutPanelFilter.TabIndex = 2;
			// 
			// uiFilterComboBox
			// 
			this.uiFilterComboBox.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.uiFilterComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.uiFilterComboBox.FormattingEnabled = true;
			this.uiFilterComboBox.Location = new System.Drawing.Point(633, 7);
			this.uiFilterComboBox.Name = "uiFilterComboBox";
			this.uiFilterComboBox.Size = new System.Drawing.Size(144, 21);
			this.uiFilterComboBox.TabIndex = 0;
			this.uiFilterComboBox.SelectedIndexChanged += new System.EventHandler(this.comboBoxFilter_SelectedIndexChanged);
			// 
			// labelFilter
			// 
			this.labelFilter.Anchor = System.Windows.Forms.AnchorStyles.Right;
			this.labelFilter.AutoSize = true;
			this.labelFilter.Location = new System.Drawing.Point(590, 11);
			this.labelFilter.Name = "labelFilter";
			this.labelFilter.Size = new System.Drawing.Size(37, 13);
			this.labelFilter.TabIndex = 1;
			this.labelFilter.Text = "Show:";
			// 
			// SharingJobForm
			// 
			this.AcceptButton = this.buttonSendReceiveBooks;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(800, 450);
			this.Controls.Add(this.tableLayoutPanelSendRecieveBooks);
			this.Name = "SharingJobForm";
			this.Padding = new System.Windows.Forms.Padding(10);
			this.Text = "SharingJobForm";
			this.Activated += new System.EventHandler(this.SharedJobForm_Activated);
			this.Load += new System.EventHandler(this.SharedJobForm_Load);
			this.tableLayoutPanelSendRecieveBooks.ResumeLayout(false);
			this.tableLayoutPanelSendReceiveBooksButtons.ResumeLayout(false);
			this.tableLayoutPanelSendReceiveBooksButtons.PerformLayout();
			this.flowLayoutPanelSelectAllNone.ResumeLayout(false);
			this.flowLayoutPanelSelectAllNone.PerformLayout();
			this.flowLayoutPanelSrCancel.ResumeLayout(false);
			this.flowLayoutPanelSrCancel.PerformLayout();
			this.tableLayoutPanelFilter.ResumeLayout(false);
			this.tableLayoutPanelFilter.PerformLayout();
			this.ResumeLayout(false);

		}

		#endregion
	}
}
