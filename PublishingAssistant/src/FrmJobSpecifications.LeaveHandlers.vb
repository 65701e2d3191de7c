' Handles the Leave and Validating events of the job specification form's fields and drives three
' alignment calculators on the alignment helper tab. Most field Leave handlers validate where
' needed and then call UpdateMeasuringUnits, which goes over every text box in m_AllPPcontrols and
' adds the default unit that its label's help text names. Selecting the alignment helper tab loads
' the top margin, bottom inset spacing and alignment settings calculators from the current spec
' values. Selecting one of their tabs refreshes that tool's copies and recalculates. Edits inside
' a calculator go through UpdateHelperToolsCalculations, which m_Loading holds off while a tab
' loads and m_IgnoreClick guards against nested calls. Apply buttons copy proposals back into spec
' fields, and some header values are mirrored both ways between the Headers / Footers tab and the
' top margin tool.
#Region "Imports"

Imports System.Globalization
Imports NetLoc

Imports PtxUtils

Imports PublishingAssistant.Utilities.UnitUtilities
Imports PublishingAssistant.Utilities.ParseUtilities

#End Region

Namespace PublishingAssistant
Partial Public Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

#Region " Event Handlers "

#Region "Form Fields"

#Region "Titles Fields"
	''' <summary>
	''' Like every one-line Leave handler below, this fixes the units on all spec text boxes, not
	''' only the one left, so leaving any field also tidies values typed elsewhere.
	''' </summary>
	Private Sub ppSpacingTitleSectionMarginBottom_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppSpacingTitleSectionMarginBottom.Leave
		UpdateMeasuringUnits()
	End Sub
	Private Sub ppFontTitleSectionReferenceSize_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppFontTitleSectionReferenceSize.Leave
		UpdateMeasuringUnits()
	End Sub
	Private Sub ppFontTitleMajorSectionSize_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppFontTitleMajorSectionSize.Leave
		UpdateMeasuringUnits()
	End Sub
	Private Sub ppSpacingTitleMajorSectionInterline_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppSpacingTitleMajorSectionInterline.Leave
		UpdateMeasuringUnits()
	End Sub
	Private Sub ppSpacingTitleMajorSectionMarginTop_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppSpacingTitleMajorSectionMarginTop.Leave
		UpdateMeasuringUnits()
	End Sub
    Private Sub ppSpacingTitleMajorSectionMarginBottom_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppSpacingTitleMajorSectionMarginBottom.Leave
        UpdateMeasuringUnits()
    End Sub
    Private Sub ppFontTitleMajorSectionReferenceSize_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppFontTitleMajorSectionReferenceSize.Leave
        UpdateMeasuringUnits()
    End Sub
#End Region

#Region "Heading >  Heading Text Fields"
    Private Sub ppFontTitleSubSectionSize_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppFontTitleSubSectionSize.Leave
        UpdateMeasuringUnits()
    End Sub
    Private Sub ppSpacingTitleSubSectionInterline_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppSpacingTitleSubSectionInterline.Leave
        UpdateMeasuringUnits()
    End Sub
    Private Sub ppSpacingTitleSubSectionMarginTop_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppSpacingTitleSubSectionMarginTop.Leave
        UpdateMeasuringUnits()
    End Sub
    Private Sub ppSpacingTitleSubSectionMarginBottom_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppSpacingTitleSubSectionMarginBottom.Leave
        UpdateMeasuringUnits()
    End Sub
    Private Sub ppFontTitleSubSectionReferenceSize_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppFontTitleSubSectionReferenceSize.Leave
        UpdateMeasuringUnits()
    End Sub
#End Region

#Region "Notes Fields"
    Private Sub ppFontSizeNotes_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppFontSizeNotes.Leave
        UpdateMeasuringUnits()
    End Sub
    Private Sub ppSpacingInterlineNotes_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppSpacingInterlineNotes.Leave
        UpdateMeasuringUnits()
    End Sub
    Private Sub ppNoteFrameGutterWidth_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppNoteFrameGutterWidth.Leave
        UpdateMeasuringUnits()
    End Sub
#End Region

#Region "Spacing and Leading Advanced Fields"
    ''' <summary>
    ''' Leave fires before Validating in Windows Forms, so units are updated here even when the
    ''' Validating handler below then rejects the value and keeps the focus.
    ''' </summary>
    Private Sub ppSpacingWordBasic_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ppSpacingWordBasic.Leave
        UpdateMeasuringUnits()
    End Sub
    Private Sub ppSpacingWordSquash_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ppSpacingWordSquash.Leave
        UpdateMeasuringUnits()
    End Sub
    Private Sub ppSpacingWordStretch_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ppSpacingWordStretch.Leave
        UpdateMeasuringUnits()
    End Sub
    Private Sub ppSpacingLetterBasic_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ppSpacingLetterBasic.Leave
        UpdateMeasuringUnits()
    End Sub
    Private Sub ppSpacingLetterSquash_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ppSpacingLetterSquash.Leave
        UpdateMeasuringUnits()
    End Sub
    Private Sub ppSpacingLetterStretch_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ppSpacingLetterStretch.Leave
        UpdateMeasuringUnits()
    End Sub
    Private Sub ppSpacingGlyphScaleBasic_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ppSpacingGlyphScaleBasic.Leave
        UpdateMeasuringUnits()
    End Sub
    Private Sub ppSpacingGlyphScaleSquash_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ppSpacingGlyphScaleSquash.Leave
        UpdateMeasuringUnits()
    End Sub
    Private Sub ppSpacingGlyphScaleStretch_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ppSpacingGlyphScaleStretch.Leave
        UpdateMeasuringUnits()
    End Sub

    ''' <summary>
    ''' A spacing that is not a percentage keeps the focus; one outside its minimum and maximum is
    ''' marked.
    ''' </summary>
    Private Sub ppSpacingWord_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ppSpacingWordBasic.Validating,
            ppSpacingWordSquash.Validating, ppSpacingWordStretch.Validating
        ' Cancelling Validating keeps the focus in the box; the desired word spacing check runs
        ' only once the value is a non-negative percentage, so it never sees text that failed the
        ' first check.
        e.Cancel = Not ValidateNonNegativePercentage(sender, TabPageTextSpacing)
        If Not e.Cancel Then ValidateWordSpacingDesired()
    End Sub

    Private Sub ppSpacingLetter_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ppSpacingLetterBasic.Validating,
            ppSpacingLetterSquash.Validating, ppSpacingLetterStretch.Validating
        ' Unlike word spacing and glyph scaling, letter spacing may be negative, so the plain
        ' percentage check is used.
        e.Cancel = Not ValidatePercentage(sender, TabPageTextSpacing)
        If Not e.Cancel Then ValidateLetterSpacingDesired()
    End Sub

    Private Sub ppSpacingGlyphScale_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ppSpacingGlyphScaleBasic.Validating,
            ppSpacingGlyphScaleSquash.Validating, ppSpacingGlyphScaleStretch.Validating
        ' Same pattern as word spacing: a negative or non-percentage scale keeps the focus, and
        ' the desired scaling check runs only on an accepted value.
        e.Cancel = Not ValidateNonNegativePercentage(sender, TabPageTextSpacing)
        If Not e.Cancel Then ValidateGlyphScalingDesired()
    End Sub
