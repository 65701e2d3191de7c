/*
 * Shows one narrow column for a single book: a header label with the book name above one check box
 * per user, of which at most one stays checked. The constructor builds the extra check boxes in
 * code and wires each to the same two handlers as the designer-made first box. Checking any box
 * unchecks the others. A click reports the shift-clicked user index and the book number to a
 * caller-supplied callback. DpiResize rescales the column after creation.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Paratext.Data;
using SIL.Extensions;
using ParatextLocalizer = NetLoc.ParatextLocalizer;

namespace PublishingAssistant.PAForms.Controls
{
	public class ScrTextSelectorBox : UserControl
	{
		private const int WIDTH = 34;
		private const int ROW_HEIGHT = 20;

		private readonly Brush HEADER_BACKGROUND_BRUSH = Brushes.Gray;
		private readonly Brush EVEN_BACKGROUND_BRUSH = Brushes.LightGray;
		private readonly Brush ODD_BACKGROUND_BRUSH = Brushes.DarkGray;

		private readonly Color HEADER_BACKGROUND_COLOR = Color.Gray;
		private readonly Color EVEN_BACKGROUND_COLOR = Color.LightGray;
		private readonly Color ODD_BACKGROUND_COLOR = Color.DarkGray;

		private readonly List<CheckBox> checkBoxes;
		private int userCount;

		private Action<int, int> shiftMouseClick;
		private int selectedBookNumber;

		private IContainer components;
		public TableLayoutPanel uiCheckBoxesTableLayoutPanel;
		public CheckBox uiFirstUserCheckBox;
		public Label uiBookTitleLabel;

		/// <summary>
		/// Index into checkBoxes of the checked box, or -1 when none is checked; setting it checks
		/// only that index, so -1 or an out-of-range value unchecks every box.
		/// </summary>
		public int CheckedIndex
		{
			get { return checkBoxes.Any(x => x.Checked) ? checkBoxes.IndexOf(x => x.Checked) : -1; }
			set
			{
				for (var i = 0; i < checkBoxes.Count; i++)
					checkBoxes[i].Checked = i == value;
			}
		}

		public ScrTextSelectorBox()
		{
			InitializeComponent();
			ParatextLocalizer.Ctrl(this);
		}

		/// <summary>
		/// checkBoxes is created only here, so the parameterless constructor leaves it null; for
		/// example, userCount 3 gives a 34 by 80 control, a header row plus three rows of 20.
		/// </summary>
		public ScrTextSelectorBox(int userCount, string bookName, int selectedBookNumber, int checkedIndex, double factor, Action<int, int> shiftMouseClick) :this()
		{
			this.userCount = userCount;
			this.shiftMouseClick = shiftMouseClick;
			this.selectedBookNumber = selectedBookNumber;
			checkBoxes = new List<CheckBox>();
			Size = new Size(WIDTH, ROW_HEIGHT * (userCount + 1));

			uiBookTitleLabel.Text = bookName;
			// Rounds 6 times factor down to a half point, e.g. factor 1.3 gives floor(15.6)/2 =
			// 7.5.
			var fontsize = (float)(Math.Floor(6 * factor * 2) / 2.0);
			uiBookTitleLabel.Font = new Font("Microsoft Sans Serif", fontsize, FontStyle.Bold);
			uiBookTitleLabel.BackColor = HEADER_BACKGROUND_COLOR;

			uiCheckBoxesTableLayoutPanel.RowCount = userCount + 1;
			uiCheckBoxesTableLayoutPanel.RowStyles.Clear();
			for (var i = 0; i < userCount; i++)
				uiCheckBoxesTableLayoutPanel.RowStyles.Add(
					new RowStyle(SizeType.Absolute, ROW_HEIGHT));
			checkBoxes.Add(uiFirstUserCheckBox);
			uiFirstUserCheckBox.BackColor = ODD_BACKGROUND_COLOR;

			// Box i goes in table row i+1 below the header; odd i lands on an even row, so its
			// colour matches what CellPaint fills that row with.
			for (var i = 1; i < userCount; i++)
			{
				var checkBox = new CheckBox
				{
					Name = string.Format("checkBoxUser{0}", i + 1),
					Margin = uiFirstUserCheckBox.Margin,
					Anchor = uiFirstUserCheckBox.Anchor,
					AutoSize = uiFirstUserCheckBox.AutoSize,
					BackColor = i % 2 == 1 ? EVEN_BACKGROUND_COLOR : ODD_BACKGROUND_COLOR
				};
				checkBox.CheckedChanged += checkBoxUser_CheckedChanged;
				checkBox.MouseClick += checkBoxUser_MouseClick;
				checkBoxes.Add(checkBox);
				uiCheckBoxesTableLayoutPanel.Controls.Add(checkBox, 0, i + 1);
			}

			// Setting Checked fires checkBoxUser_CheckedChanged, which keeps this the only checked
			// box.
			if (checkedIndex >= 0)
				checkBoxes[checkedIndex].Checked = true;
		}
		
		private void checkBoxUser_MouseClick(object sender, EventArgs eventArgs)
		{
			var checkBox = (CheckBox)sender;
			// Stays -1 when Shift is not held, yet the callback is still invoked.
			var userNum = -1; // Start with unknown
			if ((ModifierKeys & Keys.Shift) == Keys.Shift)
			{
				// if user shift+clicked on checkbox, userNum is its number
				if (checkBox.Name.StartsWith("uiFirst", StringComparison.Ordinal))
					userNum = 0;
				else
					userNum = Convert.ToInt32(checkBox.Name.Substring("checkBoxUser".Length)) - 1;
			}
			shiftMouseClick(userNum, selectedBookNumber);
		}

		private void checkBoxUser_CheckedChanged(object sender, EventArgs e)
		{
			var box = (CheckBox)sender;
			// Only a box turning on clears the others; their own resulting change events uncheck
			// nothing further.
			if (box.Checked)
			{
				foreach (var currBox in checkBoxes.Where(x => x != box))
					currBox.Checked = false;
			}
		}

		private void tableLayoutPanelCheckBoxes_CellPaint(object sender, TableLayoutCellPaintEventArgs e)
		{
			Brush backgroundBrush;
			// Row 0 is the book header; user rows alternate from odd (dark) at row 1.
			if (e.Row == 0)
				backgroundBrush = HEADER_BACKGROUND_BRUSH;
			else if (e.Row % 2 == 0)
				backgroundBrush = EVEN_BACKGROUND_BRUSH;
			else
				backgroundBrush = ODD_BACKGROUND_BRUSH;
			e.Graphics.FillRectangle(backgroundBrush, e.CellBounds);
		}

		public void DpiResize(double factor)
		{
			// Factor 1.5 gives width 51, row height 30 and total height 30 times (userCount + 1).
			var width = (int)Math.Round(WIDTH * factor);
			var rowHeight = (int)Math.Round(ROW_HEIGHT * factor);
			Size = new Size(width, rowHeight * (userCount + 1));

			var fontsize = (float)(Math.Floor(6 * factor * 2) / 2.0);
			uiBookTitleLabel.Font = new Font("Microsoft Sans Serif", fontsize, FontStyle.Bold);
			for (var i = 0; i < userCount; i++)
			{
				uiCheckBoxesTableLayoutPanel.RowStyles[i].SizeType = SizeType.Absolute;
				uiCheckBoxesTableLayoutPanel.RowStyles[i].Height = rowHeight;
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

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.uiCheckBoxesTableLayoutPanel = new TableLayoutPanel();
			this.uiFirstUserCheckBox = new CheckBox();
			this.uiBookTitleLabel = new Label();
			this.uiCheckBoxesTableLayoutPanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// uiCheckBoxesTableLayoutPanel
			// 
			this.uiCheckBoxesTableLayoutPanel.ColumnCount = 1;
			this.uiCheckBoxesTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
			this.uiCheckBoxesTableLayoutPanel.Controls.Add(this.uiFirstUserCheckBox, 0, 1);
			this.uiCheckBoxesTableLayoutPanel.Controls.Add(this.uiBookTitleLabel, 0, 0);
			this.uiCheckBoxesTableLayoutPanel.Dock = DockStyle.Fill;
			this.uiCheckBoxesTableLayoutPanel.Location = new Point(0, 0);
			this.uiCheckBoxesTableLayoutPanel.Name = "uiCheckBoxesTableLayoutPanel";
			this.uiCheckBoxesTableLayoutPanel.RowCount = 2;
			this.uiCheckBoxesTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Percent, 50F));
			this.uiCheckBoxesTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Percent, 50F));
			this.uiCheckBoxesTableLayoutPanel.Size = new Size(33, 43);
			this.uiCheckBoxesTableLayoutPanel.TabIndex = 0;
			this.uiCheckBoxesTableLayoutPanel.CellPaint += this.tableLayoutPanelCheckBoxes_CellPaint;
			// 
			// uiFirstUserCheckBox
			// 
			this.uiFirstUserCheckBox.Anchor = AnchorStyles.None;
			this.uiFirstUserCheckBox.AutoSize = true;
			this.uiFirstUserCheckBox.Location = new Point(9, 25);
			this.uiFirstUserCheckBox.Name = "uiFirstUserCheckBox";
			this.uiFirstUserCheckBox.Size = new Size(15, 14);
			this.uiFirstUserCheckBox.TabIndex = 0;
			this.uiFirstUserCheckBox.UseVisualStyleBackColor = true;
			this.uiFirstUserCheckBox.CheckedChanged += this.checkBoxUser_CheckedChanged;
			this.uiFirstUserCheckBox.MouseClick += this.checkBoxUser_MouseClick;
			// 
			// uiBookTitleLabel
			// 
			this.uiBookTitleLabel.Anchor = AnchorStyles.None;
			this.uiBookTitleLabel.AutoSize = true;
			this.uiBookTitleLabel.Font = new Font("Microsoft Sans Serif", 6F, FontStyle.Bold);
			this.uiBookTitleLabel.Location = new Point(4, 6);
			this.uiBookTitleLabel.Name = "uiBookTitleLabel";
			this.uiBookTitleLabel.Size = new Size(25, 9);
			this.uiBookTitleLabel.TabIndex = 1;
			this.uiBookTitleLabel.Text = "Don't Localize";
			// 
			// ScrTextSelectorBox
			// 
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(this.uiCheckBoxesTableLayoutPanel);
			this.Margin = new Padding(0);
			this.Name = "ScrTextSelectorBox";
			this.Size = new Size(33, 43);
			this.uiCheckBoxesTableLayoutPanel.ResumeLayout(false);
			this.uiCheckBoxesTableLayoutPanel.PerformLayout();
			this.ResumeLayout(false);
		}
		#endregion
	}
}
