using System;
using System.Linq;
using System.Diagnostics;
using System.Windows.Forms;
using InDesign;
using Color = System.Drawing.Color;

using PublishingAssistant.Illustrations;
using PublishingAssistant.Utilities;
using static PublishingAssistant.Utilities.DebugUtilities;
using static NetLoc.Localizer;
using static NetLoc.ParatextLocalizer;

namespace PublishingAssistant.PAForms
{
    public partial class IllustrationAdjustmentsForm : Form
    {
        public IllustrationAdjustmentsForm()
        {
            InitializeComponent();
            Ctrl(this);
            Icon = ResourceUtilities.GetIconResource("PA7");
        }

        private bool IgnoreValueChange { get; set; }
        private string ComboWidthTextBeforeUserChange { get; set; } = "";
        private string ComboHeightTextBeforeUserChange { get; set; } = "";

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void IllustrationAdjustmentsForm_FormClosed(object sender, System.Windows.Forms.FormClosedEventArgs e)
        {
            CatchEventExceptions(() =>
            {
                string valueToSave = "";

                PAGlobal.AppSettings.SaveSetting(
                    "IllustrationAdjustments",
                    "IllustrationSize_maintainAspectRatio",
                    CheckBoxMaintainAspectRatio.Checked.ToString()
                );
                if (RadioButtonPercentage.Checked)
                    valueToSave = "Percentage";
                else if (RadioButtonExplicit.Checked)
                    valueToSave = "Explicit";
                else if (RadioButtonColumns.Checked)
                    valueToSave = "Columns";
                else if (RadioButtonLines.Checked)
                    valueToSave = "Lines";

                PAGlobal.AppSettings.SaveSetting(
                    "IllustrationAdjustments",
                    "IllustrationSize_Measurements",
                    valueToSave
                );

                PAGlobal.IllustrationAdjustmentsForm = null;
            });
        }

        private void IllustrationAdjustmentsForm_Load(object sender, System.EventArgs e)
        {
            bool loadSuccessful = CatchEventExceptions(() =>
            {
                InitializeForm();
                PAGlobal.AppSettings.SetFormPosition(this, true);
                LoadSettings();
                EnableDisablePanels();
            });
            if (!loadSuccessful)
                this.Close();
        }

        /// <summary>
        /// Initializes the form.
        /// </summary>
        private void InitializeForm()
        {
            const int HWND_TOPMOST = -1;
            const int SWP_NOMOVE = 0x2;
            const int SWP_NOSIZE = 0x1;

            WindowUtilities.SetWindowPos(Handle.ToInt32(), HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE | SWP_NOSIZE);
        }

        private void LoadSettings()
        {
            this.CheckBoxMaintainAspectRatio.Checked = PAGlobal.AppSettings.GetSetting("IllustrationAdjustments", "IllustrationSize_maintainAspectRatio", "True") == "True";
            switch (PAGlobal.AppSettings.GetSetting("IllustrationAdjustments", "IllustrationSize_Measurements", "Percentage"))
            {
                case "Percentage":
                    this.RadioButtonPercentage.Checked = true;
                    break;

                case "Explicit":
                    this.RadioButtonExplicit.Checked = true;
                    break;

                case "Columns":
                    this.RadioButtonColumns.Checked = true;
                    break;

                case "Lines":
                    this.RadioButtonLines.Checked = true;
                    break;
            }

            UnselectAllButtons();
            this.pageRadioButton.Checked = true;
            this.wrapRadioButton.Checked = true;
            this.flipHorizontalRadioButton.Checked = true;
            this.RadioButtonShowCaption.Checked = true; // when the illustration group is selected, we need to actually set this according to the state of the illustration group selected
        }

        private void UnselectButton(Button button)
        {
            button.BackColor = this.BackColor;
        }

        private void UnselectAllButtons()
        {
            UnselectButton(this.topButton);
            UnselectButton(this.verticalCenterButton);
            UnselectButton(this.bottomButton);

            UnselectButton(this.leftButton);
            UnselectButton(this.horizontalCenterButton);
            UnselectButton(this.rightButton);
        }

        private void ProcessButtonClick(Button pressed, Button other1, Button other2)
        {
            UnselectButton(other1);
            UnselectButton(other2);
            pressed.BackColor = pressed.BackColor == this.BackColor ? Color.DarkGray : this.BackColor;
        }