#End Region

#Region "Header / Footer Fields"
    Private Sub ppFontRunningHeaderSize_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppFontRunningHeaderSize.Leave
        ' A rejected size returns the focus and skips both the unit update and the copy, so the
        ' top margin calculator never receives a value that failed here.
        If Not ValidateNonNegativeMeasurement(sender, TabPageHeadersFooters) Then
            DirectCast(sender, TextBox).Select()
            Return
        End If

        ' Units are added before the copy below, so the calculator's box receives the text with
        ' its unit.
        UpdateMeasuringUnits()
        'Keep the Alignment Settings Helper in sync
        TextBoxTTMFontRunningHeaderSize.Text = ppFontRunningHeaderSize.Text
    End Sub
    Private Sub ppRunningHeaderSpaceBelow_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppRunningHeaderSpaceBelow.Leave
        ' This copy pairs with TextBoxTTMRunningHeaderSpaceBelow_Leave, which copies the other
        ' way, so both boxes hold the same text after either is left.
        UpdateMeasuringUnits()
        'Keep the Alignment Settings Helper in sync
        TextBoxTTMRunningHeaderSpaceBelow.Text = ppRunningHeaderSpaceBelow.Text
    End Sub
    Private Sub ppTableSpaceBefore_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppTableSpaceBefore.Leave
        UpdateMeasuringUnits()
    End Sub
    Private Sub ppTableSpaceAfter_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppTableSpaceAfter.Leave
        UpdateMeasuringUnits()
    End Sub
#End Region

#Region "Text Formatting Advanced Fields"
    Private Sub ppHorizontalScaling_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ppHorizontalScaling.Leave
        UpdateMeasuringUnits()
    End Sub
#End Region

#Region "Diglot Publishing Fields"
    Private Sub ppDiglotSecondaryProjectColWidth_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ppDiglotSecondaryProjectColWidth.Leave
        UpdateMeasuringUnits()
    End Sub
#End Region

