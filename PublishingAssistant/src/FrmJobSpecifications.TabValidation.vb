' Validates the values typed into the tabs of the job specifications form before they are used.
' Each per-tab function keeps checking after a failure, so every bad field gets its own mark from
' ErrorProvider1; it brings the offending tab forward and returns True only when nothing failed.
' Field-level checks go through ValidateField, which runs a ParseUtilities predicate on the
' control's text, clears or sets the mark, and climbs through nested tab controls with
' ContainingTab. Several checks read fields belonging to other tabs, and the text spacing check
' can show a dialog, rewrite the hyphenation fields and save the job's settings.
Option Strict On
Imports System.Globalization
Imports PublishingAssistant.Utilities
Imports Paratext.Data
Imports SIL.Scripture
Imports NetLoc

Namespace PublishingAssistant
Partial Public Class FrmJobSpecifications
    Inherits Form

    ''' <summary>
    ''' Checks the Basics tab. A field that fails to parse already carries the "Invalid
    ''' Measurement." mark set by ValidateField, so each Else branch only records the failure. Range
    ''' and zero tests run only after the text has parsed, because ConvertStringValueToUnits is
    ''' applied to that same text.
    ''' </summary>
    Private Function ValidateBasicTabValues() As Boolean
        Dim valuesHaveProblems As Boolean = False ' assume ok until proven otherwise

        If ValidateNonNegativeMeasurement(ppFontSize, TabPageBasics) Then
            ' Only the test against zero matters here, and zero stays zero whatever the units, so
            ' "0" is rejected while "10" passes.
            If UnitUtilities.ConvertStringValueToUnits(ppFontSize.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters) = 0 Then
                TabControlSpecs.SelectTab(TabPageBasics)
                ErrorProvider1.SetError(ppFontSize, Localizer.Str("Font size must be specified", "", "", ""))
                valuesHaveProblems = True
            End If
        Else
            valuesHaveProblems = True
        End If

        If ValidateNonNegativeMeasurement(ppSpacingInterline, TabPageBasics) Then
            If UnitUtilities.ConvertStringValueToUnits(ppSpacingInterline.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters) = 0 Then
                TabControlSpecs.SelectTab(TabPageBasics)
                ErrorProvider1.SetError(ppSpacingInterline, Localizer.Str("Line Spacing must be specified", "", "", ""))
                valuesHaveProblems = True
            End If
        Else
            valuesHaveProblems = True
        End If


        If ValidateNonNegativeMeasurement(ppPageWidth, TabPageBasics) Then
            ' Both unit arguments are millimetres here, while the font and spacing fields pass
            ' points first; every page size comparison below is made in millimetres.
            Dim pageWidth = UnitUtilities.ConvertStringValueToUnits(ppPageWidth.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)

            ' The lower limit depends on the selected books. It is 50mm if
            ' Canon.ScriptureBooks.IsSelected is true for any selected book number and 25mm
            ' otherwise. With no books selected it stays 0. Example: two books testing false and
            ' true give Max(25, 50) = 50, so a 45mm width fails. The upper limit is always 450mm.
            Dim minBookWidth As Double = 0.0
            For Each bookNumber In m_SelectedBooks.SelectedBookNumbers
                Dim testMinimum As Double = If(Canon.ScriptureBooks.IsSelected(bookNumber), 50, 25)
                minBookWidth = Math.Max(testMinimum, minBookWidth)
            Next

            If pageWidth < minBookWidth OrElse pageWidth > 450 Then
                TabControlSpecs.SelectTab(TabPageBasics)
                ' Invariant culture keeps the number in the message in a fixed format, for example
                ' "25", whatever the user's locale.
                ErrorProvider1.SetError(ppPageWidth, Localizer.Str(String.Format("Page Width must be between {0}mm and 450mm.", minBookWidth.ToString(CultureInfo.InvariantCulture)), "", "", ""))
                valuesHaveProblems = True
            Else
                ' The POD rule is tested only when the width is in range. ValidatePODSize judges
                ' the page size as a whole, so one failure can mark both the width and the height
                ' fields.
                If ppPOD.Text = "Yes" AndAlso Not ValidatePODSize() Then
                    TabControlSpecs.SelectTab(TabPageBasics)
                    ErrorProvider1.SetError(ppPageWidth, Localizer.Str("For a POD job, the page size needs to be from a select list. Run ""Tools > Adjust job for POD..."".", "", "", ""))
                    valuesHaveProblems = True
                End If
            End If
        Else
            valuesHaveProblems = True
        End If

        If ValidateNonNegativeMeasurement(ppPageHeight, TabPageBasics) Then
            Dim pageHeight = UnitUtilities.ConvertStringValueToUnits(ppPageHeight.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
            ' Unlike the width, the height limits are fixed at 50mm and 450mm whatever books are
            ' selected.
            If pageHeight < 50 OrElse pageHeight > 450 Then
                TabControlSpecs.SelectTab(TabPageBasics)
                ErrorProvider1.SetError(ppPageHeight, Localizer.Str("Page Height must be between 50mm and 450mm.", "", "", ""))
                valuesHaveProblems = True
            Else
                If ppPOD.Text = "Yes" AndAlso Not ValidatePODSize() Then
                    TabControlSpecs.SelectTab(TabPageBasics)
                    ErrorProvider1.SetError(ppPageHeight, Localizer.Str("For a POD job, the page size needs to be from a select list. Run ""Tools > Adjust job for POD..."".", "", "", ""))
                    valuesHaveProblems = True
                End If
            End If
        Else
            valuesHaveProblems = True
        End If

        ' Top margin must be larger than Font and Spacing
        If ValidateNonNegativeMeasurement(ppMarginTop, TabPageBasics) Then
            ' Leading and font size are converted from points to millimetres before being compared
            ' with the margin. Example: a 10pt font is about 3.53mm and 12pt leading about 4.23mm.
            ' The top margin must then be at least 4.23mm, and at least 8.47mm when the top edge
            ' space is negative.
            Dim marginTop = UnitUtilities.ConvertStringValueToUnits(ppMarginTop.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
            Dim leading = UnitUtilities.ConvertStringValueToUnits(ppSpacingInterline.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters)
            Dim fontSize = UnitUtilities.ConvertStringValueToUnits(ppFontSize.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters)
            ' If GetTopEdgeSpace throws, topEdgeSpace stays 0. That is not below zero, so the
            ' header room test is skipped until the running head position becomes valid.
            Dim topEdgeSpace As Double = 0
            Try
                topEdgeSpace = GetTopEdgeSpace() ' This will raise an ArgumentException if the running head position is not yet valid
            Catch ex As ArgumentException
                ' do nothing
            End Try

            ' The conditions are tried in order and only the first one that fails is reported on
            ' ppMarginTop.
            If marginTop = 0 Then
                TabControlSpecs.SelectTab(TabPageBasics)
                ErrorProvider1.SetError(ppMarginTop, Localizer.Str("The page Top Margin must be specified.", "", "", ""))
                valuesHaveProblems = True
            ElseIf marginTop < Math.Max(leading, fontSize) Then
                TabControlSpecs.SelectTab(TabPageBasics)
                ErrorProvider1.SetError(ppMarginTop, Localizer.Str("The page Top Margin must be larger than the font and line spacing.", "", "", ""))
                valuesHaveProblems = True
            ElseIf topEdgeSpace < 0 AndAlso marginTop < 2.0 * Math.Max(leading, fontSize) Then
                TabControlSpecs.SelectTab(TabPageBasics)
                ErrorProvider1.SetError(ppMarginTop, Localizer.Str("The top margin needs to be larger to allow for the headers and white space.", "", "", ""))
                valuesHaveProblems = True
            ' The POD rules read the running head position too, so they also wait until it is valid.
            ElseIf ppPOD.Text = "Yes" AndAlso ParseUtilities.ValidateNonNegativeMeasurement(ppRunningHeaderSpaceBelow.Text) AndAlso Not ValidatePODTopMargin() Then
                TabControlSpecs.SelectTab(TabPageBasics)
                ErrorProvider1.SetError(ppMarginTop, Localizer.Str("For a POD job, there needs to be more white space at the top of the page. Run ""Tools > Adjust job for POD..."".", "", "", ""))
                valuesHaveProblems = True
            End If
        Else
            valuesHaveProblems = True
        End If

        If ValidateNonNegativeMeasurement(ppMarginBottom, TabPageBasics) Then
            If UnitUtilities.ConvertStringValueToUnits(ppMarginBottom.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) = 0 Then
                TabControlSpecs.SelectTab(TabPageBasics)
                ErrorProvider1.SetError(ppMarginBottom, Localizer.Str("Page Margin Bottom must be specified", "", "", ""))
                valuesHaveProblems = True
            ElseIf ppPOD.Text = "Yes" AndAlso (Not ShowingFooter() OrElse ParseUtilities.ValidateNonNegativeMeasurement(ppRunningHeaderSpaceBelow.Text)) AndAlso Not ValidatePODBottomMargin() Then
                TabControlSpecs.SelectTab(TabPageBasics)
                ErrorProvider1.SetError(ppMarginBottom, Localizer.Str("For a POD job, there needs to be more white space at the bottom of the page. Run ""Tools > Adjust job for POD..."".", "", "", ""))
                valuesHaveProblems = True
            End If
        Else
            valuesHaveProblems = True
        End If

        ' The inside and outside margins follow the bottom margin's pattern. Zero is rejected
        ' first, and the POD rule is applied only when ppPOD reads "Yes".
        If ValidateNonNegativeMeasurement(ppMarginInside, TabPageBasics) Then
            If UnitUtilities.ConvertStringValueToUnits(ppMarginInside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) = 0 Then
                TabControlSpecs.SelectTab(TabPageBasics)
                ErrorProvider1.SetError(ppMarginInside, Localizer.Str("Page Margin Inside must be specified", "", "", ""))
                valuesHaveProblems = True
            ElseIf ppPOD.Text = "Yes" AndAlso Not ValidatePODInsideMargin() Then
                TabControlSpecs.SelectTab(TabPageBasics)
                ErrorProvider1.SetError(ppMarginInside, Localizer.Str("For a POD job, there needs to be more white space at the side of the page. Run ""Tools > Adjust job for POD..."".", "", "", ""))
                valuesHaveProblems = True
            End If
        Else
            valuesHaveProblems = True
        End If

        If ValidateNonNegativeMeasurement(ppMarginOutside, TabPageBasics) Then
            If UnitUtilities.ConvertStringValueToUnits(ppMarginOutside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) = 0 Then
                TabControlSpecs.SelectTab(TabPageBasics)
                ErrorProvider1.SetError(ppMarginOutside, Localizer.Str("Page Margin Outside must be specified", "", "", ""))
                valuesHaveProblems = True
            ElseIf ppPOD.Text = "Yes" AndAlso Not ValidatePODOutsideMargin() Then
                TabControlSpecs.SelectTab(TabPageBasics)
                ErrorProvider1.SetError(ppMarginOutside, Localizer.Str("For a POD job, there needs to be more white space at the side of the page. Run ""Tools > Adjust job for POD..."".", "", "", ""))
                valuesHaveProblems = True
            End If
        Else
            valuesHaveProblems = True
        End If

        ' The gutter must be non-negative. The two rule offsets use ValidateMeasurement, so
        ' negative offsets are accepted.
        If Not ValidateNonNegativeMeasurement(ppColumnGutter, TabPageBasics) Then valuesHaveProblems = True
        If Not ValidateMeasurement(ppColumnGutterRuleTopOffset, TabPageBasics) Then valuesHaveProblems = True
        If Not ValidateMeasurement(ppColumnGutterRuleBottomOffset, TabPageBasics) Then valuesHaveProblems = True

        ' Any region other than "Middle East" rejects a right-to-left main project. Because of the
        ' ElseIf, the diglot secondary project is looked at only when the main project is
        ' left-to-right. Both errors are placed on ppIDVersionRegion.
        If ppIDVersionRegion.Text <> "Middle East" Then
            If m_ScrText.Language.RightToLeft Then
                TabControlSpecs.SelectTab(TabPageBasics)
                ErrorProvider1.SetError(ppIDVersionRegion, Localizer.Str("You must use InDesign Middle East to typeset a RTL project.", "", "", ""))
                valuesHaveProblems = True
            ElseIf ppDiglot.Text = "Yes" Then
                ' If Find returns Nothing for the name taken from the combo text, this direction
                ' check is skipped and no error is set.
                Dim DiglotProject2ScrText = ScrTextCollection.Find(Paratext.Base.ParatextUtils.GetNameFromProjectCombo(ppDiglotSecondaryProject.Text), False, False)
                If Not IsNothing(DiglotProject2ScrText) Then
                    If DiglotProject2ScrText.Language.RightToLeft Then
                        TabControlSpecs.SelectTab(TabPageBasics)
                        ErrorProvider1.SetError(ppIDVersionRegion, Localizer.Str("You must use InDesign Middle East to typeset a diglot using a RTL project.", "", "", ""))
                        valuesHaveProblems = True
                    End If
                End If
            End If
        End If
        Return Not valuesHaveProblems
    End Function

    ''' <summary>
    ''' Checks the four centred chapter title fields on TabPageChapterVerse. Only parsing is tested,
    ''' so zero values are accepted.
    ''' </summary>
    Private Function ValidateCVTabValues() As Boolean
        Dim valuesHaveProblems As Boolean = False ' assume ok until proven otherwise

        If Not ValidateNonNegativeMeasurement(ppFontTitleCenteredChapterSize, TabPageChapterVerse) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppSpacingTitleCenteredChapterInterline, TabPageChapterVerse) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppSpacingTitleCenteredChapterMarginTop, TabPageChapterVerse) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppSpacingTitleCenteredChapterMarginBottom, TabPageChapterVerse) Then valuesHaveProblems = True

        Return Not valuesHaveProblems
    End Function

    ''' <summary>
    ''' Covers the main title size and five fields each for section, major section and subsection
    ''' headings. Every line runs even after a failure, so each bad field is marked, and zero passes
    ''' everywhere.
    ''' </summary>
    Private Function ValidateHeadingsTabValues() As Boolean
        Dim valuesHaveProblems As Boolean = False ' assume ok until proven otherwise

        If Not ValidateNonNegativeMeasurement(ppTitleMainSize, TabPageHeadings) Then valuesHaveProblems = True
        ' Section
        If Not ValidateNonNegativeMeasurement(ppFontTitleSectionSize, TabPageHeadings) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppSpacingTitleSectionInterline, TabPageHeadings) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppSpacingTitleSectionMarginTop, TabPageHeadings) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppSpacingTitleSectionMarginBottom, TabPageHeadings) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppFontTitleSectionReferenceSize, TabPageHeadings) Then valuesHaveProblems = True
        ' Major Section
        If Not ValidateNonNegativeMeasurement(ppFontTitleMajorSectionSize, TabPageHeadings) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppSpacingTitleMajorSectionInterline, TabPageHeadings) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppSpacingTitleMajorSectionMarginTop, TabPageHeadings) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppSpacingTitleMajorSectionMarginBottom, TabPageHeadings) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppFontTitleMajorSectionReferenceSize, TabPageHeadings) Then valuesHaveProblems = True
        ' SubSection
        If Not ValidateNonNegativeMeasurement(ppFontTitleSubSectionSize, TabPageHeadings) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppSpacingTitleSubSectionInterline, TabPageHeadings) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppSpacingTitleSubSectionMarginTop, TabPageHeadings) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppSpacingTitleSubSectionMarginBottom, TabPageHeadings) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppFontTitleSubSectionReferenceSize, TabPageHeadings) Then valuesHaveProblems = True

        Return Not valuesHaveProblems
    End Function

    ''' <summary>
    ''' The parse test runs even on disabled controls, so bad text in a disabled field still fails.
    ''' The zero test applies only while the control is enabled.
    ''' </summary>
    Private Function ValidateFootnotesTabValues() As Boolean
        Dim valuesHaveProblems As Boolean = False ' assume ok until proven otherwise
        If ValidateNonNegativeMeasurement(ppFontSizeNotes, TabPageFootNotes) Then
            If ppFontSizeNotes.Enabled Then
                If UnitUtilities.ConvertStringValueToUnits(ppFontSizeNotes.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters) = 0 Then
                    TabControlSpecs.SelectTab(TabPageFootNotes)
                    ErrorProvider1.SetError(ppFontSizeNotes, Localizer.Str("Font size must be specified", "", "", ""))
                    valuesHaveProblems = True
                End If
            End If
        Else
            valuesHaveProblems = True
        End If

        If ValidateNonNegativeMeasurement(ppSpacingInterlineNotes, TabPageFootNotes) Then
            If ppSpacingInterlineNotes.Enabled Then
                If UnitUtilities.ConvertStringValueToUnits(ppSpacingInterlineNotes.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters) = 0 Then
                    TabControlSpecs.SelectTab(TabPageFootNotes)
                    ErrorProvider1.SetError(ppSpacingInterlineNotes, Localizer.Str("Line Spacing must be specified", "", "", ""))
                    valuesHaveProblems = True
                End If
            End If
        Else
            valuesHaveProblems = True
        End If

        If ValidateNonNegativeMeasurement(ppNoteFrameGutterWidth, TabPageFootNotes) Then
            If ppNoteFrameGutterWidth.Enabled Then
                ' The gutter width defaults to millimetres, whereas the note font size and spacing
                ' above default to points.
                If UnitUtilities.ConvertStringValueToUnits(ppNoteFrameGutterWidth.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) = 0 Then
                    TabControlSpecs.SelectTab(TabPageFootNotes)
                    ErrorProvider1.SetError(ppNoteFrameGutterWidth, Localizer.Str("Gutter width must be specified", "", "", ""))
                    valuesHaveProblems = True
                End If
            End If
        Else
            valuesHaveProblems = True
        End If

        ' Index 0 on either combo exempts the pair, as does a hidden extended-note combo.
        ' Otherwise the indexes must match: 2 and 2 pass, 1 and 3 fail, 0 and 3 pass.
        If ppEFnoteNumbering.SelectedIndex <> 0 AndAlso ppFnoteNumbering.SelectedIndex <> 0 AndAlso
            ppEFnoteNumbering.Visible AndAlso ppEFnoteNumbering.SelectedIndex <> ppFnoteNumbering.SelectedIndex Then
            TabControlSpecs.SelectTab(TabPageFootNotes)
            ErrorProvider1.SetError(ppEFnoteNumbering, Localizer.Str("If both footnotes and extended footnotes are restarting the caller sequence they must both use the same sequence.", "", "", ""))
            valuesHaveProblems = True
        End If

        Return Not valuesHaveProblems
    End Function

    ''' <summary>
    ''' Each spacing kind has a desired, a minimum and a maximum field. Word and glyph scale values
    ''' must be non-negative percentages, while letter spacing allows negative ones. The minimum
    ''' must not exceed the desired value and the maximum must not fall below it.
    ''' </summary>
    Private Function ValidateTextSpacingTabValues() As Boolean
        Dim valuesHaveProblems As Boolean = False ' assume ok until proven otherwise

        If ValidateNonNegativePercentage(ppSpacingWordBasic, TabPageTextSpacing) Then
            ' ValidateWordSpacingDesired may mark the squash or stretch field, not the basic one,
            ' because the min and max helpers always mark the outer field of the pair.
            If Not ValidateWordSpacingDesired() Then valuesHaveProblems = True
        Else
            valuesHaveProblems = True
        End If

        ' The squash field's parse check clears any mark the desired check just set on it, and
        ' ValidateWordSpacingMin then sets it again if the order is still wrong. Keeping the parse
        ' call before the order call keeps that mark. The same holds for each pair below.
        If ValidateNonNegativePercentage(ppSpacingWordSquash, TabPageTextSpacing) Then
            If Not ValidateWordSpacingMin() Then valuesHaveProblems = True
        Else
            valuesHaveProblems = True
        End If

        If ValidateNonNegativePercentage(ppSpacingWordStretch, TabPageTextSpacing) Then
            If Not ValidateWordSpacingMax() Then valuesHaveProblems = True
        Else
            valuesHaveProblems = True
        End If

        ' Letter spacing uses ValidatePercentage, so a value such as "-5%" is allowed.
        If ValidatePercentage(ppSpacingLetterBasic, TabPageTextSpacing) Then
            If Not ValidateLetterSpacingDesired() Then valuesHaveProblems = True
        Else
            valuesHaveProblems = True
        End If

        If ValidatePercentage(ppSpacingLetterSquash, TabPageTextSpacing) Then
            If Not ValidateLetterSpacingMin() Then valuesHaveProblems = True
        Else
            valuesHaveProblems = True
        End If


        If ValidatePercentage(ppSpacingLetterStretch, TabPageTextSpacing) Then
            If Not ValidateLetterSpacingMax() Then valuesHaveProblems = True
        Else
            valuesHaveProblems = True
        End If

        If ValidateNonNegativePercentage(ppSpacingGlyphScaleBasic, TabPageTextSpacing) Then
            If Not ValidateGlyphScalingDesired() Then valuesHaveProblems = True
        Else
            valuesHaveProblems = True
        End If

        If ValidateNonNegativePercentage(ppSpacingGlyphScaleSquash, TabPageTextSpacing) Then
            If Not ValidateGlyphScalingMin() Then valuesHaveProblems = True
        Else
            valuesHaveProblems = True
        End If

        If ValidateNonNegativePercentage(ppSpacingGlyphScaleStretch, TabPageTextSpacing) Then
            If Not ValidateGlyphScalingMax() Then valuesHaveProblems = True
        Else
            valuesHaveProblems = True
        End If

        ' The hyphenation zone is checked only when hyphenation is on, that is when the combo
        ' index is above 0.
        If ppHyphenation.SelectedIndex > 0 Then
            If Not ValidateNonNegativeMeasurement(ppHyphenationZone, TabPageTextSpacing) Then valuesHaveProblems = True
        End If


        If Not Me.Job Is Nothing Then
            ' The prompt appears only with hyphenation off, a composer whose name starts with one
            ' of the two prefixes, and at least one of the three fields not matching 25/15/15.
            If ppHyphenation.SelectedIndex = 0 Then
                ' Hyphenation is OFF. Test the composer selection.
                If ppNRComposer.SelectedItem.ToString.StartsWith("Adobe World-Ready") OrElse ppNRComposer.SelectedItem.ToString.StartsWith("Adobe Paragraph") Then
                    ' And the Hyphenation values are not the defaults
                    If Not (ppHyphenateWordsWithAtLeast.Text = "25" AndAlso ppHyphenateAfterFirst.Text = "15") OrElse ppHyphenateBeforeLast.Text <> "15" Then
                        ' And we have not already saved the respone for this Job...
                        Dim savedResponse As String = Job.JobSpecs.GetValue("Hyphenation25-15-15")
                        ' The response starts as No, so nothing changes unless Yes or Cancel is
                        ' chosen. An empty stored value for the "Hyphenation25-15-15" key means no
                        ' answer has been remembered for this job.
                        Dim response = System.Windows.Forms.DialogResult.No
                        If savedResponse = "" Then
                            ' we have not asked this Job, so advise and get a response.
                            Using warningForm = New PAForms.WarningForm
                                warningForm.SetStrings(Localizer.Str("You have selected no hyphenation. To help prevent unexpected word breaks, Publishing Assistant recommends setting ""Words with a least"" to 25, ""After first"" to 15, and ""Before last"" to 15. Would you like Publishing Assistant to change these values for you?", "", "", ""),
                                                       "You have selected no hyphenation. To help prevent unexpected word breaks, Publishing Assistant recommends setting ""Words with a least"" to 25, ""After first"" to 15, and ""Before last"" to 15. Would you like Publishing Assistant to change these values for you?",
                                                       Localizer.Str("Hyphenation", "", "", ""), True, Localizer.Str("Do not ask me again for this job.", "", "", ""), "")
                                warningForm.TestableShowDialog()
                                response = warningForm.UserResponse
                                ' A Cancel is never stored, so the question returns next time.
                                ' "Yes" or "No" is written and SaveIni persists it at once. Any
                                ' stored value other than "Yes" is replayed as No.
                                If warningForm.DoNotTellAgain AndAlso Not response = DialogResult.Cancel Then
                                    ' remember the response in the Job.
                                    Job.JobSpecs.SetValue("Hyphenation25-15-15", IIf(response = DialogResult.Yes, "Yes", "No").ToString)
                                    Job.JobSpecs.SaveIni()
                                End If
                            End Using
                        Else
                            ' we have asked this question already, so respond the same again by coverting to a dialogResult
                            response = CType(IIf(savedResponse = "Yes", System.Windows.Forms.DialogResult.Yes, System.Windows.Forms.DialogResult.No), System.Windows.Forms.DialogResult)
                        End If
                        ' Only Cancel fails the tab. Yes rewrites the three fields in place, and
                        ' No leaves them as they are.
                        If response = DialogResult.Cancel Then
                            valuesHaveProblems = True
                        ElseIf response = DialogResult.Yes Then
                            ' restore the default hyphenation values
                            ppHyphenateWordsWithAtLeast.Text = "25"
                            ppHyphenateAfterFirst.Text = "15"
                            ppHyphenateBeforeLast.Text = "15"
                        End If
                    End If
                End If
            End If
        End If

        Return Not valuesHaveProblems
    End Function

    ''' <summary>
    ''' The tab is skipped entirely when ShowingHeaderOrFooter is false, so none of its fields can
    ''' block the job in that case.
    ''' </summary>
    Private Function ValidateHeaderFooterTabValues() As Boolean
        If Not ShowingHeaderOrFooter() Then Return True

        Dim valuesHaveProblems As Boolean = False ' assume ok until proven otherwise

        If ValidateNonNegativeMeasurement(ppFontRunningHeaderSize, TabPageHeadersFooters) Then
            If Not String.IsNullOrWhiteSpace(ppFontRunningHeaderSize.Text) Then
                ' Both unit arguments are points. An empty size passes, a size of exactly 2
                ' passes, and only values below 2 are rejected.
                If UnitUtilities.ConvertStringValueToUnits(ppFontRunningHeaderSize.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuPoints) < 2 Then
                    TabControlSpecs.SelectTab(TabPageHeadersFooters)
                    ErrorProvider1.SetError(ppFontRunningHeaderSize, Localizer.Str("Font size must either be empty or be greater than 2 pts.", "", "", ""))
                    valuesHaveProblems = True
                End If
            End If
        Else
            valuesHaveProblems = True
        End If

        If ValidateNonNegativeMeasurement(ppRunningHeaderSpaceBelow, TabPageHeadersFooters) Then
            Dim marginTop = UnitUtilities.ConvertStringValueToUnits(ppMarginTop.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
            Dim leading = UnitUtilities.ConvertStringValueToUnits(ppSpacingInterline.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters)
            Dim fontSize = UnitUtilities.ConvertStringValueToUnits(ppFontSize.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters)
            ' The call comes only after ppRunningHeaderSpaceBelow has parsed. The margin, leading
            ' and font size values are read only to fill in the message.
            Dim topEdgeSpace = GetTopEdgeSpace()

            If topEdgeSpace < 0 Then
                TabControlSpecs.SelectTab(TabPageHeadersFooters)
                ' Invariant culture formats the three millimetre values in the message the same
                ' way for every locale.
                ErrorProvider1.SetError(ppRunningHeaderSpaceBelow, String.Format(CultureInfo.InvariantCulture, Localizer.Str("The space between the header and text must be less than the top margin ({0} mm) less the leading ({1} mm) or font size ({2} mm).", "", "", ""), marginTop, leading, fontSize))
                valuesHaveProblems = True
            End If
        Else
            valuesHaveProblems = True
        End If
        ' The separator is required only while its control is enabled, and text made only of
        ' spaces counts as empty.
        If ppRunningHeaderChapterVerseSeparator.Enabled Then
            If ppRunningHeaderChapterVerseSeparator.Text.Trim = "" Then
                TabControlSpecs.SelectTab(TabPageHeadersFooters)
                ErrorProvider1.SetError(ppRunningHeaderChapterVerseSeparator, Localizer.Str("Cannot be empty.", "", "", ""))
                valuesHaveProblems = True
            End If
        End If

        Return Not valuesHaveProblems
    End Function

    ''' <summary>
    ''' Checks only that the table spacing and marginal verse offset fields parse as non-negative
    ''' measurements.
    ''' </summary>
    Private Function ValidateOtherTabValues() As Boolean
        Dim valuesHaveProblems As Boolean = False ' assume ok until proven otherwise
        If Not ValidateNonNegativeMeasurement(ppTableSpaceBefore, TabPageOther) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppTableSpaceAfter, TabPageOther) Then valuesHaveProblems = True
        If Not ValidateNonNegativeMeasurement(ppMarginalVersesOffset, TabPageOther) Then valuesHaveProblems = True
        Return Not valuesHaveProblems
    End Function

    ''' <summary>
    ''' Derives which binding directions are allowed from the main project's direction, then lets
    ''' the diglot secondary project remove the other one. Example: a left-to-right main project
    ''' with a right-to-left secondary project clears both flags, so neither binding check below can
    ''' fail.
    ''' </summary>
    Private Function ValidateLayoutTabValues() As Boolean
        Dim valuesHaveProblems As Boolean = False ' assume ok until proven otherwise
        Dim rightToLeftBindingAllowed As Boolean = True
        Dim leftToRightBindingAllowed As Boolean = True
        If m_ScrText.Language.RightToLeft Then
            leftToRightBindingAllowed = False
        Else
            rightToLeftBindingAllowed = False
        End If

        If ppDiglot.Text = "Yes" Then
            If ppDiglotSecondaryProject.Text = "" Then
                TabControlSpecs.SelectTab(TabPageLayout)
                ErrorProvider1.SetError(ppDiglotSecondaryProject, Localizer.Str("No Secondary Project Selected", "", "", ""))
                valuesHaveProblems = True
            ElseIf (ppDiglotSecondaryProjectJob.Text = "" OrElse ppDiglotSecondaryProjectJob.Text = "None") OrElse
                   ppDiglotSecondaryProjectJob.Text.StartsWith("==============") Then
                TabControlSpecs.SelectTab(TabPageLayout)
                ErrorProvider1.SetError(ppDiglotSecondaryProjectJob, Localizer.Str("No Secondary Project Job Selected", "", "", ""))
                valuesHaveProblems = True
            Else
                ' Reached only when both the project and the job combos hold a real choice. The
                ' secondary project's direction then narrows the allowed bindings.
                Dim DiglotProject2ScrText = ScrTextCollection.Get(Paratext.Base.ParatextUtils.GetNameFromProjectCombo(ppDiglotSecondaryProject.Text), False, False)
                If DiglotProject2ScrText.Language.RightToLeft Then leftToRightBindingAllowed = False Else rightToLeftBindingAllowed = False
            End If
            ' The column width may be a measurement or a percentage. Empty or "0" becomes "50%"
            ' and passes. A percentage must lie from 10 to 90. An absolute width must be at least
            ' 25mm and leave 25mm beside it. Example: page 148, inside 15, outside 12, gutter 4
            ' gives a maximum of 148 − 15 − 12 − 4 − 25 = 92mm.
            If ValidateMeasurementOrPercentage(ppDiglotSecondaryProjectColWidth, TabPageLayout) Then
                If ppDiglotSecondaryProjectColWidth.Text = "" OrElse ppDiglotSecondaryProjectColWidth.Text = "0" Then
                    ppDiglotSecondaryProjectColWidth.Text = "50%"
                ElseIf ppDiglotSecondaryProjectColWidth.Text.Contains("%") AndAlso
                        (ParseUtilities.ParseDoublePercent(ppDiglotSecondaryProjectColWidth.Text) < 10 OrElse ParseUtilities.ParseDoublePercent(ppDiglotSecondaryProjectColWidth.Text) > 90) Then
                    TabControlSpecs.SelectTab(TabPageLayout)
                    ErrorProvider1.SetError(ppDiglotSecondaryProjectColWidth, Localizer.Str("Column Width value appears unreasonable. This is usually about 50%.", "", "", ""))
                    valuesHaveProblems = True
                ElseIf Not ppDiglotSecondaryProjectColWidth.Text.Contains("%") AndAlso
                    (UnitUtilities.ConvertStringValueToUnits(ppDiglotSecondaryProjectColWidth.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) < 25 OrElse
                    (UnitUtilities.ConvertStringValueToUnits(ppDiglotSecondaryProjectColWidth.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) >
                    UnitUtilities.ConvertStringValueToUnits(ppPageWidth.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) -
                    UnitUtilities.ConvertStringValueToUnits(ppMarginInside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) -
                    UnitUtilities.ConvertStringValueToUnits(ppMarginOutside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) -
                    UnitUtilities.ConvertStringValueToUnits(ppColumnGutter.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) - 25)) Then
                    TabControlSpecs.SelectTab(TabPageLayout)
                    ErrorProvider1.SetError(ppDiglotSecondaryProjectColWidth, Localizer.Str("Column Width value appears unreasonable. This is usually about 50%.", "", "", ""))
                    valuesHaveProblems = True
                End If
            Else
                valuesHaveProblems = True
            End If
        End If
        ' Horizontal scaling is checked only when the region text begins with "CJK".
        If ppIDVersionRegion.Text.StartsWith("CJK") Then
            If Not ValidateNonNegativePercentage(ppHorizontalScaling, TabPageLayout) Then valuesHaveProblems = True
        End If

        If Not ValidateNonNegativeMeasurement(ppImageToCaptionSpace, TabPageLayout) Then valuesHaveProblems = True

        ' The binding rules run only when nothing else on this tab failed and the region starts
        ' with "Middle". The binding text must start with "Right" or "Left" to match the allowed
        ' direction. Otherwise the Else branch puts the explanatory tooltip on the Middle East
        ' group box.
        If Not valuesHaveProblems AndAlso ppIDVersionRegion.Text.StartsWith("Middle") Then
            If rightToLeftBindingAllowed Then
                If Not ppPageBinding.Text.StartsWith("Right") Then
                    TabControlSpecs.SelectTab(TabPageLayout)
                    ErrorProvider1.SetError(ppPageBinding, Localizer.Str("The Scripture is Right to Left so you should specify Right to Left binding.", "", "", ""))
                    ToolTip1.SetToolTip(GroupBoxInDesign_Middle_East, Nothing)
                    valuesHaveProblems = True
                End If
            End If

            If leftToRightBindingAllowed Then
                If Not ppPageBinding.Text.StartsWith("Left") Then
                    TabControlSpecs.SelectTab(TabPageLayout)
                    ErrorProvider1.SetError(ppPageBinding, Localizer.Str("The Scripture is Left to Right so you should specify Left to Right binding.", "", "", ""))
                    ToolTip1.SetToolTip(GroupBoxInDesign_Middle_East, Nothing)
                    valuesHaveProblems = True
                End If
            End If
        Else
            ToolTip1.SetToolTip(GroupBoxInDesign_Middle_East, Localizer.Str("Enabled only when InDesign Middle East is selected from the InDesign Version menus at the top of this form.", "", "", ""))
        End If

        Return Not valuesHaveProblems
    End Function
    Private Function ValidateAlignmentHelperTabValues() As Boolean
        ' Every field is checked, so that each bad one gets its own error mark.
        Dim valid As Boolean = ValidateNonNegativeMeasurement(ppTTMMarginToTopOfHeaderOffset, TabPageCalculateTopMargin)
        ' And, unlike AndAlso, evaluates both sides. With the call on the left, each validator
        ' still runs after valid has become False, so each bad field is marked.
        valid = ValidateNonNegativeMeasurementOrEm(ppTTMEffectiveHeaderHeight, TabPageAlignmentHelper) And valid
        valid = ValidateMeasurement(ppBISFootnoteBaselineOffset, TabPageAlignmentHelper) And valid
        valid = ValidateNonNegativeMeasurementOrEm(ppASHDescenderPadding, TabPageAlignmentSettingsHelper) And valid
        Return ValidateNonNegativePercentage(ppASHNotePercentage, TabPageAlignmentSettingsHelper) And valid
    End Function

    ''' <summary>
    ''' A custom layout needs its page layout, which the layout editor keeps in the job folder.
    ''' </summary>
    Private Function ValidateSB() As Boolean
        ' Passes when the study Bible option is not "Yes", when no job is loaded, or when
        ' StudyBibleLayout.xml exists in the job folder. Otherwise the mark goes on the edit
        ' button, since there is no text field to mark.
        If ppStudyBible.Text <> "Yes" OrElse m_Job Is Nothing OrElse IO.File.Exists(IO.Path.Combine(m_Job.JobPath, "StudyBibleLayout.xml")) Then Return True
        TabControlSpecs.SelectTab(TabPageCustomLayout)
        ErrorProvider1.SetError(ButtonEditSbLayout, Localizer.Str("You must edit the study Bible page layout before typesetting a custom layout.", "", "", ""))
        Return False
    End Function

    ''' <summary>
    ''' AndAlso skips the maximum test once the minimum fails, so only one error is set per call.
    ''' </summary>
    Private Function ValidateWordSpacingDesired() As Boolean
        Return ValidateWordSpacingMin() AndAlso ValidateWordSpacingMax()
    End Function

    Private Function ValidateWordSpacingMin() As Boolean
        Return ValidateSpacingMinimum(ppSpacingWordSquash, ppSpacingWordBasic, "Word")
    End Function

    Private Function ValidateWordSpacingMax() As Boolean
        Return ValidateSpacingMaximum(ppSpacingWordBasic, ppSpacingWordStretch, "Word")
    End Function

    Private Function ValidateLetterSpacingDesired() As Boolean
        Return ValidateLetterSpacingMin() AndAlso ValidateLetterSpacingMax()
    End Function

    Private Function ValidateLetterSpacingMin() As Boolean
        Return ValidateSpacingMinimum(ppSpacingLetterSquash, ppSpacingLetterBasic, "Letter")
    End Function

    Private Function ValidateLetterSpacingMax() As Boolean
        Return ValidateSpacingMaximum(ppSpacingLetterBasic, ppSpacingLetterStretch, "Letter")
    End Function

    Private Function ValidateGlyphScalingDesired() As Boolean
        Return ValidateGlyphScalingMin() AndAlso ValidateGlyphScalingMax()
    End Function

    Private Function ValidateGlyphScalingMin() As Boolean
        Return ValidateSpacingMinimum(ppSpacingGlyphScaleSquash, ppSpacingGlyphScaleBasic, "GlyphScale")
    End Function

    Private Function ValidateGlyphScalingMax() As Boolean
        Return ValidateSpacingMaximum(ppSpacingGlyphScaleBasic, ppSpacingGlyphScaleStretch, "GlyphScale")
    End Function

    ''' <summary>
    ''' The minimum (squash) of a spacing may not exceed its desired value; the minimum is marked.
    ''' </summary>
    Private Function ValidateSpacingMinimum(minimum As TextBox, desired As TextBox, spacingName As String) As Boolean
        ' Percent signs are removed before parsing, so "80%" and "80" compare alike. Equal values
        ' pass. Example: a minimum of 80 with a desired value of 100 passes, while 110 fails and
        ' marks the minimum field. Both {0} slots take the spacing name.
        Return ValidateField(minimum, TabPageTextSpacing, Function(v) ParseUtilities.SafeParseDouble(v.Replace("%", "")) <= ParseUtilities.SafeParseDouble(desired.Text.Replace("%", "")),
                             String.Format(Localizer.Str("The {0} spacing minimum must be less than the desired {0} spacing."), spacingName))
    End Function

    ''' <summary>
    ''' The maximum (stretch) of a spacing may not be below its desired value; the maximum is marked.
    ''' </summary>
    Private Function ValidateSpacingMaximum(desired As TextBox, maximum As TextBox, spacingName As String) As Boolean
        ' This mirrors the minimum check. The stretch value must be at least the desired value,
        ' equal values pass, and the maximum field carries the mark.
        Return ValidateField(maximum, TabPageTextSpacing, Function(v) ParseUtilities.SafeParseDouble(v.Replace("%", "")) >= ParseUtilities.SafeParseDouble(desired.Text.Replace("%", "")),
                             String.Format(Localizer.Str("The {0} spacing maximum must be greater than the desired {0} spacing."), spacingName))
    End Function

    ''' <summary>
    ''' These wrappers differ only in the ParseUtilities predicate and the message they hand to
    ''' ValidateField. The sender must be a Control, because ValidateField casts it.
    ''' </summary>
    Private Function ValidateNonNegativeMeasurement(sender As Object, tab As TabPage) As Boolean
        Return ValidateField(sender, tab, Function(v) ParseUtilities.ValidateNonNegativeMeasurement(v), Localizer.Str("Invalid Measurement."))
    End Function

    Private Function ValidateMeasurement(sender As Object, tab As TabPage) As Boolean
        Return ValidateField(sender, tab, Function(v) ParseUtilities.ValidateMeasurement(v), Localizer.Str("Invalid Measurement."))
    End Function

    Private Function ValidateNonNegativeMeasurementOrEm(sender As Object, tab As TabPage) As Boolean
        Return ValidateField(sender, tab, Function(v) ParseUtilities.ValidateNonNegativeMeasurementOrEm(v), Localizer.Str("Invalid Measurement."))
    End Function

    Private Function ValidateMeasurementOrPercentage(sender As Object, tab As TabPage) As Boolean
        ' The predicate is the non-negative variant, so a negative width or percentage fails here.
        Return ValidateField(sender, tab, Function(v) ParseUtilities.ValidateNonNegativeMeasurementOrPct(v), Localizer.Str("Invalid Measurement."))
    End Function

    Private Function ValidateNonNegativePercentage(sender As Object, tab As TabPage) As Boolean
        Return ValidateField(sender, tab, Function(v) ParseUtilities.ValidateNonNegativeDoublePercent(v), Localizer.Str("Invalid Percentage."))
    End Function

    Private Function ValidatePercentage(sender As Object, tab As TabPage) As Boolean
        Return ValidateField(sender, tab, Function(v) ParseUtilities.ValidateDoublePercent(v), Localizer.Str("Invalid Percentage."))
    End Function

    ''' <summary>
    ''' Checks the text of a field. A bad value is marked on the field and its tab is brought
    ''' forward; a good one clears the field's mark.
    ''' </summary>
    Private Function ValidateField(sender As Object, tab As TabPage, isValid As Func(Of String, Boolean), errorText As String) As Boolean
        ' DirectCast throws if sender is not a Control.
        Dim field = DirectCast(sender, Control)
        ' Success clears only this field's mark and leaves the selected tab unchanged.
        If isValid(field.Text) Then
            ErrorProvider1.SetError(field, "")
            Return True
        End If
        ' A tab page of the alignment tools lies in a tab control of its own.
        Do While tab IsNot Nothing
            ' Each pass selects the page in its parent TabControl, then moves to the page that
            ' encloses that control, stopping when ContainingTab returns Nothing. Example: a page
            ' in an inner tab control on an outer page is selected first, and the outer page
            ' second. A Nothing tab selects nothing but still marks the field.
            DirectCast(tab.Parent, TabControl).SelectedTab = tab
            tab = ContainingTab(tab.Parent)
        Loop
        ErrorProvider1.SetError(field, errorText)
        Return False
    End Function

    ''' <summary>
    ''' Walks up the Parent chain, starting with the control itself, until it reaches a TabPage. It
    ''' returns Nothing when the chain ends without one, which is what stops the loop in
    ''' ValidateField.
    ''' </summary>
    Private Shared Function ContainingTab(control As Object) As TabPage
        Dim ctl = DirectCast(control, Control)
        Do Until ctl Is Nothing OrElse TypeOf ctl Is TabPage
            ctl = ctl.Parent
        Loop
        Return DirectCast(ctl, TabPage)
    End Function
End Class
End Namespace
