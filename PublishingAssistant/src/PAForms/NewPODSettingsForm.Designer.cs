namespace PublishingAssistant.PAForms
{
    partial class NewPODSettingsForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            Label15 = new System.Windows.Forms.Label();
            GroupBox1 = new System.Windows.Forms.GroupBox();
            TableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            txtCurrentOutsideMargin = new System.Windows.Forms.TextBox();
            Label7 = new System.Windows.Forms.Label();
            Label1 = new System.Windows.Forms.Label();
            Label4 = new System.Windows.Forms.Label();
            Label6 = new System.Windows.Forms.Label();
            Label5 = new System.Windows.Forms.Label();
            Label3 = new System.Windows.Forms.Label();
            txtNewTopEdgeSpace = new System.Windows.Forms.TextBox();
            txtNewBottomEdgeSpace = new System.Windows.Forms.TextBox();
            txtNewInsideEdgeSpace = new System.Windows.Forms.TextBox();
            txtNewOutsideEdgeSpace = new System.Windows.Forms.TextBox();
            Label2 = new System.Windows.Forms.Label();
            txtCurrentTopEdgeSpace = new System.Windows.Forms.TextBox();
            txtCurrentBottomEdgeSpace = new System.Windows.Forms.TextBox();
            txtCurrentInsideEdgeSpace = new System.Windows.Forms.TextBox();
            txtCurrentOutsideEdgeSpace = new System.Windows.Forms.TextBox();
            Label8 = new System.Windows.Forms.Label();
            txtCurrentTopMargin = new System.Windows.Forms.TextBox();
            txtCurrentBottomMargin = new System.Windows.Forms.TextBox();
            txtCurrentInsideMargin = new System.Windows.Forms.TextBox();
            Label9 = new System.Windows.Forms.Label();
            txtNewTopMargin = new System.Windows.Forms.TextBox();
            txtNewBottomMargin = new System.Windows.Forms.TextBox();
            txtNewInsideMargin = new System.Windows.Forms.TextBox();
            txtNewOutsideMargin = new System.Windows.Forms.TextBox();
            lblEdgeSpaceDescription = new System.Windows.Forms.Label();
            GroupBox2 = new System.Windows.Forms.GroupBox();
            lblX = new System.Windows.Forms.Label();
            txtCustomHeight = new System.Windows.Forms.TextBox();
            txtCustomWidth = new System.Windows.Forms.TextBox();
            lblCustomPageSize = new System.Windows.Forms.Label();
            comboPageSize = new System.Windows.Forms.ComboBox();
            lblPageSize = new System.Windows.Forms.Label();
            ErrorProvider1 = new System.Windows.Forms.ErrorProvider(components);
            FlowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            cmdCancel = new System.Windows.Forms.Button();
            cmdOK = new System.Windows.Forms.Button();
            GroupBox1.SuspendLayout();
            TableLayoutPanel2.SuspendLayout();
            GroupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)ErrorProvider1).BeginInit();
            FlowLayoutPanel1.SuspendLayout();
            SuspendLayout();
            //
            // Label15
            //
            Label15.AutoSize = true;
            Label15.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
            Label15.Location = new System.Drawing.Point(14, 30);
            Label15.Name = "Label15";
            Label15.Size = new System.Drawing.Size(122, 13);
            Label15.TabIndex = 2;
            Label15.Text = "Choose a page size.";
            //
            // GroupBox1
            //
            GroupBox1.Controls.Add(TableLayoutPanel2);
            GroupBox1.Controls.Add(lblEdgeSpaceDescription);
            GroupBox1.Location = new System.Drawing.Point(12, 197);
            GroupBox1.Name = "GroupBox1";
            GroupBox1.Size = new System.Drawing.Size(571, 225);
            GroupBox1.TabIndex = 7;
            GroupBox1.TabStop = false;
            GroupBox1.Text = "Edge Space";
            //
            // TableLayoutPanel2
            //
            TableLayoutPanel2.AutoSize = true;
            TableLayoutPanel2.ColumnCount = 5;
            TableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0005f));
            TableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0005f));
            TableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0005f));
            TableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 19.9985f));
            TableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20f));
            TableLayoutPanel2.Controls.Add(txtCurrentOutsideMargin, 1, 5);
            TableLayoutPanel2.Controls.Add(Label7, 0, 5);
            TableLayoutPanel2.Controls.Add(Label1, 0, 0);
            TableLayoutPanel2.Controls.Add(Label4, 0, 2);
            TableLayoutPanel2.Controls.Add(Label6, 0, 4);
            TableLayoutPanel2.Controls.Add(Label5, 0, 3);
            TableLayoutPanel2.Controls.Add(Label3, 4, 0);
            TableLayoutPanel2.Controls.Add(txtNewTopEdgeSpace, 4, 2);
            TableLayoutPanel2.Controls.Add(txtNewBottomEdgeSpace, 4, 3);
            TableLayoutPanel2.Controls.Add(txtNewInsideEdgeSpace, 4, 4);
            TableLayoutPanel2.Controls.Add(txtNewOutsideEdgeSpace, 4, 5);
            TableLayoutPanel2.Controls.Add(Label2, 2, 0);
            TableLayoutPanel2.Controls.Add(txtCurrentTopEdgeSpace, 2, 2);
            TableLayoutPanel2.Controls.Add(txtCurrentBottomEdgeSpace, 2, 3);
            TableLayoutPanel2.Controls.Add(txtCurrentInsideEdgeSpace, 2, 4);
            TableLayoutPanel2.Controls.Add(txtCurrentOutsideEdgeSpace, 2, 5);
            TableLayoutPanel2.Controls.Add(Label8, 1, 0);
            TableLayoutPanel2.Controls.Add(txtCurrentTopMargin, 1, 2);
            TableLayoutPanel2.Controls.Add(txtCurrentBottomMargin, 1, 3);
            TableLayoutPanel2.Controls.Add(txtCurrentInsideMargin, 1, 4);
            TableLayoutPanel2.Controls.Add(Label9, 3, 0);
            TableLayoutPanel2.Controls.Add(txtNewTopMargin, 3, 2);
            TableLayoutPanel2.Controls.Add(txtNewBottomMargin, 3, 3);
            TableLayoutPanel2.Controls.Add(txtNewInsideMargin, 3, 4);
            TableLayoutPanel2.Controls.Add(txtNewOutsideMargin, 3, 5);
            TableLayoutPanel2.Location = new System.Drawing.Point(17, 77);
            TableLayoutPanel2.Name = "TableLayoutPanel2";
            TableLayoutPanel2.RowCount = 6;
            TableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            TableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0f));
            TableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            TableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            TableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            TableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle());
            TableLayoutPanel2.Size = new System.Drawing.Size(545, 137);
            TableLayoutPanel2.TabIndex = 0;
            //
            // txtCurrentOutsideMargin
            //
            txtCurrentOutsideMargin.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtCurrentOutsideMargin.Location = new System.Drawing.Point(118, 114);
            txtCurrentOutsideMargin.Name = "txtCurrentOutsideMargin";
            txtCurrentOutsideMargin.ReadOnly = true;
            txtCurrentOutsideMargin.Size = new System.Drawing.Size(90, 20);
            txtCurrentOutsideMargin.TabIndex = 23;
            //
            // Label7
            //
            Label7.Anchor = System.Windows.Forms.AnchorStyles.Top;
            Label7.AutoSize = true;
            Label7.Location = new System.Drawing.Point(33, 111);
            Label7.Name = "Label7";
            Label7.Size = new System.Drawing.Size(43, 13);
            Label7.TabIndex = 9;
            Label7.Text = "Outside";
            //
            // Label1
            //
            Label1.Anchor = System.Windows.Forms.AnchorStyles.Top;
            Label1.AutoSize = true;
            Label1.Location = new System.Drawing.Point(40, 0);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(28, 13);
            Label1.TabIndex = 3;
            Label1.Text = "Side";
            //
            // Label4
            //
            Label4.Anchor = System.Windows.Forms.AnchorStyles.Top;
            Label4.AutoSize = true;
            Label4.Location = new System.Drawing.Point(41, 33);
            Label4.Name = "Label4";
            Label4.Size = new System.Drawing.Size(26, 13);
            Label4.TabIndex = 6;
            Label4.Text = "Top";
            //
            // Label6
            //
            Label6.Anchor = System.Windows.Forms.AnchorStyles.Top;
            Label6.AutoSize = true;
            Label6.Location = new System.Drawing.Point(37, 85);
            Label6.Name = "Label6";
            Label6.Size = new System.Drawing.Size(35, 13);
            Label6.TabIndex = 8;
            Label6.Text = "Inside";
            //
            // Label5
            //
            Label5.Anchor = System.Windows.Forms.AnchorStyles.Top;
            Label5.AutoSize = true;
            Label5.Location = new System.Drawing.Point(34, 59);
            Label5.Name = "Label5";
            Label5.Size = new System.Drawing.Size(40, 13);
            Label5.TabIndex = 7;
            Label5.Text = "Bottom";
            //
            // Label3
            //
            Label3.Anchor = System.Windows.Forms.AnchorStyles.Top;
            Label3.AutoSize = true;
            Label3.Location = new System.Drawing.Point(444, 0);
            Label3.Name = "Label3";
            Label3.Size = new System.Drawing.Size(91, 13);
            Label3.TabIndex = 18;
            Label3.Text = "New Edge Space";
            //
            // txtNewTopEdgeSpace
            //
            txtNewTopEdgeSpace.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtNewTopEdgeSpace.Location = new System.Drawing.Point(445, 36);
            txtNewTopEdgeSpace.Name = "txtNewTopEdgeSpace";
            txtNewTopEdgeSpace.Size = new System.Drawing.Size(90, 20);
            txtNewTopEdgeSpace.TabIndex = 11;
            txtNewTopEdgeSpace.Leave += new System.EventHandler(txtNewTopEdgeSpace_Leave);
            //
            // txtNewBottomEdgeSpace
            //
            txtNewBottomEdgeSpace.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtNewBottomEdgeSpace.Location = new System.Drawing.Point(445, 62);
            txtNewBottomEdgeSpace.Name = "txtNewBottomEdgeSpace";
            txtNewBottomEdgeSpace.Size = new System.Drawing.Size(90, 20);
            txtNewBottomEdgeSpace.TabIndex = 13;
            txtNewBottomEdgeSpace.Leave += new System.EventHandler(txtNewBottomEdgeSpace_Leave);
            //
            // txtNewInsideEdgeSpace
            //
            txtNewInsideEdgeSpace.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtNewInsideEdgeSpace.Location = new System.Drawing.Point(445, 88);
            txtNewInsideEdgeSpace.Name = "txtNewInsideEdgeSpace";
            txtNewInsideEdgeSpace.Size = new System.Drawing.Size(90, 20);
            txtNewInsideEdgeSpace.TabIndex = 15;
            txtNewInsideEdgeSpace.Leave += new System.EventHandler(txtNewInsideEdgeSpace_Leave);
            //
            // txtNewOutsideEdgeSpace
            //
            txtNewOutsideEdgeSpace.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtNewOutsideEdgeSpace.Location = new System.Drawing.Point(445, 114);
            txtNewOutsideEdgeSpace.Name = "txtNewOutsideEdgeSpace";
            txtNewOutsideEdgeSpace.Size = new System.Drawing.Size(90, 20);
            txtNewOutsideEdgeSpace.TabIndex = 17;
            txtNewOutsideEdgeSpace.Leave += new System.EventHandler(txtNewOutsideEdgeSpace_Leave);
            //
            // Label2
            //
            Label2.Anchor = System.Windows.Forms.AnchorStyles.Top;
            Label2.AutoSize = true;
            Label2.Location = new System.Drawing.Point(221, 0);
            Label2.Name = "Label2";
            Label2.Size = new System.Drawing.Size(103, 13);
            Label2.TabIndex = 4;
            Label2.Text = "Current Edge Space";
            //
            // txtCurrentTopEdgeSpace
            //
            txtCurrentTopEdgeSpace.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtCurrentTopEdgeSpace.Location = new System.Drawing.Point(227, 36);
            txtCurrentTopEdgeSpace.Name = "txtCurrentTopEdgeSpace";
            txtCurrentTopEdgeSpace.ReadOnly = true;
            txtCurrentTopEdgeSpace.Size = new System.Drawing.Size(90, 20);
            txtCurrentTopEdgeSpace.TabIndex = 10;
            //
            // txtCurrentBottomEdgeSpace
            //
            txtCurrentBottomEdgeSpace.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtCurrentBottomEdgeSpace.Location = new System.Drawing.Point(227, 62);
            txtCurrentBottomEdgeSpace.Name = "txtCurrentBottomEdgeSpace";
            txtCurrentBottomEdgeSpace.ReadOnly = true;
            txtCurrentBottomEdgeSpace.Size = new System.Drawing.Size(90, 20);
            txtCurrentBottomEdgeSpace.TabIndex = 12;
            //
            // txtCurrentInsideEdgeSpace
            //
            txtCurrentInsideEdgeSpace.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtCurrentInsideEdgeSpace.Location = new System.Drawing.Point(227, 88);
            txtCurrentInsideEdgeSpace.Name = "txtCurrentInsideEdgeSpace";
            txtCurrentInsideEdgeSpace.ReadOnly = true;
            txtCurrentInsideEdgeSpace.Size = new System.Drawing.Size(90, 20);
            txtCurrentInsideEdgeSpace.TabIndex = 14;
            //
            // txtCurrentOutsideEdgeSpace
            //
            txtCurrentOutsideEdgeSpace.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtCurrentOutsideEdgeSpace.Location = new System.Drawing.Point(227, 114);
            txtCurrentOutsideEdgeSpace.Name = "txtCurrentOutsideEdgeSpace";
            txtCurrentOutsideEdgeSpace.ReadOnly = true;
            txtCurrentOutsideEdgeSpace.Size = new System.Drawing.Size(90, 20);
            txtCurrentOutsideEdgeSpace.TabIndex = 16;
            //
            // Label8
            //
            Label8.Anchor = System.Windows.Forms.AnchorStyles.Top;
            Label8.AutoSize = true;
            Label8.Location = new System.Drawing.Point(123, 0);
            Label8.Name = "Label8";
            Label8.Size = new System.Drawing.Size(81, 13);
            Label8.TabIndex = 19;
            Label8.Text = "Current Margins";
            //
            // txtCurrentTopMargin
            //
            txtCurrentTopMargin.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtCurrentTopMargin.Location = new System.Drawing.Point(118, 36);
            txtCurrentTopMargin.Name = "txtCurrentTopMargin";
            txtCurrentTopMargin.ReadOnly = true;
            txtCurrentTopMargin.Size = new System.Drawing.Size(90, 20);
            txtCurrentTopMargin.TabIndex = 20;
            //
            // txtCurrentBottomMargin
            //
            txtCurrentBottomMargin.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtCurrentBottomMargin.Location = new System.Drawing.Point(118, 62);
            txtCurrentBottomMargin.Name = "txtCurrentBottomMargin";
            txtCurrentBottomMargin.ReadOnly = true;
            txtCurrentBottomMargin.Size = new System.Drawing.Size(90, 20);
            txtCurrentBottomMargin.TabIndex = 21;
            //
            // txtCurrentInsideMargin
            //
            txtCurrentInsideMargin.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtCurrentInsideMargin.Location = new System.Drawing.Point(118, 88);
            txtCurrentInsideMargin.Name = "txtCurrentInsideMargin";
            txtCurrentInsideMargin.ReadOnly = true;
            txtCurrentInsideMargin.Size = new System.Drawing.Size(90, 20);
            txtCurrentInsideMargin.TabIndex = 22;
            //
            // Label9
            //
            Label9.Anchor = System.Windows.Forms.AnchorStyles.Top;
            Label9.AutoSize = true;
            Label9.Location = new System.Drawing.Point(346, 0);
            Label9.Name = "Label9";
            Label9.Size = new System.Drawing.Size(69, 13);
            Label9.TabIndex = 24;
            Label9.Text = "New Margins";
            //
            // txtNewTopMargin
            //
            txtNewTopMargin.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtNewTopMargin.Location = new System.Drawing.Point(336, 36);
            txtNewTopMargin.Name = "txtNewTopMargin";
            txtNewTopMargin.Size = new System.Drawing.Size(90, 20);
            txtNewTopMargin.TabIndex = 25;
            txtNewTopMargin.Leave += new System.EventHandler(txtNewTopMargin_Leave);
            //
            // txtNewBottomMargin
            //
            txtNewBottomMargin.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtNewBottomMargin.Location = new System.Drawing.Point(336, 62);
            txtNewBottomMargin.Name = "txtNewBottomMargin";
            txtNewBottomMargin.Size = new System.Drawing.Size(90, 20);
            txtNewBottomMargin.TabIndex = 26;
            txtNewBottomMargin.Leave += new System.EventHandler(txtNewBottomMargin_Leave);
            //
            // txtNewInsideMargin
            //
            txtNewInsideMargin.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtNewInsideMargin.Location = new System.Drawing.Point(336, 88);
            txtNewInsideMargin.Name = "txtNewInsideMargin";
            txtNewInsideMargin.Size = new System.Drawing.Size(90, 20);
            txtNewInsideMargin.TabIndex = 27;
            txtNewInsideMargin.Leave += new System.EventHandler(txtNewInsideMargin_Leave);
            //
            // txtNewOutsideMargin
            //
            txtNewOutsideMargin.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtNewOutsideMargin.Location = new System.Drawing.Point(336, 114);
            txtNewOutsideMargin.Name = "txtNewOutsideMargin";
            txtNewOutsideMargin.Size = new System.Drawing.Size(90, 20);
            txtNewOutsideMargin.TabIndex = 28;
            txtNewOutsideMargin.Leave += new System.EventHandler(txtNewOutsideMargin_Leave);
            //
            // lblEdgeSpaceDescription
            //
            lblEdgeSpaceDescription.AutoSize = true;
            lblEdgeSpaceDescription.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
            lblEdgeSpaceDescription.Location = new System.Drawing.Point(14, 30);
            lblEdgeSpaceDescription.Name = "lblEdgeSpaceDescription";
            lblEdgeSpaceDescription.Size = new System.Drawing.Size(353, 13);
            lblEdgeSpaceDescription.TabIndex = 2;
            lblEdgeSpaceDescription.Text = "You must have at least 5 mm of edge space on all four sides.";
            //
            // GroupBox2
            //
            GroupBox2.Controls.Add(lblX);
            GroupBox2.Controls.Add(txtCustomHeight);
            GroupBox2.Controls.Add(txtCustomWidth);
            GroupBox2.Controls.Add(lblCustomPageSize);
            GroupBox2.Controls.Add(Label15);
            GroupBox2.Controls.Add(comboPageSize);
            GroupBox2.Controls.Add(lblPageSize);
            GroupBox2.Location = new System.Drawing.Point(12, 12);
            GroupBox2.Name = "GroupBox2";
            GroupBox2.Size = new System.Drawing.Size(396, 169);
            GroupBox2.TabIndex = 8;
            GroupBox2.TabStop = false;
            GroupBox2.Text = "Page Size";
            //
            // lblX
            //
            lblX.Anchor = System.Windows.Forms.AnchorStyles.Top;
            lblX.AutoSize = true;
            lblX.Location = new System.Drawing.Point(216, 128);
            lblX.Name = "lblX";
            lblX.Size = new System.Drawing.Size(12, 13);
            lblX.TabIndex = 28;
            lblX.Text = "x";
            //
            // txtCustomHeight
            //
            txtCustomHeight.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtCustomHeight.Location = new System.Drawing.Point(239, 125);
            txtCustomHeight.Name = "txtCustomHeight";
            txtCustomHeight.Size = new System.Drawing.Size(90, 20);
            txtCustomHeight.TabIndex = 27;
            txtCustomHeight.Leave += new System.EventHandler(txtCustomHeight_Leave);
            //
            // txtCustomWidth
            //
            txtCustomWidth.Anchor = System.Windows.Forms.AnchorStyles.Top;
            txtCustomWidth.Location = new System.Drawing.Point(113, 125);
            txtCustomWidth.Name = "txtCustomWidth";
            txtCustomWidth.Size = new System.Drawing.Size(90, 20);
            txtCustomWidth.TabIndex = 26;
            txtCustomWidth.Leave += new System.EventHandler(txtCustomWidth_Leave);
            //
            // lblCustomPageSize
            //
            lblCustomPageSize.Anchor = System.Windows.Forms.AnchorStyles.Top;
            lblCustomPageSize.AutoSize = true;
            lblCustomPageSize.Location = new System.Drawing.Point(14, 128);
            lblCustomPageSize.Name = "lblCustomPageSize";
            lblCustomPageSize.Size = new System.Drawing.Size(93, 13);
            lblCustomPageSize.TabIndex = 3;
            lblCustomPageSize.Text = "Custom Page Size";
            //
            // comboPageSize
            //
            comboPageSize.AllowDrop = true;
            comboPageSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            comboPageSize.FormattingEnabled = true;
            comboPageSize.Location = new System.Drawing.Point(113, 71);
            comboPageSize.Name = "comboPageSize";
            comboPageSize.Size = new System.Drawing.Size(115, 21);
            comboPageSize.TabIndex = 1;
            comboPageSize.SelectedIndexChanged += new System.EventHandler(comboPageSize_SelectedIndexChanged);
            //
            // lblPageSize
            //
            lblPageSize.Anchor = System.Windows.Forms.AnchorStyles.Top;
            lblPageSize.AutoSize = true;
            lblPageSize.Location = new System.Drawing.Point(14, 74);
            lblPageSize.Name = "lblPageSize";
            lblPageSize.Size = new System.Drawing.Size(55, 13);
            lblPageSize.TabIndex = 0;
            lblPageSize.Text = "Page Size";
            //
            // ErrorProvider1
            //
            ErrorProvider1.ContainerControl = this;
            //
            // FlowLayoutPanel1
            //
            FlowLayoutPanel1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            FlowLayoutPanel1.AutoSize = true;
            FlowLayoutPanel1.Controls.Add(cmdCancel);
            FlowLayoutPanel1.Controls.Add(cmdOK);
            FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
            FlowLayoutPanel1.Location = new System.Drawing.Point(12, 441);
            FlowLayoutPanel1.Name = "FlowLayoutPanel1";
            FlowLayoutPanel1.Size = new System.Drawing.Size(366, 29);
            FlowLayoutPanel1.TabIndex = 6;
            //
            // cmdCancel
            //
            cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            cmdCancel.Location = new System.Drawing.Point(268, 3);
            cmdCancel.Name = "cmdCancel";
            cmdCancel.Size = new System.Drawing.Size(95, 23);
            cmdCancel.TabIndex = 0;
            cmdCancel.Text = "Cancel";
            cmdCancel.UseVisualStyleBackColor = true;
            //
            // cmdOK
            //
            cmdOK.CausesValidation = false;
            cmdOK.Location = new System.Drawing.Point(167, 3);
            cmdOK.Name = "cmdOK";
            cmdOK.Size = new System.Drawing.Size(95, 23);
            cmdOK.TabIndex = 1;
            cmdOK.Text = "OK";
            cmdOK.UseVisualStyleBackColor = true;
            cmdOK.Click += new System.EventHandler(cmdOK_Click);
            //
            // NewPODSettingsForm
            //
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(591, 477);
            Controls.Add(GroupBox1);
            Controls.Add(GroupBox2);
            Controls.Add(FlowLayoutPanel1);
            Name = "NewPODSettingsForm";
            Text = "Print-On-Demand Settings";
            Load += new System.EventHandler(NewPODSettingsForm_Load);
            GroupBox1.ResumeLayout(false);
            GroupBox1.PerformLayout();
            TableLayoutPanel2.ResumeLayout(false);
            TableLayoutPanel2.PerformLayout();
            GroupBox2.ResumeLayout(false);
            GroupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)ErrorProvider1).EndInit();
            FlowLayoutPanel1.ResumeLayout(false);
            ResumeLayout(false);
            PerformLayout();
        }

        #endregion

        internal System.Windows.Forms.Label Label15;
        internal System.Windows.Forms.GroupBox GroupBox1;
        internal System.Windows.Forms.TableLayoutPanel TableLayoutPanel2;
        internal System.Windows.Forms.TextBox txtCurrentOutsideMargin;
        internal System.Windows.Forms.Label Label7;
        internal System.Windows.Forms.Label Label1;
        internal System.Windows.Forms.Label Label4;
        internal System.Windows.Forms.Label Label6;
        internal System.Windows.Forms.Label Label5;
        internal System.Windows.Forms.Label Label3;
        internal System.Windows.Forms.TextBox txtNewTopEdgeSpace;
        internal System.Windows.Forms.TextBox txtNewBottomEdgeSpace;
        internal System.Windows.Forms.TextBox txtNewInsideEdgeSpace;
        internal System.Windows.Forms.TextBox txtNewOutsideEdgeSpace;
        internal System.Windows.Forms.Label Label2;
        internal System.Windows.Forms.TextBox txtCurrentTopEdgeSpace;
        internal System.Windows.Forms.TextBox txtCurrentBottomEdgeSpace;
        internal System.Windows.Forms.TextBox txtCurrentInsideEdgeSpace;
        internal System.Windows.Forms.TextBox txtCurrentOutsideEdgeSpace;
        internal System.Windows.Forms.Label Label8;
        internal System.Windows.Forms.TextBox txtCurrentTopMargin;
        internal System.Windows.Forms.TextBox txtCurrentBottomMargin;
        internal System.Windows.Forms.TextBox txtCurrentInsideMargin;
        internal System.Windows.Forms.Label Label9;
        internal System.Windows.Forms.TextBox txtNewTopMargin;
        internal System.Windows.Forms.TextBox txtNewBottomMargin;
        internal System.Windows.Forms.TextBox txtNewInsideMargin;
        internal System.Windows.Forms.TextBox txtNewOutsideMargin;
        internal System.Windows.Forms.Label lblEdgeSpaceDescription;
        internal System.Windows.Forms.GroupBox GroupBox2;
        internal System.Windows.Forms.Label lblX;
        internal System.Windows.Forms.TextBox txtCustomHeight;
        internal System.Windows.Forms.TextBox txtCustomWidth;
        internal System.Windows.Forms.Label lblCustomPageSize;
        internal System.Windows.Forms.ComboBox comboPageSize;
        internal System.Windows.Forms.Label lblPageSize;
        internal System.Windows.Forms.ErrorProvider ErrorProvider1;
        internal System.Windows.Forms.FlowLayoutPanel FlowLayoutPanel1;
        internal System.Windows.Forms.Button cmdCancel;
        internal System.Windows.Forms.Button cmdOK;
    }
}