        private void RadioButtonPercentage_CheckedChanged(object sender, System.EventArgs e)
        {
            CatchEventExceptions(() =>
            {
                if (RadioButtonPercentage.Checked)
                {
                    IgnoreValueChange = true;
                    ComboBoxWidth.Enabled = true;
                    ComboBoxHeight.Enabled = true;
                    ComboBoxWidth.Items.Clear();
                    ComboBoxHeight.Items.Clear();
                    ComboBoxWidth.Text = "";
                    ComboBoxHeight.Text = "";

                    ComboBoxWidth.Items.AddRange(new object[] { "10", "20", "30", "40", "50", "60", "70", "80", "90", "100", "110", "120", "130", "140", "150", "160", "170", "180", "190", "200" });
                    ComboBoxHeight.Items.AddRange(new object[] { "10", "20", "30", "40", "50", "60", "70", "80", "90", "100", "110", "120", "130", "140", "150", "160", "170", "180", "190", "200" });

                    FormUtilities.SetComboBoxIndex(PAGlobal.AppSettings.GetSetting("IllustrationAdjustments", "IllustrationSize_LastXPercentage", "100"), ComboBoxWidth, false, "");
                    if (!CheckBoxMaintainAspectRatio.Checked)
                    {
                        FormUtilities.SetComboBoxIndex(PAGlobal.AppSettings.GetSetting("IllustrationAdjustments", "IllustrationSize_LastYPercentage", "100"), ComboBoxHeight, false, "");
                    }
                    else
                    {
                        ComboBoxHeight.Text = ComboBoxWidth.Text;
                    }
                    IgnoreValueChange = false;
                }
                else
                {
                    PAGlobal.AppSettings.SaveSetting("IllustrationAdjustments", "IllustrationSize_LastXPercentage", ComboBoxWidth.Text);
                    PAGlobal.AppSettings.SaveSetting("IllustrationAdjustments", "IllustrationSize_LastYPercentage", ComboBoxHeight.Text);
                }
            });
        }

        private void RadioButtonExplicit_CheckedChanged(object sender, System.EventArgs e)
        {
            CatchEventExceptions(() =>
            {
                if (RadioButtonExplicit.Checked)
                {
                    IgnoreValueChange = true;
                    ComboBoxWidth.Enabled = true;
                    ComboBoxHeight.Enabled = true;

                    ComboBoxWidth.Items.Clear();
                    ComboBoxHeight.Items.Clear();

                    if (SetupActiveObject())
                    {
                        double[] illustrationGB = selectedBase.IllustrationGB;
                        InDesign.idMeasurementUnits widthUnits = selectedBase.Document.ViewPreferences.HorizontalMeasurementUnits;
                        InDesign.idMeasurementUnits heightUnits = selectedBase.Document.ViewPreferences.VerticalMeasurementUnits;
                        ComboBoxWidth.Text = Math.Round(illustrationGB[3] - illustrationGB[1], 4).ToString() + widthUnits.RulerUnitsToText();
                        ComboBoxHeight.Text = Math.Round(illustrationGB[2] - illustrationGB[0], 4).ToString() + heightUnits.RulerUnitsToText();
                    }
                }
                else
                {
                    ComboBoxWidth.Text = PAGlobal.AppSettings.GetSetting("IllustrationAdjustments", "IllustrationSize_LastXExplicit", "");
                    ComboBoxHeight.Text = "";
                    if (!CheckBoxMaintainAspectRatio.Checked)
                    {
                        ComboBoxHeight.Text = PAGlobal.AppSettings.GetSetting("IllustrationAdjustments", "IllustrationSize_LastYExplicit", "");
                    }
                    else
                    {
                        ComboBoxHeight.Text = ComboBoxWidth.Text;
                    }
                }
                IgnoreValueChange = false;

                PAGlobal.AppSettings.SaveSetting("IllustrationAdjustments", "IllustrationSize_LastXExplicit", ComboBoxWidth.Text);
                PAGlobal.AppSettings.SaveSetting("IllustrationAdjustments", "IllustrationSize_LastYExplicit", ComboBoxHeight.Text);

                this.ComboWidthTextBeforeUserChange = ComboBoxWidth.Text;
                this.ComboHeightTextBeforeUserChange = ComboBoxHeight.Text;
            });
        }

        private void RadioButtonColumns_CheckedChanged(object sender, System.EventArgs e)
        {
            CatchEventExceptions(() =>
            {
                if (RadioButtonColumns.Checked)
                {
                    IgnoreValueChange = true;
                    ComboBoxWidth.Enabled = true;
                    ComboBoxWidth.Items.Clear();
                    ComboBoxHeight.Items.Clear();

                    ComboBoxWidth.Text = "";
                    ComboBoxHeight.Text = "";

                    ComboBoxWidth.Items.AddRange(new object[] { "1", "2" });

                    FormUtilities.SetComboBoxIndex(PAGlobal.AppSettings.GetSetting("IllustrationAdjustments", "IllustrationSize_LastXColumns", "1"), ComboBoxWidth, false, "");
                    ComboBoxHeight.Enabled = false;
                    IgnoreValueChange = false;
                }
                else
                {
                    PAGlobal.AppSettings.SaveSetting("IllustrationAdjustments", "IllustrationSize_LastXColumns", ComboBoxWidth.Text);
                }
            });
        }

