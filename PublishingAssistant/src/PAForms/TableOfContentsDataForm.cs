/*
 * Shows a DataTable in a grid, with OK and Cancel buttons that set the dialog result. The grid is
 * built in the Load handler rather than in InitializeComponent. Its first two columns are locked
 * read-only, while the rest enter edit mode on entering a cell.
 */
using System;
using System.Windows.Forms;
using System.Data;
using NetLoc;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	public class TableOfContentsDataForm : Form
	{
		#region Initialization

		private readonly DataTable table;
		DataGridView dataGridView;

		public TableOfContentsDataForm()
		{
			InitializeComponent();

			ParatextLocalizer.Ctrl(this);
		}

		/// <summary>
		/// Chains to the parameterless constructor for layout and localization, then stores the
		/// table that is bound at load; the parameterless form has no table.
		/// </summary>
		public TableOfContentsDataForm(DataTable table)
			: this()
		{
			Icon = ResourceUtilities.GetIconResource("PA7");
			this.table = table;
		}

		private void TableOfContentsDataForm_Load(object sender, EventArgs e)
		{
			// The grid setup runs as a delegate through the helper, and when the helper returns
			// false the form closes.
			if (!DebugUtilities.CatchEventExceptions(() =>
			{
				dataGridView = new DataGridView();
				// Placed in row 0, the row sized to take 100 percent, above the button row.
				uiMainTableLayoutPanel.Controls.Add(dataGridView, 0, 0);
				dataGridView.AutoGenerateColumns = true;
				dataGridView.Dock = DockStyle.Fill;
				dataGridView.DataSource = table;
				dataGridView.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders;
				dataGridView.BorderStyle = BorderStyle.Fixed3D;
				dataGridView.EditMode = DataGridViewEditMode.EditOnEnter;
				dataGridView.AutoResizeColumns();
				// Needs at least two generated columns; a table with fewer makes these indexers
				// throw inside the delegate.
				dataGridView.Columns[0].ReadOnly = true;
				dataGridView.Columns[1].ReadOnly = true;

				dataGridView.ScrollBars = ScrollBars.Vertical;  // required for vert scroll bar to appear
			}))
				Close();
		}

		#endregion

		#region UI setup

		#region Designer code

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.TableLayoutPanel uiMainTableLayoutPanel;
		private System.Windows.Forms.FlowLayoutPanel uiButtonFlowLayoutPanel;
		private System.Windows.Forms.Button uiCancelButton;
		private System.Windows.Forms.Button uiOKButton;

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.uiMainTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
			this.uiButtonFlowLayoutPanel = new System.Windows.Forms.FlowLayoutPanel();
			this.uiCancelButton = new System.Windows.Forms.Button();
			this.uiOKButton = new System.Windows.Forms.Button();
			this.uiMainTableLayoutPanel.SuspendLayout();
			this.uiButtonFlowLayoutPanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// uiMainTableLayoutPanel
			// 
			this.uiMainTableLayoutPanel.AutoSize = true;
			this.uiMainTableLayoutPanel.ColumnCount = 1;
			this.uiMainTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
			this.uiMainTableLayoutPanel.Controls.Add(this.uiButtonFlowLayoutPanel, 0, 1);
			this.uiMainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiMainTableLayoutPanel.Location = new System.Drawing.Point(0, 0);
			this.uiMainTableLayoutPanel.Name = "uiMainTableLayoutPanel";
			this.uiMainTableLayoutPanel.RowCount = 2;
			this.uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.uiMainTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.uiMainTableLayoutPanel.Size = new System.Drawing.Size(539, 243);
			this.uiMainTableLayoutPanel.TabIndex = 0;
			// 
			// uiButtonFlowLayoutPanel
			// 
			this.uiButtonFlowLayoutPanel.AutoSize = true;
			this.uiButtonFlowLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.uiButtonFlowLayoutPanel.Controls.Add(this.uiCancelButton);
			this.uiButtonFlowLayoutPanel.Controls.Add(this.uiOKButton);
			this.uiButtonFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiButtonFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
			this.uiButtonFlowLayoutPanel.Location = new System.Drawing.Point(3, 211);
			this.uiButtonFlowLayoutPanel.Name = "uiButtonFlowLayoutPanel";
			this.uiButtonFlowLayoutPanel.Size = new System.Drawing.Size(533, 29);
			this.uiButtonFlowLayoutPanel.TabIndex = 0;
			// 
			// uiCancelButton
			// 
			this.uiCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.uiCancelButton.Location = new System.Drawing.Point(455, 3);
			this.uiCancelButton.Name = "uiCancelButton";
			this.uiCancelButton.Size = new System.Drawing.Size(75, 23);
			this.uiCancelButton.TabIndex = 0;
			this.uiCancelButton.Text = "Cancel";
			this.uiCancelButton.UseVisualStyleBackColor = true;
			// 
			// uiOKButton
			// 
			this.uiOKButton.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.uiOKButton.Location = new System.Drawing.Point(374, 3);
			this.uiOKButton.Name = "uiOKButton";
			this.uiOKButton.Size = new System.Drawing.Size(75, 23);
			this.uiOKButton.TabIndex = 1;
			this.uiOKButton.Text = "OK";
			this.uiOKButton.UseVisualStyleBackColor = true;
			// 
			// TableOfContentsDataForm
			// 
			this.AcceptButton = this.uiOKButton;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.AutoSize = true;
			this.CancelButton = this.uiCancelButton;
			this.ClientSize = new System.Drawing.Size(539, 243);
			this.Controls.Add(this.uiMainTableLayoutPanel);
			this.Name = "TableOfContentsDataForm";
			this.Text = "Table Of Contents Data";
			this.Load += new System.EventHandler(this.TableOfContentsDataForm_Load);
			this.uiMainTableLayoutPanel.ResumeLayout(false);
			this.uiMainTableLayoutPanel.PerformLayout();
			this.uiButtonFlowLayoutPanel.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		#endregion
	}
}
