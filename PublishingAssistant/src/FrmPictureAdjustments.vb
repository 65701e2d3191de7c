' A tool window for adjusting an InDesign picture group or a single image: its size, its position
' within the column, its text wrap, flipping and rotation, and whether its caption shows. A timer
' polls InDesign for the active selection and wraps it in ClsFigGroup or ClsFigImage.
' m_SelectedObjectCls points at whichever wrapper is active, so later calls work the same for both
' kinds. ResetForm loads the active object's stored size settings into the controls. The Adjust
' button reads the controls, logs a description of the command, applies the chosen operations in a
' fixed order and writes the size settings back onto the object. The measurement radio buttons
' refill the width and height combo boxes and remember their last values in the application
' settings, while m_IgnoreValueChange stops the combo boxes and the rotate check boxes from
' reacting to changes made by the code itself.
Imports InDesign
Imports System.Resources
Imports System.Runtime.InteropServices
Imports Paratext.Data.ProblemReporter
Imports Paratext.Data.Feedback
Imports NetLoc
Imports PtxUtils

Namespace PublishingAssistant
Public Class FrmPictureAdjustments
    ''' <summary>
    ''' Set True while the code itself changes the combo boxes or rotate check boxes, so the Leave
    ''' and rotate CheckedChanged handlers ignore those changes. Every path that sets it must set it
    ''' back to False, including just before throwing, or later user edits would be ignored too.
    ''' </summary>
    Private m_IgnoreValueChange As Boolean = False
    'Save the current figure  or image groups
    Private m_SelectedGrp As InDesign.Group = Nothing
    'Wrap the group in a Figure Class
    Private m_SelectedGrpCls As ClsFigGroup = Nothing
    ''' <summary>
    ''' The document whose object styles SetupObjectStyles last prepared. Its FullName is compared
    ''' on each tick so the style setup runs once per document rather than once per tick. It is also
    ''' the document passed to DebugSave.
    ''' </summary>
    Private m_SelectedIdDoc As InDesign.Document = Nothing
    'Save the current image  or image
    Private m_SelectedImage As InDesign.Rectangle = Nothing
    'Wrap the image in an Image Class
    Private m_SelectedImageCls As ClsFigImage = Nothing
    'This will equal either the m_SelectedGrpCls or the m_SelectedImageCls, depending upon what is selected
    Private m_SelectedObjectCls As FigureAdjustmentsBase = Nothing

    ''' <summary>
    ''' Combo texts captured when the box gains focus. On Leave they show whether the user actually
    ''' edited the box, and in Explicit mode they serve as the old size when computing the scaling
    ''' ratio.
    ''' </summary>
    Private m_EnterComboWidthText As String = ""
    Private m_EnterComboHeightText As String = ""

    ''' <summary>
    ''' Localization must come after InitializeComponent, because it walks controls that only exist
    ''' once the designer code has built them.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        ParatextLocalizer.Ctrl(Me)
        Me.Icon = PaIcon
    End Sub

    ''' <summary>
    ''' Persists the window position, the aspect-ratio choice and the measurement system, then
    ''' clears the shared form reference in Common.
    ''' </summary>
    Private Sub FrmFigGrp_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dim measurementSystem As String = ""
        Call PAGlobal.AppSettings.SaveFormPosition(Me)
        'Save settings
        PAGlobal.AppSettings.SaveSetting("PictureAdjustments", "PictureSize_maintainAspectRatio", CheckBoxMaintainAspectRatio.Checked.ToString())
        ' If no measurement radio is checked, an empty string is saved. LoadSettings then matches
        ' no Case and leaves the radio buttons as the designer set them.
        If RadioButtonPercentage.Checked Then
            measurementSystem = "Percentage"
        ElseIf RadioButtonExplicit.Checked Then
            measurementSystem = "Explicit"
        ElseIf RadioButtonColumns.Checked Then
            measurementSystem = "Columns"
        ElseIf RadioButtonLines.Checked Then
            measurementSystem = "Lines"
        End If
        PAGlobal.AppSettings.SaveSetting("PictureAdjustments", "PictureSize_Measurements", measurementSystem)
        Common.G_FrmFigGrp = Nothing
    End Sub

    ''' <summary>
    ''' Order matters here. LoadSettings checks a radio button, and that raises its CheckedChanged
    ''' handler, which fills the combo boxes. EnableDisablePanels then runs while nothing is
    ''' selected yet, so the panels and the Adjust and Reset buttons start out disabled.
    ''' </summary>
    Private Sub FrmFigGrp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call InitializeForm()
        Call PAGlobal.AppSettings.SetFormPosition(Me, True)
        Call LoadSettings()
        Call EnableDisablePanels()
    End Sub

    Private Sub InitializeForm()
        ' Applies a window placement call to this form's handle, with zero position and size
        ' arguments, before the saved position is restored in Load.
        Utilities.WindowUtilities.SetWindowPos(Me.Handle.ToInt32, -1, 0, 0, 0, 0, 3)
    End Sub

    ''' <summary>
    ''' Stored defaults are aspect ratio "True" and measurement "Percentage". The aspect check box
    ''' is set before the radio button, so the percentage handler can copy the width into the height
    ''' when the ratio is maintained.
    ''' </summary>
    Private Sub LoadSettings()
        Dim measurementSystem As String = ""

        'Set Maintain Aspect Ratio value loaded from settings.
        CheckBoxMaintainAspectRatio.Checked = PAGlobal.AppSettings.GetSetting("PictureAdjustments", "PictureSize_maintainAspectRatio", "True") = "True"
        'Set the radio button measurement settings from the stored memory
        measurementSystem = PAGlobal.AppSettings.GetSetting("PictureAdjustments", "PictureSize_Measurements", "Percentage")
        Select Case measurementSystem
            Case "Percentage"
                RadioButtonPercentage.Checked = True
            Case "Explicit"
                RadioButtonExplicit.Checked = True
            Case "Columns"
                RadioButtonColumns.Checked = True
            Case "Lines"
                RadioButtonLines.Checked = True
        End Select

        ' Highlights the center-center button. SetSelected toggles, so this relies on the button
        ' still having the form's back color at load time.
        Call SetSelected(ButtonColPosCC)
        RadioButtonWrapPic.Checked = True
        CheckBoxFlipHorz.Checked = False
        CheckBoxFlipVert.Checked = False
        RadioButtonShowCaption.Checked = True

    End Sub

    ''' <summary>
    ''' Highlights a single position button, like a radio group. Clicking the highlighted button
    ''' again returns it to the form color and leaves no button highlighted, so SelectedColPosToEnum
    ''' then returns None. With forceSet the target is always highlighted. Every control in
    ''' PanelPositionWithinColumn is iterated as a Button.
    ''' </summary>
    Private Sub SetSelected(ByVal btn As Button, Optional ByVal forceSet As Boolean = False)
        Dim ctl As Button
        For Each ctl In PanelPositionWithinColumn.Controls
            If btn.Name = ctl.Name Then
                ' Example: TL is dark and the user clicks TL again. The button matches and is
                ' already dark, so it goes back to Me.BackColor, and all other buttons are reset
                ' too.
                If ctl.BackColor = Me.BackColor OrElse forceSet Then
                    ctl.BackColor = SystemColors.ControlDarkDark
                Else
                    ctl.BackColor = Me.BackColor
                End If
            Else
                ctl.BackColor = Me.BackColor
            End If
        Next
    End Sub

    ''' <summary>
    ''' All nine grid buttons route through SetSelected; the selection is stored only as a button's
    ''' BackColor.
    ''' </summary>
    Private Sub ButtonTL_Click(sender As Object, e As EventArgs) Handles ButtonColPosTL.Click
        Call SetSelected(DirectCast(sender, Button))
    End Sub

    Private Sub ButtonColPosTC_Click(sender As Object, e As EventArgs) Handles ButtonColPosTC.Click
        Call SetSelected(DirectCast(sender, Button))
    End Sub

    Private Sub ButtonColPosTR_Click(sender As Object, e As EventArgs) Handles ButtonColPosTR.Click
        Call SetSelected(DirectCast(sender, Button))
    End Sub

    Private Sub ButtonColPosCL_Click(sender As Object, e As EventArgs) Handles ButtonColPosCL.Click
        Call SetSelected(DirectCast(sender, Button))
    End Sub

    Private Sub ButtonColPosCC_Click(sender As Object, e As EventArgs) Handles ButtonColPosCC.Click
        Call SetSelected(DirectCast(sender, Button))
    End Sub

    Private Sub ButtonColPosCR_Click(sender As Object, e As EventArgs) Handles ButtonColPosCR.Click
        Call SetSelected(DirectCast(sender, Button))
    End Sub

    Private Sub ButtonColPosBL_Click(sender As Object, e As EventArgs) Handles ButtonColPosBL.Click
        Call SetSelected(DirectCast(sender, Button))
    End Sub

    Private Sub ButtonColPosBR_Click(sender As Object, e As EventArgs) Handles ButtonColPosBR.Click
        Call SetSelected(DirectCast(sender, Button))
    End Sub

    Private Sub ButtonColPosBC_Click(sender As Object, e As EventArgs) Handles ButtonColPosBC.Click
        Call SetSelected(DirectCast(sender, Button))
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when this radio is checked and when it is unchecked. When it is
    ''' unchecked, the current combo texts are saved as the last percentages.
    ''' </summary>
    Private Sub RadioButtonPercentage_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPercentage.CheckedChanged
        'When the radio button is set get the saved values for width and height. If no such values exist, set to 100%.
        'This works differently than the others because we simply store a number instead of container X container.
        If RadioButtonPercentage.Checked Then
            m_IgnoreValueChange = True
            ComboBoxWidth.Enabled = True
            ComboBoxHeight.Enabled = True
            ComboBoxWidth.Items.Clear()
            ComboBoxHeight.Items.Clear()
            ComboBoxWidth.Text = ""
            ComboBoxHeight.Text = ""
            ' The fixed list runs from 10 to 200 in steps of 10. Both boxes share the same list,
            ' because percentages apply independently to each axis.
            ComboBoxWidth.Items.AddRange(New Object() {"10", "20", "30", "40", "50", "60", "70", "80", "90", "100", "110", "120", "130", "140", "150", "160", "170", "180", "190", "200"})
            ComboBoxHeight.Items.AddRange(New Object() {"10", "20", "30", "40", "50", "60", "70", "80", "90", "100", "110", "120", "130", "140", "150", "160", "170", "180", "190", "200"})
            ' Restores the last stored width percentage, defaulting to "100".
            SetComboBoxIndex(PAGlobal.AppSettings.GetSetting("PictureAdjustments", "PictureSize_LastXPercentage", "100"), ComboBoxWidth)
            If Not CheckBoxMaintainAspectRatio.Checked Then
                SetComboBoxIndex(PAGlobal.AppSettings.GetSetting("PictureAdjustments", "PictureSize_LastYPercentage", "100"), ComboBoxHeight)
            Else
                ' With the aspect ratio maintained, the height mirrors the width and does not use
                ' its own stored value.
                ComboBoxHeight.Text = ComboBoxWidth.Text
            End If
            m_IgnoreValueChange = False
        Else
            Call PAGlobal.AppSettings.SaveSetting("PictureAdjustments", "PictureSize_LastXPercentage", ComboBoxWidth.Text)
            Call PAGlobal.AppSettings.SaveSetting("PictureAdjustments", "PictureSize_LastYPercentage", ComboBoxHeight.Text)
        End If
    End Sub

    ''' <summary>
    ''' When checked, shows the active object's current size in the document's ruler units, with a
    ''' unit suffix. Both branches then store the resulting texts as the last explicit values.
    ''' </summary>
    Private Sub RadioButtonExplicit_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonExplicit.CheckedChanged
        Dim figureGB As Double()
        Dim horizontalUnits As InDesign.idMeasurementUnits
        Dim verticalUnits As InDesign.idMeasurementUnits

        If RadioButtonExplicit.Checked Then
            m_IgnoreValueChange = True
            'Get the values from the active object and display in the combo boxes in the current units
            ComboBoxWidth.Enabled = True
            ComboBoxHeight.Enabled = True
            ComboBoxWidth.Items.Clear()
            ComboBoxHeight.Items.Clear()
            ' If no object can be resolved, both combos stay empty, because their items were
            ' cleared and no text is set.
            If SetupActiveObject() Then
                'Get the values from the active object and display in the combo boxes in the current units along with units string
                figureGB = m_SelectedObjectCls.FigureGB
                horizontalUnits = m_SelectedObjectCls.FigureInDesignDoc.ViewPreferences.HorizontalMeasurementUnits
                verticalUnits = m_SelectedObjectCls.FigureInDesignDoc.ViewPreferences.VerticalMeasurementUnits
                ComboBoxWidth.Text = (figureGB(3) - figureGB(1)).ToString & RulerUnitsToText(horizontalUnits)
                ComboBoxHeight.Text = (figureGB(2) - figureGB(0)).ToString & RulerUnitsToText(verticalUnits)
            End If
        Else
            ComboBoxWidth.Text = PAGlobal.AppSettings.GetSetting("PictureAdjustments", "PictureSize_LastXExplicit", "")
            ComboBoxHeight.Text = ""
            If Not CheckBoxMaintainAspectRatio.Checked Then
                ComboBoxHeight.Text = PAGlobal.AppSettings.GetSetting("PictureAdjustments", "PictureSize_LastYExplicit", "")
            Else
                ComboBoxHeight.Text = ComboBoxWidth.Text
            End If
        End If
        ' Reset in both branches. In the unchecked branch it was never set, so this line only
        ' reasserts False.
        m_IgnoreValueChange = False
        Call PAGlobal.AppSettings.SaveSetting("PictureAdjustments", "PictureSize_LastXExplicit", ComboBoxWidth.Text)
        Call PAGlobal.AppSettings.SaveSetting("PictureAdjustments", "PictureSize_LastYExplicit", ComboBoxHeight.Text)
    End Sub

    ''' <summary>
    ''' Turns InDesign measurement units into the suffix appended to explicit sizes. Inches and
    ''' decimal inches both give "in", and custom units are labeled "pt". Any other unit throws a
    ''' localized InvalidPADataException telling the user where to change the preference.
    ''' </summary>
    Private Shared Function RulerUnitsToText(ByVal units As InDesign.idMeasurementUnits) As String
        Select Case units
            Case idMeasurementUnits.idCentimeters
                Return "cm"
            Case idMeasurementUnits.idCiceros
                Return "c"
            Case idMeasurementUnits.idInches
                Return "in"
            Case idMeasurementUnits.idInchesDecimal
                Return "in"
            Case idMeasurementUnits.idMillimeters
                Return "mm"
            Case idMeasurementUnits.idPicas
                Return "p"
            Case idMeasurementUnits.idPoints, idMeasurementUnits.idCustom
                Return "pt"
            Case Else
                Throw New InvalidPADataException("Invalid measurement system. Change the setting in InDesign at Edit > Preferences > Units and Increments > Horizontal and Vertical.", Localizer.Str("Invalid measurement system. Change the setting in InDesign at Edit > Preferences > Units and Increments > Horizontal and Vertical."))
        End Select
    End Function

    ''' <summary>
    ''' In Columns mode only the width (1 or 2 columns, default "1") is offered. The height box is
    ''' emptied and disabled, because the column count drives the width.
    ''' </summary>
    Private Sub RadioButtonColumns_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonColumns.CheckedChanged
        'When the radio button is set get the saved values for width.
        If RadioButtonColumns.Checked Then
            m_IgnoreValueChange = True
            ComboBoxWidth.Enabled = True
            ComboBoxHeight.Enabled = True
            ComboBoxWidth.Items.Clear()
            ComboBoxHeight.Items.Clear()
            ComboBoxWidth.Text = ""
            ComboBoxHeight.Text = ""
            ComboBoxWidth.Items.AddRange(New Object() {"1", "2"})
            SetComboBoxIndex(PAGlobal.AppSettings.GetSetting("PictureAdjustments", "PictureSize_LastXColumns", "1"), ComboBoxWidth)
            ComboBoxHeight.Enabled = False
            m_IgnoreValueChange = False
        Else
            ' When the radio is unchecked, the chosen column count is stored for the next time
            ' Columns is selected.
            Call PAGlobal.AppSettings.SaveSetting("PictureAdjustments", "PictureSize_LastXColumns", ComboBoxWidth.Text)
        End If
    End Sub

    ''' <summary>
    ''' In Lines mode only the height offset is offered, from -5 to +5 lines with default "+0"; the
    ''' width box is disabled. ButtonAdjustPic strips the leading "+" before parsing.
    ''' </summary>
    Private Sub RadioButtonLines_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonLines.CheckedChanged
        'When the radio button is set get the saved values for height.
        If RadioButtonLines.Checked Then
            m_IgnoreValueChange = True
            ComboBoxWidth.Enabled = True
            ComboBoxHeight.Enabled = True
            ComboBoxWidth.Items.Clear()
            ComboBoxHeight.Items.Clear()
            ComboBoxWidth.Text = ""
            ComboBoxHeight.Text = ""
            ComboBoxHeight.Items.AddRange(New Object() {"-5", "-4", "-3", "-2", "-1", "+0", "+1", "+2", "+3", "+4", "+5"})
            SetComboBoxIndex(PAGlobal.AppSettings.GetSetting("PictureAdjustments", "PictureSize_LastYLines", "+0"), ComboBoxHeight)
            ComboBoxWidth.Enabled = False
            m_IgnoreValueChange = False
        Else
            ' When the radio is unchecked, the chosen line offset is stored for the next time
            ' Lines is selected.
            Call PAGlobal.AppSettings.SaveSetting("PictureAdjustments", "PictureSize_LastYLines", ComboBoxHeight.Text)
        End If
    End Sub

    ''' <summary>
    ''' Resolves m_SelectedObjectCls in priority order: an existing group wrapper, an existing image
    ''' wrapper, a new group wrapper, a new image wrapper, and otherwise nothing. Returns True only
    ''' when an object is active afterward. Callers such as ButtonAdjustPic and ButtonReset exit
    ''' early on False.
    ''' </summary>
    Private Function SetupActiveObject() As Boolean
        Dim retVal As Boolean = True

        If Not m_SelectedGrp Is Nothing AndAlso Not m_SelectedGrpCls Is Nothing Then
            m_SelectedObjectCls = m_SelectedGrpCls
        ElseIf Not m_SelectedImage Is Nothing AndAlso Not m_SelectedImageCls Is Nothing Then
            m_SelectedObjectCls = m_SelectedImageCls
        ElseIf Not m_SelectedGrp Is Nothing AndAlso m_SelectedGrpCls Is Nothing Then
            m_SelectedGrpCls = Common.GetActivePicGrpCls(m_SelectedGrp)
            ' A floating group is rejected. The group, its wrapper and the active object are all
            ' cleared, so the form acts as if nothing is selected, and the trace line is written
            ' only if something was active before.
            If m_SelectedGrpCls.FigureIsFloating Then
                'This is a floating image. We really don't want to allow selection of this.
                If Not m_SelectedObjectCls Is Nothing Then
                    Trace.TraceInformation("~~~ Figure Unselected (2)")
                End If
                m_SelectedGrp = Nothing
                m_SelectedGrpCls = Nothing
                m_SelectedImageCls = Nothing
                m_SelectedObjectCls = Nothing
                retVal = False
            Else
                m_SelectedObjectCls = m_SelectedGrpCls
            End If
        ElseIf Not m_SelectedImage Is Nothing AndAlso m_SelectedImageCls Is Nothing Then
            m_SelectedImageCls = Common.GetActivePicImageCls(m_SelectedImage)
            m_SelectedObjectCls = m_SelectedImageCls
        Else
            If Not m_SelectedObjectCls Is Nothing Then
                Trace.TraceInformation("~~~ Figure Unselected (1)")
            End If
            m_SelectedGrpCls = Nothing
            m_SelectedImageCls = Nothing
            m_SelectedObjectCls = Nothing
            retVal = False
        End If

        Return retVal

    End Function

    ''' <summary>
    ''' Polls the InDesign selection. The timer is disabled during the work so ticks cannot overlap.
    ''' It is re-enabled in Finally only when no error occurred; on any error the form closes
    ''' instead. The Static locals keep the previous group and image indexes across ticks, and a
    ''' group always takes precedence over an image.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Static m_PreviousGrpIndex As Integer
        Static m_PreviousImageIndex As Integer
        ' Captured before the selection is re-read, so Finally can tell whether a group or image
        ' selection appeared or disappeared on this tick.
        Dim fGroupWasSelected As Boolean = Not m_SelectedGrp Is Nothing
        Dim fImageWasSelected As Boolean = Not m_SelectedImage Is Nothing
        Dim fErrorOccurred As Boolean

        Try
            fErrorOccurred = False
            If Me.Visible Then
                Timer1.Enabled = False

                'Get the active figure or image. 
                m_SelectedGrp = Utilities.IDUtilities.GetActivePicGrp()
                If Not m_SelectedGrp Is Nothing Then
                    Dim parentDoc As InDesign.Document = Utilities.IDUtilities.MyParentDocument(m_SelectedGrp)
                    ' Throws if the document is unsaved. That exception reaches the PAException
                    ' handler below, which reports it and closes the form.
                    SetupObjectStyles(parentDoc)
                    Try
                        ' A new index or a missing wrapper means a different group, so the image
                        ' state is cleared and ResetForm rebuilds the wrappers. Exit Sub still
                        ' runs Finally, so the timer is re-enabled.
                        If m_PreviousGrpIndex <> m_SelectedGrp.Index OrElse IsNothing(m_SelectedObjectCls) OrElse IsNothing(m_SelectedGrpCls) Then
                            'Somehow the user can quickly select a different grp without clicking away. This catches that.
                            m_PreviousGrpIndex = m_SelectedGrp.Index
                            m_SelectedGrpCls = Nothing
                            m_SelectedImage = Nothing
                            m_SelectedImageCls = Nothing
                            m_PreviousImageIndex = 0
                            Call ResetForm()
                            Exit Sub
                        End If
                    Catch ex As COMException
                        ' For COM error 30476 on this group, the wrapper and stored index are
                        ' dropped, so the next tick treats the group as new. Any other COM error
                        ' goes to the outer handler.
                        If ex.ErrorCode = 30476 Then
                            m_SelectedGrpCls = Nothing
                            m_PreviousGrpIndex = 0
                        Else
                            Throw
                        End If
                    End Try
                Else
                    m_SelectedGrpCls = Nothing
                    m_PreviousGrpIndex = 0
                End If

                'No image group selected, let's try an image
                If m_SelectedGrp Is Nothing Then
                    m_SelectedImage = Utilities.IDUtilities.GetActivePicImage()
                    If Not m_SelectedImage Is Nothing Then
                        Dim parentDoc As InDesign.Document = Utilities.IDUtilities.MyParentDocument(m_SelectedImage)
                        SetupObjectStyles(parentDoc)
                        ' Unlike the group branch, there is no early exit here, and no wrapper
                        ' check beyond m_SelectedObjectCls.
                        If m_PreviousImageIndex <> m_SelectedImage.Index OrElse IsNothing(m_SelectedObjectCls) Then
                            'Somehow the user can quickly select a different grp without clicking away. This catches that.
                            m_PreviousImageIndex = m_SelectedImage.Index
                            m_SelectedImageCls = Nothing
                            Call ResetForm()
                        End If
                    Else
                        m_SelectedImageCls = Nothing
                        m_PreviousImageIndex = 0
                    End If
                Else
                    m_SelectedImageCls = Nothing
                    m_PreviousImageIndex = 0
                End If
            End If

        Catch ex As PAException
            ex.ReportToUser()
            fErrorOccurred = True
        Catch ex As COMException
            fErrorOccurred = True
            ' object is invalid possibly because the user closed the InDesign document
            If ex.ErrorCode = -2147417848 Then
                ErrorUtils.LogException(ex)
                m_SelectedImage = Nothing
                m_SelectedGrp = Nothing

            ElseIf ex.ErrorCode = 30475 Then
                ErrorUtils.LogException(ex)
                m_SelectedImage = Nothing
                m_SelectedGrp = Nothing

            ElseIf ex.ErrorCode = 30476 Then
                ErrorUtils.LogException(ex)
                m_SelectedImage = Nothing
                m_SelectedGrp = Nothing

            ElseIf ex.ErrorCode = 2 Then
                ' 2 = File not found
                ErrorUtils.LogException(ex)
                m_SelectedImage = Nothing
                m_SelectedGrp = Nothing
            Else
                ErrorReporter.Default.ReportException(ex, New FeedbackAttachment() {})
            End If
        Catch ex As Exception
            ErrorReporter.Default.ReportException(ex, New FeedbackAttachment() {})
            fErrorOccurred = True
        Finally
            ' After an error the timer is left disabled and the form is closed.
            If fErrorOccurred Then
                Me.Close()
            Else
                'It seems that selecting certain objects gives Nothing for GRP but a close reading shows that
                'the group is in effect selected.  In this case, don't touch the buttons because they are fine for
                'the figure.... but for an image we don't have that luxury, so if the image is nothing, disable the buttons
                'Hence this hack.... AARGH!
                If fGroupWasSelected = IsNothing(m_SelectedGrp) OrElse fImageWasSelected = IsNothing(m_SelectedImage) Then
                    If IsNothing(m_SelectedGrp) AndAlso IsNothing(m_SelectedImage) Then
                        Trace.TraceInformation("~~~ Figure Unselected (0)")
                    End If
                    EnableDisablePanels()
                End If

                Timer1.Enabled = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Requires a saved document. Runs the shared object-style setup only when the document differs
    ''' from the one last prepared, compared by FullName. If reading the stored document's name
    ''' raises a COM error, it is treated as different and set up again.
    ''' </summary>
    Private Sub SetupObjectStyles(selectedIdDocument As InDesign.Document)
        Dim fShouldSetupObjectStyles As Boolean

        If Not selectedIdDocument.Saved Then Throw New InvalidPADataException("You need to save this document before you adjust the pictures.", Localizer.Str("You need to save this document before you adjust the pictures."))

        fShouldSetupObjectStyles = IsNothing(m_SelectedIdDoc)
        If Not fShouldSetupObjectStyles Then
            Try
                fShouldSetupObjectStyles = m_SelectedIdDoc.FullName <> selectedIdDocument.FullName
            Catch ex As COMException
                ' some object within the document is invalid possibly because the user closed the InDesign document
                fShouldSetupObjectStyles = True
            End Try
        End If

        If fShouldSetupObjectStyles Then
            Call ClsCommonDocumentProcedures.SetupObjectStyles(selectedIdDocument, True)
            m_SelectedIdDoc = selectedIdDocument
        End If

    End Sub

    ''' <summary>
    ''' Defaults are Percentage, 100 by 100, with the aspect ratio kept. Only a group wrapper
    ''' supplies stored settings, so an image always starts from these defaults.
    ''' </summary>
    Private Sub ResetForm()
        Dim figureScalingBy As String = "Percentage"
        Dim scaleX As String = "100"
        Dim scaleY As String = "100"
        Dim maintainAspectRatio As Boolean = True

        Call SetupActiveObject()

        If Not m_SelectedGrpCls Is Nothing Then
            Call m_SelectedGrpCls.GetSizeSettings(figureScalingBy, scaleX, scaleY, maintainAspectRatio)
            'Set Caption Show/Hide according to Doc Object Style Override
            If m_SelectedGrpCls.CaptionIsHidden Then
                RadioButtonHideCaption.Checked = True
            Else
                RadioButtonShowCaption.Checked = True
            End If

            Select Case figureScalingBy
                Case "Percentage"
                    RadioButtonPercentage.Checked = True
                Case "Explicit"
                    RadioButtonExplicit.Checked = True
                Case "Columns"
                    RadioButtonColumns.Checked = True
                Case "Lines"
                    RadioButtonLines.Checked = True
                Case Else
                    RadioButtonPercentage.Checked = True
            End Select
        End If
        '-----------------------
        'Image Size Enable/Disable and default checked
        If Not m_SelectedGrpCls Is Nothing Then
            CheckBoxPositionWithinColumn.Enabled = True
            CheckBoxTextWrap.Enabled = True
            RadioButtonColumns.Enabled = True
            CheckBoxCaption.Enabled = True
        Else
            CheckBoxPositionWithinColumn.Checked = False
            CheckBoxPositionWithinColumn.Enabled = False
            CheckBoxTextWrap.Checked = False
            CheckBoxTextWrap.Enabled = False
            RadioButtonColumns.Enabled = False
            CheckBoxCaption.Checked = False
            CheckBoxCaption.Enabled = False
        End If
        ' These uses of Or are not short-circuit, but both operands are plain null checks, so
        ' evaluating both has no side effects.
        CheckBoxImageSize.Enabled = Not m_SelectedGrpCls Is Nothing Or Not m_SelectedImageCls Is Nothing
        CheckBoxManipulateImage.Enabled = Not m_SelectedGrpCls Is Nothing Or Not m_SelectedImageCls Is Nothing
        CheckBoxMaintainAspectRatio.Checked = maintainAspectRatio
        Call EnableDisablePanels()
        ' Set after the radio handler has run, so the values stored on the object win over the
        ' handler's defaults.
        ComboBoxWidth.Text = scaleX
        ComboBoxHeight.Text = scaleY

        'Reset the controls
        'Position within column
        SetSelected(ButtonColPosCC, True)

        'Wrap mode
        If Not m_SelectedObjectCls Is Nothing Then RadioButtonWrapColWide.Checked = m_SelectedObjectCls.GetTextWrap()

        'Manipulate image
        CheckBoxFlipHorz.Checked = False
        CheckBoxFlipVert.Checked = False

    End Sub

    ''' <summary>
    ''' Ensures an active object, then builds a description for the trace log and saves a debug
    ''' copy. The operations are applied in this order: size, caption, position, wrap, flip, rotate.
    ''' Afterward the flip and rotate boxes are cleared and the size settings are stored on the
    ''' object for the next ResetForm.
    ''' </summary>
    Private Sub ButtonAdjustPic_Click(sender As Object, e As EventArgs) Handles ButtonAdjustPic.Click

        Try
            If m_SelectedObjectCls Is Nothing Then
                If Not SetupActiveObject() Then Exit Sub
            End If

            Dim UsercommandKey As String = ""
            Dim Flip As idFlip
            Dim PercentX As Double
            Dim PercentY As Double
            Dim textWrap As Boolean

            'Collect data to create a description for the log files
            If CheckBoxImageSize.Checked Then
                Dim args As String = If(CheckBoxMaintainAspectRatio.Checked, " Maintain Aspect", "")

                If RadioButtonPercentage.Checked Then
                    UsercommandKey = "Percentage== " & ComboBoxWidth.Text & "x" & ComboBoxHeight.Text & ";"
                ElseIf RadioButtonExplicit.Checked Then
                    UsercommandKey = "Explicit== " & ComboBoxWidth.Text & "x" & ComboBoxHeight.Text & ";"
                ElseIf RadioButtonColumns.Checked Then
                    UsercommandKey = "Columns== " & ComboBoxWidth.Text & args & ";"
                ElseIf RadioButtonLines.Checked Then
                    UsercommandKey = "Lines== " & ComboBoxHeight.Text & args & ";"
                End If
            End If

            If CheckBoxPositionWithinColumn.Checked Then
                UsercommandKey &= " Position== " & SelectedColPosToEnum().ToString & ";"
            End If

            If CheckBoxTextWrap.Checked Then
                UsercommandKey &= " Wrap== " & If(RadioButtonWrapColWide.Checked, " Jump;", " Flow;")
            End If

            If CheckBoxManipulateImage.Checked Then
                If CheckBoxFlipHorz.Checked Then
                    UsercommandKey &= " Flip Horizontal;"
                End If
                If CheckBoxFlipVert.Checked Then
                    UsercommandKey &= " Flip Vertical;"
                End If
                If CheckBoxRotateCCW.Checked Then
                    UsercommandKey &= " Rotate CCW;"
                End If
                If CheckBoxRotateCW.Checked Then
                    UsercommandKey &= "Rotate CW;"
                End If
            End If

            If CheckBoxCaption.Checked Then
                UsercommandKey &= " Caption== " & If(RadioButtonHideCaption.Checked, "Hide;", "Show;")
            End If

            Trace.TraceInformation("~~~ {0}", "Picture Adjustment: " & UsercommandKey)
            Call Utilities.DebugUtilities.DebugSave(m_SelectedIdDoc)

            ' Captured before any change. A checked column-wide radio is logged above as "Jump",
            ' so True passes the Jump setting to SetTextWrap.
            textWrap = RadioButtonWrapColWide.Checked
            'Change the figure size
            If CheckBoxImageSize.Checked AndAlso Not (CheckBoxRotateCCW.Checked OrElse CheckBoxRotateCW.Checked) Then
                If RadioButtonPercentage.Checked Then
                    Dim strBadInput As String = Nothing
                    ' Both boxes are validated. If both are invalid, the height text is the one
                    ' reported, because it is assigned last.
                    If Not Utilities.ParseUtilities.ValidatePositiveDoublePercent(ComboBoxWidth.Text) Then strBadInput = ComboBoxWidth.Text
                    If Not Utilities.ParseUtilities.ValidatePositiveDoublePercent(ComboBoxHeight.Text) Then strBadInput = ComboBoxHeight.Text
                    If Not IsNothing(strBadInput) Then
                        Throw New InvalidPADataException(String.Format("""{0}"" is not a valid percentage.", strBadInput), String.Format(Localizer.Str("""{0}"" is not a valid percentage."), strBadInput))
                    Else
                        PercentX = Utilities.ParseUtilities.ParseDoublePercent(ComboBoxWidth.Text)
                        PercentY = Utilities.ParseUtilities.ParseDoublePercent(ComboBoxHeight.Text)
                    End If
                    m_SelectedObjectCls.ResizeByAbsolutePercent(PercentX, PercentY)
                ElseIf RadioButtonExplicit.Checked Then
                    m_SelectedObjectCls.ResizeByExplicit(ComboBoxWidth.Text, ComboBoxHeight.Text)
                ElseIf RadioButtonColumns.Checked Then
                    If Not Utilities.ParseUtilities.ValidatePositiveInteger(ComboBoxWidth.Text) Then
                        Throw New InvalidPADataException(String.Format("""{0}"" is not a valid number of columns.", ComboBoxWidth.Text), String.Format(Localizer.Str("""{0}"" is not a valid number of columns."), ComboBoxWidth.Text))
                    End If
                    m_SelectedObjectCls.ResizeByColumns(Convert.ToInt32(ComboBoxWidth.Text), CheckBoxMaintainAspectRatio.Checked)
                ElseIf RadioButtonLines.Checked Then
                    ' Example: "+3" becomes "3", while "-2" stays "-2". The result must be a whole
                    ' number, and it is then passed on as a Double.
                    Dim strAmount As String = Utilities.StringUtilities.EnsureNotStartsWith(ComboBoxHeight.Text, "+")
                    If Not Utilities.ParseUtilities.ValidateInteger(strAmount) Then
                        Throw New InvalidPADataException(String.Format("""{0}"" is not a valid line change amount.", ComboBoxHeight.Text), String.Format(Localizer.Str("""{0}"" is not a valid line change amount."), ComboBoxHeight.Text))
                    End If
                    m_SelectedObjectCls.ResizeByLines(Utilities.ParseUtilities.ParseDouble(strAmount), CheckBoxMaintainAspectRatio.Checked)
                End If
            End If
            'toggle the caption
            If CheckBoxCaption.Checked Then
                m_SelectedObjectCls.ShowHideCaption(If(RadioButtonHideCaption.Checked, False, True))
            End If
            'Move image within content region
            If CheckBoxPositionWithinColumn.Checked Then
                m_SelectedObjectCls.MovePic(SelectedColPosToEnum())
            End If
            'With the text wrap setting - Jump or Flow
            If CheckBoxTextWrap.Checked Then
                m_SelectedObjectCls.SetTextWrap(textWrap)
            End If
            'Check the selected manipulations to perform
            If CheckBoxManipulateImage.Checked Then
                ' If both flips are checked, idBoth is used. If neither is checked, Flip keeps the
                ' enum's default value and FlipPic is still called with it.
                If CheckBoxFlipHorz.Checked AndAlso CheckBoxFlipVert.Checked Then
                    Flip = idFlip.idBoth
                ElseIf CheckBoxFlipHorz.Checked Then
                    Flip = idFlip.idHorizontal
                ElseIf CheckBoxFlipVert.Checked Then
                    Flip = idFlip.idVertical
                End If
                m_SelectedObjectCls.FlipPic(Flip)
                ' CCW wins if both boxes are checked, but the rotate CheckedChanged handlers keep
                ' the two exclusive.
                If CheckBoxRotateCCW.Checked Then
                    m_SelectedObjectCls.RotatePic(True)
                ElseIf CheckBoxRotateCW.Checked Then
                    m_SelectedObjectCls.RotatePic(False)
                End If
            End If
            Call ResetManipulatePicCheckBoxes()
            Call PersistSizeSettings(m_SelectedObjectCls)
        Catch ex As COMException
            If ex.ErrorCode = 30476 Then
                ' object is invalid possibly because the user closed the InDesign document
                MsgBox(Localizer.Str("It appears that this picture group has been modified. Try selecting another picture group then selecting this group again."), MsgBoxStyle.Critical)
                Exit Sub
            Else
                Throw
            End If
        Catch ex As PAException
            ex.ReportToUser()
        Catch ex As Exception
            ErrorReporter.Default.ReportException(ex, New FeedbackAttachment() {})
        End Try
    End Sub

    ''' <summary>
    ''' Stores the mode, the raw combo texts and the aspect flag on the object. ResetForm reads them
    ''' back through GetSizeSettings when the group is selected again.
    ''' </summary>
    Private Sub PersistSizeSettings(pic As FigureAdjustmentsBase)
        Dim unitSystem As String = ""
        Dim scaleX As String = ComboBoxWidth.Text
        Dim scaleY As String = ComboBoxHeight.Text

        If RadioButtonPercentage.Checked Then
            unitSystem = "Percentage"
        ElseIf RadioButtonExplicit.Checked Then
            unitSystem = "Explicit"
        ElseIf RadioButtonColumns.Checked Then
            unitSystem = "Columns"
        ElseIf RadioButtonLines.Checked Then
            unitSystem = "Lines"
        End If
        pic.SaveSizeSettings(unitSystem, scaleX, scaleY, CheckBoxMaintainAspectRatio.Checked)
    End Sub

    Private Sub ResetManipulatePicCheckBoxes()
        CheckBoxFlipHorz.Checked = False
        CheckBoxFlipVert.Checked = False
        CheckBoxRotateCCW.Checked = False
        CheckBoxRotateCW.Checked = False
    End Sub

    ''' <summary>
    ''' Reads the position selection from the buttons' BackColor. Buttons are checked top to bottom
    ''' and left to right, with BC before BR, and the first dark one wins. If the user toggled the
    ''' selection off, the result is None.
    ''' </summary>
    Private Function SelectedColPosToEnum() As FigureAdjustmentsBase.PicPositionWithinColumn
        If ButtonColPosTL.BackColor = SystemColors.ControlDarkDark Then Return FigureAdjustmentsBase.PicPositionWithinColumn.TopLeft
        If ButtonColPosTC.BackColor = SystemColors.ControlDarkDark Then Return FigureAdjustmentsBase.PicPositionWithinColumn.TopCenter
        If ButtonColPosTR.BackColor = SystemColors.ControlDarkDark Then Return FigureAdjustmentsBase.PicPositionWithinColumn.TopRight
        If ButtonColPosCL.BackColor = SystemColors.ControlDarkDark Then Return FigureAdjustmentsBase.PicPositionWithinColumn.CenterLeft
        If ButtonColPosCC.BackColor = SystemColors.ControlDarkDark Then Return FigureAdjustmentsBase.PicPositionWithinColumn.CenterCenter
        If ButtonColPosCR.BackColor = SystemColors.ControlDarkDark Then Return FigureAdjustmentsBase.PicPositionWithinColumn.CenterRight
        If ButtonColPosBL.BackColor = SystemColors.ControlDarkDark Then Return FigureAdjustmentsBase.PicPositionWithinColumn.BottomLeft
        If ButtonColPosBC.BackColor = SystemColors.ControlDarkDark Then Return FigureAdjustmentsBase.PicPositionWithinColumn.BottomCenter
        If ButtonColPosBR.BackColor = SystemColors.ControlDarkDark Then Return FigureAdjustmentsBase.PicPositionWithinColumn.BottomRight
        Return FigureAdjustmentsBase.PicPositionWithinColumn.None

    End Function

    ''' <summary>
    ''' Returns the object to 100% size at the top-left position. In Explicit mode the radio handler
    ''' is re-run so the combos show the new bounds; that handler does not use its EventArgs, so
    ''' Nothing is acceptable.
    ''' </summary>
    Private Sub ButtonReset_Click(sender As Object, e As EventArgs) Handles ButtonReset.Click
        If Not SetupActiveObject() Then Exit Sub

        m_SelectedObjectCls.ResizeByAbsolutePercent(100, 100)
        m_SelectedObjectCls.MovePic(FigureAdjustmentsBase.PicPositionWithinColumn.TopLeft)
        If RadioButtonExplicit.Checked Then
            RadioButtonExplicit_CheckedChanged(RadioButtonExplicit, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Each panel needs its own check box checked and a suitable selection. The size panel accepts
    ''' a group or an image; every other panel requires a group wrapper. Adjust and Reset depend on
    ''' the raw selection fields, not on the wrappers.
    ''' </summary>
    Private Sub EnableDisablePanels()

        'enable the tab elements
        PanelImageSize.Enabled = CheckBoxImageSize.Checked AndAlso (Not m_SelectedGrpCls Is Nothing OrElse Not m_SelectedImageCls Is Nothing)
        PanelPositionWithinColumn.Enabled = CheckBoxPositionWithinColumn.Checked AndAlso Not m_SelectedGrpCls Is Nothing
        PanelTextWrap.Enabled = CheckBoxTextWrap.Checked AndAlso Not m_SelectedGrpCls Is Nothing
        PanelManipulateImage.Enabled = CheckBoxManipulateImage.Checked AndAlso Not m_SelectedGrpCls Is Nothing
        PanelCaption.Enabled = CheckBoxCaption.Checked AndAlso Not m_SelectedGrpCls Is Nothing
        ButtonAdjustPic.Enabled = Not m_SelectedGrp Is Nothing OrElse Not m_SelectedImage Is Nothing
        ButtonReset.Enabled = Not m_SelectedGrp Is Nothing OrElse Not m_SelectedImage Is Nothing
    End Sub

    ''' <summary>
    ''' Each section check box only re-evaluates which panels are enabled.
    ''' </summary>
    Private Sub CheckBoxImageSize_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxImageSize.CheckedChanged
        Call EnableDisablePanels()
    End Sub

    Private Sub CheckBoxPositionWithinColumn_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPositionWithinColumn.CheckedChanged
        Call EnableDisablePanels()
    End Sub

    Private Sub CheckBoxTextWrap_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxTextWrap.CheckedChanged
        Call EnableDisablePanels()
    End Sub

    Private Sub CheckBoxFlipImage_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxManipulateImage.CheckedChanged
        Call EnableDisablePanels()
    End Sub

    Private Sub CheckBoxCaption_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxCaption.CheckedChanged
        Call EnableDisablePanels()
    End Sub

    Private Sub FrmPictureAdjustments_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Applied once the form is shown, after its layout has been built.
        If PAGlobal.UiIsRTL Then Call Utilities.WindowUtilities.SetControlsToRTL(Me)
    End Sub


    ''' <summary>
    ''' Enter records the text so Leave can tell whether the user changed it.
    ''' </summary>
    Private Sub ComboBoxWidth_Enter(sender As Object, e As EventArgs) Handles ComboBoxWidth.Enter
        m_EnterComboWidthText = ComboBoxWidth.Text
    End Sub

    ''' <summary>
    ''' When the aspect ratio is kept and the width was edited, the new width is carried into the
    ''' height. In Percentage mode the text is copied. In Explicit mode the ratio is old width / new
    ''' width and the height is divided by it. Example: 100mm changed to 50mm gives ratio 2, so a
    ''' height of 80mm becomes 40mm. An invalid width is restored to its old text and then reported
    ''' through the thrown exception.
    ''' </summary>
    Private Sub ComboBoxWidth_Leave(sender As Object, e As EventArgs) Handles ComboBoxWidth.Leave
        Utilities.DebugUtilities.CatchClickExceptions(
            Sub()
                If m_IgnoreValueChange OrElse ComboBoxWidth.Text = m_EnterComboWidthText Then
                    Exit Sub
                End If
                If CheckBoxMaintainAspectRatio.Checked Then
                    m_IgnoreValueChange = True
                    If RadioButtonPercentage.Checked Then
                        ComboBoxHeight.Text = ComboBoxWidth.Text
                    ElseIf RadioButtonExplicit.Checked Then
                        If Utilities.ParseUtilities.ValidatePositiveMeasurement(ComboBoxWidth.Text, False) Then
                            Dim units As InDesign.idMeasurementUnits = m_SelectedObjectCls.FigureInDesignDoc.ViewPreferences.VerticalMeasurementUnits
                            Dim enteredWidth As Double = ExplicitToRulerUnits(m_EnterComboWidthText, 1)
                            Dim selectedWidth As Double = ExplicitToRulerUnits(ComboBoxWidth.Text, 1)
                            Dim ratio As Double = enteredWidth / selectedWidth
                            Dim currentHeight As Double = ExplicitToRulerUnits(ComboBoxHeight.Text, 2)
                            Dim calculateHeight As Double = currentHeight / ratio
                            ' The suffix comes from the document's vertical units, matching the
                            ' height axis.
                            ComboBoxHeight.Text = calculateHeight.ToString & RulerUnitsToText(units)
                        Else
                            Dim badAmount As String = ComboBoxWidth.Text
                            ComboBoxWidth.Text = m_EnterComboWidthText
                            m_IgnoreValueChange = False
                            Throw New InvalidPADataException(String.Format("""{0}"" is an invalid image width measurement.", badAmount),
                                                             String.Format(Localizer.Str("""{0}"" is an invalid image width measurement."), badAmount))
                        End If
                    End If
                    m_IgnoreValueChange = False
                End If
            End Sub
        )
    End Sub

    Private Sub ComboBoxHeight_Enter(sender As Object, e As EventArgs) Handles ComboBoxHeight.Enter
        m_EnterComboHeightText = ComboBoxHeight.Text
    End Sub

    ''' <summary>
    ''' Mirror of the width handler. When the aspect ratio is kept, a new height scales the width by
    ''' old height / new height. Example: 60mm changed to 90mm gives ratio 2/3, so a width of 40mm
    ''' becomes 60mm.
    ''' </summary>
    Private Sub ComboBoxHeight_Leave(sender As Object, e As EventArgs) Handles ComboBoxHeight.Leave
        Utilities.DebugUtilities.CatchClickExceptions(
            Sub()
                If m_IgnoreValueChange OrElse ComboBoxHeight.Text = m_EnterComboHeightText Then
                    Exit Sub
                End If
                If CheckBoxMaintainAspectRatio.Checked Then
                    m_IgnoreValueChange = True
                    If RadioButtonPercentage.Checked Then
                        ComboBoxWidth.Text = ComboBoxHeight.Text
                    ElseIf RadioButtonExplicit.Checked Then
                        If Utilities.ParseUtilities.ValidatePositiveMeasurement(ComboBoxHeight.Text, False) Then
                            Dim units As InDesign.idMeasurementUnits = m_SelectedObjectCls.FigureInDesignDoc.ViewPreferences.HorizontalMeasurementUnits
                            Dim enteredHeight As Double = ExplicitToRulerUnits(m_EnterComboHeightText, 1)
                            Dim selectedHeight As Double = ExplicitToRulerUnits(ComboBoxHeight.Text, 1)
                            Dim ratio As Double = enteredHeight / selectedHeight
                            Dim currentWidth As Double = ExplicitToRulerUnits(ComboBoxWidth.Text, 1)
                            Dim calculateWidth As Double = currentWidth / ratio
                            ' The suffix comes from the document's horizontal units, matching the
                            ' width axis.
                            ComboBoxWidth.Text = calculateWidth.ToString & RulerUnitsToText(units)
                        Else
                            Dim badAmount As String = ComboBoxHeight.Text
                            ComboBoxHeight.Text = m_EnterComboHeightText
                            m_IgnoreValueChange = False
                            Throw New InvalidPADataException(String.Format("""{0}"" is an invalid image height measurement.", badAmount),
                                                             String.Format(Localizer.Str("""{0}"" is an invalid image height measurement."), badAmount))
                        End If
                    End If
                    m_IgnoreValueChange = False
                End If
            End Sub
        )
    End Sub

    ''' <summary>
    ''' Converts an explicit size string to the document's ruler units, with millimeters given as
    ''' the default unit. The orientation argument is passed through unchanged. The document is
    ''' found by walking up the parents of m_SelectedGrp.
    ''' </summary>
    Private Function ExplicitToRulerUnits(amount As String, orientation As Integer) As Double
        Return Utilities.UnitUtilities.ConvertStringValueToUnits(amount, CType(idMeasurementUnits.idMillimeters, MeasuringUnits), MeasuringUnits.MuRulerUnits, orientation,
                                                                 Utilities.IDUtilities.IDParentUntilClassEncountered(Of InDesign.Document)(m_SelectedGrp))
    End Function

    ''' <summary>
    ''' Keeps the two rotate boxes mutually exclusive. The flag stops the cleared box's handler from
    ''' clearing this box in turn.
    ''' </summary>
    Private Sub CheckBoxRotateCCW_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxRotateCCW.CheckedChanged
        If m_IgnoreValueChange Then Exit Sub
        m_IgnoreValueChange = True
        CheckBoxRotateCW.Checked = False
        m_IgnoreValueChange = False
    End Sub

    ''' <summary>
    ''' Same as the CCW handler, with the roles of the two boxes swapped.
    ''' </summary>
    Private Sub CheckBoxRotateCW_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxRotateCW.CheckedChanged
        If m_IgnoreValueChange Then Exit Sub
        m_IgnoreValueChange = True
        CheckBoxRotateCCW.Checked = False
        m_IgnoreValueChange = False
    End Sub

End Class
End Namespace