        private void RadioButtonLines_CheckedChanged(object sender, System.EventArgs e)
        {
            CatchEventExceptions(() =>
            {
                if (RadioButtonLines.Checked)
                {
                    IgnoreValueChange = true;
                    ComboBoxHeight.Enabled = true;
                    ComboBoxWidth.Items.Clear();
                    ComboBoxHeight.Items.Clear();

                    ComboBoxWidth.Text = "";
                    ComboBoxHeight.Text = "";

                    ComboBoxHeight.Items.AddRange(new object[] { "-5", "-4", "-3", "-2", "-1", "0", "+1", "+2", "+3", "+4", "+5" });

                    FormUtilities.SetComboBoxIndex(PAGlobal.AppSettings.GetSetting("IllustrationAdjustments", "IllustrationSize_LastYLines", "0"), ComboBoxHeight, false, "");
                    ComboBoxWidth.Enabled = false;
                    IgnoreValueChange = false;
                }
                else
                {
                    PAGlobal.AppSettings.SaveSetting("IllustrationAdjustments", "IllustrationSize_LastYLines", ComboBoxHeight.Text);
                }
            });
        }

        InDesign.Group selectedGroup;
        private IllustrationGroup selectedIllustrationGroup;
        InDesign.Document selectedIdDoc;

        InDesign.Rectangle selectedImage;
        IllustrationImage selectedFigImage;
        private IllustrationBase selectedBase;

        bool SetupActiveObject()
        {
            bool somethingSelected = true;

            if (selectedGroup != null && selectedIllustrationGroup != null)
            {
                selectedIllustrationGroup = IDUtilities.GetActiveIllustrationGroupClass(selectedGroup);
                selectedBase = selectedIllustrationGroup;
            }
            else if (selectedImage != null && selectedFigImage != null)
            {
                // An image is selected and we have already found the IllustrationImage class object so nothing
                // further is needed.
                selectedBase = selectedFigImage;
            }
            else if (selectedGroup != null && selectedIllustrationGroup == null)
            {
                selectedIllustrationGroup = IDUtilities.GetActiveIllustrationGroupClass(selectedGroup);
                if (selectedIllustrationGroup.IllustrationIsFloating)
                {
                    // we don't allow selecting the group when the image is not anchored
                    if (selectedBase != null)
                        Trace.TraceInformation("~~~ Illustration Unselected (2)");

                    selectedGroup = null;
                    selectedIllustrationGroup = null;
                    selectedFigImage = null;
                    selectedBase = null;
                }
                else
                {
                    selectedBase = selectedIllustrationGroup;
                }
            }
            else if (selectedImage != null && selectedFigImage == null)
            {
                selectedFigImage = IDUtilities.GetActivePicImageCls(selectedImage);
                selectedBase = selectedFigImage;
            }
            else
            {
                if (selectedBase != null)
                    Trace.TraceInformation("~~~ Illustration Unselected (1)");

                selectedIllustrationGroup = null;
                selectedFigImage = null;
                selectedBase = null;
                somethingSelected = false;
            }

            return somethingSelected;
        }

        static int lastSelectGrpIndex = 0;
        static int lastSelectedImageIndex = 0;

