' Shows a Windows Forms report on how each of the two diglot texts fills its column with body
' text, notes and white space, and suggests column-width or font-size changes to balance them. The
' caller constructs the form and then calls Init with the measured lengths and the primary
' document preferences. Init stores the preferences and hands off to ShowStats, which derives
' galley totals and proportions into the shared fields, sizes the stacked bar boxes through
' SetupTextFrames, and builds the report from helpers that read those same fields. Init is meant
' to run once per instance, because SetupTextFrames prepends percentages to the existing captions
' and measures from the current box positions.
Imports PublishingAssistant.Utilities
Imports NetLoc
Imports NetLoc.Localizer

Namespace PublishingAssistant
Public Class FrmDiglotWhiteSpaceReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Primary project preferences, read only when ShowStats passes column widths to Suggestions,
    ''' and released when the form closes.
    ''' </summary>
    Private m_DocPrefsPrimary As ClsDocPreferences

    ''' <summary>
    ''' Body length with the inserted body white space removed, so it measures text only; the report
    ''' labels these units as centimeters.
    ''' </summary>
    Private m_TotalBodyTextPrimary As Double
    Private m_TotalBodyTextSecondary As Double

    ''' <summary>
    ''' Full length of each galley: body including its added space, plus notes, plus space left at
    ''' the column bottom. For example, body 100, extra body 10, notes 20 and bottom 5 give a galley
    ''' of 125 and a body text of 90.
    ''' </summary>
    Private m_TotalGalleyPrimary As Double
    Private m_TotalGalleySecondary As Double

    ''' <summary>
    ''' Fractions of the galley. The four values for one side always sum to 1, since body text +
    ''' extra body space + notes + bottom space equals the galley. For the example above: 0.72,
    ''' 0.16, 0.08 and 0.04.
    ''' </summary>
    Private m_BodyProportionPrimary As Double
    Private m_BodyProportionSecondary As Double
    Private m_NoteProportionPrimary As Double
    Private m_NoteProportionSecondary As Double
    Private m_ExtraBodySpaceProportionPrimary As Double
    Private m_ExtraBodySpaceProportionSecondary As Double
    Private m_ExtraNoteSpaceProportionPrimary As Double
    Private m_ExtraNoteSpaceProportionSecondary As Double

    ''' <summary>
    ''' Localized once per instance through Str, then placed at the head of the report.
    ''' </summary>
    Private ReadOnly intro As String = Str("An analysis has been performed of your InDesign job to see how well balanced the two diglot texts are. You can use this analysis to help detemine which PubAssist parameters may need to be changed to more efficiently utilize space in this publication.")
    ''' <summary>
    ''' Divider placed between the report sections.
    ''' </summary>
    Private Const sep = vbCrLf + "------------------------------------------------------" + vbCrLf

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        ' Localizes the designer controls, so it has to come after InitializeComponent has created
        ' them.
        ParatextLocalizer.Ctrl(Me)

        Me.Icon = PaIcon
    End Sub

    Public Sub Init( _
        ByVal totalBodyPrimary As Double, _
        ByVal totalFootnotePrimary As Double, _
        ByVal extraBodySpacePrimary As Double, _
        ByVal footNoteSpacePrimary As Double, _
        ByVal totalBodySecondary As Double, _
        ByVal totalFootNoteSecondary As Double, _
        ByVal extraBodySpaceSecondary As Double, _
        ByVal footNoteSpaceSecondary As Double, _
        ByVal totalPages As Integer, _
        ByVal docPreferencesPrimary As ClsDocPreferences)

        ' Must be set before ShowStats, because the Suggestions call inside ShowStats reads column
        ' widths from these preferences.
        m_DocPrefsPrimary = docPreferencesPrimary
        ShowStats( _
            totalBodyPrimary, _
            totalFootnotePrimary, _
            extraBodySpacePrimary, _
            footNoteSpacePrimary, _
            totalBodySecondary, _
            totalFootNoteSecondary, _
            extraBodySpaceSecondary, _
            footNoteSpaceSecondary, _
            totalPages)
    End Sub

    ''' <summary>
    ''' Divides each of the four lengths by the galley total and returns the results through the
    ''' ByRef parameters. A zero galley yields NaN or Infinity from Double division here, not an
    ''' exception.
    ''' </summary>
    Private Shared Sub CalculateProportions( _
        ByVal totalBodyText As Double, _
        ByVal totalFootnote As Double, _
        ByVal extraBodySpace As Double, _
        ByVal footNoteSpace As Double, _
        ByVal totalGalley As Double, _
        ByRef bodyProportion As Double, _
        ByRef noteProportion As Double, _
        ByRef extraBodySpaceProportion As Double, _
        ByRef extraNoteSpaceProportion As Double)

        bodyProportion = totalBodyText / totalGalley
        noteProportion = totalFootnote / totalGalley
        extraBodySpaceProportion = extraBodySpace / totalGalley
        extraNoteSpaceProportion = footNoteSpace / totalGalley
    End Sub

    Private Sub SetupTextFrames()
        ' The designer span from the top of the primary body box to the bottom of the primary
        ' bottom-space box is the full column height. Both bars are drawn to this scale.
        Dim top = txtBodyPrimary.Top
        Dim bottom = txtExtraFootNoteSpacePrimary.Top + txtExtraFootNoteSpacePrimary.Height
        ' The product of this integer length and a proportion is converted back to Integer when
        ' assigned to Height. Because the proportions sum to 1, the four boxes fill the span up to
        ' rounding. For example, a length of 400 with 0.72, 0.16, 0.08 and 0.04 gives heights of
        ' 288, 64, 32 and 16.
        Dim length As Integer = bottom - top

        txtBodyPrimary.Height = length * m_BodyProportionPrimary
        ' Each Top is taken from the previous box's final Top and Height. The boxes must be placed
        ' in this order: body, notes, extra body space, bottom space.
        txtFootNotePrimary.Top = txtBodyPrimary.Top + txtBodyPrimary.Height
        txtFootNotePrimary.Height = length * m_NoteProportionPrimary
        txtExtraBodySpacePrimary.Top = txtFootNotePrimary.Top + txtFootNotePrimary.Height
        txtExtraBodySpacePrimary.Height = length * m_ExtraBodySpaceProportionPrimary

        txtExtraFootNoteSpacePrimary.Top = txtExtraBodySpacePrimary.Top + txtExtraBodySpacePrimary.Height
        txtExtraFootNoteSpacePrimary.Height = length * m_ExtraNoteSpaceProportionPrimary

        ' The secondary bar starts at its own body box top but reuses the primary length, so bar
        ' heights can be compared directly.
        txtBodySecondary.Height = length * m_BodyProportionSecondary
        txtFootNoteSecondary.Top = txtBodySecondary.Top + txtBodySecondary.Height
        txtFootNoteSecondary.Height = length * m_NoteProportionSecondary
        txtExtraBodySpaceSecondary.Top = txtFootNoteSecondary.Top + txtFootNoteSecondary.Height
        txtExtraBodySpaceSecondary.Height = length * m_ExtraBodySpaceProportionSecondary

        txtExtraFootNoteSpaceSecondary.Top = txtExtraBodySpaceSecondary.Top + txtExtraBodySpaceSecondary.Height
        txtExtraFootNoteSpaceSecondary.Height = length * m_ExtraNoteSpaceProportionSecondary

        ' The percentage is prepended to the designer caption. The tooltip repeats the full
        ' caption, which a short box may not have room to display.
        txtBodyPrimary.Text = m_BodyProportionPrimary.ToString("P1") & " - " & txtBodyPrimary.Text
        ToolTip1.SetToolTip(txtBodyPrimary, txtBodyPrimary.Text)
        txtFootNotePrimary.Text = m_NoteProportionPrimary.ToString("P1") & " - " & txtFootNotePrimary.Text
        ToolTip1.SetToolTip(txtFootNotePrimary, txtFootNotePrimary.Text)
        txtExtraBodySpacePrimary.Text = m_ExtraBodySpaceProportionPrimary.ToString("P1") & " - " & txtExtraBodySpacePrimary.Text
        ToolTip1.SetToolTip(txtExtraBodySpacePrimary, txtExtraBodySpacePrimary.Text)
        txtExtraFootNoteSpacePrimary.Text = m_ExtraNoteSpaceProportionPrimary.ToString("P1") & " - " & txtExtraFootNoteSpacePrimary.Text
        ToolTip1.SetToolTip(txtExtraFootNoteSpacePrimary, txtExtraFootNoteSpacePrimary.Text)
        txtBodySecondary.Text = m_BodyProportionSecondary.ToString("P1") & " - " & txtBodySecondary.Text
        ToolTip1.SetToolTip(txtBodySecondary, txtBodySecondary.Text)
        txtFootNoteSecondary.Text = m_NoteProportionSecondary.ToString("P1") & " - " & txtFootNoteSecondary.Text
        ToolTip1.SetToolTip(txtFootNoteSecondary, txtFootNoteSecondary.Text)
        txtExtraBodySpaceSecondary.Text = m_ExtraBodySpaceProportionSecondary.ToString("P1") & " - " & txtExtraBodySpaceSecondary.Text
        ToolTip1.SetToolTip(txtExtraBodySpaceSecondary, txtExtraBodySpaceSecondary.Text)
        txtExtraFootNoteSpaceSecondary.Text = m_ExtraNoteSpaceProportionSecondary.ToString("P1") & " - " & txtExtraFootNoteSpaceSecondary.Text
        ToolTip1.SetToolTip(txtExtraFootNoteSpaceSecondary, txtExtraFootNoteSpaceSecondary.Text)
    End Sub

    Private Sub ShowStats( _
        ByVal totalBodyPrimary As Double, _
        ByVal totalFootNotePrimary As Double, _
        ByVal extraBodySpacePrimary As Double, _
        ByVal footNoteSpacePrimary As Double, _
        ByVal totalBodySecondary As Double, _
        ByVal totalFootNoteSecondary As Double, _
        ByVal extraBodySpaceSecondary As Double, _
        ByVal footNoteSpaceSecondary As Double, _
        ByVal totalPages As Integer)

        ' The extra body space is not added here, because totalBodyPrimary already includes it.
        ' The next lines subtract it out to get the body text alone.
        m_TotalGalleyPrimary = totalBodyPrimary + totalFootNotePrimary + footNoteSpacePrimary
        m_TotalGalleySecondary = totalBodySecondary + totalFootNoteSecondary + footNoteSpaceSecondary
        m_TotalBodyTextPrimary = totalBodyPrimary - extraBodySpacePrimary
        m_TotalBodyTextSecondary = totalBodySecondary - extraBodySpaceSecondary

        ' Fills the eight proportion fields that the bars, comparisons, suggestions and statistics
        ' below all read. That is why it runs before SetupTextFrames and before the report text is
        ' built.
        CalculateProportions( _
            m_TotalBodyTextPrimary, totalFootNotePrimary, extraBodySpacePrimary, footNoteSpacePrimary, m_TotalGalleyPrimary, _
            m_BodyProportionPrimary, m_NoteProportionPrimary, m_ExtraBodySpaceProportionPrimary, m_ExtraNoteSpaceProportionPrimary)
        CalculateProportions( _
            m_TotalBodyTextSecondary, totalFootNoteSecondary, extraBodySpaceSecondary, footNoteSpaceSecondary, m_TotalGalleySecondary, _
            m_BodyProportionSecondary, m_NoteProportionSecondary, m_ExtraBodySpaceProportionSecondary, m_ExtraNoteSpaceProportionSecondary)
        SetupTextFrames()

        ' The custom format prints one decimal for the primary side and two for the secondary.
        ' Values below 1 appear with no leading zero, for example ".5".
        Dim primaryText3 As String = _
            Str("Primary Text Statistics:") & vbCrLf & _
            Str("* Total typeset length is ") & (m_TotalGalleyPrimary).ToString("#,###,###.#") & Str(" centimeters") & _
                Str(" of which body + notes = ") & (m_TotalBodyTextPrimary + totalFootNotePrimary).ToString("#,###,###.#") & _
                Str(" centimeters") & Str(" and white space = ") & (extraBodySpacePrimary + footNoteSpacePrimary).ToString("#,###,###.#") & _
                Str(" centimeters") & vbCrLf & _
            Str("* Body text = ") & m_BodyProportionPrimary.ToString("P1") & Str(" of total primary") & vbCrLf & _
            Str("* Note text = ") & m_NoteProportionPrimary.ToString("P1") & Str(" of total primary") & vbCrLf & _
            Str("* White space added into the body to align chapters = ") & m_ExtraBodySpaceProportionPrimary.ToString("P1") & _
                Str(" of total primary") & vbCrLf & _
            Str("* White space left at the bottom of the column = ") & m_ExtraNoteSpaceProportionPrimary.ToString("P1") & _
                Str(" of total primary") & vbCrLf & _
            Str("* Total text = ") & (m_BodyProportionPrimary + m_NoteProportionPrimary).ToString("P1") & Str(" of total primary") & vbCrLf & _
            Str("* Total white space = ") & (m_ExtraBodySpaceProportionPrimary + m_ExtraNoteSpaceProportionPrimary).ToString("P1") & Str(" of total primary")
        Dim secondaryText3 As String = _
            Str("Secondary Text Statistics:") & vbCrLf & _
            Str("* Total typeset length is ") & (m_TotalGalleySecondary).ToString("#,###,###.##") & Str(" centimeters") & _
                Str(" of which body + notes = ") & (m_TotalBodyTextSecondary + totalFootNoteSecondary).ToString("#,###,###.##") & _
                Str(" centimeters") & Str(" and white space = ") & (extraBodySpaceSecondary + footNoteSpaceSecondary).ToString("#,###,###.##") & _
                Str(" centimeters") & vbCrLf & _
            Str("* Body text = ") & m_BodyProportionSecondary.ToString("P1") & Str(" of total secondary") & vbCrLf & _
            Str("* Note text = ") & m_NoteProportionSecondary.ToString("P1") & Str(" of total secondary") & vbCrLf & _
            Str("* White space added into the body to align chapters = ") & m_ExtraBodySpaceProportionSecondary.ToString("P1") & _
                Str(" of total secondary") & vbCrLf & _
            Str("* White space left at the bottom of the column = ") & m_ExtraNoteSpaceProportionSecondary.ToString("P1") & _
                Str(" of total secondary") & vbCrLf & _
            Str("* Total text = ") & (m_BodyProportionSecondary + m_NoteProportionSecondary).ToString("P1") & Str(" of total secondary") & vbCrLf & _
            Str("* Total white space = ") & (m_ExtraBodySpaceProportionSecondary + m_ExtraNoteSpaceProportionSecondary).ToString("P1") & Str(" of total secondary")

        ' Report order: intro, page count and average white space, comparisons, suggestions, then
        ' the per-text statistics. m_DocPrefsPrimary must be non-null by this point.
        txtStats.Text = intro & sep & _
                        Str("Total analyzed InDesign pages = ") & totalPages & vbCrLf & _
                        PageWhiteSpace() & sep & _
                        Comparisons() & sep & _
                        Suggestions( _
                            m_BodyProportionPrimary, m_BodyProportionSecondary, _
                            m_NoteProportionPrimary, m_NoteProportionSecondary, _
                            m_DocPrefsPrimary.DiglotSecondaryProjectColWidth, _
                            m_DocPrefsPrimary.DefaultColWidth) & _
                        sep & primaryText3 & sep & secondaryText3
    End Sub

    Private Sub FrmDiglotWhiteSpaceReport_KeyDown( _
        ByVal eventSender As System.Object, _
        ByVal eventArgs As System.Windows.Forms.KeyEventArgs) _
        Handles Me.KeyDown

        ' Ctrl+A selects the whole report text so it can be copied.
        If eventArgs.Control AndAlso eventArgs.KeyCode = Keys.A Then
            txtStats.SelectionStart = 0
            txtStats.SelectionLength = Len(txtStats.Text)
        End If
    End Sub

    Private Sub FrmDiglotWhiteSpaceReport_FormClosed( _
        ByVal eventSender As System.Object, _
        ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) _
        Handles Me.FormClosed

        ' Drops the preferences reference and disposes the form once it has closed.
        m_DocPrefsPrimary = Nothing
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Joins the four comparison lines. Each one reports a difference in percentage points of the
    ''' column, not a relative ratio.
    ''' </summary>
    Private Function Comparisons() As String
        Return Str("Comparision Statistics:") & vbCrLf & _
            BodyComparison() & vbCrLf & _
            NoteComparision() & vbCrLf & _
            TextSizeComparision() & vbCrLf & _
            WhiteSpaceComparision()
    End Function

    Private Function BodyComparison() As String
        ' The sign of delta picks which text is named as the larger one. For example, 0.72 against
        ' 0.65 prints "7.0%" for the primary. Equal values fall into the Else branch and report
        ' the secondary as using 0.0% more.
        Dim delta As Double = m_BodyProportionPrimary - m_BodyProportionSecondary
        If delta > 0 Then
            Return String.Format(
                Str("* Body - the primary body uses about {0} more of the column than the secondary."),
                delta.ToString("P1"))
        Else
            delta = -delta
            Return String.Format(
                Str("* Body - the secondary body uses about {0} more of the column than the primary."),
                delta.ToString("P1"))
        End If
    End Function

    Private Function NoteComparision() As String
        Dim delta As Double = m_NoteProportionPrimary - m_NoteProportionSecondary
        If delta > 0 Then
            Return String.Format(
                Str("* Note text - the primary notes use about {0} more of the column than the secondary."),
                delta.ToString("P1"))
        Else
            delta = -delta
            Return String.Format(
                Str("* Note text - the secondary notes use about {0} more of the column than the primary."),
                delta.ToString("P1"))
        End If
    End Function

    Private Function TextSizeComparision() As String
        ' Compares body plus notes on each side. Since each side's fractions sum to 1, this
        ' difference equals the white-space difference with the sign reversed.
        Dim delta As Double = m_BodyProportionPrimary + m_NoteProportionPrimary - (m_BodyProportionSecondary + m_NoteProportionSecondary)
        If delta > 0 Then
            Return String.Format(
                Str("* Total text - the primary body + notes uses about {0} more of the column than the secondary."),
                delta.ToString("P1"))
        Else
            delta = -delta
            Return String.Format(
                Str("* Total text - the secondary body + notes uses about {0} more of the column than the primary."),
                delta.ToString("P1"))
        End If
    End Function

    Private Function WhiteSpaceComparision() As String
        ' Adds the two white-space fractions for each side, for example 0.12 against 0.20, which
        ' reports the secondary as leaving 8.0% more.
        Dim delta As Double = m_ExtraBodySpaceProportionPrimary + m_ExtraNoteSpaceProportionPrimary - (m_ExtraBodySpaceProportionSecondary + m_ExtraNoteSpaceProportionSecondary)
        If delta > 0 Then
            Return String.Format(
                Str("* Extra space - the primary text's white space leaves about {0} more of the column than the secondary text."),
                delta.ToString("P1"))
        Else
            delta = -delta
            Return String.Format(
                Str("* Extra space - the secondary text's white space leaves about {0} more of the column than the primary text."),
                delta.ToString("P1"))
        End If
    End Function

    ''' <summary>
    ''' Shared and driven only by its parameters. It returns either a single congratulation line, or
    ''' an optional note-imbalance remark followed by three alternative remedies. Which set of
    ''' remedies appears depends on whether the balancing column share is larger or smaller than the
    ''' current one.
    ''' </summary>
    Protected Shared Function Suggestions(ByVal bodyProportionPrimary As Double,
                                          ByVal bodyProportionSecondary As Double,
                                          ByVal noteProportionPrimary As Double,
                                          ByVal noteProportionSecondary As Double,
                                          ByVal diglotSecondaryProjectColWidth As String,
                                          ByVal defaultColumnWidth As Double
                                          ) As String

        Dim s As String

        s = Str("Suggestions - to help you better balance the two texts:") & vbCrLf

        ' Compares total text fractions. Because each side's fractions sum to 1, this is the same
        ' as the white-space gap named in the message. A gap that MathUtilities.DoubleEquals
        ' treats as equal to zero within 0.01 returns early, with no further suggestions.
        Dim delta As Double = Math.Abs(bodyProportionPrimary + noteProportionPrimary - bodyProportionSecondary - noteProportionSecondary)
        If MathUtilities.DoubleEquals(delta, 0, 0.01) Then
            Return s &
                Str("*  Congratulations! The difference in white space between the two texts is less than 1%.")
        End If

        ' A gap in note share of more than 5 percentage points adds a remark about notes. For
        ' example, 0.16 against 0.10 reports the primary as having 60.0% more notes, since 0.16 /
        ' 0.10 - 1 = 0.6.
        delta = Math.Abs(noteProportionPrimary - noteProportionSecondary)
        If delta > 0.05 Then
            If noteProportionPrimary > noteProportionSecondary Then
                ' The 0.00001 threshold keeps the ratio from dividing by a zero or near-zero note
                ' share. Below it, the text says the other side has no notes.
                If noteProportionSecondary > 0.00001 Then
                    s = s + String.Format(
                        Str("* The primary text has {0} more notes than the secondary text. "),
                        (noteProportionPrimary / noteProportionSecondary - 1).ToString("P1"))
                Else
                    s = s + Str("* The primary text has notes but the secondary text does not. ")
                End If
            Else
                If noteProportionPrimary > 0.00001 Then
                    s = s + String.Format(
                        Str("* The secondary text has {0} more notes than the primary text. "),
                        (noteProportionSecondary / noteProportionPrimary - 1).ToString("P1"))
                Else
                    s = s + Str("* The secondary text has notes but the primary text does not. ")
                End If
            End If
            s = s + Str("This problem cannot be resolved by adjusting column widths or font sizes. Is it possible to typeset the job without notes?") & vbCrLf
        End If

        ' Calculate proportion of column size of secondary project
        Dim proportion As Double
        ' Works out the secondary text's current share of the column width. An empty string or "0"
        ' means half. A value with "%" is parsed as a percentage, so "40%" gives 0.4. Any other
        ' value is converted to centimeters and divided by defaultColumnWidth.
        If diglotSecondaryProjectColWidth = "" OrElse diglotSecondaryProjectColWidth = "0" Then
            proportion = 1 / 2
        ElseIf diglotSecondaryProjectColWidth.Contains("%") Then
            proportion = ParseUtilities.ParseDoublePercent(diglotSecondaryProjectColWidth) / 100.0
        Else
            proportion = UnitUtilities.ConvertStringValueToUnits(
                diglotSecondaryProjectColWidth,
                MeasuringUnits.MuCentimeters,
                MeasuringUnits.MuCentimeters
                ) / defaultColumnWidth
        End If

        Dim primaryTextPages, secondaryTextPages As Double
        ' Despite the names, these are fractions of each galley taken up by text, not page counts.
        primaryTextPages = bodyProportionPrimary + noteProportionPrimary
        secondaryTextPages = bodyProportionSecondary + noteProportionSecondary

        Dim primaryNewPortion, secondaryNewPortion As Double
        ' Weights each side's text fraction by the width it currently has. The primary gets the
        ' remaining 1 - proportion.
        primaryNewPortion = primaryTextPages * (1.0 - proportion)
        secondaryNewPortion = secondaryTextPages * proportion

        ' The secondary share of the width that would balance the two texts. For example, text
        ' fractions of 0.88 and 0.80 at proportion 0.5 give 0.44 and 0.40, so 0.40 / 0.84 ≈ 0.476.
        Dim proposedColSize As Double = secondaryNewPortion / (primaryNewPortion + secondaryNewPortion)

        ' A balancing share larger than the current one means the secondary text needs more width.
        ' Otherwise the Else branch suggests narrowing it, with the font-size alternatives
        ' mirrored.
        If proposedColSize > proportion Then
            Dim secondaryProjectIncreaseBy As String = (proposedColSize / proportion - 1.0).ToString("P1")
            ' The font-size figures come only from the ratio of the two text fractions, not from
            ' the column proportion.
            Dim fontSizeDecreaseBy As String = (1.0 - primaryTextPages / secondaryTextPages).ToString("P1")

            Dim primaryProjectDecreaseBy As String = (secondaryTextPages / primaryTextPages - 1.0).ToString("P1")

            s = s &
                String.Format(
                    Str("* You may want to try increasing the secondary text's column width by {0}. In other words, try setting the secondary project column width to {1}."), secondaryProjectIncreaseBy,
                    proposedColSize.ToString("P1")) &
                vbCrLf & Str("    or") & vbCrLf &
                String.Format(
                    Str("* You may want to try decreasing the secondary text's fontsize by {0}."), fontSizeDecreaseBy) &
                vbCrLf & Str("    or") & vbCrLf &
                String.Format(
                    Str("* You may want to try increasing the primary text's fontsize by {0}. NOTE: Even though this could reduce the amount of whitespace on the pages, it would not reduce the number of pages."), primaryProjectDecreaseBy)
        Else
            ' For the example above: the width decrease is 1 - 0.476 / 0.5 ≈ 4.8%, the primary
            ' font decrease is 1 - 0.80 / 0.88 ≈ 9.1%, and the secondary font increase is 0.88 /
            ' 0.80 - 1 = 10.0%.
            Dim secondaryProjectDecreaseBy As String = (1.0 - proposedColSize / proportion).ToString("P1")
            Dim fontSizeDecreaseBy As String = (1.0 - secondaryTextPages / primaryTextPages).ToString("P1")

            Dim secondaryTextIncreaseBy As String = (primaryTextPages / secondaryTextPages - 1.0).ToString("P1")

            s = s &
                String.Format(
                    Str("* You may want to try decreasing the secondary text's column width by {0}. In other words, try setting the secondary project column width to {1}."), secondaryProjectDecreaseBy,
                    proposedColSize.ToString("P1")) &
                vbCrLf & Str("    or") & vbCrLf &
                String.Format(
                    Str("* You may want to try decreasing the primary text's fontsize by {0}."), fontSizeDecreaseBy) &
                vbCrLf & Str("    or") & vbCrLf &
                String.Format(
                    Str("* You may want to try increasing the secondary text's fontsize by {0}. NOTE: Even though this could reduce the amount of whitespace on the pages, it would not reduce the number of pages."), secondaryTextIncreaseBy)
        End If
        Return s

    End Function

    Private Function PageWhiteSpace() As String
        ' The plain average of the two sides' total white-space fractions. For example, 0.12 and
        ' 0.20 print as 16.0%.
        Return ((m_ExtraBodySpaceProportionPrimary + m_ExtraNoteSpaceProportionPrimary + _
                 m_ExtraBodySpaceProportionSecondary + m_ExtraNoteSpaceProportionSecondary) / 2).ToString("P1") & _
            Str(" of the usable space on these pages is white space.")
    End Function

    Private Sub FrmDiglotWhiteSpaceReport_Shown(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.Shown

        ' Clears any selection left on the report text when the form first appears.
        txtStats.SelectionLength = 0
        ' Mirrors the form's controls when the user interface runs right-to-left.
        If UiIsRTL Then
            WindowUtilities.SetControlsToRTL(Me)
        End If
    End Sub
End Class
End Namespace
