/*
 * Lets the user pick a target page size and four edge spaces in millimetres (top, inside, bottom,
 * outside), and enables the OK button only when the values pass every check. On load it fills the
 * size list, seeds the text boxes from the submission's minimum inside edge spaces, and preselects
 * the default page size closest to the submission's inside page size. The two recalculate buttons
 * pass the entered values, both page sizes and the submission's edge spaces to PODCalculator, then
 * store the result and mark the form as calculated. Changing the size or leaving any text box
 * clears that mark. Every path ends in SetErrorTextLabel, which shows the first failing check;
 * GetEdgeSpaceArray and GetTargetPageSize expose the result to the caller.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using NetLoc;
using PublishingAssistant.Archiving;
using PublishingAssistant.Utilities;


namespace PublishingAssistant.PAForms
{
    /// <summary>A form to adjust target edgespace to make a non-compliant PDF compliant.</summary>
    public class ForceComplianceForm : Form
    {
        private const string EDGESPACE_ERROR_MESSAGE = "All margins must be > 5mm.";
        private const string RECALCULATE_ERROR_MESSAGE = "Recalculation required.";
        private const string NOT_CROPPABLE_ERROR_MESSAGE = "Edge spaces would require cropping.";
        /// <summary>
        /// Format string whose {0} is filled with the offending text box contents.
        /// </summary>
        private const string INVALID_STRING_ERROR_MESSAGE = "{0} is not a valid measurement.";
        /// <summary>
        /// Supplies the inside page size and minimum inside edge spaces; it is set only by the
        /// public constructor and is null on the private one.
        /// </summary>
        private readonly Submission submission;
        private bool loaded { get; set; }
        /// <summary>
        /// True only after a recalculate button has run and nothing has changed since;
        /// SetErrorTextLabel keeps Submit disabled while it is false.
        /// </summary>
        private bool calculated;
        /// <summary>
        /// Ordered top, inside, bottom, outside. Holds the last array passed to SetEdgeSpaces, not
        /// what the user has typed since; typed edits reach it only through a recalculate.
        /// </summary>
        private double[] actualEdgeSpaces;
        private ForceComplianceForm()
        {
            // The InitializeComponent() call is required for Windows Forms designer support.
            InitializeComponent();

            ParatextLocalizer.Ctrl(this);
        }

        /// <summary>Constructor.</summary>
        /// <param name="submission">The Submission object containing current page size and min. inner margin measurement.</param>
        public ForceComplianceForm(Submission submission) : this()
        {
            this.Icon = ResourceUtilities.GetIconResource("PA7");
            this.submission = submission;
        }

        private void ForceComplianceForm_Load(object sender, System.EventArgs e)
        {
            // When the wrapper returns false, the form closes itself instead of staying open.
            if (!DebugUtilities.CatchEventExceptions(() =>
            {
                this.CompliantSizeComboBox.Items.Clear();
                this.CompliantSizeComboBox.Items.AddRange(PODCalculator.FormattedPageSizes().ToArray());
                // Must run before SelectedIndex is set: that assignment raises
                // SelectedIndexChanged, whose SetErrorTextLabel iterates actualEdgeSpaces, and a
                // null array there would throw.
                this.SetEdgeSpaces(this.submission.GetMinimumInsideEdgeSpace);
                this.calculated = false;
                // Relies on PageSizes and FormattedPageSizes being in the same order, so a combo
                // index maps straight back to a Size in GetTargetPageSize.
                this.CompliantSizeComboBox.SelectedIndex = PODCalculator.PageSizes().IndexOf(PODCalculator.ClosestDefaultPageSize(this.submission.GetInsidePageSize));
                this.SetErrorTextLabel();
                this.loaded = true;
            }))
            {
                this.Close();
            }
        }

        /// <summary>
        /// Returns the first text, checked in the order top, inside, bottom, outside, that is not a
        /// valid non-negative number, or null if all pass. Given top "abc" and inside "-1", it
        /// returns "abc".
        /// </summary>
        private string InvalidValue()
        {
            if (!ParseUtilities.ValidateNonNegativeDouble(this.TopTargetEdgeTextBox.Text))
            {
                return this.TopTargetEdgeTextBox.Text;
            }
            if (!ParseUtilities.ValidateNonNegativeDouble(this.InsideTargetEdgeTextBox.Text))
            {
                return this.InsideTargetEdgeTextBox.Text;
            }
            if (!ParseUtilities.ValidateNonNegativeDouble(this.BottomTargetEdgeTextBox.Text))
            {
                return this.BottomTargetEdgeTextBox.Text;
            }
            if (!ParseUtilities.ValidateNonNegativeDouble(this.OutsideTargetEdgeTextBox.Text))
            {
                return this.OutsideTargetEdgeTextBox.Text;
            }
            return null;
        }

        /// <summary>
        /// Uses the same index order as actualEdgeSpaces. It does no validation itself, so what
        /// ParseDouble yields for bad text is decided by ParseUtilities.
        /// </summary>
        private double[] GetEnteredValues()
        {
            return new double[]
            {
                ParseUtilities.ParseDouble(this.TopTargetEdgeTextBox.Text),
                ParseUtilities.ParseDouble(this.InsideTargetEdgeTextBox.Text),
                ParseUtilities.ParseDouble(this.BottomTargetEdgeTextBox.Text),
                ParseUtilities.ParseDouble(this.OutsideTargetEdgeTextBox.Text)
            };
        }

        /// <summary>get the array of recalculated edgespaces.</summary>
        /// <returns>An array of double containing the PDF's edgespaces</returns>
        public double[] GetEdgeSpaceArray()
        {
            // Returns the stored array itself, so a caller that changes its elements changes the
            // form's state.
            return this.actualEdgeSpaces;
        }

        /// <summary>Get the target required submission page size.</summary>
        /// <returns>A Size object.</returns>
        public Size GetTargetPageSize()
        {
            // Requires a valid selection; a SelectedIndex of -1 would fail the list lookup.
            return PODCalculator.PageSizes()[this.CompliantSizeComboBox.SelectedIndex];
        }

        /// <summary>
        /// Expects at least four elements and writes index 0 to top, 1 to inside, 2 to bottom and 3
        /// to outside.
        /// </summary>
        private void SetEdgeSpaces(double[] edgeSpaces)
        {
            this.actualEdgeSpaces = edgeSpaces;
            this.TopTargetEdgeTextBox.Text = this.FormatEdgeSpace(edgeSpaces[0]);
            this.BottomTargetEdgeTextBox.Text = this.FormatEdgeSpace(edgeSpaces[2]);
            this.InsideTargetEdgeTextBox.Text = this.FormatEdgeSpace(edgeSpaces[1]);
            this.OutsideTargetEdgeTextBox.Text = this.FormatEdgeSpace(edgeSpaces[3]);
        }

        /// <summary>
        /// A value just under the minimum would round up to the minimum with one decimal place, so
        /// it is shown as the minimum less 0.1. With a minimum of 5, 4.97 would print "5.0" but
        /// prints "4.9" instead, and the user can still see that it fails. The invariant culture
        /// keeps "." as the decimal mark in every locale.
        /// </summary>
        private string FormatEdgeSpace(double edgeSpace)
        {
            if (edgeSpace > PODCalculator.MinimumEdgeSpace - 0.1 && edgeSpace < PODCalculator.MinimumEdgeSpace)
            {
                return (PODCalculator.MinimumEdgeSpace - 0.1).ToString("F1", System.Globalization.CultureInfo.InvariantCulture);
            }
            return edgeSpace.ToString("F1", System.Globalization.CultureInfo.InvariantCulture);
        }

        private void RecalcTopBottomButton_Click(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
                {
                    // Passes true as the last argument, where the other button passes false. The
                    // returned array replaces both the stored values and the text boxes.
                    double[] recalculatedEdgeSpace = PODCalculator.RecalculateEdgeSpace(this.submission.GetInsidePageSize, this.GetTargetPageSize(),
                        this.submission.GetMinimumInsideEdgeSpace, this.GetEnteredValues(), true);
                    this.SetEdgeSpaces(recalculatedEdgeSpace);
                    this.calculated = true;
                    this.SetErrorTextLabel();
                });
        }

        private void RecalcInOutsideButton_Click(object sender, EventArgs e)
        {
            DebugUtilities.CatchClickExceptions(() =>
                {
                    double[] recalculatedEdgeSpace = PODCalculator.RecalculateEdgeSpace(this.submission.GetInsidePageSize, this.GetTargetPageSize(),
                        this.submission.GetMinimumInsideEdgeSpace, this.GetEnteredValues(), false);
                    this.SetEdgeSpaces(recalculatedEdgeSpace);
                    this.calculated = true;
                    this.SetErrorTextLabel();
                });
        }

        /// <summary>
        /// A new page size invalidates any earlier result, so the user must recalculate.
        /// </summary>
        private void CompliantSizeComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() =>
            {
                this.calculated = false;
                this.SetErrorTextLabel();
            });
        }

        /// <summary>
        /// Clears the calculated mark on every leave, even when the text did not change.
        /// </summary>
        private void InsideTargetEdgeTextBox_Leave(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() =>
                {
                    this.calculated = false;
                    this.SetErrorTextLabel();
                });
        }

        private void TopTargetEdgeTextBox_Leave(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() =>
                {
                    this.calculated = false;
                    this.SetErrorTextLabel();
                });
        }

        private void OutsideTargetEdgeTextBox_Leave(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() =>
                {
                    this.calculated = false;
                    this.SetErrorTextLabel();
                });
        }

        private void BottomTargetEdgeTextBox_Leave(object sender, EventArgs e)
        {
            DebugUtilities.CatchEventExceptions(() =>
                {
                    this.calculated = false;
                    this.SetErrorTextLabel();
                });
        }

        /// <summary>Set the text of the error label.</summary>
        private void SetErrorTextLabel()
        {
            // Checks the stored array rather than the text boxes, so unrecalculated edits do not
            // count here.
            bool edgesNotCompliant = false;
            foreach (double edgeSpace in this.GetEdgeSpaceArray())
            {
                if (edgeSpace < PODCalculator.MinimumEdgeSpace)
                {
                    edgesNotCompliant = true;
                }
            }
            // The checks run in a fixed order (unparsable text, no recalculation, edges under the
            // minimum, no fit found), and only the first failure is shown.
            var invalidValue = this.InvalidValue();
            if (invalidValue != null)
            {
                this.SubmitButton.Enabled = false;
                this.ErrorTextLabel.Text = string.Format(Localizer.Str(ForceComplianceForm.INVALID_STRING_ERROR_MESSAGE, "", "", ""), invalidValue);
                return;
            }
            if (!this.calculated)
            {
                this.SubmitButton.Enabled = false;
                this.ErrorTextLabel.Text = Localizer.Str(ForceComplianceForm.RECALCULATE_ERROR_MESSAGE, "", "", "");
                return;
            }
            if (edgesNotCompliant)
            {
                this.SubmitButton.Enabled = false;
                this.ErrorTextLabel.Text = Localizer.Str(ForceComplianceForm.EDGESPACE_ERROR_MESSAGE, "", "", "");
                return;
            }
            // A null result from CalculateAdditionalEdgeSpace is reported as meaning that the edge
            // spaces would require cropping.
            if (PODCalculator.CalculateAdditionalEdgeSpace(this.submission.GetInsidePageSize, this.GetTargetPageSize(), 
                this.submission.GetMinimumInsideEdgeSpace, this.GetEdgeSpaceArray()) == null)
            {
                this.SubmitButton.Enabled = false;
                this.ErrorTextLabel.Text = Localizer.Str(ForceComplianceForm.NOT_CROPPABLE_ERROR_MESSAGE, "", "", "");
                return;
            }

            // SubmitButton carries DialogResult.OK and is the AcceptButton, so enabling it lets
            // the dialog close with OK.
            this.SubmitButton.Enabled = true;
            this.ErrorTextLabel.Text = String.Empty;
        }

        #region Windows Form Designer generated code
        /// <summary>Clean up any resources being used.</summary>
        /// <param name="disposing">True if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container only on an explicit Dispose, not during
            // finalization.
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private IContainer components;
        internal System.Windows.Forms.Button SubmitButton;
        internal System.Windows.Forms.Button CloseButton;
        internal System.Windows.Forms.FlowLayoutPanel FlowLayoutPanel1;
        internal System.Windows.Forms.Label ErrorTextLabel;
        internal System.Windows.Forms.TableLayoutPanel ComplianceTable;
        internal System.Windows.Forms.Label CompliantSizeLabel;
        internal System.Windows.Forms.GroupBox EdgeSpaceGroup;
        internal System.Windows.Forms.TableLayoutPanel TableLayoutPanel2;
        internal System.Windows.Forms.Button RecalcInOutsideButton;
        internal System.Windows.Forms.Label TopLabel;
        internal System.Windows.Forms.Label BottomLabel;
        internal System.Windows.Forms.TextBox OutsideTargetEdgeTextBox;
        internal System.Windows.Forms.Label OutsideLabel;
        internal System.Windows.Forms.TextBox InsideTargetEdgeTextBox;
        internal System.Windows.Forms.Label InsideLabel;
        internal System.Windows.Forms.TextBox TopTargetEdgeTextBox;
        internal System.Windows.Forms.TextBox BottomTargetEdgeTextBox;
        internal System.Windows.Forms.Button RecalcTopBottomButton;
        internal System.Windows.Forms.ComboBox CompliantSizeComboBox;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SubmitButton = new System.Windows.Forms.Button();
            this.CloseButton = new System.Windows.Forms.Button();
            this.FlowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.ErrorTextLabel = new System.Windows.Forms.Label();
            this.ComplianceTable = new System.Windows.Forms.TableLayoutPanel();
            this.EdgeSpaceGroup = new System.Windows.Forms.GroupBox();
            this.TableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.RecalcInOutsideButton = new System.Windows.Forms.Button();
            this.TopLabel = new System.Windows.Forms.Label();
            this.BottomLabel = new System.Windows.Forms.Label();
            this.OutsideTargetEdgeTextBox = new System.Windows.Forms.TextBox();
            this.OutsideLabel = new System.Windows.Forms.Label();
            this.InsideTargetEdgeTextBox = new System.Windows.Forms.TextBox();
            this.InsideLabel = new System.Windows.Forms.Label();
            this.TopTargetEdgeTextBox = new System.Windows.Forms.TextBox();
            this.BottomTargetEdgeTextBox = new System.Windows.Forms.TextBox();
            this.RecalcTopBottomButton = new System.Windows.Forms.Button();
            this.CompliantSizeLabel = new System.Windows.Forms.Label();
            this.CompliantSizeComboBox = new System.Windows.Forms.ComboBox();
            this.FlowLayoutPanel1.SuspendLayout();
            this.ComplianceTable.SuspendLayout();
            this.EdgeSpaceGroup.SuspendLayout();
            this.TableLayoutPanel2.SuspendLayout();
            this.SuspendLayout();
            //
            // SubmitButton
            //
            this.SubmitButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.SubmitButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.SubmitButton.Enabled = false;
            this.SubmitButton.Location = new System.Drawing.Point(3, 19);
            this.SubmitButton.Name = "SubmitButton";
            this.SubmitButton.Size = new System.Drawing.Size(140, 23);
            this.SubmitButton.TabIndex = 3;
            this.SubmitButton.Text = "Create Compliant PDF";
            this.SubmitButton.UseVisualStyleBackColor = true;
            //
            // CloseButton
            //
            this.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.CloseButton.Location = new System.Drawing.Point(564, 53);
            this.CloseButton.Name = "CloseButton";
            this.CloseButton.Size = new System.Drawing.Size(140, 23);
            this.CloseButton.TabIndex = 4;
            this.CloseButton.Text = "Cancel";
            this.CloseButton.UseVisualStyleBackColor = true;
            //
            // FlowLayoutPanel1
            //
            this.FlowLayoutPanel1.Controls.Add(this.ErrorTextLabel);
            this.FlowLayoutPanel1.Controls.Add(this.SubmitButton);
            this.FlowLayoutPanel1.Location = new System.Drawing.Point(561, 0);
            this.FlowLayoutPanel1.Margin = new System.Windows.Forms.Padding(0);
            this.FlowLayoutPanel1.Name = "FlowLayoutPanel1";
            this.FlowLayoutPanel1.Size = new System.Drawing.Size(148, 50);
            this.FlowLayoutPanel1.TabIndex = 5;
            //
            // ErrorTextLabel
            //
            this.ErrorTextLabel.AutoSize = true;
            this.ErrorTextLabel.Location = new System.Drawing.Point(3, 3);
            this.ErrorTextLabel.Margin = new System.Windows.Forms.Padding(3, 3, 3, 0);
            this.ErrorTextLabel.Name = "ErrorTextLabel";
            this.ErrorTextLabel.Size = new System.Drawing.Size(50, 13);
            this.ErrorTextLabel.TabIndex = 4;
            this.ErrorTextLabel.Text = "ErrorText";
            //
            // ComplianceTable
            //
            this.ComplianceTable.ColumnCount = 3;
            this.ComplianceTable.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 156F));
            this.ComplianceTable.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 405F));
            this.ComplianceTable.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 156F));
            this.ComplianceTable.Controls.Add(this.CompliantSizeLabel, 0, 0);
            this.ComplianceTable.Controls.Add(this.EdgeSpaceGroup, 1, 0);
            this.ComplianceTable.Controls.Add(this.CompliantSizeComboBox, 0, 1);
            this.ComplianceTable.Controls.Add(this.CloseButton, 2, 1);
            this.ComplianceTable.Controls.Add(this.FlowLayoutPanel1, 2, 0);
            this.ComplianceTable.Location = new System.Drawing.Point(9, 11);
            this.ComplianceTable.Name = "ComplianceTable";
            this.ComplianceTable.RowCount = 2;
            this.ComplianceTable.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.ComplianceTable.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.ComplianceTable.Size = new System.Drawing.Size(707, 100);
            this.ComplianceTable.TabIndex = 4;
            //
            // EdgeSpaceGroup
            //
            this.EdgeSpaceGroup.AutoSize = true;
            this.EdgeSpaceGroup.Controls.Add(this.TableLayoutPanel2);
            this.EdgeSpaceGroup.Location = new System.Drawing.Point(159, 3);
            this.EdgeSpaceGroup.Name = "EdgeSpaceGroup";
            this.ComplianceTable.SetRowSpan(this.EdgeSpaceGroup, 2);
            this.EdgeSpaceGroup.Size = new System.Drawing.Size(399, 94);
            this.EdgeSpaceGroup.TabIndex = 2;
            this.EdgeSpaceGroup.TabStop = false;
            this.EdgeSpaceGroup.Text = "Desired EdgeSpace";
            //
            // TableLayoutPanel2
            //
            this.TableLayoutPanel2.ColumnCount = 5;
            this.TableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 70F));
            this.TableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.TableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80F));
            this.TableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.TableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.TableLayoutPanel2.Controls.Add(this.RecalcInOutsideButton, 4, 1);
            this.TableLayoutPanel2.Controls.Add(this.TopLabel, 0, 1);
            this.TableLayoutPanel2.Controls.Add(this.BottomLabel, 2, 1);
            this.TableLayoutPanel2.Controls.Add(this.OutsideTargetEdgeTextBox, 3, 0);
            this.TableLayoutPanel2.Controls.Add(this.OutsideLabel, 2, 0);
            this.TableLayoutPanel2.Controls.Add(this.InsideTargetEdgeTextBox, 1, 0);
            this.TableLayoutPanel2.Controls.Add(this.InsideLabel, 0, 0);
            this.TableLayoutPanel2.Controls.Add(this.TopTargetEdgeTextBox, 1, 1);
            this.TableLayoutPanel2.Controls.Add(this.BottomTargetEdgeTextBox, 3, 1);
            this.TableLayoutPanel2.Controls.Add(this.RecalcTopBottomButton, 4, 0);
            this.TableLayoutPanel2.Location = new System.Drawing.Point(6, 19);
            this.TableLayoutPanel2.Name = "TableLayoutPanel2";
            this.TableLayoutPanel2.RowCount = 2;
            this.TableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.TableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.TableLayoutPanel2.Size = new System.Drawing.Size(388, 63);
            this.TableLayoutPanel2.TabIndex = 0;
            //
            // RecalcInOutsideButton
            //
            this.RecalcInOutsideButton.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.RecalcInOutsideButton.Location = new System.Drawing.Point(254, 35);
            this.RecalcInOutsideButton.Name = "RecalcInOutsideButton";
            this.RecalcInOutsideButton.Size = new System.Drawing.Size(130, 23);
            this.RecalcInOutsideButton.TabIndex = 9;
            this.RecalcInOutsideButton.Text = "Recalculate Outside";
            this.RecalcInOutsideButton.UseVisualStyleBackColor = true;
            this.RecalcInOutsideButton.Click += new System.EventHandler(this.RecalcInOutsideButton_Click);
            //
            // TopLabel
            //
            this.TopLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Right)));
            this.TopLabel.AutoSize = true;
            this.TopLabel.Location = new System.Drawing.Point(13, 40);
            this.TopLabel.Name = "TopLabel";
            this.TopLabel.Size = new System.Drawing.Size(54, 13);
            this.TopLabel.TabIndex = 0;
            this.TopLabel.Text = "Top (mm):";
            //
            // BottomLabel
            //
            this.BottomLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Right)));
            this.BottomLabel.AutoSize = true;
            this.BottomLabel.Location = new System.Drawing.Point(129, 40);
            this.BottomLabel.Name = "BottomLabel";
            this.BottomLabel.Size = new System.Drawing.Size(68, 13);
            this.BottomLabel.TabIndex = 2;
            this.BottomLabel.Text = "Bottom (mm):";
            //
            // OutsideTargetEdgeTextBox
            //
            this.OutsideTargetEdgeTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left)));
            this.OutsideTargetEdgeTextBox.Location = new System.Drawing.Point(203, 5);
            this.OutsideTargetEdgeTextBox.Name = "OutsideTargetEdgeTextBox";
            this.OutsideTargetEdgeTextBox.Size = new System.Drawing.Size(44, 20);
            this.OutsideTargetEdgeTextBox.TabIndex = 5;
            this.OutsideTargetEdgeTextBox.Leave += new System.EventHandler(this.OutsideTargetEdgeTextBox_Leave);
            //
            // OutsideLabel
            //
            this.OutsideLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Right)));
            this.OutsideLabel.AutoSize = true;
            this.OutsideLabel.Location = new System.Drawing.Point(126, 9);
            this.OutsideLabel.Name = "OutsideLabel";
            this.OutsideLabel.Size = new System.Drawing.Size(71, 13);
            this.OutsideLabel.TabIndex = 4;
            this.OutsideLabel.Text = "Outside (mm):";
            //
            // InsideTargetEdgeTextBox
            //
            this.InsideTargetEdgeTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left)));
            this.InsideTargetEdgeTextBox.Location = new System.Drawing.Point(73, 5);
            this.InsideTargetEdgeTextBox.Name = "InsideTargetEdgeTextBox";
            this.InsideTargetEdgeTextBox.Size = new System.Drawing.Size(44, 20);
            this.InsideTargetEdgeTextBox.TabIndex = 3;
            this.InsideTargetEdgeTextBox.Leave += new System.EventHandler(this.InsideTargetEdgeTextBox_Leave);
            //
            // InsideLabel
            //
            this.InsideLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Right)));
            this.InsideLabel.AutoSize = true;
            this.InsideLabel.Location = new System.Drawing.Point(4, 9);
            this.InsideLabel.Name = "InsideLabel";
            this.InsideLabel.Size = new System.Drawing.Size(63, 13);
            this.InsideLabel.TabIndex = 2;
            this.InsideLabel.Text = "Inside (mm):";
            //
            // TopTargetEdgeTextBox
            //
            this.TopTargetEdgeTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left)));
            this.TopTargetEdgeTextBox.Location = new System.Drawing.Point(73, 37);
            this.TopTargetEdgeTextBox.Name = "TopTargetEdgeTextBox";
            this.TopTargetEdgeTextBox.Size = new System.Drawing.Size(44, 20);
            this.TopTargetEdgeTextBox.TabIndex = 7;
            this.TopTargetEdgeTextBox.Leave += new System.EventHandler(this.TopTargetEdgeTextBox_Leave);
            //
            // BottomTargetEdgeTextBox
            //
            this.BottomTargetEdgeTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left)));
            this.BottomTargetEdgeTextBox.Location = new System.Drawing.Point(203, 37);
            this.BottomTargetEdgeTextBox.Name = "BottomTargetEdgeTextBox";
            this.BottomTargetEdgeTextBox.Size = new System.Drawing.Size(44, 20);
            this.BottomTargetEdgeTextBox.TabIndex = 8;
            this.BottomTargetEdgeTextBox.Leave += new System.EventHandler(this.BottomTargetEdgeTextBox_Leave);
            //
            // RecalcTopBottomButton
            //
            this.RecalcTopBottomButton.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.RecalcTopBottomButton.Location = new System.Drawing.Point(254, 4);
            this.RecalcTopBottomButton.Name = "RecalcTopBottomButton";
            this.RecalcTopBottomButton.Size = new System.Drawing.Size(130, 23);
            this.RecalcTopBottomButton.TabIndex = 6;
            this.RecalcTopBottomButton.Text = "Recalculate Bottom";
            this.RecalcTopBottomButton.UseVisualStyleBackColor = true;
            this.RecalcTopBottomButton.Click += new System.EventHandler(this.RecalcTopBottomButton_Click);
            //
            // CompliantSizeLabel
            //
            this.CompliantSizeLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom)));
            this.CompliantSizeLabel.AutoSize = true;
            this.CompliantSizeLabel.Location = new System.Drawing.Point(22, 37);
            this.CompliantSizeLabel.Name = "CompliantSizeLabel";
            this.CompliantSizeLabel.Size = new System.Drawing.Size(112, 13);
            this.CompliantSizeLabel.TabIndex = 1;
            this.CompliantSizeLabel.Text = "Select Compliant Size:";
            //
            // CompliantSizeComboBox
            //
            this.CompliantSizeComboBox.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.CompliantSizeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.CompliantSizeComboBox.FormattingEnabled = true;
            this.CompliantSizeComboBox.Location = new System.Drawing.Point(17, 53);
            this.CompliantSizeComboBox.Name = "CompliantSizeComboBox";
            this.CompliantSizeComboBox.Size = new System.Drawing.Size(121, 21);
            this.CompliantSizeComboBox.TabIndex = 0;
            this.CompliantSizeComboBox.SelectedIndexChanged += new System.EventHandler(this.CompliantSizeComboBox_SelectedIndexChanged);
            //
            // ForceComplianceForm
            //
            this.AcceptButton = this.SubmitButton;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.CloseButton;
            this.ClientSize = new System.Drawing.Size(725, 123);
            this.Controls.Add(this.ComplianceTable);
            this.Name = "ForceComplianceForm";
            this.Text = "Create Compliant Submission";
            this.Load += new System.EventHandler(this.ForceComplianceForm_Load);
            this.FlowLayoutPanel1.ResumeLayout(false);
            this.FlowLayoutPanel1.PerformLayout();
            this.ComplianceTable.ResumeLayout(false);
            this.ComplianceTable.PerformLayout();
            this.EdgeSpaceGroup.ResumeLayout(false);
            this.TableLayoutPanel2.ResumeLayout(false);
            this.TableLayoutPanel2.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
