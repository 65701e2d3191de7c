using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using NetLoc;
using PublishingAssistant.Documents;
using PublishingAssistant.Utilities;
using PtxUtils;

namespace PublishingAssistant.PAForms
{
	///<summary>
	///    A form to edit metadata in InDesign Documents
	///</summary>
	public class UserEditDocMetadataForm : Form
	{
		/// <summary>
		/// Constructor
		/// </summary>
		private UserEditDocMetadataForm()
		{
			InitializeComponent();
			ParatextLocalizer.Ctrl(this);
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="document"></param>
		/// <param name="book"></param>
		public UserEditDocMetadataForm(PADocument document, PABook book) : this()
		{
			// The grid is built here and placed in row 1 of TableLayoutPanel1 when the form loads.
			dataGridView = new DataGridView();
			Icon = ResourceUtilities.GetIconResource("PA7");
			this.book = book;
			selectedDocuments.Add(document.IDDoc.FullName);
		}

		/// <summary>
		/// Fill table with values
		/// </summary>
		void FillTable()
		{
			// Declare DataTable and DataColumn objects  
			table = new DataTable();

			// Create new DataColumn, set DataType, ColumnName and add to DataTable.    
			table.Columns.Add(Localizer.Str("Document"), typeof(string));

			// Create second column.
			table.Columns.Add(Localizer.Str("Original Value"), typeof(string));

			// Create third column.
			table.Columns.Add(Localizer.Str("Current Value"), typeof(string));

			// Create fourth column.
			table.Columns.Add(Localizer.Str("New Value"), typeof(string));

			// Create new DataRow objects and add to DataTable.  
			foreach (string docPath in selectedDocuments.ToArray()) // ToArray to allow modification
			{
				PADocument doc;
				// GetActiveDocument also replaces the book field with the document's book.
				if (System.IO.File.Exists(docPath) && ActiveCacheUtilities.GetActiveDocument(docPath, out doc, out book))
				{
					string value = DocumentMetadata.Metadata(doc.IDDoc)[currentPropertyIndex];
					// Current and New start equal; a row counts as changed only once the user
					// makes New differ from Current.
					table.Rows.Add(doc.DocFileName, DocumentMetadata.OriginalMetadata(doc.IDDoc)[currentPropertyIndex], value, value);

				}
				else
				{
					// Dropping missing or inactive documents keeps row i of the table paired with
					// selectedDocuments[i], which the save and reset loops depend on.
					selectedDocuments.Remove(docPath);
				}
			}
		}

		/// <summary>
		/// Fill table with emty values
		/// </summary>
		void EmptyTable()
		{
			// Declare DataTable and DataColumn objects  
			table = new DataTable();
			DataColumn column;
			DataRow row;

			// Create new DataColumn, set DataType, ColumnName and add to DataTable.    
			column = new DataColumn();
			column.DataType = Type.GetType("System.String");
			column.ColumnName = Localizer.Str("Document");
			// Add the Column to the DataColumnCollection.
			table.Columns.Add(column);

			// Create second column.
			column = new DataColumn();
			column.DataType = Type.GetType("System.String");
			column.ColumnName = Localizer.Str("Original Value");
			table.Columns.Add(column);

			// Create third column.
			column = new DataColumn();
			column.DataType = Type.GetType("System.String");
			column.ColumnName = Localizer.Str("Current Value");
			table.Columns.Add(column);

			// Create fourth column.
			column = new DataColumn();
			column.DataType = Type.GetType("System.String");
			column.ColumnName = Localizer.Str("New Value");
			table.Columns.Add(column);

			// Create new DataRow objects and add to DataTable.  
			foreach (string docPath in selectedDocuments.ToArray()) // ToArray to allow modification
			{
				// With no folder separator LastIndexOf gives -1, so the whole path is shown.
				string doc = docPath.Substring(docPath.LastIndexOf(System.IO.Path.DirectorySeparatorChar)+1);
				row = table.NewRow();
				row[0] = doc;
				row[1] = "??";
				row[2] = "??";
				row[3] = "??";
				table.Rows.Add(row);
			}
		}

		/// <summary>
		/// OK Button press 
		/// </summary>
		void ButtonOK_Click(object sender, EventArgs e)
		{
			DebugUtilities.CatchClickExceptions(() =>
			{
				if (SaveChangesVerbose())
				{
					// Setting DialogResult closes a modal form, which runs FormClosing; after the
					// save or a No Current equals New, so no second prompt appears.
					DialogResult = DialogResult.OK;
				}
			});
		}

		/// <summary>
		/// Form load event
		/// </summary>
		void EditDocMetadataForm_Load(object sender, EventArgs e)
		{
			if (!DebugUtilities.CatchEventExceptions(() =>
			{
				propertyComboBox.Items.Clear();
				foreach (string name in DocumentMetadata.PropertyNames())
				{
					propertyComboBox.Items.Add(name);
				}
				// Set before SelectedIndex so the event it raises computes 1 as the next index,
				// matches this value and returns before SaveChangesVerbose reads a table that
				// FillTable has not built yet.
				currentPropertyIndex = 1; // 0 would be the filename which is not editable
				propertyComboBox.SelectedIndex = 0; // The "0" is so the auto selection is not Copyright
				FillTable();
				TableLayoutPanel1.Controls.Add(dataGridView, 0, 1);
				dataGridView.AutoGenerateColumns = true;
				dataGridView.Dock = DockStyle.Fill;
				dataGridView.DataSource = table;
				dataGridView.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders;
				dataGridView.BorderStyle = BorderStyle.Fixed3D;
				dataGridView.EditMode = DataGridViewEditMode.EditOnEnter; // Could also be F2, but the cell must be double-clicked
				dataGridView.AutoResizeColumns();
				// Only column 3, New Value, stays editable.
				dataGridView.Columns[0].ReadOnly = true;
				dataGridView.Columns[1].ReadOnly = true;
				dataGridView.Columns[2].ReadOnly = true;
				dataGridView.AllowUserToAddRows = false;
				dataGridView.AllowUserToDeleteRows = false;
				dataGridView.AllowUserToOrderColumns = false;
			}))
			{
				// A failed load closes the form rather than showing a half-built dialog.
				Close(); // This prevents the main form from appearing
			}
		}

		/// <summary>
		/// Select documents button
		/// </summary>
		void SelectDocumentsButton_Click(object sender, EventArgs e)
		{
			DebugUtilities.CatchClickExceptions(() =>
			{
				// The table is rebuilt for the new selection, so unsaved edits must be settled
				// first.
				if (!SaveChangesVerbose())
				{
					return;
				}
				bool selectionsChanged = false;
				selectedDocuments = IDUtilities.SelectDocsInBook(
					book,
					ref selectionsChanged,
					DocSelectorForm.DocSelectorModes.normalSelection,
					selectedDocuments);
				ErrorUtils.LogParameters("selectedDocuments", string.Join("\", ", selectedDocuments));
				ShowAgain();
			});
		}

		/// <summary>
		/// Property selection changed
		/// </summary>
		void PropertyComboBox_SelectedIndexChanged(object sender, EventArgs e)
		{
			DebugUtilities.CatchClickExceptions(() =>
			{
				if (selectionInProcess)
					return;
				nextPropertyIndex = propertyComboBox.SelectedIndex + 1;
				if (currentPropertyIndex == nextPropertyIndex)
					return;
				// Setting SelectedIndex below raises this handler again; the flag makes those
				// nested calls return at once.
				selectionInProcess = true;
				if (!SaveChangesVerbose())
				{
					// Cancel in the save prompt puts the combo back on the current property while
					// the flag still blocks re-entry. Combo item i is property i+1, because
					// property 0 is the file name.
					propertyComboBox.SelectedIndex = currentPropertyIndex - 1;
					selectionInProcess = false;
					return;
				}
				currentPropertyIndex = nextPropertyIndex;
				ShowAgain();
				// If the selection moved while the table was rebuilt, go back to the current item
				// first, so that setting the pending item is a real change and runs this handler
				// again with the flag cleared.
				if (propertyComboBox.SelectedIndex != currentPropertyIndex - 1)
				{
					nextPropertyIndex = propertyComboBox.SelectedIndex + 1;
					propertyComboBox.SelectedIndex = currentPropertyIndex - 1;
					selectionInProcess = false;
					propertyComboBox.SelectedIndex = nextPropertyIndex - 1;
				}
				else
				{
					selectionInProcess = false;
				}
			});
		}

		/// <summary>
		/// Force refresh of the data grid view and resize columns
		/// </summary>
		void ShowAgain()
		{
			// Binding the placeholder table first and then the filled one makes the grid rebind
			// and regenerate its columns.
			EmptyTable();
			dataGridView.DataSource = table;
			FillTable();
			dataGridView.DataSource = table;
			dataGridView.AutoResizeColumns();
		}

		/// <summary>
		/// Verify all changes
		/// </summary>
		/// <returns></returns>
		bool SaveChangesVerbose()
		{
			if (table.Rows.Count != selectedDocuments.Count)
			{
				ErrorUtils.LogParameters("selectedDocuments", string.Join("\",\r\n ", selectedDocuments));
				for (int i = 0; i < table.Rows.Count; i++)
				{
					ErrorUtils.LogParameters("table.Rows[" + i + "]", table.Rows[i][0], table.Rows[i][1], table.Rows[i][2], table.Rows[i][3]);
				}
				// A count mismatch is logged and the method carries on, still indexing rows by
				// selectedDocuments.Count.
				ErrorUtils.FirstTimeTraceFail("The counts are different.");
			}

			// Verify if changes exist.
			bool changesExist = false;
			for (int i = 0; i <= selectedDocuments.Count - 1; i++)
			{
				if (table.Rows[i][2].ToString() != table.Rows[i][3].ToString())
				{
					changesExist = true;
				}
			}

			// If there are no changes, return
			if (!changesExist)
			{
				return true;
			}

			// This message box has a Cancel option.  This is alerting the user they may have unsaved work.
			DialogResult msgboxResult = UI.TestableMessageBox("Save these changes?", Localizer.Str("Save these changes?"), Localizer.Str("Edit Publishing Assistant Metadata"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
			// Only Cancel returns false and stops the caller; No drops the edits and lets the
			// caller go on.
			if (msgboxResult == DialogResult.Cancel)
			{
				return false;
			}
			if (msgboxResult == DialogResult.No)
			{
				for (int i = 0; i <= selectedDocuments.Count - 1; i++)
				{
					table.Rows[i][3] = table.Rows[i][2];
				}
				return true;
			}
			SaveChanges();
			return true;
		}

		/// <summary>
		/// Save changes to document
		/// </summary>
		void SaveChanges()
		{
			int i = 0; // Table and selectedDocuments should be identical
			foreach (string docpath in selectedDocuments)
			{
				PADocument doc;
				// Rows whose document is no longer active are skipped, and keep their Current
				// value.
				if (table.Rows[i][2].ToString() != table.Rows[i][3].ToString()
					&& ActiveCacheUtilities.GetActiveDocument(docpath, out doc, out book))
				{
					string value = table.Rows[i][3].ToString();
					DocumentMetadata.Metadata(doc.IDDoc)[currentPropertyIndex] = value;
					// Type.Missing leaves the COM optional arguments at their defaults.
					doc.IDDoc.Save(Type.Missing, false, Type.Missing, false);
					table.Rows[i][2] = value;
				}
				i++;
			}
		}

		/// <summary>
		/// Set all new values to previous values
		/// </summary>
		void PreviousButton_Click(object sender, EventArgs e)
		{
			// Discards unsaved edits by setting New back to Current.
			for (int i = 0; i <= selectedDocuments.Count - 1; i++)
			{
				table.Rows[i][3] = table.Rows[i][2];
			}
		}

		/// <summary>
		/// Set all new values to original values
		/// </summary>
		void OriginalButton_Click(object sender, EventArgs e)
		{
			for (int i = 0; i <= selectedDocuments.Count - 1; i++)
			{
				// Sets New to Original; nothing is written until a save.
				table.Rows[i][3] = table.Rows[i][1];
			}
		}

		/// <summary>
		/// Save button push
		/// </summary>
		void SaveButton_Click(object sender, EventArgs e)
		{
			DebugUtilities.CatchClickExceptions(() =>
			{
				SaveChanges();
			});
		}

		/// <summary>
		/// Form closing event
		/// </summary>
		void EditDocMetadataForm_FormClosing(object sender, FormClosingEventArgs e)
		{
			DebugUtilities.CatchEventExceptions(() =>
			{
				if (!SaveChangesVerbose())
				{
					// Cancel in the save prompt keeps the form open.
					e.Cancel = true;
				}
			});
		}

		/// <summary>
		/// Check for changed metadata if form cancelled
		/// </summary>
		public void CheckForChangedMetadata()
		{
			foreach (string docPath in selectedDocuments)
			{
				DocumentMetadata.CheckForChangedMetadata(docPath, true);
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		void InitializeComponent()
		{
			ButtonCancel = new Button();
			ButtonOK = new Button();
			propertyLabel = new Label();
			propertyComboBox = new ComboBox();
			selectDocumentsButton = new Button();
			TableLayoutPanel1 = new TableLayoutPanel();
			FlowLayoutPanel1 = new FlowLayoutPanel();
			FlowLayoutPanel2 = new FlowLayoutPanel();
			saveButton = new Button();
			previousButton = new Button();
			originalButton = new Button();
			TableLayoutPanel1.SuspendLayout();
			FlowLayoutPanel1.SuspendLayout();
			FlowLayoutPanel2.SuspendLayout();
			SuspendLayout();
			// 
			// ButtonCancel
			// 
			ButtonCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			ButtonCancel.DialogResult = DialogResult.Cancel;
			ButtonCancel.Location = new System.Drawing.Point(403, 3);
			ButtonCancel.Name = "ButtonCancel";
			ButtonCancel.Size = new System.Drawing.Size(75, 23);
			ButtonCancel.TabIndex = 2;
			ButtonCancel.Text = "Cancel";
			ButtonCancel.UseVisualStyleBackColor = true;
			// 
			// ButtonOK
			// 
			ButtonOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			ButtonOK.Location = new System.Drawing.Point(322, 3);
			ButtonOK.Name = "ButtonOK";
			ButtonOK.Size = new System.Drawing.Size(75, 23);
			ButtonOK.TabIndex = 1;
			ButtonOK.Text = "Close";
			ButtonOK.UseVisualStyleBackColor = true;
			ButtonOK.Click += ButtonOK_Click;
			// 
			// propertyLabel
			// 
			propertyLabel.AutoSize = true;
			propertyLabel.Location = new System.Drawing.Point(453, 7);
			propertyLabel.Margin = new Padding(100,7,3,0);
			propertyLabel.Name = "propertyLabel";
			propertyLabel.Size = new System.Drawing.Size(99, 13);
			propertyLabel.TabIndex = 5;
			propertyLabel.Text = "Property for Editing:";
			// 
			// propertyComboBox
			// 
			propertyComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
			propertyComboBox.FormattingEnabled = true;
			propertyComboBox.Location = new System.Drawing.Point(558, 3);
			propertyComboBox.Name = "propertyComboBox";
			propertyComboBox.Size = new System.Drawing.Size(348, 21);
			propertyComboBox.TabIndex = 4;
			propertyComboBox.SelectedIndexChanged += PropertyComboBox_SelectedIndexChanged;
			// 
			// selectDocumentsButton
			// 
			selectDocumentsButton.Anchor = AnchorStyles.None;
			selectDocumentsButton.Location = new System.Drawing.Point(168, 3);
			selectDocumentsButton.Name = "selectDocumentsButton";
			selectDocumentsButton.Size = new System.Drawing.Size(182, 23);
			selectDocumentsButton.TabIndex = 6;
			selectDocumentsButton.Text = "Select Documents for Editing";
			selectDocumentsButton.UseVisualStyleBackColor = true;
			selectDocumentsButton.Click += SelectDocumentsButton_Click;
			// 
			// TableLayoutPanel1
			// 
			TableLayoutPanel1.ColumnCount = 1;
			TableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
			TableLayoutPanel1.Controls.Add(FlowLayoutPanel1, 0, 0);
			TableLayoutPanel1.Controls.Add(FlowLayoutPanel2, 0, 2);
			TableLayoutPanel1.Dock = DockStyle.Fill;
			TableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
			TableLayoutPanel1.Name = "TableLayoutPanel1";
			TableLayoutPanel1.RowCount = 3;
			TableLayoutPanel1.RowStyles.Add(new RowStyle());
			TableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
			TableLayoutPanel1.RowStyles.Add(new RowStyle());
			TableLayoutPanel1.Size = new System.Drawing.Size(909, 476);
			TableLayoutPanel1.TabIndex = 7;
			// 
			// FlowLayoutPanel1
			// 
			FlowLayoutPanel1.AutoSize = true;
			FlowLayoutPanel1.Controls.Add(propertyComboBox);
			FlowLayoutPanel1.Controls.Add(propertyLabel);
			FlowLayoutPanel1.Controls.Add(selectDocumentsButton);
			FlowLayoutPanel1.Dock = DockStyle.Fill;
			FlowLayoutPanel1.FlowDirection = FlowDirection.RightToLeft;
			FlowLayoutPanel1.Location = new System.Drawing.Point(0, 0);
			FlowLayoutPanel1.Margin = new Padding(0);
			FlowLayoutPanel1.Name = "FlowLayoutPanel1";
			FlowLayoutPanel1.Size = new System.Drawing.Size(909, 29);
			FlowLayoutPanel1.TabIndex = 0;
			// 
			// FlowLayoutPanel2
			// 
			FlowLayoutPanel2.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			FlowLayoutPanel2.AutoSize = true;
			FlowLayoutPanel2.Controls.Add(ButtonCancel);
			FlowLayoutPanel2.Controls.Add(ButtonOK);
			FlowLayoutPanel2.Controls.Add(saveButton);
			FlowLayoutPanel2.Controls.Add(previousButton);
			FlowLayoutPanel2.Controls.Add(originalButton);
			FlowLayoutPanel2.FlowDirection = FlowDirection.RightToLeft;
			FlowLayoutPanel2.Location = new System.Drawing.Point(428, 447);
			FlowLayoutPanel2.Margin = new Padding(0);
			FlowLayoutPanel2.Name = "FlowLayoutPanel2";
			FlowLayoutPanel2.Size = new System.Drawing.Size(481, 29);
			FlowLayoutPanel2.TabIndex = 7;
			FlowLayoutPanel2.WrapContents = false;
			// 
			// saveButton
			// 
			saveButton.Location = new System.Drawing.Point(241, 3);
			saveButton.Name = "saveButton";
			saveButton.Size = new System.Drawing.Size(75, 23);
			saveButton.TabIndex = 5;
			saveButton.Text = "Save";
			saveButton.UseVisualStyleBackColor = true;
			saveButton.Click += SaveButton_Click;
			// 
			// previousButton
			// 
			previousButton.Location = new System.Drawing.Point(119, 3);
			previousButton.Name = "previousButton";
			previousButton.Size = new System.Drawing.Size(116, 23);
			previousButton.TabIndex = 3;
			previousButton.Text = "Keep Current Values";
			previousButton.UseVisualStyleBackColor = true;
			previousButton.Click += PreviousButton_Click;
			// 
			// originalButton
			// 
			originalButton.Location = new System.Drawing.Point(3, 3);
			originalButton.Name = "originalButton";
			originalButton.Size = new System.Drawing.Size(110, 23);
			originalButton.TabIndex = 4;
			originalButton.Text = "Use Original Values";
			originalButton.UseVisualStyleBackColor = true;
			originalButton.Click += OriginalButton_Click;
			// 
			// UserEditDocMetadataForm
			// 
			AcceptButton = ButtonOK;
			AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			AutoScaleMode = AutoScaleMode.Font;
			CancelButton = ButtonCancel;
			ClientSize = new System.Drawing.Size(909, 476);
			Controls.Add(TableLayoutPanel1);
			Name = "UserEditDocMetadataForm";
			Text = "Edit Metadata in InDesign Documents";
			FormClosing += new FormClosingEventHandler(EditDocMetadataForm_FormClosing);
			Load += new EventHandler(EditDocMetadataForm_Load);
			TableLayoutPanel1.ResumeLayout(false);
			TableLayoutPanel1.PerformLayout();
			FlowLayoutPanel1.ResumeLayout(false);
			FlowLayoutPanel1.PerformLayout();
			FlowLayoutPanel2.ResumeLayout(false);
			ResumeLayout(false);
		}

		List<string> selectedDocuments = new List<string>();
		PABook book;
		int currentPropertyIndex;
		DataTable table;
		readonly DataGridView dataGridView;
		bool selectionInProcess;
		int nextPropertyIndex;
		private System.ComponentModel.IContainer components;
		internal Button ButtonCancel;
		internal Button ButtonOK;
		internal Label propertyLabel;
		internal ComboBox propertyComboBox;
		internal Button selectDocumentsButton;
		internal TableLayoutPanel TableLayoutPanel1;
		internal FlowLayoutPanel FlowLayoutPanel1;
		internal FlowLayoutPanel FlowLayoutPanel2;
		internal Button saveButton;
		internal Button previousButton;
		internal Button originalButton;
	}
}