        private void IllustrationTimer_Tick(object sender, System.EventArgs e)
        {
            if (PAGlobal.ProcessingException)
                return;

            bool mustClose = false;
            bool selectedGroupAtStart = selectedGroup != null;
            bool selectedImageAtStart = selectedImage != null;

            IDObjectCacheContext.ProcessInSafeIDCache(() =>
            {
                bool clickBlocked = CancelUtilities.BlockClicking; // Keep track of this value and set it exactly once
                if (clickBlocked) // don't worry about a click here as it will simply be ignored by the click/cancel procedure
                    return;

                CancelUtilities.BlockClicking = true;
                try
                {
                    if (this.Visible)
                    {
                        IllustrationTimer.Enabled = false;

                        selectedGroup = IDUtilities.GetActiveIllustrationGroup();
                        if (selectedGroup != null)
                        {
                            var newOrChangedDoc = IDUtilities.MyParentDocument(selectedGroup);
                            SetupObjectStyles(newOrChangedDoc);
                            try
                            {
                                if (lastSelectGrpIndex != selectedGroup.Index || selectedBase == null || selectedIllustrationGroup == null)
                                {
                                    lastSelectGrpIndex = selectedGroup.Index;
                                    selectedIllustrationGroup = null;
                                    selectedImage = null;
                                    selectedFigImage = null;
                                    lastSelectedImageIndex = 0;
                                    ResetForm();
                                    return;
                                }
                            }
                            // This can happen if we kept a pointer around from a prior document.
                            // Clearing the pointers should fix it.
                            catch (System.Runtime.InteropServices.COMException ex)
                            {
                                if (ex.ErrorCode != 30476)
                                    throw;
                                selectedIllustrationGroup = null;
                                lastSelectGrpIndex = 0;
                            }
                        }
                        else
                        {
                            selectedIllustrationGroup = null;
                            lastSelectGrpIndex = 0;
                        }

                        if (selectedGroup == null)
                        {
                            selectedImage = IDUtilities.GetActivePicImage();
                            if (selectedImage != null)
                            {
                                var newOrChangedDoc = IDUtilities.MyParentDocument(selectedImage);
                                SetupObjectStyles(newOrChangedDoc);
                                if (lastSelectedImageIndex != selectedImage.Index || selectedBase == null)
                                {
                                    lastSelectedImageIndex = selectedImage.Index;
                                    selectedFigImage = null;
                                    ResetForm();
                                }
                            }
                            else
                            {
                                selectedFigImage = null;
                                lastSelectedImageIndex = 0;
                            }
                        }
                        else
                        {
                            selectedFigImage = null;
                            lastSelectedImageIndex = 0;
                        }
                    }
                    return;
                }
                catch (PAException ex)
                {
                    ex.ReportToUser();
                    mustClose = true;
                    return;
                }
                catch (System.Runtime.InteropServices.COMException ex)
                {
                    mustClose = true;
                    // File->Close is the most common cause for these exceptions. In such a case we just close quietly and move on.
                    if (ex.ErrorCode == -2147417848)
                    {
                        PtxUtils.ErrorUtils.LogException(ex);
                        selectedImage = null;
                        selectedGroup = null;
                    }
                    // Document is being closed and no windows are left. This can happen when the user does File->Close
                    else if (ex.ErrorCode == 30475)
                    {
                        PtxUtils.ErrorUtils.LogException(ex);
                        selectedImage = null;
                        selectedGroup = null;
                    }
                    // This can happen if we kept a pointer around from a prior document.
                    // Clearing the pointers should fix it.
                    else if (ex.ErrorCode == 30476)
                    {
                        PtxUtils.ErrorUtils.LogException(ex);
                        selectedImage = null;
                        selectedGroup = null;

                    }
                    // COM exception with HRESULT 2; closing the form solves it
                    else if (ex.ErrorCode == 2)
                    {
                        PtxUtils.ErrorUtils.LogException(ex);
                        selectedImage = null;
                        selectedGroup = null;
                    }
                    // Some kind of COM exception we are not expecting
                    else
                    {
                        Paratext.Data.ProblemReporter.ErrorReporter.Default.ReportException(ex);
                    }
                    return;
                }
                catch (Exception ex)
                {
                    Paratext.Data.ProblemReporter.ErrorReporter.Default.ReportException(ex);
                    mustClose = true;
                    return;
                }
                finally
                {
                    // In rare cases, this may get set to false illegally. This will prevent that
                    if (!CancelUtilities.BlockClicking)
                        PtxUtils.ErrorUtils.FirstTimeTraceFail("BlockClicking should be true. #3");

                    CancelUtilities.BlockClicking = clickBlocked;
                    if (mustClose)
                    {
                        this.Close();
                    }
                    else
                    {
                        if (selectedGroupAtStart == (selectedGroup == null) || selectedImageAtStart == (selectedImage == null))
                        {
                            if (selectedGroup == null && selectedImage == null)
                            {
                                Trace.TraceInformation("~~~ Illustration Unselected (0)");
                            }

                            EnableDisablePanels();
                        }

                        IllustrationTimer.Enabled = true;
                    }
                }
            }
            );
        }

        private void SetupObjectStyles(InDesign.Document selectedIdDocument)
        {
            if (!selectedIdDocument.Saved)
            {
                // Message in English
                string message = "You need to save this document before you adjust the illustrations.";
                // Message localized and will be shown unless debugging in Visual Studio
                string messageForCustomer = Str(message);
                throw new InvalidPADataException(message, messageForCustomer);
            }

            bool changed = this.selectedIdDoc == null;
            if (!changed)
            {
                try
                {
                    changed = this.selectedIdDoc.FullName != selectedIdDocument.FullName;
                }
                catch (System.Runtime.InteropServices.COMException)
                {
                    changed = true;
                }
            }

            if (changed)
            {
                IDUtilities.SetupObjectStyles(selectedIdDocument, true);
                this.selectedIdDoc = selectedIdDocument;
            }
        }

        /// <summary>
        /// Reset the form because new object(s) are selected
        /// </summary>
        private void ResetForm()
        {
            // Default values to get values from persistent storage if not in illustration group
            string measurementType = "Percentage";
            string widthSettingFromGroup = "100";
            string heightSettingFromGroup = "100";
            bool maintainAspectRatioSetting = true;

            if (!SetupActiveObject())
            {
                return;
            }

            // Get form values from properties of illustration group
            if (selectedIllustrationGroup != null)
            {
                selectedIllustrationGroup.GetSizeSettings(ref measurementType, ref widthSettingFromGroup, ref heightSettingFromGroup, ref maintainAspectRatioSetting);
                // toggle in the form and set the caption accordingly
                if (selectedIllustrationGroup.CaptionIsHidden)
                {
                    RadioButtonHideCaption.Checked = true;
                }
                else
                {
                    RadioButtonShowCaption.Checked = true;
                }
                switch (measurementType)
                {
                    case "Percentage":
                        RadioButtonPercentage.Checked = true;
                        break;
                    case "Explicit":
                        RadioButtonExplicit.Checked = true;
                        break;
                    case "Columns":
                        RadioButtonColumns.Checked = true;
                        break;
                    case "Lines":
                        RadioButtonLines.Checked = true;
                        break;
                    default:
                        RadioButtonPercentage.Checked = true;
                        break;
                }
            }
            this.sizeGroupBox.Checked = false;
            this.positionGroupBox.Checked = false;
            this.textWrapGroupBox.Checked = false;
            this.flipRotateGroupBox.Checked = false;
            this.captionGroupBox.Checked = false;

            this.CheckBoxMaintainAspectRatio.Checked = maintainAspectRatioSetting;
            ComboBoxWidth.Text = widthSettingFromGroup;
            ComboBoxHeight.Text = heightSettingFromGroup;

            // toggle in the form and set the wrap
            if (selectedBase != null)
            {
                this.RadioButtonWrapColWide.Checked = selectedBase.GetTextWrap();
            }
            this.flipHorizontalRadioButton.Checked = false;
            this.flipVerticalRadioButton.Checked = false;
        }

