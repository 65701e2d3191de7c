' A dialog for editing one job's text-fitting limits: the word-spacing, letter-spacing (tracking)
' and glyph-scaling ranges, a slider amount, and options for importing illustrations. A caller
' must run one of the Init overloads before the form loads, because Init stores the
' AdjustmentProperties object that Load reads and the Job Specifications limits that validation
' compares against. Load copies the properties into the controls and sets which controls are
' enabled. OK runs ValidateSettings and then SaveSettings, which writes the controls back into
' that same AdjustmentProperties object. Tracking is stored in em but shown and checked in
' percent, so it is converted on the way in and on the way out.
Imports PublishingAssistant.Utilities

Namespace PublishingAssistant
Friend Class FrmJobSettings
    Public Sub New()
        MyBase.New()

        'This call is required by the designer.
        InitializeComponent()
        ' Called after InitializeComponent so the designer-created controls already exist when the
        ' localizer receives the form.
        NetLoc.ParatextLocalizer.Ctrl(Me)
        Me.Icon = PaIcon
    End Sub
    ''' <summary>
    ''' True only while LoadSettings fills the controls; SaveSettings returns without writing when
    ''' it is set.
    ''' </summary>
    Private m_LoadingSettings As Boolean

    ''' <summary>
    ''' The properties object the dialog edits in place, taken from the document or the job in Init;
    ''' LoadSettings dereferences it, so Init must come first.
    ''' </summary>
    Private m_AdjustmentProps As AdjustmentProperties

    ''' <summary>
    ''' Set only by the job-based Init overload; when True, LoadSettings widens the loaded ranges so
    ''' they cover the Job Specifications limits.
    ''' </summary>
    Private newBook As Boolean
    ''' <summary>
    ''' The six limit fields hold the Job Specifications squash/stretch values in percent.
    ''' Validation requires each adjustment minimum to be at or below its limit minimum and each
    ''' maximum at or above its limit maximum, so the allowed range always encloses the specified
    ''' one.
    ''' </summary>
    Private m_GlyphScaleMinimum As Double
    Private m_GlyphScaleMaximum As Double
    Private m_InterCharMinimum As Double
    Private m_InterCharMaximum As Double
    Private m_InterWordMinimum As Double
    Private m_InterWordMaximum As Double


    ''' <summary>
    ''' Reads the limits from the document preferences; glyph and word values are used as they are,
    ''' while letter values go through EmToPercent so they can be compared with the percent text
    ''' boxes. newBook is left as it was.
    ''' </summary>
    Public Sub Init(doc As ClsDocument)
        m_AdjustmentProps = doc.AdjustmentProps
        m_GlyphScaleMinimum = doc.DocPrefs.SpacingGlyphScaleSquash
        m_GlyphScaleMaximum = doc.DocPrefs.SpacingGlyphScaleStretch
        m_InterCharMinimum = UnitUtilities.EmToPercent(doc.DocPrefs.SpacingLetterSquash)
        m_InterCharMaximum = UnitUtilities.EmToPercent(doc.DocPrefs.SpacingLetterStretch)
        m_InterWordMinimum = doc.DocPrefs.SpacingWordSquash
        m_InterWordMaximum = doc.DocPrefs.SpacingWordStretch
    End Sub


    ''' <summary>
    ''' Parses all six limit strings with ParseDoublePercent, letter spacing included and with no em
    ''' conversion, then records whether this is a new book. ValidateValue shows that
    ''' ParseDoublePercent can throw, so a bad string raises here.
    ''' </summary>
    Public Sub Init(ppSpacingGlyphScaleSquash As String, ppSpacingGlyphScaleStretch As String, ppSpacingLetterSquash As String, ppSpacingLetterStretch As String,
                    ppSpacingWordSquash As String,
                    ppSpacingWordStretch As String, job As Job, newBookValue As Boolean)
        m_AdjustmentProps = job.AdjustmentProps
        m_GlyphScaleMinimum = ParseUtilities.ParseDoublePercent(ppSpacingGlyphScaleSquash)
        m_GlyphScaleMaximum = ParseUtilities.ParseDoublePercent(ppSpacingGlyphScaleStretch)
        m_InterCharMinimum = ParseUtilities.ParseDoublePercent(ppSpacingLetterSquash)
        m_InterCharMaximum = ParseUtilities.ParseDoublePercent(ppSpacingLetterStretch)
        m_InterWordMinimum = ParseUtilities.ParseDoublePercent(ppSpacingWordSquash)
        m_InterWordMaximum = ParseUtilities.ParseDoublePercent(ppSpacingWordStretch)
        newBook = newBookValue
    End Sub

    ''' <summary>
    ''' Widens the text-box ranges to cover the limits, e.g. limit minimum 80 with a text value of
    ''' 90 makes the text "80", and limit maximum 120 with text 110 makes it "120". Only the text
    ''' boxes change; the properties object is updated later by SaveSettings.
    ''' </summary>
    Private Sub FixValues()
        'Fix adjustments not allowed by the PP file
        If ParseUtilities.ParseDoublePercent(txtMinIW.Text) > m_InterWordMinimum Then txtMinIW.Text = m_InterWordMinimum.ToString
        If ParseUtilities.ParseDoublePercent(txtMaxIW.Text) < m_InterWordMaximum Then txtMaxIW.Text = m_InterWordMaximum.ToString
        If ParseUtilities.ParseDoublePercent(txtMinGS.Text) > m_GlyphScaleMinimum Then txtMinGS.Text = m_GlyphScaleMinimum.ToString
        If ParseUtilities.ParseDoublePercent(txtMaxGS.Text) < m_GlyphScaleMaximum Then txtMaxGS.Text = m_GlyphScaleMaximum.ToString
        If ParseUtilities.ParseDoublePercent(txtMinIC.Text) > m_InterCharMinimum Then txtMinIC.Text = m_InterCharMinimum.ToString
        If ParseUtilities.ParseDoublePercent(txtMaxIC.Text) < m_InterCharMaximum Then txtMaxIC.Text = m_InterCharMaximum.ToString

    End Sub

    Private Sub chkAllowIC_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkAllowIC.CheckStateChanged
        EnableDisable()
    End Sub

    Private Sub chkAllowIW_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkAllowIW.CheckStateChanged
        EnableDisable()
    End Sub

    ''' <summary>
    ''' Each min/max label and text box follows its own Allow checkbox, the amount frame stays
    ''' enabled while any of the three adjustments is allowed, and the caption, folder and browse
    ''' controls follow the auto-import checkbox. It is run on Load and from every checkbox change
    ''' handler.
    ''' </summary>
    Private Sub EnableDisable()
        lblMinIW.Enabled = chkAllowIW.Checked
        txtMinIW.Enabled = chkAllowIW.Checked
        lblMaxIW.Enabled = chkAllowIW.Checked
        txtMaxIW.Enabled = chkAllowIW.Checked
        lblMinIC.Enabled = chkAllowIC.Checked
        txtMinIC.Enabled = chkAllowIC.Checked
        lblMaxIC.Enabled = chkAllowIC.Checked
        txtMaxIC.Enabled = chkAllowIC.Checked
        lblMinGS.Enabled = chkAllowGS.Checked
        txtMinGS.Enabled = chkAllowGS.Checked
        lblMaxGS.Enabled = chkAllowGS.Checked
        txtMaxGS.Enabled = chkAllowGS.Checked
        fraTextAdjustAmount.Enabled = chkAllowIW.Checked OrElse chkAllowIC.Checked OrElse chkAllowGS.Checked
        chkExcludeCaptions.Enabled = chkAutoImportFigs.Checked
        LabelOptionalFigFolder.Enabled = chkAutoImportFigs.Checked
        TextBoxOptionalFigFolder.Enabled = chkAutoImportFigs.Checked
        ButtonBrowse.Enabled = chkAutoImportFigs.Checked
    End Sub

    ''' <summary>
    ''' Setting the checkboxes here raises their change events, so EnableDisable may run part-way
    ''' through loading; Load calls it again afterwards with the full state.
    ''' </summary>
    Private Sub LoadSettings()
        m_LoadingSettings = True
        'Copy the field values to the screen
        chkAllowIW.Checked = m_AdjustmentProps.AllowWordSpacing
        txtMinIW.Text = m_AdjustmentProps.MinWordSpacing.ToString
        txtMaxIW.Text = m_AdjustmentProps.MaxWordSpacing.ToString
        chkAllowIC.Checked = m_AdjustmentProps.AllowTracking
        ' Tracking is stored in em and shown in percent; SaveSettings applies the reverse
        ' conversion.
        txtMinIC.Text = UnitUtilities.EmToPercent(m_AdjustmentProps.MinTracking).ToString
        txtMaxIC.Text = UnitUtilities.EmToPercent(m_AdjustmentProps.MaxTracking).ToString
        chkAllowGS.Checked = m_AdjustmentProps.AllowGlyphScale
        txtMinGS.Text = m_AdjustmentProps.MinGlyphScale.ToString
        txtMaxGS.Text = m_AdjustmentProps.MaxGlyphScale.ToString
        ' CInt rounds a fractional amount to the nearest whole number, with halves going to the
        ' even one. The TrackBar rejects a value outside its Minimum..Maximum range.
        TextTrackBarSlider.Value = CInt(m_AdjustmentProps.TextAdjustAmount)
        chkAutoImportFigs.Checked = m_AdjustmentProps.ImportIllustrations
        ' Runs after the range text boxes are filled and before the units are appended, so any
        ' value FixValues writes also receives the percent unit below.
        If newBook Then FixValues()
        chkExcludeCaptions.Checked = m_AdjustmentProps.HideCaptions
        TextBoxOptionalFigFolder.Text = m_AdjustmentProps.OptionalIllustrationsFolder

        ' Adds the default percent unit to the values just loaded, as the Leave handlers do after
        ' editing.
        UnitUtilities.UpdateDefaultUnitsInTextBox(txtMinIW, MeasuringUnits.MuPercent)
        UnitUtilities.UpdateDefaultUnitsInTextBox(txtMaxIW, MeasuringUnits.MuPercent)
        UnitUtilities.UpdateDefaultUnitsInTextBox(txtMinIC, MeasuringUnits.MuPercent)
        UnitUtilities.UpdateDefaultUnitsInTextBox(txtMaxIC, MeasuringUnits.MuPercent)
        UnitUtilities.UpdateDefaultUnitsInTextBox(txtMinGS, MeasuringUnits.MuPercent)
        UnitUtilities.UpdateDefaultUnitsInTextBox(txtMaxGS, MeasuringUnits.MuPercent)

        m_LoadingSettings = False
    End Sub

    ''' <summary>
    ''' Writes every control back into the shared properties object, including the values of
    ''' adjustments that are disallowed.
    ''' </summary>
    Private Sub SaveSettings()
        If m_LoadingSettings Then Return

        'Copy the screen values to the fields
        m_AdjustmentProps.AllowWordSpacing = chkAllowIW.Checked
        m_AdjustmentProps.MinWordSpacing = ParseUtilities.ParseDoublePercent(txtMinIW.Text)
        m_AdjustmentProps.MaxWordSpacing = ParseUtilities.ParseDoublePercent(txtMaxIW.Text)
        m_AdjustmentProps.AllowTracking = chkAllowIC.Checked
        ' ParseDoublePercent reads the percent text, and PercentToEm turns it back into the em
        ' unit that LoadSettings converted from.
        m_AdjustmentProps.MinTracking = UnitUtilities.PercentToEm(ParseUtilities.ParseDoublePercent(txtMinIC.Text))
        m_AdjustmentProps.MaxTracking = UnitUtilities.PercentToEm(ParseUtilities.ParseDoublePercent(txtMaxIC.Text))
        m_AdjustmentProps.AllowGlyphScale = chkAllowGS.Checked
        m_AdjustmentProps.MinGlyphScale = ParseUtilities.ParseDoublePercent(txtMinGS.Text)
        m_AdjustmentProps.MaxGlyphScale = ParseUtilities.ParseDoublePercent(txtMaxGS.Text)
        m_AdjustmentProps.TextAdjustAmount = TextTrackBarSlider.Value
        m_AdjustmentProps.ImportIllustrations = chkAutoImportFigs.Checked
        m_AdjustmentProps.HideCaptions = chkExcludeCaptions.Checked
        m_AdjustmentProps.OptionalIllustrationsFolder = TextBoxOptionalFigFolder.Text
    End Sub

    Private Sub cmdOK_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdOK.Click
        ' Validation runs first so a rejected form writes nothing back and stays open; the dialog
        ' closes only after a successful save.
        If Not ValidateSettings() Then Return

        SaveSettings()
        Close()
    End Sub


    Private Sub FrmJobSettings_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        ' Loading comes before EnableDisable so the enabled states match the checkbox values just
        ' loaded.
        LoadSettings()
        EnableDisable()
    End Sub

    ''' <summary>
    ''' Returns True when ParseDoublePercent completes and False when it throws; the parsed value
    ''' itself is discarded.
    ''' </summary>
    Private Shared Function ValidateValue(value As String) As Boolean
        Try
            ParseUtilities.ParseDoublePercent(value)
            Return True
        Catch e As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks three groups in order (inter-word, glyph scaling, inter-character) and returns False
    ''' at the first failure. For each group, the values must parse even when the adjustment is
    ''' disallowed. When it is allowed, the minimum must be below the maximum and not equal to it,
    ''' the range must enclose the Job Specifications limits, and values outside a typical range
    ''' need a Yes answer. For example, an inter-word minimum of 90 against a limit minimum of 80
    ''' fails with the "cannot be greater" message.
    ''' </summary>
    Private Function ValidateSettings() As Boolean

        ' IIf evaluates both branches and returns Object, so the zero flag is boxed and cast back
        ' to MsgBoxStyle; RTL reading is added only when the interface is right-to-left.
        Dim msgBoxStyleOK = MsgBoxStyle.OkOnly Or CType(IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, CObj(0)), MsgBoxStyle)
        Dim msgBoxStyleYesNo = MsgBoxStyle.YesNo Or CType(IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, CObj(0)), MsgBoxStyle)


        If Not ValidateValue(txtMinIW.Text) OrElse Not ValidateValue(txtMaxIW.Text) Then
            MsgBox(NetLoc.Localizer.Str("There are invalid Inter-Word Adjustment value(s).", "", "", "") _
                      , msgBoxStyleOK)
            Return False
        End If

        If chkAllowIW.Checked Then
            If ParseUtilities.ParseDoublePercent(txtMinIW.Text) > ParseUtilities.ParseDoublePercent(txtMaxIW.Text) Then
                MsgBox(NetLoc.Localizer.Str("Minimum Inter-Word Adjustment must be less than Maximum.", "", "", "") _
                          , msgBoxStyleOK)
                Return False
            End If
            If ParseUtilities.ParseDoublePercent(txtMinIW.Text) = ParseUtilities.ParseDoublePercent(txtMaxIW.Text) Then
                MsgBox(NetLoc.Localizer.Str("Since the Minimum and Maximum Inter-Word Adjustments are the same, you should disallow Inter-Word Adjustments.", "", "", "") _
                          , msgBoxStyleOK)
                Return False
            End If
            If ParseUtilities.ParseDoublePercent(txtMinIW.Text) > m_InterWordMinimum Then
                MsgBox(String.Format(NetLoc.Localizer.Str("Minimum Inter-Word Adjustment cannot be greater than the minimum word spacing ({0}) you set in the Job Specifications.", "", "", "") _
                                         , m_InterWordMinimum) _
                          , msgBoxStyleOK)
                Return False
            End If
            If ParseUtilities.ParseDoublePercent(txtMaxIW.Text) < m_InterWordMaximum Then
                MsgBox(String.Format(NetLoc.Localizer.Str("Maximum Inter-Word Adjustment cannot be less than the maximum word spacing ({0}) you set in the Job Specifications.", "", "", "") _
                                         , m_InterWordMaximum) _
                          , msgBoxStyleOK)
                Return False
            End If
            ' Asks for confirmation when the minimum is below 10 or the maximum is outside
            ' 100..200; e.g. 75/125 passes silently, while 5/125 asks.
            If ParseUtilities.ParseDoublePercent(txtMinIW.Text) < 10 OrElse _
                ParseUtilities.ParseDoublePercent(txtMaxIW.Text) < 100 OrElse _
                ParseUtilities.ParseDoublePercent(txtMaxIW.Text) > 200 Then
                If MsgBox(NetLoc.Localizer.Str("Minimum/Maximum Inter-Word Adjustment values seem questionable. (Normally about 75/125)", "", "", "") _
                          & vbCrLf & NetLoc.Localizer.Str("Are they correct?", "", "", "") _
                          , msgBoxStyleYesNo) = MsgBoxResult.No Then Return False
            End If
        End If

        If Not ValidateValue(txtMinGS.Text) OrElse Not ValidateValue(txtMaxGS.Text) Then
            MsgBox(NetLoc.Localizer.Str("There are invalid Glyph Scaling value(s).", "", "", "") _
                      , msgBoxStyleOK)
            Return False
        End If

        If chkAllowGS.Checked Then
            If ParseUtilities.ParseDoublePercent(txtMinGS.Text) > ParseUtilities.ParseDoublePercent(txtMaxGS.Text) Then
                MsgBox(NetLoc.Localizer.Str("Minimum Glyph Scaling must be less than Maximum.", "", "", "") _
                          , msgBoxStyleOK)
                Return False
            End If
            If ParseUtilities.ParseDoublePercent(txtMinGS.Text) = ParseUtilities.ParseDoublePercent(txtMaxGS.Text) Then
                MsgBox(NetLoc.Localizer.Str("Since the Minimum and Maximum Glyph Scaling are the same, you should disallow Glyph Scaling.", "", "", "") _
                          , msgBoxStyleOK)
                Return False
            End If
            If ParseUtilities.ParseDoublePercent(txtMinGS.Text) > m_GlyphScaleMinimum Then
                MsgBox(String.Format(NetLoc.Localizer.Str("Minimum Glyph Scaling cannot be greater than the minimum ({0}) you set in the Job Specifications.", "", "", "") _
                                         , m_GlyphScaleMinimum) _
                          , msgBoxStyleOK)
                Return False
            End If
            If ParseUtilities.ParseDoublePercent(txtMaxGS.Text) < m_GlyphScaleMaximum Then
                MsgBox(String.Format(NetLoc.Localizer.Str("Maximum Glyph Scaling cannot be less than the maximum ({0}) you set in the Job Specifications.", "", "", "") _
                                         , m_GlyphScaleMaximum) _
                          , msgBoxStyleOK)
                Return False
            End If
            ' Asks for confirmation when the minimum is below 50 or the maximum is outside
            ' 100..140; e.g. 97/103 passes silently.
            If ParseUtilities.ParseDoublePercent(txtMinGS.Text) < 50 OrElse _
                ParseUtilities.ParseDoublePercent(txtMaxGS.Text) < 100 OrElse _
                ParseUtilities.ParseDoublePercent(txtMaxGS.Text) > 140 Then
                If MsgBox(NetLoc.Localizer.Str("Minimum/Maximum Glyph Scaling values seem questionable. (Normally about 97/103)", "", "", "") _
                          & vbCrLf & NetLoc.Localizer.Str("Are they correct?", "", "", "") _
                          , msgBoxStyleYesNo) = MsgBoxResult.No Then Return False
            End If
        End If

        If Not ValidateValue(txtMinIC.Text) OrElse Not ValidateValue(txtMaxIC.Text) Then
            MsgBox(NetLoc.Localizer.Str("There are invalid Inter-Char Adjustment value(s).", "", "", "") _
                      , msgBoxStyleOK)
            Return False
        End If

        If chkAllowIC.Checked Then
            If ParseUtilities.ParseDoublePercent(txtMinIC.Text) > ParseUtilities.ParseDoublePercent(txtMaxIC.Text) Then
                MsgBox(NetLoc.Localizer.Str("Minimum Inter-Char Adjustment must be less than Maximum.", "", "", "") _
                          , msgBoxStyleOK)
                Return False
            End If
            If ParseUtilities.ParseDoublePercent(txtMinIC.Text) = ParseUtilities.ParseDoublePercent(txtMaxIC.Text) Then
                MsgBox(NetLoc.Localizer.Str("Since the Minimum and Maximum Inter-Char Adjustments are the same, you should disallow Inter-Char Adjustments.", "", "", "") _
                          , msgBoxStyleOK)
                Return False
            End If
            If ParseUtilities.ParseDoublePercent(txtMinIC.Text) > m_InterCharMinimum Then
                MsgBox(String.Format(NetLoc.Localizer.Str("Minimum Inter-Character Adjustment cannot be greater than the minimum letter spacing ({0}) you set in the Job Specifications.", "", "", "") _
                                         , m_InterCharMinimum) _
                          , msgBoxStyleOK)
                Return False
            End If
            If ParseUtilities.ParseDoublePercent(txtMaxIC.Text) < m_InterCharMaximum Then
                MsgBox(String.Format(NetLoc.Localizer.Str("Maximum Inter-Character Adjustment cannot be less than the maximum letter spacing ({0}) you set in the Job Specifications.", "", "", "") _
                                         , m_InterCharMaximum) _
                          , msgBoxStyleOK)
                Return False
            End If
            ' Asks when the minimum is above 0 or below -90, when the maximum is above 100 or
            ' below -50, or when either is nonzero but within 0.5 of zero on its own side. For
            ' example, -3/+3 passes, while a maximum of 0.3 or a minimum of -0.2 asks.
            If ParseUtilities.ParseDoublePercent(txtMinIC.Text) > 0 OrElse _
                ParseUtilities.ParseDoublePercent(txtMaxIC.Text) > 100 OrElse _
                ParseUtilities.ParseDoublePercent(txtMinIC.Text) < -90 OrElse _
                ParseUtilities.ParseDoublePercent(txtMaxIC.Text) < -50 OrElse _
                (ParseUtilities.ParseDoublePercent(txtMaxIC.Text) > 0 AndAlso
                 ParseUtilities.ParseDoublePercent(txtMaxIC.Text) < 0.5) OrElse _
                (ParseUtilities.ParseDoublePercent(txtMinIC.Text) < 0 AndAlso
                 ParseUtilities.ParseDoublePercent(txtMinIC.Text) > -0.5) Then
                If MsgBox(NetLoc.Localizer.Str("Minimum/Maximum Inter-Char Spacing values seem questionable. (Normally -3/+3)", "", "", "") _
                          & vbCrLf & NetLoc.Localizer.Str("Are they correct?", "", "", "") _
                          , msgBoxStyleYesNo) = MsgBoxResult.No Then
                    Return False
                End If

                ' Records that the user accepted unusual tracking values. Reasonable values reset
                ' the flag to False, and it keeps its earlier value when inter-character
                ' adjustment is disallowed. It is written directly to the properties object, apart
                ' from SaveSettings.
                m_AdjustmentProps.UnReasonableTrackingOK = True
            Else
                m_AdjustmentProps.UnReasonableTrackingOK = False
            End If
        End If

        Return True
    End Function

    Private Sub TrackBarSlider_ValueChanged(sender As Object, e As EventArgs) Handles TextTrackBarSlider.ValueChanged
        ' Shows the slider's current number as its tooltip whenever it changes.
        ToolTipSlider.SetToolTip(TextTrackBarSlider, TextTrackBarSlider.Value.ToString)
    End Sub

    Private Sub chkAllowGS_CheckStateChanged(sender As Object, e As EventArgs) Handles chkAllowGS.CheckStateChanged
        EnableDisable()
    End Sub

    Private Sub FrmJobSettings_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Mirrors the controls once the form is shown, and only when the interface is
        ' right-to-left.
        If PAGlobal.UiIsRTL Then WindowUtilities.SetControlsToRTL(Me)

    End Sub

    Private Sub chkAutoImportFigs_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoImportFigs.CheckedChanged
        EnableDisable()
    End Sub

    ''' <summary>
    ''' Seeds the folder dialog with the current text and copies SelectedPath back without checking
    ''' the dialog result. On cancel, SelectedPath still holds the seeded path, so the text normally
    ''' stays as it was.
    ''' </summary>
    Private Sub ButtonBrowse_Click(sender As Object, e As EventArgs) Handles ButtonBrowse.Click
        FolderBrowserDialog1.SelectedPath = TextBoxOptionalFigFolder.Text
        FolderBrowserDialog1.ShowDialog()
        TextBoxOptionalFigFolder.Text = FolderBrowserDialog1.SelectedPath
        FolderBrowserDialog1.Dispose()
    End Sub

    ''' <summary>
    ''' Each Leave handler appends the default percent unit to its box after editing, so a bare
    ''' number typed by the user is shown with its unit.
    ''' </summary>
    Private Sub txtMinIW_Leave(sender As Object, e As EventArgs) Handles txtMinIW.Leave
        UnitUtilities.UpdateDefaultUnitsInTextBox(txtMinIW, MeasuringUnits.MuPercent)
    End Sub
    Private Sub txtMaxIW_Leave(sender As Object, e As EventArgs) Handles txtMaxIW.Leave
        UnitUtilities.UpdateDefaultUnitsInTextBox(txtMaxIW, MeasuringUnits.MuPercent)
    End Sub
    Private Sub txtMinIC_Leave(sender As Object, e As EventArgs) Handles txtMinIC.Leave
        UnitUtilities.UpdateDefaultUnitsInTextBox(txtMinIC, MeasuringUnits.MuPercent)
    End Sub
    Private Sub txtMaxIC_Leave(sender As Object, e As EventArgs) Handles txtMaxIC.Leave
        UnitUtilities.UpdateDefaultUnitsInTextBox(txtMaxIC, MeasuringUnits.MuPercent)
    End Sub
    Private Sub txtMinGS_Leave(sender As Object, e As EventArgs) Handles txtMinGS.Leave
        UnitUtilities.UpdateDefaultUnitsInTextBox(txtMinGS, MeasuringUnits.MuPercent)
    End Sub
    Private Sub txtMaxGS_Leave(sender As Object, e As EventArgs) Handles txtMaxGS.Leave
        UnitUtilities.UpdateDefaultUnitsInTextBox(txtMaxGS, MeasuringUnits.MuPercent)
    End Sub

End Class
End Namespace
