/*
 * Shows a multi-select list of document names and returns the chosen ones in SelectedDocuments.
 * Callers set DocNames to fill the list, DocNamesToSelect to preselect names already in it, and
 * Init for the title and, in backup mode, the illustration choice. OK is enabled only while at
 * least one item is selected. SelectedDocuments holds the preselected list until OK replaces it
 * with the list's selection, so after Cancel it still holds what was passed in.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using NetLoc;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// Lets the user pick documents of a job's book (IDUtilities.SelectDocsInBook); in the backup
	/// mode also whether all illustrations or only the selected documents' ones are backed up.
	/// </summary>
	public class DocSelectorForm : Form
	{
		public enum DocSelectorModes
		{
			debugBackup,
			normalSelection,
			whiteSpaceReport,
			overwrittenDocs,
			otherList
		}

		/// <summary>
		/// MultiExtended allows Shift and Ctrl selection; with IntegralHeight off, the list can
		/// fill its docked space exactly.
		/// </summary>
		private readonly ListBox lstDocs = new ListBox { Dock = DockStyle.Fill, SelectionMode = SelectionMode.MultiExtended, IntegralHeight = false };
		private readonly RadioButton radioButtonFigsSelected = new RadioButton { AutoSize = true, Visible = false };
		private readonly RadioButton radioButtonFigsAll = new RadioButton { AutoSize = true, Visible = false };
		/// <summary>
		/// Setting DialogResult lets these buttons close the form with OK or Cancel.
		/// </summary>
		private readonly Button cmdOK = new Button { DialogResult = DialogResult.OK };
		private readonly Button cmdCancel = new Button { DialogResult = DialogResult.Cancel };

		public DocSelectorForm()
		{
			ClientSize = new System.Drawing.Size(420, 360);
			StartPosition = FormStartPosition.CenterParent;
			MinimizeBox = false;
			ShowInTaskbar = false;
			radioButtonFigsSelected.Text = Localizer.Str("Back up the illustrations of the selected documents");
			radioButtonFigsAll.Text = Localizer.Str("Back up all illustrations");
			cmdOK.Text = Localizer.Str("OK");
			cmdCancel.Text = Localizer.Str("Cancel");
			var options = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.TopDown, AutoSize = true };
			options.Controls.AddRange(new Control[] { radioButtonFigsSelected, radioButtonFigsAll });
			var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 34 };
			buttons.Controls.AddRange(new Control[] { cmdCancel, cmdOK });
			Controls.Add(lstDocs);
			Controls.Add(options);
			// Docking is laid out from the last control added, so the buttons sit at the very
			// bottom, the options above them, and the Fill list takes the rest.
			Controls.Add(buttons);
			AcceptButton = cmdOK;
			CancelButton = cmdCancel;
			lstDocs.SelectedIndexChanged += (sender, e) => EnableOkButton();
			// The selection is copied only on OK; the items are strings because DocNames filled
			// the list with them.
			cmdOK.Click += (sender, e) => SelectedDocuments = lstDocs.SelectedItems.Cast<string>().ToList();
		}

		public List<string> SelectedDocuments { get; private set; } = new List<string>();

		public bool BackupAllIllustrations => radioButtonFigsAll.Checked;

		public List<string> DocNames
		{
			set
			{
				lstDocs.Items.Clear();
				lstDocs.Items.AddRange(value.Cast<object>().ToArray());
				EnableOkButton();
			}
		}

		public List<string> DocNamesToSelect
		{
			set
			{
				foreach (var doc in value)
				{
					// Names that are not in the list are skipped, but the whole given list still
					// becomes SelectedDocuments.
					var index = lstDocs.Items.IndexOf(doc);
					if (index >= 0)
						lstDocs.SetSelected(index, true);
				}
				SelectedDocuments = value;
			}
		}

		/// <summary>Sets the title (and for backups the illustration choice) for the mode; otherList takes the caption.</summary>
		public void Init(DocSelectorModes displayMode, string caption = "")
		{
			var backup = displayMode == DocSelectorModes.debugBackup;
			// Only the backup mode shows the illustration radio buttons, and it starts with only
			// the selected documents' illustrations.
			radioButtonFigsSelected.Visible = radioButtonFigsAll.Visible = backup;
			radioButtonFigsSelected.Checked = backup;
			switch (displayMode)
			{
				case DocSelectorModes.debugBackup: Text = Localizer.Str("Select Documents to Backup"); break;
				case DocSelectorModes.normalSelection: Text = Localizer.Str("Select Documents"); break;
				case DocSelectorModes.whiteSpaceReport: Text = Localizer.Str("Select Documents to Analyze"); break;
				case DocSelectorModes.overwrittenDocs: Text = Localizer.Str("These documents will be overwritten"); break;
				case DocSelectorModes.otherList:
					// otherList with an empty caption keeps the current title.
					if (caption != "")
						Text = caption;
					break;
			}
			EnableOkButton();
		}

		private void EnableOkButton() => cmdOK.Enabled = lstDocs.SelectedItems.Count > 0;
	}
}