        private void ResetFormEFNote()
        {
        }

        private void adjustIllustrationButton_Click(object sender, System.EventArgs e)
        {
            ProcessAdjust();
        }

        private void PersistSizeSettings(IllustrationBase pic)
        {
            string width;
            string height;

            string measurementType = "";
            width = this.ComboBoxWidth.Text;
            height = this.ComboBoxHeight.Text;
            if (this.RadioButtonPercentage.Checked)
            {
                measurementType = "Percentage";
            }
            else if (this.RadioButtonExplicit.Checked)
            {
                measurementType = "Explicit";
            }
            else if (this.RadioButtonColumns.Checked)
            {
                measurementType = "Columns";
            }
            else if (this.RadioButtonLines.Checked)
            {
                measurementType = "Lines";
            }
            pic.SaveSizeSettings(measurementType, width, height, this.CheckBoxMaintainAspectRatio.Checked);
        }

        private void ResetManipulationRadioButtons()
        {
            this.flipHorizontalRadioButton.Checked = false;
            this.flipVerticalRadioButton.Checked = false;
            this.rotateLeftRadioButton.Checked = false;
            this.rotateRightRadioButton.Checked = false;
        }

        private (IllustrationBase.HorizontalPosition horizontalPosition, IllustrationBase.VerticalPosition verticalPosition) SelectedColPosToEnum()
        {
            IllustrationBase.HorizontalPosition horizontalPosition = IllustrationBase.HorizontalPosition.NoChange;
            IllustrationBase.VerticalPosition verticalPosition = IllustrationBase.VerticalPosition.NoChange;

            if (positionGroupBox.Checked)
            {
                if (this.leftButton.BackColor == Color.DarkGray)
                {
                    horizontalPosition = IllustrationBase.HorizontalPosition.Left;
                }
                else if (this.horizontalCenterButton.BackColor == Color.DarkGray)
                {
                    horizontalPosition = IllustrationBase.HorizontalPosition.Center;
                }
                else if (this.rightButton.BackColor == Color.DarkGray)
                {
                    horizontalPosition = IllustrationBase.HorizontalPosition.Right;
                }

                if (this.topButton.BackColor == Color.DarkGray)
                {
                    verticalPosition = IllustrationBase.VerticalPosition.Top;
                }
                else if (this.verticalCenterButton.BackColor == Color.DarkGray)
                {
                    verticalPosition = IllustrationBase.VerticalPosition.Center;
                }
                else if (this.bottomButton.BackColor == Color.DarkGray)
                {
                    verticalPosition = IllustrationBase.VerticalPosition.Bottom;
                }
            }
            return (horizontalPosition, verticalPosition);
        }

        private void ButtonReset_Click(object sender, System.EventArgs e)
        {
            CatchClickExceptions(() =>
            {
                if (!SetupActiveObject())
                {
                    return;
                }
                selectedBase.Reset(new OperationOptions());

                if (RadioButtonExplicit.Checked)
                {
                    RadioButtonExplicit_CheckedChanged(this.RadioButtonExplicit, null);
                }
            });
        }

        /// <summary>
        /// Enable or disable the Adjust button based on time and whether what is selected fits the settings.
        /// </summary>
        private void EnableDisablePanels()
        {
            bool selectedIsEitherAnIndividualImageOrAnIllustrationGroup = (selectedGroup != null || selectedImage != null);

            // enable button depending on whether selected item is a group or an object
            this.adjustIllustrationButton.Enabled = selectedIsEitherAnIndividualImageOrAnIllustrationGroup &&
                                                    (this.sizeGroupBox.Checked ||
                                                    this.positionGroupBox.Checked ||
                                                    this.textWrapGroupBox.Checked ||
                                                    this.flipRotateGroupBox.Checked ||
                                                    this.captionGroupBox.Checked);

            ButtonReset.Enabled = selectedIsEitherAnIndividualImageOrAnIllustrationGroup && this.sizeGroupBox.Checked;

            bool illustrationInEFNote = selectedIllustrationGroup?.Context == IllustrationContext.EFNote;

            this.ComboBoxWidth.Enabled = selectedIsEitherAnIndividualImageOrAnIllustrationGroup && this.sizeGroupBox.Checked && !this.RadioButtonLines.Checked;
            this.ComboBoxHeight.Enabled = selectedIsEitherAnIndividualImageOrAnIllustrationGroup && this.sizeGroupBox.Checked && !this.RadioButtonColumns.Checked;

            EnableDisablePositionControls(illustrationInEFNote);
        }