#Region "Basics and Headings Fields"
    ''' <summary>
    ''' A measurement that does not parse keeps the focus; a valid one gets its default unit.
    ''' </summary>
    Private Sub ppMeasurement_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ppColumnGutter.Leave, ppFontSize.Leave,
            ppFontTitleCenteredChapterSize.Leave, ppFontTitleSectionSize.Leave, ppMarginBottom.Leave, ppMarginInside.Leave,
            ppMarginOutside.Leave, ppMarginTop.Leave, ppPageHeight.Leave, ppPageWidth.Leave, ppSpacingInterline.Leave,
            ppSpacingTitleCenteredChapterInterline.Leave, ppSpacingTitleSectionInterline.Leave, ppSpacingTitleSectionMarginTop.Leave,
            ppTitleMainSize.Leave
        ' ContainingTab supplies the tab page of whichever box was left, so one handler serves
        ' boxes on several tabs; a rejected value keeps the focus and leaves all units untouched.
        If Not ValidateNonNegativeMeasurement(sender, ContainingTab(sender)) Then
            DirectCast(sender, TextBox).Select()
            Return
        End If
        UpdateMeasuringUnits()
    End Sub

    ''' <summary>
    ''' The gutter rule may start above or end below the columns, so its offsets may be negative.
    ''' </summary>
    Private Sub ppColumnGutterRuleOffset_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ppColumnGutterRuleTopOffset.Leave,
            ppColumnGutterRuleBottomOffset.Leave
        ' ValidateMeasurement, unlike the non-negative check, accepts values below zero.
        If Not ValidateMeasurement(sender, TabPageBasics) Then
            DirectCast(sender, TextBox).Select()
            Return
        End If
        UpdateMeasuringUnits()
    End Sub

    Private Sub ppGlossaryCaller_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ppGlossaryCaller.Leave
        ' The caller's font style applies only while there is a caller.
        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' A separator holding an ordinary space normally wants a figure space, the width of a digit.
    ''' </summary>
    Private Sub ppRunningHeaderSeparator_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ppRunningHeaderChapterVerseSeparator.Leave,
            ppRunningHeaderConsecutiveSeparator.Leave, ppRunningHeaderNonConsecutiveSeparator.Leave, ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Leave
        Dim separator = DirectCast(sender, TextBox)
        ' Only text holding at least one ordinary space prompts the question; answering No keeps
        ' the text as typed.
        If Not separator.Text.Contains(" ") Then Return
        If UI.TestableMessageBox("This separator contains a standard space but normally a figure space would be used. Would you like the space converted to a figure space?",
                Localizer.Str("This separator contains a standard space but normally a figure space would be used. Would you like the space converted to a figure space?"),
                Localizer.Str("Warning"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            ' Every ordinary space in the separator is replaced, not just the first.
            separator.Text = separator.Text.Replace(" ", "figurespace")
        End If
    End Sub

    ''' <summary>
    ''' A measurement entered without a unit gets the default unit that the help of its label names
    ''' (see SetLabelsTagData), so the saved specifications say what they mean.
    ''' </summary>
    Private Sub UpdateMeasuringUnits()
        ' The template is localized once and then filled with "mm" or "pt", so the suffix test
        ' matches help text built from the same localized wording.
        Dim strUnits As String = Localizer.Str("(default units: {0})")
        For Each box As TextBox In m_AllPPcontrols.Values.OfType(Of TextBox)()
            ' Labels are found by naming convention, searching nested containers; if both a Label
            ' and a LinkLabel exist, the Label is used because it comes first in the
            ' concatenation.
            Dim labels = Controls.Find("Label" & box.Name, True).Concat(Controls.Find("LinkLabel" & box.Name, True))
            ' A missing label or Tag gives an empty help string, which matches neither unit, so
            ' that box is left as it is.
            Dim help As String = If(labels.FirstOrDefault()?.Tag, "").ToString()
            ' The ordinal EndsWith test requires the unit note at the very end of the help text.
            ' Example, in English wording: help ending "(default units: mm)" with box text "12"
            ' passes "12" to AddDefaultUnitIfNecessary with millimeters.
            If help.EndsWith(String.Format(strUnits, "mm"), StringComparison.Ordinal) Then
                box.Text = AddDefaultUnitIfNecessary(box.Text, MeasuringUnits.MuMillimeters)
            ElseIf help.EndsWith(String.Format(strUnits, "pt"), StringComparison.Ordinal) Then
                box.Text = AddDefaultUnitIfNecessary(box.Text, MeasuringUnits.MuPoints)
            End If
        Next
    End Sub
#End Region

#End Region

#Region "Alignment Tools Events"

    Private Sub TabControlSpecs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControlSpecs.SelectedIndexChanged
        ' The help guide follows every tab switch, before any tool is loaded.
        ChangeGuide(TabControlSpecs.SelectedIndex)
        ' The alignment tools start from the values of the other tabs, so they are loaded afresh.
        If TabControlSpecs.SelectedTab Is TabPageAlignmentHelper Then
            ' All three calculators are reloaded whichever of them is showing, so each starts from
            ' the spec values current at this moment.
            ErrorUtils.IgnoreErrors("The tools show errors in their results; an exception now is unhelpful.",
                                    Sub()
                                        LoadTopMarginTab()
                                        LoadBISTab()
                                        LoadASHTab()
                                    End Sub)
        End If
    End Sub

    ''' <summary>
    ''' The help box follows the guide of the page shown: the specification tabs count from 0, the
    ''' alignment tools' tabs from 10.
    ''' </summary>
    Private Sub ChangeGuide(page As Integer)
        ' Example: the form's name followed by "3" for the fourth spec tab, or by "11" for the
        ' second tool tab; the invariant culture keeps the digits plain in any locale.
        HelpBoxControlJobSpecs.OverrideFormName = Name & page.ToString(CultureInfo.InvariantCulture)
    End Sub

    Private Sub TabControlAlignmentTools_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControlAlignmentTools.SelectedIndexChanged
        ChangeGuide(TabControlAlignmentTools.SelectedIndex + 10)
        ' Tabs are matched by Name here, while UpdateHelperToolsCalculations matches them by Text.
        Select Case TabControlAlignmentTools.SelectedTab.Name
            Case TabPageCalculateTopMargin.Name
                ' The refresh copies the current spec values in before the calculation reads them.
                RefreshTopMarginTab()
                m_SelectedAlignmentHelperToolTab = TabPageCalculateTopMargin
                UpdateTopMarginCalculations()

            Case TabPageCalculateNoteFramesBottomInsetSpacing.Name
                RefreshBISTab()
                m_SelectedAlignmentHelperToolTab = TabPageCalculateNoteFramesBottomInsetSpacing
                ErrorUtils.IgnoreErrors("This method is called to display errors; an exception now is unhelpful.", AddressOf UpdateBISTabCalculations)
            Case TabPageAlignmentSettingsHelper.Name
                ' RefreshASHTab also recalculates, except for a study Bible, so no separate update
                ' call is made here.
                RefreshASHTab()
                m_SelectedAlignmentHelperToolTab = TabPageAlignmentSettingsHelper
        End Select

    End Sub

    'Top Margin Helper Tab

    Private Sub RefreshTopMarginTab()
        ' Unlike LoadTopMarginTab, these copies take the spec text as it stands, with no fallback
        ' when a spec box is empty.
        TextBoxTTMRunningHeaderSpaceBelow.Text = ppRunningHeaderSpaceBelow.Text
        TextBoxTTMFontRunningHeaderSize.Text = ppFontRunningHeaderSize.Text
    End Sub

    Private Sub LoadTopMarginTab()
        ' m_Loading holds off UpdateHelperToolsCalculations and the units combo handler while
        ' boxes and combo are filled, so the calculation runs once, at the end, on a complete set
        ' of inputs.
        m_Loading = True

        ' The link label names the Headers / Footers field by that field's own label text.
        LinkLabelAlignmentHelperRunningHeaderSpaceBelow.Text = Localizer.Str("Space between bottom of header and top of body frame", "", "", "") & vbNewLine & "   " & Localizer.Str("from Headers / Footers tab - ", "", "", "") & LabelppRunningHeaderSpaceBelow.Text
        ' A value already in the offset box is kept; only an empty one is seeded from the body
        ' interline spacing. IIf returns Object, which is converted back to the Text string.
        ppTTMMarginToTopOfHeaderOffset.Text = IIf(ppTTMMarginToTopOfHeaderOffset.Text <> "", ppTTMMarginToTopOfHeaderOffset.Text, ppSpacingInterline.Text)
        ' Header space falls back to the interline spacing, and header font size to the body font
        ' size. Example: an empty header size with ppFontSize "11 pt" shows "11 pt" here.
        TextBoxTTMRunningHeaderSpaceBelow.Text = IIf(ppRunningHeaderSpaceBelow.Text <> "", ppRunningHeaderSpaceBelow.Text, ppSpacingInterline.Text)
        TextBoxTTMFontRunningHeaderSize.Text = IIf(ppFontRunningHeaderSize.Text <> "", ppFontRunningHeaderSize.Text, ppFontSize.Text)
        ' The first item becomes the display unit of all four result boxes.
        ComboBoxTTMTotalTopMarginUnits.SelectedIndex = 0
        m_Loading = False
        UpdateTopMarginCalculations()
    End Sub

    Private Sub RefreshBISTab()
		' Values are copied verbatim; UpdateBISTabCalculations reads bare numbers in these boxes
		' as millimeters.
		TextBoxBISSpacingInterline.Text = ppSpacingInterline.Text

        TextBoxBISPageHeight.Text = ppPageHeight.Text
        TextBoxBISMarginTop.Text = ppMarginTop.Text
        TextBoxBISMarginBottom.Text = ppMarginBottom.Text
    End Sub

    Private Sub LoadBISTab()
        ' With m_Loading set, each unit combo's change handler reaches
        ' UpdateHelperToolsCalculations, which returns at once.
        m_Loading = True

		RefreshBISTab()
		' These texts are later passed to ConvertSuffixToMeasuringUnit, so changing them changes
		' the units the results are shown in.
		ComboBoxBISBodyFrameHeightUnits.Text = "millimeters"
		ComboBoxBISBottomBodyBaselineUnits.Text = "millimeters"
		ComboBoxBISLowestNotesBaselineUnits.Text = "millimeters"
		ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits.Text = "points"
		ComboBoxBISNoteFramesBottomInsetSpacingUnits.Text = "points"
		' Shows the inset spacing now in the spec beside the proposed one.
		TextBoxCurrentBIS.Text = ppNoteframeBIS.Text
        m_Loading = False
        ' The calculation runs after m_Loading is cleared, with any exception suppressed.
        ErrorUtils.IgnoreErrors("This method is called to display errors; an exception now is unhelpful.", AddressOf UpdateBISTabCalculations)
    End Sub

    Private Sub RefreshASHTab()
        ' The match is exact and case-sensitive; when it holds, the three groups are disabled and
        ' their old inputs and results stay on screen without recalculation.
        If ppStudyBible.Text = "Yes" Then
            gbASHBasics.Enabled = False
            gbASHCalculations.Enabled = False
            gbASHFootnote.Enabled = False
        Else
            gbASHBasics.Enabled = True
            gbASHCalculations.Enabled = True
            gbASHFootnote.Enabled = True
            ' Page values are copied verbatim; UpdateASHTabCalculations reads bare numbers as
            ' millimeters.
            TextBoxASHppFontSize.Text = ppFontSize.Text
            TextBoxASHppSpacingInterline.Text = ppSpacingInterline.Text
            TextBoxASHppPageHeight.Text = ppPageHeight.Text
            TextBoxASHppMarginTop.Text = ppMarginTop.Text
            TextBoxASHppMarginBottom.Text = ppMarginBottom.Text
            UpdateASHTabCalculations()
        End If
    End Sub

    Private Sub LoadASHTab()
        m_Loading = True

        ' Set while m_Loading is true so its change handler does nothing; RefreshASHTab then calls
        ' UpdateASHTabCalculations directly, so the calculation still runs during loading.
        ComboBoxASHBodyFrameHeightUnits.Text = "millimeters"

        RefreshASHTab()
        m_Loading = False
    End Sub

    Private Sub UpdateTopMarginCalculations()
        Dim totalDistanceFromPaperTop As Double

        'Units in millimeters for calculations
        Dim distanceFromPaperTopToRunningHeaderTop As Double = ConvertStringValueToUnits(ppTTMMarginToTopOfHeaderOffset.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
        Dim distanceFromRunningHeaderBottomToBodyTopOfFrame = ConvertStringValueToUnits(TextBoxTTMRunningHeaderSpaceBelow.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters)
        ' A zero result falls back to the body interline spacing, as the seeding in
        ' LoadTopMarginTab does.
        If distanceFromRunningHeaderBottomToBodyTopOfFrame = 0 Then
            distanceFromRunningHeaderBottomToBodyTopOfFrame = ConvertStringValueToUnits(ppSpacingInterline.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters)
        End If
        Dim heightOfRunningHeaderText As Double = ConvertStringValueToUnits(TextBoxTTMFontRunningHeaderSize.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters)
        Dim effectiveTextHeight As Double

        ' Empty text or exactly "0 pt" resets the box to 0.7 em; texts such as "0" or "0 mm" take
        ' the branches below instead.
        If (ppTTMEffectiveHeaderHeight.Text <> "") AndAlso (ppTTMEffectiveHeaderHeight.Text <> "0 pt") Then
            ' An em value is a fraction of the header font size. Example: header size "3.5 mm" and
            ' "0.8 em" give 3.5 × 0.8 = 2.8 mm.
            If ppTTMEffectiveHeaderHeight.Text.ToLowerInvariant.Contains("em") Then
                effectiveTextHeight = heightOfRunningHeaderText * ParseDouble(ppTTMEffectiveHeaderHeight.Text.Replace("em", ""))
            Else
                ' An absolute height defaults to points and is converted to millimeters.
                effectiveTextHeight = ConvertStringValueToUnits(ppTTMEffectiveHeaderHeight.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters)
                UpdateDefaultUnitsInTextBox(ppTTMEffectiveHeaderHeight, MeasuringUnits.MuPoints)
            End If
        Else
            ppTTMEffectiveHeaderHeight.Text = "0.7 em"
            effectiveTextHeight = heightOfRunningHeaderText * 0.7
        End If

        ' Example: offset "10 mm", space below "4 mm" and an effective height of 2.8 mm give a
        ' total of 16.8 mm.
        totalDistanceFromPaperTop = distanceFromPaperTopToRunningHeaderTop + distanceFromRunningHeaderBottomToBodyTopOfFrame + effectiveTextHeight

        ' All four results are converted from millimeters into the unit chosen in the combo.
        TextBoxppMarginToTopOfHeaderOffsetInUnits.Text = ConvertStringValueToMeasurementSystemAsFormattedString(distanceFromPaperTopToRunningHeaderTop, MeasuringUnits.MuMillimeters, ConvertSuffixToMeasuringUnit(ComboBoxTTMTotalTopMarginUnits.Text))
        TextBoxTTMRunningHeaderSpaceBelowInUnits.Text = ConvertStringValueToMeasurementSystemAsFormattedString(distanceFromRunningHeaderBottomToBodyTopOfFrame, MeasuringUnits.MuMillimeters, ConvertSuffixToMeasuringUnit(ComboBoxTTMTotalTopMarginUnits.Text))
        TextBoxppEffectiveHeaderHeightInUnits.Text = ConvertStringValueToMeasurementSystemAsFormattedString(effectiveTextHeight, MeasuringUnits.MuMillimeters, ConvertSuffixToMeasuringUnit(ComboBoxTTMTotalTopMarginUnits.Text))
        TextBoxTTMTotalTopMargin.Text = ConvertStringValueToMeasurementSystemAsFormattedString(totalDistanceFromPaperTop, MeasuringUnits.MuMillimeters, ConvertSuffixToMeasuringUnit(ComboBoxTTMTotalTopMarginUnits.Text))

        ' The proposed margin copies the total in the same display units, which
        ' TextBoxProposedTopMargin_Leave also assumes.
        TextBoxProposedTopMargin.Text = TextBoxTTMTotalTopMargin.Text
        TextBoxTTMCurrentTopMargin.Text = ppMarginTop.Text
    End Sub

    Private Sub UpdateBISTabCalculations()
        'All measurements in millimeters
        Dim bodyFrameHeight As Double = ConvertStringValueToUnits(TextBoxBISPageHeight.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) - (ConvertStringValueToUnits(TextBoxBISMarginTop.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) + ConvertStringValueToUnits(TextBoxBISMarginBottom.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters))
        ' A zero height returns early and leaves the previous results on screen.
        If bodyFrameHeight = 0 Then Return
        Dim interlineSpacing As Double = ConvertStringValueToUnits(TextBoxBISSpacingInterline.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)

        ' Int rounds down, so only whole lines count. Example: a 180 mm frame with 4.2 mm
        ' interline gives 42.86, so 42 lines and a bottom body baseline at 176.4 mm.
        Dim linesFittingInBody As Integer = Int(bodyFrameHeight / interlineSpacing)
        Dim bottomBodyBaseline As Double = interlineSpacing * linesFittingInBody
        Dim lowestNotesBaseline As Double

        ' The footnote baseline offset defaults to points and may be negative.
        Dim offsetFromBodyBaseline = ConvertStringValueToUnits(ppBISFootnoteBaselineOffset.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters)

        lowestNotesBaseline = bottomBodyBaseline + offsetFromBodyBaseline

        ' Example continued: offset 0 leaves 180 − 176.4 = 3.6 mm as the inset; an offset of 5 mm
        ' puts the notes baseline at 181.4 mm, a distance of −1.4 mm, and the inset is clamped to
        ' 0.
        Dim noteBaselinesDistanceFromBottomMargin = bodyFrameHeight - lowestNotesBaseline
        Dim noteFramesBottomInsetSpacing = noteBaselinesDistanceFromBottomMargin
        If noteFramesBottomInsetSpacing < 0 Then noteFramesBottomInsetSpacing = 0

        TextBoxBISBodyFrameHeight.Text = ConvertStringValueToMeasurementSystemAsFormattedString(bodyFrameHeight, MeasuringUnits.MuMillimeters, ConvertSuffixToMeasuringUnit(ComboBoxBISBodyFrameHeightUnits.Text))
        ' The line count is an Integer and is shown as its plain digits.
        TextBoxBISLineCount.Text = linesFittingInBody
        TextBoxBISBottomBodyBaseline.Text = ConvertStringValueToMeasurementSystemAsFormattedString(bottomBodyBaseline, MeasuringUnits.MuMillimeters, ConvertSuffixToMeasuringUnit(ComboBoxBISBottomBodyBaselineUnits.Text))
        TextBoxBISLowestNotesBaseline.Text = ConvertStringValueToMeasurementSystemAsFormattedString(lowestNotesBaseline, MeasuringUnits.MuMillimeters, ConvertSuffixToMeasuringUnit(ComboBoxBISLowestNotesBaselineUnits.Text))
        ' The two note values pass through text with six decimals before conversion; the distance
        ' may show negative while the inset never does.
        TextBoxBISNoteBaselinesDistanceFromBottomMargin.Text = ConvertStringValueToMeasurementSystemAsFormattedString(noteBaselinesDistanceFromBottomMargin.ToString("F6"), MeasuringUnits.MuMillimeters, ConvertSuffixToMeasuringUnit(ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits.Text))
        TextBoxBISNoteFramesBottomInsetSpacing.Text = ConvertStringValueToMeasurementSystemAsFormattedString(noteFramesBottomInsetSpacing.ToString("F6"), MeasuringUnits.MuMillimeters, ConvertSuffixToMeasuringUnit(ComboBoxBISNoteFramesBottomInsetSpacingUnits.Text))
        ' The proposed value follows the inset in the inset's display unit and is what the apply
        ' button copies into the spec.
        TextBoxBISProposedNoteFramesBottomInsetSpacing.Text = TextBoxBISNoteFramesBottomInsetSpacing.Text
    End Sub

    Private Sub UpdateASHTabCalculations()
        'All measurements in points for calculations

        ' performed in points
        Dim effectiveHeight = ConvertStringValueToUnits(TextBoxASHppPageHeight.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints)
        Dim marginTop = ConvertStringValueToUnits(TextBoxASHppMarginTop.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints)
        Dim marginBottom = ConvertStringValueToUnits(TextBoxASHppMarginBottom.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints)

        ' Computing descender offset in points
        Dim descenderOffset As Double
        ' An em padding is a fraction of the body font size. Example: 11 pt with "0.2em" gives 2.2
        ' pt.
        If (ppASHDescenderPadding.Text.ToLowerInvariant.Contains("em")) Then
            descenderOffset = ConvertStringValueToUnits(ppFontSize.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuPoints) * ParseDouble(ppASHDescenderPadding.Text.Replace("em", "")) ' convert value like "0.2em" to double
        Else
            ' An empty padding is filled from the body font's metrics and written back into the
            ' box, so later runs read it instead of computing it again.
            If ppASHDescenderPadding.Text = "" Then
                ' set the default descender value by the cell descent of the Ft font (see CGP2-695)
                Dim style = FontStyle.Regular
                ' MyDefaultFont sets style through its ByRef parameter from the face name,
                ' overriding the value assigned above.
                Dim defaultFont = MyDefaultFont(ppFontSize, style)

                ' Descent in points is cell descent × size in points ÷ em height. Example: em
                ' height 2048 and size 12 pt give 170.67, and a descent of 434 gives about 2.543,
                ' written as "2.543 pt".
                Dim sizeUnit As Double = defaultFont.FontFamily.GetEmHeight(style) / defaultFont.SizeInPoints
                ppASHDescenderPadding.Text = (defaultFont.FontFamily.GetCellDescent(style) / sizeUnit).ToString("0.###", CultureInfo.InvariantCulture) & " pt"
                ' The font is created only for its metrics and is disposed once they are read.
                defaultFont.Dispose()
                descenderOffset = SafeParseDouble(ppASHDescenderPadding.Text)
            Else
                ' Any other text is read by SafeParseDouble and used as points with no unit
                ' conversion.
                descenderOffset = SafeParseDouble(ppASHDescenderPadding.Text)
            End If
        End If

        ' Margins, descender and a further 0.01 are subtracted, then truncated to thousandths.
        ' Example: 842 − 72 − 72 − 2.543 − 0.01 = 695.447 pt.
        Dim bodyFrameHeight = RoundDownThousands(effectiveHeight - marginTop - marginBottom - descenderOffset - 0.01)

        ' Output to user interface in the Units requested
        TextBoxASHBodyFrameHeight.Text = ConvertStringValueToMeasurementSystemAsFormattedString(bodyFrameHeight.ToString(CultureInfo.InvariantCulture), MeasuringUnits.MuPoints, ConvertSuffixToMeasuringUnit(ComboBoxASHBodyFrameHeightUnits.Text))

        ' Available White Space
        Dim lineSpacing = ConvertStringValueToUnits(TextBoxASHppSpacingInterline.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints)
        ' Truncation counts only whole lines. Example: 676.99 / 13 gives 52 lines. A zero line
        ' spacing leaves the previous results on screen.
        If lineSpacing = 0 Then Return
        ' Example continued: 695.447 / 13 gives 53 lines, leaving 695.447 − 689 = 6.447 pt of
        ' white space and a shortage of 6.553 pt for one more line.
        Dim maxLineCount As Integer = CInt(Math.Truncate(bodyFrameHeight / lineSpacing))
        Dim leftOverSpace = bodyFrameHeight - lineSpacing * maxLineCount
        TextBoxASHAvailableWhiteSpaceAtBottomInPoints.Text = leftOverSpace.ToString("0.###", CultureInfo.InvariantCulture)

        ' Another line short
        Dim lineShortage As Double = lineSpacing - leftOverSpace
        TextBoxASHAnotherLineShortage.Text = lineShortage.ToString("0.###", CultureInfo.InvariantCulture)

        ' Recommend New Leading (Expand)
        Dim recommendedExpandedLeading = RoundDownThousands(bodyFrameHeight / maxLineCount)
        ' Expanding spreads the frame over the current count (695.447 / 53 gives 13.121), while
        ' reducing fits one more line (695.447 / 54 gives 12.878); both are truncated to
        ' thousandths.
        TextBoxASHRecommendedExpandLeading.Text = recommendedExpandedLeading.ToString("0.###", CultureInfo.InvariantCulture)

        ' "Current Line Count
        TextBoxASHCurrentLineCount.Text = maxLineCount.ToString(CultureInfo.InvariantCulture)

        ' "Recommend New Leading (Reduce)
        Dim recommendedReducedLeading = RoundDownThousands(bodyFrameHeight / (maxLineCount + 1))
        TextBoxASHRecommendReducedLeading.Text = recommendedReducedLeading.ToString("0.###", CultureInfo.InvariantCulture)

        ' "Recommend Possible Line Count
        TextBoxASHRecommendPossibleLineCount.Text = (maxLineCount + 1).ToString(CultureInfo.InvariantCulture)

        ' "Optional Top Margin 
        Dim suggestedTopMargin = (leftOverSpace / 2) + marginTop
        ' The leftover space is split evenly between the margins, so 6.447 pt adds 3.2235 pt to
        ' each; results are converted to millimeters and shown without a unit suffix.
        TextBoxASHRecommendNewTopMargin.Text = ConvertUnits(suggestedTopMargin, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters).ToString("0.###", CultureInfo.InvariantCulture)

        ' "Optional Bottom Margin
        Dim suggestedBottomMargin = marginBottom + leftOverSpace - (leftOverSpace / 2)
        ' The bottom margin gets the rest of the leftover space, and this millimeter figure is
        ' then also copied into the bottom inset calculator's result box.
        TextBoxASHRecommendNewBottomMargin.Text = ConvertUnits(suggestedBottomMargin, MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters).ToString("0.###", CultureInfo.InvariantCulture)

        ' Bottom Inset Spacing on the Alignment Tool Helper
        TextBoxBISNoteFramesBottomInsetSpacing.Text = TextBoxASHRecommendNewBottomMargin.Text

        ' Footnotes section
        UpdateASHFootnoteRecommendations()

    End Sub

    Private Sub UpdateHelperToolsCalculations()
        ' m_Loading skips the work while a calculator tab is being filled, and m_IgnoreClick stops
        ' a nested call while a calculation is running.
        If m_IgnoreClick OrElse m_Loading Then Return
        m_IgnoreClick = True

        ' Finally clears the flag even when a calculation throws, so later edits still
        ' recalculate.
        Try
            ' Only the tool tab on show is recalculated.
            Select Case TabControlAlignmentTools.SelectedTab.Text
                Case TabPageCalculateTopMargin.Text
                    UpdateTopMarginCalculations()
                Case TabPageCalculateNoteFramesBottomInsetSpacing.Text
                    UpdateBISTabCalculations()
                Case TabPageAlignmentSettingsHelper.Text
                    UpdateASHTabCalculations()
            End Select
        Finally
            m_IgnoreClick = False
        End Try
    End Sub

    Private Sub UpdateASHFootnoteRecommendations()
        Dim footNoteScale As Double
        Dim suggestedFootNoteFontSize As Double
        Dim suggestedFootNoteLeading As Double
        Dim suggestedRuleLeading As Double

        ' The note percentage becomes a factor. Example: "80" gives 0.8, so an 11 pt body font and
        ' 13 pt leading suggest 8.8 pt and 10.4 pt; the rule leading is two thirds of 13 pt, about
        ' 8.667 pt.
        footNoteScale = ConvertStringValueToUnits(ppASHNotePercentage.Text, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent) / 100
        ' These read the spec fields ppFontSize and ppSpacingInterline directly, not the helper's
        ' copies of them.
        suggestedFootNoteFontSize = ConvertStringValueToUnits(ppFontSize.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuPoints) * footNoteScale
        suggestedFootNoteLeading = ConvertStringValueToUnits(ppSpacingInterline.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuPoints) * footNoteScale
        suggestedRuleLeading = ConvertStringValueToUnits(ppSpacingInterline.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuPoints) * 2 / 3

        ' The invariant string keeps the decimal point in any locale before the value is formatted
        ' as point text.
        TextBoxASHNoteFontsize.Text = ConvertStringValueToMeasurementSystemAsFormattedString(suggestedFootNoteFontSize.ToString(CultureInfo.InvariantCulture), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints)
        TextBoxASHNoteLeading.Text = ConvertStringValueToMeasurementSystemAsFormattedString(suggestedFootNoteLeading.ToString(CultureInfo.InvariantCulture), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints)
        TextBoxNoteframeRuleLeading.Text = ConvertStringValueToMeasurementSystemAsFormattedString(suggestedRuleLeading.ToString(CultureInfo.InvariantCulture), MeasuringUnits.MuPoints, MeasuringUnits.MuPoints)

    End Sub

    Private Function RoundDownThousands(value As Double) As Double

        ' Truncates toward zero: 12.3459 gives 12.345, and −1.2345 gives −1.234.
        Return Math.Truncate(value * 1000) / 1000

    End Function

    Private Function MyDefaultFont(ByVal fontSize As System.Windows.Forms.TextBox, ByRef style As FontStyle) As Font

        ' The face name selects the style; any unlisted name, such as a combined one, falls back
        ' to Regular.
        Select Case ppFaceName.Text.ToLowerInvariant
            Case "regular", "normal", "medium"
                style = FontStyle.Regular
            Case "italic"
                style = FontStyle.Italic
            Case "bold"
                style = FontStyle.Bold
            Case Else
                style = FontStyle.Regular
        End Select

        ' The font is built from the family in ppFontName and the size read with points as
        ' default; the caller disposes it after use.
        Return New Font(ppFontName.Text, CSng(ConvertStringValueToUnits(fontSize.Text, MeasuringUnits.MuPoints, MeasuringUnits.MuPoints)), style, GraphicsUnit.Point)
    End Function


#Region "Alignment tools Event Handlers"

    Private Sub ComboBoxBodyFrameHeightUnits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxBISBodyFrameHeightUnits.SelectedIndexChanged
        UpdateHelperToolsCalculations()
    End Sub

    Private Sub ComboBoxBottomBodyBaselineUnits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxBISBottomBodyBaselineUnits.SelectedIndexChanged
        UpdateHelperToolsCalculations()
    End Sub

    Private Sub ppBISFootnoteBaselineOffset_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppBISFootnoteBaselineOffset.Leave
        ' The offset may be negative, so only the general measurement check applies; a bare number
        ' then gets points.
        If Not ValidateMeasurement(sender, TabPageAlignmentHelper) Then
            DirectCast(sender, TextBox).Select()
            Return
        End If
        DirectCast(sender, TextBox).Text = AddDefaultUnitIfNecessary(DirectCast(sender, TextBox).Text, MeasuringUnits.MuPoints)
        UpdateHelperToolsCalculations()
    End Sub

    Private Sub ComboBoxBISLowestNotesBaselineUnits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxBISLowestNotesBaselineUnits.SelectedIndexChanged
        UpdateHelperToolsCalculations()
    End Sub

    Private Sub ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits.SelectedIndexChanged
        UpdateHelperToolsCalculations()
    End Sub

    Private Sub ComboBoxBISNoteFramesBottomInsetSpacingUnits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxBISNoteFramesBottomInsetSpacingUnits.SelectedIndexChanged
        UpdateHelperToolsCalculations()
    End Sub

    Private Sub ppTTMMarginToTopOfHeaderOffset_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppTTMMarginToTopOfHeaderOffset.Leave
        ' Rejected text keeps the focus and leaves the calculator results as they were.
        If Not ValidateNonNegativeMeasurement(sender, TabPageCalculateTopMargin) Then
            DirectCast(sender, TextBox).Select()
            Return
        End If

        DirectCast(sender, TextBox).Text = AddDefaultUnitIfNecessary(DirectCast(sender, TextBox).Text, MeasuringUnits.MuPoints)
        UpdateHelperToolsCalculations()
    End Sub

    Private Sub TextBoxTTMRunningHeaderSpaceBelow_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxTTMRunningHeaderSpaceBelow.Leave
        If Not ValidateNonNegativeMeasurement(sender, TabPageCalculateTopMargin) Then
            DirectCast(sender, TextBox).Select()
            Return
        End If

        ' An empty box passes through with no unit added, no copy back to the spec and no
        ' recalculation.
        If DirectCast(sender, TextBox).Text = "" Then Return
        ' The text with its unit is then copied back to the Headers / Footers field, completing
        ' the two-way sync with ppRunningHeaderSpaceBelow_Leave.
        DirectCast(sender, TextBox).Text = AddDefaultUnitIfNecessary(DirectCast(sender, TextBox).Text, MeasuringUnits.MuPoints)
        'Keep the Headers / Footers tab in sync
        ppRunningHeaderSpaceBelow.Text = TextBoxTTMRunningHeaderSpaceBelow.Text
        UpdateHelperToolsCalculations()
    End Sub

    Private Sub TextBoxTTMFontRunningHeaderSize_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxTTMFontRunningHeaderSize.Leave
        If Not ValidateNonNegativeMeasurement(sender, TabPageCalculateTopMargin) Then
            DirectCast(sender, TextBox).Select()
            Return
        End If

        ' The text with its unit is copied back to ppFontRunningHeaderSize, whose own Leave
        ' handler copies the other way.
        DirectCast(sender, TextBox).Text = AddDefaultUnitIfNecessary(DirectCast(sender, TextBox).Text, MeasuringUnits.MuPoints)
        'Keep the Headers / Footer tab in sync
        ppFontRunningHeaderSize.Text = TextBoxTTMFontRunningHeaderSize.Text
        UpdateHelperToolsCalculations()
    End Sub

    Private Sub ppTTMEffectiveHeaderHeight_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppTTMEffectiveHeaderHeight.Leave
        ' Em values are accepted here because UpdateTopMarginCalculations multiplies them by the
        ' header font size.
        If Not ValidateNonNegativeMeasurementOrEm(sender, TabPageAlignmentHelper) Then
            DirectCast(sender, TextBox).Select()
            Return
        End If

        DirectCast(sender, TextBox).Text = AddDefaultUnitIfNecessary(DirectCast(sender, TextBox).Text, MeasuringUnits.MuPoints)
        UpdateHelperToolsCalculations()
    End Sub

    Private Sub ComboBoxTTMTotalTopMarginUnits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxTTMTotalTopMarginUnits.SelectedIndexChanged
        ' UpdateHelperToolsCalculations checks m_Loading as well, so this test repeats that guard.
        If Not m_Loading Then UpdateHelperToolsCalculations()
    End Sub

    Private Sub LinkLabelppMarginToTopOfHeaderOffset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabelppMarginToTopOfHeaderOffset.Click
        ShowLabelHelp(sender)
    End Sub


    Private Sub ComboBoxASHBodyFrameHeightUnits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxASHBodyFrameHeightUnits.SelectedIndexChanged
        UpdateHelperToolsCalculations()
    End Sub

    ''' <summary>
    ''' The page values the alignment tools work from: a bare number is in millimeters, as the
    ''' calculations read it.
    ''' </summary>
    Private Sub AlignmentToolPageValue_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxASHppPageHeight.Leave,
            TextBoxASHppMarginTop.Leave, TextBoxASHppMarginBottom.Leave, TextBoxASHppSpacingInterline.Leave, TextBoxBISPageHeight.Leave,
            TextBoxBISMarginTop.Leave, TextBoxBISMarginBottom.Leave, TextBoxBISSpacingInterline.Leave
        AlignmentToolValue_Leave(DirectCast(sender, TextBox), MeasuringUnits.MuMillimeters)
    End Sub

    ''' <summary>
    ''' The type sizes and leadings of the alignment tools: a bare number is in points.
    ''' </summary>
    Private Sub AlignmentToolTypeValue_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxASHppFontSize.Leave,
            TextBoxASHNoteFontsize.Leave, TextBoxASHNoteLeading.Leave, TextBoxNoteframeRuleLeading.Leave
        AlignmentToolValue_Leave(DirectCast(sender, TextBox), MeasuringUnits.MuPoints)
    End Sub

    Private Sub TextBoxProposedTopMargin_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxProposedTopMargin.Leave
        ' The proposed margin is in the units chosen for the total top margin.
        AlignmentToolValue_Leave(TextBoxProposedTopMargin, ConvertSuffixToMeasuringUnit(ComboBoxTTMTotalTopMarginUnits.Text))
    End Sub

    Private Sub AlignmentToolValue_Leave(box As TextBox, defaultUnit As MeasuringUnits)
        ' ContainingTab finds the box's own tab page, since these boxes sit on different tool
        ' tabs.
        If Not ValidateNonNegativeMeasurement(box, ContainingTab(box)) Then
            box.Select()
            Return
        End If
        ' The unit is added before the recalculation so the stored text states its unit.
        box.Text = AddDefaultUnitIfNecessary(box.Text, defaultUnit)
        UpdateHelperToolsCalculations()
    End Sub

    Private Sub ppASHDescenderPadding_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppASHDescenderPadding.Leave
        ' No default unit is added here, so an empty padding stays empty and is later filled from
        ' font metrics in UpdateASHTabCalculations.
        If Not ValidateNonNegativeMeasurementOrEm(sender, TabPageAlignmentSettingsHelper) Then
            DirectCast(sender, TextBox).Select()
            Return
        End If
        UpdateHelperToolsCalculations()
    End Sub

    Private Sub ppASHNotePercentage_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppASHNotePercentage.Leave
        ' The percentage is read by UpdateASHFootnoteRecommendations, which the ASH calculation
        ' reaches at its end.
        If Not ValidateNonNegativePercentage(sender, TabPageAlignmentSettingsHelper) Then
            DirectCast(sender, TextBox).Select()
            Return
        End If
        UpdateHelperToolsCalculations()
    End Sub

    Private Sub ButtonApplyProposedTopMargin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonApplyProposedTopMargin.Click
        ' The proposed text is in the top margin tool's display units; the recalculation then
        ' shows it as the current margin when that tool is on show.
        ppMarginTop.Text = TextBoxProposedTopMargin.Text
        UpdateHelperToolsCalculations()
    End Sub

    Private Sub ButtonBISProposedNoteFramesBottomInsetSpacing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBISProposedNoteFramesBottomInsetSpacing.Click
        ' No recalculation follows, because the inset spec is not an input of the bottom inset
        ' calculation and is only shown beside it.
        ppNoteframeBIS.Text = TextBoxBISProposedNoteFramesBottomInsetSpacing.Text
        TextBoxCurrentBIS.Text = ppNoteframeBIS.Text
    End Sub

    Private Sub ButtonASHApplySettingExpandLeading_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonASHApplySettingExpandLeading.Click
        ' Expanding keeps the line count and widens the leading; the recommendation is a bare
        ' number of points.
        ApplyASHSetting(ppSpacingInterline, TextBoxASHRecommendedExpandLeading, MeasuringUnits.MuPoints)
    End Sub

    Private Sub ButtonASHApplySettingReduceLeading_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonASHApplySettingReduceLeading.Click
        ApplyASHSetting(ppSpacingInterline, TextBoxASHRecommendReducedLeading, MeasuringUnits.MuPoints)
    End Sub

    Private Sub ButtonASHApplySettingMargins_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonASHApplySettingMargins.Click
        ' Each apply refreshes and recalculates the helper before the next apply reads its
        ' recommendation.
        ApplyASHSetting(ppMarginTop, TextBoxASHRecommendNewTopMargin, MeasuringUnits.MuMillimeters)
        ApplyASHSetting(ppMarginBottom, TextBoxASHRecommendNewBottomMargin, MeasuringUnits.MuMillimeters)
    End Sub

    Private Sub ButtonASHApplyFootnoteRecommendations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonASHApplyFootnoteRecommendations.Click
        ' The three footnote values are applied in turn, each followed by a helper refresh.
        ApplyASHSetting(ppFontSizeNotes, TextBoxASHNoteFontsize, MeasuringUnits.MuPoints)
        ApplyASHSetting(ppSpacingInterlineNotes, TextBoxASHNoteLeading, MeasuringUnits.MuPoints)
        ApplyASHSetting(ppNoteFrameRuleLeading, TextBoxNoteframeRuleLeading, MeasuringUnits.MuPoints)
    End Sub

    ''' <summary>
    ''' A recommendation of the alignment settings helper becomes the specification, and the helper
    ''' calculates again from it.
    ''' </summary>
    Private Sub ApplyASHSetting(spec As TextBox, recommendation As TextBox, unit As MeasuringUnits)
        ' Recommendations are bare numbers, so the given unit is appended; for margins it is
        ' millimeters, matching the converted results.
        spec.Text = AddDefaultUnitIfNecessary(recommendation.Text, unit)
        RefreshASHTab()
    End Sub
#End Region

#End Region

#End Region

End Class
End Namespace