        private void EnableDisablePositionControls(bool illustrationInEFNote)
        {
            if (positionGroupBox.Checked)
            {
                this.topButton.Enabled = !illustrationInEFNote;
                this.bottomButton.Enabled = !illustrationInEFNote;
                this.verticalCenterButton.Enabled = !illustrationInEFNote;

                this.pageRadioButton.Enabled = !illustrationInEFNote;
                this.columnRadioButton.Checked = !this.pageRadioButton.Enabled;
            }
            else
            {
                this.topButton.Enabled = false;
                this.bottomButton.Enabled = false;
                this.verticalCenterButton.Enabled = false;

                this.pageRadioButton.Enabled = false;
                this.columnRadioButton.Checked = false;

                UnselectAllButtons();
            }
        }

        private void PositionGroupBox_CheckedChanged(object sender, System.EventArgs e)
        {
            CatchEventExceptions(EnableDisablePanels);
        }

        private void IllustrationAdjustmentsForm_Shown(object sender, System.EventArgs e)
        {
            if (PAGlobal.UiIsRTL)
            {
                WindowUtilities.SetControlsToRTL(this);
            }
        }

        private void ComboBoxWidth_Enter(object sender, System.EventArgs e)
        {
            this.ComboWidthTextBeforeUserChange = ComboBoxWidth.Text;
        }

        private void ComboBoxHeight_Enter(object sender, System.EventArgs e)
        {
            this.ComboHeightTextBeforeUserChange = ComboBoxHeight.Text;
        }

        private void MaintainAspectRatio(ComboBox comboToUpdate, ComboBox referenceCombo, string valueOfReferenceComboPriorToChange, Dimension referenceComboDimension)
        {
            if (RadioButtonPercentage.Checked)
            {
                comboToUpdate.Text = referenceCombo.Text;
                UpdatePriorToChangeValues();
            }
            else if (RadioButtonExplicit.Checked)
            {
                if (ParseUtilities.ValidatePositiveMeasurement(referenceCombo.Text, false))
                {
                    var referenceComboUnits = referenceComboDimension.DimensionToDocumentUnits(selectedBase.Document);

                    string updatedText = UnitUtilities.MaintainAspectRatioExplicit(comboToUpdate.Text, valueOfReferenceComboPriorToChange, referenceCombo.Text, referenceComboDimension, selectedBase.Document);
                    comboToUpdate.Text = updatedText;
                    referenceCombo.Text = referenceCombo.Text.EnsureMuSuffix(referenceComboUnits);
                    UpdatePriorToChangeValues();
                }
                else
                {
                    string badMeasurement = referenceCombo.Text;
                    referenceCombo.Text = valueOfReferenceComboPriorToChange;
                    IgnoreValueChange = false;
                    throw new InvalidPADataException($"\"{badMeasurement}\" is an invalid image height measurement.",
                                                            string.Format(Str("\"{0}\" is an invalid image height measurement."), badMeasurement));
                }
            }
            IgnoreValueChange = false;
            comboToUpdate.SelectionStart = comboToUpdate.Text.Length;
            comboToUpdate.SelectionLength = 0;
        }

        private void UpdatePriorToChangeValues()
        {
            ComboHeightTextBeforeUserChange = ComboBoxHeight.Text;
            ComboWidthTextBeforeUserChange = ComboBoxWidth.Text;
        }

        private void ProcessComboChange(Dimension dimensionChanged)
        {
            CatchEventExceptions(() =>
            {
                ComboBox combo = DimensionToComboBox(dimensionChanged);
                string priorValue = DimensionToValuePriorToChange(dimensionChanged);
                Dimension inverseDimension = UnitUtilities.InvertDimension(dimensionChanged);
                ComboBox comboMaintainAspectRatio = DimensionToComboBox(inverseDimension);
                if (!SetupActiveObject())
                {
                    return;
                }
                if (CheckBoxMaintainAspectRatio.Checked)
                {
                    MaintainAspectRatio(comboMaintainAspectRatio, combo, priorValue, dimensionChanged);
                }
            });
        }

        private string BuildInformationMessage()
        {
            var retval = "";
            if (this.sizeGroupBox.Checked)
            {
                string maintainAspectRatio = CheckBoxMaintainAspectRatio.Checked ? " Maintain Aspect" : "";
                if (this.RadioButtonPercentage.Checked)
                {
                    retval = ("Percentage== " + this.ComboBoxWidth.Text + "x" + this.ComboBoxHeight.Text + ";");

                }
                else if (this.RadioButtonExplicit.Checked)
                {
                    retval = ("Explicit== " + this.ComboBoxWidth.Text + "x" + this.ComboBoxHeight.Text + ";");
                }
                else if (this.RadioButtonColumns.Checked)
                {
                    retval = ("Columns== " + this.ComboBoxWidth.Text + maintainAspectRatio + ";");
                }
                else if (this.RadioButtonLines.Checked)
                {
                    retval = ("Lines== " + this.ComboBoxHeight.Text + maintainAspectRatio + ";");
                }
            }
            if (positionGroupBox.Checked)
            {
                retval += (" Position== " + this.SelectedColPosToEnum().ToString() + (columnRadioButton.Checked ? " within column" : " on page") + ";");
            }
            if (textWrapGroupBox.Checked)
            {
                retval += (" Wrap== " + (this.RadioButtonWrapColWide.Checked ? " Jump;" : " Flow;"));
            }
            if (flipRotateGroupBox.Checked)
            {
                if (flipHorizontalRadioButton.Checked)
                {
                    retval += " Flip Horizontal;";
                }
                if (flipVerticalRadioButton.Checked)
                {
                    retval += " Flip Vertical;";
                }
                if (rotateRightRadioButton.Checked)
                {
                    retval += " Rotate Right;";
                }
                if (rotateLeftRadioButton.Checked)
                {
                    retval += "Rotate Left;";
                }
            }
            if (captionGroupBox.Checked)
                retval += (" Caption== " + (this.RadioButtonHideCaption.Checked ? "Hide;" : "Show;"));
            return retval;
        }

        private void ProcessAdjust()
        {
            CatchClickExceptions(() =>
            {
                try
                {
                    if (!SetupActiveObject())
                    {
                        return;
                    }

                    // Handle the possibilities that the user manually changed something
                    Dimension priorDimensionChanged = FindChangedDimension();
                    if (priorDimensionChanged != Dimension.None)
                    {
                        ProcessComboChange(priorDimensionChanged);
                    }
#if TRACE
                    // Sends a message to the trace output with the form fields that have been set
                    var adjustString = "Illustration Adjustment: " + BuildInformationMessage();
                    Trace.TraceInformation("~~~ {0}", adjustString);
#endif
                    DebugSave(selectedIdDoc);

                    bool wantsWrapParaJump = this.RadioButtonWrapColWide.Checked;
                    idFlip whichFlip = idFlip.idNone;
                    if (this.sizeGroupBox.Checked)
                    {
                        if (RadioButtonPercentage.Checked)
                        {
                            string badFormField = null;
                            if (!ParseUtilities.ValidatePositiveDoublePercent(ComboBoxWidth.Text))
                                badFormField = ComboBoxWidth.Text;
                            if (!ParseUtilities.ValidatePositiveDoublePercent(ComboBoxHeight.Text))
                                badFormField = ComboBoxHeight.Text;
                            if (badFormField != null)
                            {
                                // Message in English
                                string message = string.Format("\"{0}\" is not a valid percentage.", badFormField);
                                // Message localized and will be shown unless debugging in Visual Studio
                                string messageForCustomer = string.Format(Str("\"{0}\" is not a valid percentage."), badFormField);
                                throw new InvalidPADataException(message, messageForCustomer);
                            }
                            double width = ParseUtilities.ParseDoublePercent(ComboBoxWidth.Text);
                            double height = ParseUtilities.ParseDoublePercent(ComboBoxHeight.Text);
                            selectedBase.ResizeByAbsolutePercent(width, height, new OperationOptions());
                        }
                        else if (RadioButtonExplicit.Checked)
                        {
                            selectedBase.ResizeByExplicit(ComboBoxWidth.Text, ComboBoxHeight.Text, new OperationOptions());
                        }
                        else if (RadioButtonColumns.Checked)
                        {
                            if (!ParseUtilities.ValidatePositiveInteger(ComboBoxWidth.Text))
                            {
                                // Message in English
                                string message = string.Format("\"{0}\" is not a valid number of columns.", ComboBoxWidth.Text);
                                // Message localized and will be shown unless debugging in Visual Studio
                                string messageForCustomer = string.Format(Str("\"{0}\" is not a valid number of columns."), ComboBoxWidth.Text);
                                throw new InvalidPADataException(message, messageForCustomer);
                            }
                            selectedBase.ResizeByColumns(Convert.ToInt32(ComboBoxWidth.Text), this.CheckBoxMaintainAspectRatio.Checked, new OperationOptions());
                        }
                        else if (RadioButtonLines.Checked)
                        {
                            string changeString = ComboBoxHeight.Text.EnsureNotStartsWith("+", StringComparison.Ordinal);
                            if (!ParseUtilities.ValidateInteger(changeString))
                            {
                                // Message in English
                                string message = string.Format("\"{0}\" is not a valid line change amount.", ComboBoxHeight.Text);
                                // Message localized and will be shown unless debugging in Visual Studio
                                string messageForCustomer = string.Format(Str("\"{0}\" is not a valid line change amount."), ComboBoxHeight.Text);
                                throw new InvalidPADataException(message, messageForCustomer);
                            }
                            selectedBase.ResizeByLines(ParseUtilities.ParseDouble(changeString), this.CheckBoxMaintainAspectRatio.Checked, new OperationOptions());
                        }
                    }
                    if (captionGroupBox.Checked)
                    {
                        if (RadioButtonHideCaption.Checked)
                        {
                            selectedBase.ShowHideCaption(false);
                        }
                        else
                        {
                            selectedBase.ShowHideCaption(true);
                        }
                    }
                    if (positionGroupBox.Checked)
                    {
                        switch (selectedBase)
                        {
                            case IllustrationGroupInBody group:
                                group.Move(SelectedColPosToEnum(), this.columnRadioButton.Checked);
                                break;
                            case IllustrationGroupInESB group:
                                group.Move(SelectedColPosToEnum(), this.columnRadioButton.Checked, new OperationOptions());
                                break;
                            case IllustrationGroupInEF note:
                                note.Move(SelectedColPosToEnum(), new OperationOptions());
                                break;
                        }
                    }
                    if (textWrapGroupBox.Checked)
                    {
                        selectedBase.SetTextWrap(wantsWrapParaJump);
                    }
                    if (flipRotateGroupBox.Checked)
                    {
                        if (this.flipHorizontalRadioButton.Checked && this.flipVerticalRadioButton.Checked)
                        {
                            whichFlip = idFlip.idBoth;
                        }
                        else if (this.flipHorizontalRadioButton.Checked)
                        {
                            whichFlip = idFlip.idHorizontal;
                        }
                        else if (this.flipVerticalRadioButton.Checked)
                        {
                            whichFlip = idFlip.idVertical;
                        }
                        selectedBase.FlipIllustration(whichFlip);

                        if (this.rotateLeftRadioButton.Checked)
                        {
                            selectedBase.RotateIllustration(true, new OperationOptions());
                        }
                        else if (this.rotateRightRadioButton.Checked)
                        {
                            selectedBase.RotateIllustration(false, new OperationOptions());
                        }
                    }

                    ResetManipulationRadioButtons(); // to prevent any random flipping or rotating
                    PersistSizeSettings(selectedBase);
                }
                catch (System.Runtime.InteropServices.COMException ex)
                {
                    // This can happen if we kept a pointer around from a prior document.
                    if (ex.ErrorCode != 30476)
                        throw;
                    // Message in English
                    string message = "It appears that this illustration group has been modified. Try selecting another illustration group then selecting this group again.";
                    // Message localized and will be shown unless debugging in Visual Studio
                    string messageForCustomer = Str("It appears that this illustration group has been modified. Try selecting another illustration group then selecting this group again.");
                    UI.TestableMessageBox(message, messageForCustomer, Str("Illustration Adjustment"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
            });
        }

        private Dimension FindChangedDimension()
        {
            if (ComboWidthTextBeforeUserChange != ComboBoxWidth.Text)
            {
                return Dimension.Width;
            }
            if (ComboHeightTextBeforeUserChange != ComboBoxHeight.Text)
            {
                return Dimension.Height;
            }
            return Dimension.None;
        }

        private ComboBox DimensionToComboBox(Dimension dimension)
        {
            return dimension == Dimension.None
                ? null
                : (dimension == Dimension.Height ? ComboBoxHeight : ComboBoxWidth);
        }

        private string DimensionToValuePriorToChange(Dimension dimension)
        {
            return dimension == Dimension.Height
                ? ComboHeightTextBeforeUserChange
                : ComboWidthTextBeforeUserChange;
        }

        private void ComboBoxWidth_Leave(object sender, System.EventArgs e)
        {
            ProcessComboChange(Dimension.Width);
        }

        private void ComboBoxWidth_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            ProcessComboChange(Dimension.Width);
        }

        private void ComboBoxWidth_DropdownClosed(object sender, System.EventArgs e)
        {
            ProcessComboChange(Dimension.Width);
        }

        private void ComboBoxHeight_Leave(object sender, System.EventArgs e)
        {
            ProcessComboChange(Dimension.Height);
        }

        private void ComboBoxHeight_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            ProcessComboChange(Dimension.Height);
        }

        private void ComboBoxHeight_DropdownClosed(object sender, System.EventArgs e)
        {
            ProcessComboChange(Dimension.Height);
        }

        private void topButton_Click(object sender, System.EventArgs e)
        {
            ProcessButtonClick(topButton, verticalCenterButton, bottomButton);
        }

        private void verticalCenterButton_Click(object sender, System.EventArgs e)
        {
            ProcessButtonClick(verticalCenterButton, topButton, bottomButton);
        }

        private void bottomButton_Click(object sender, System.EventArgs e)
        {
            ProcessButtonClick(bottomButton, topButton, verticalCenterButton);
        }

        private void leftButton_Click(object sender, System.EventArgs e)
        {
            ProcessButtonClick(leftButton, horizontalCenterButton, rightButton);
        }

        private void horizontalCenterButton_Click(object sender, System.EventArgs e)
        {
            ProcessButtonClick(horizontalCenterButton, leftButton, rightButton);
        }

        private void rightButton_Click(object sender, System.EventArgs e)
        {
            ProcessButtonClick(rightButton, leftButton, horizontalCenterButton);
        }

        private void positionGroupBox_Enter(object sender, EventArgs e)
        {
        }
    }
}
