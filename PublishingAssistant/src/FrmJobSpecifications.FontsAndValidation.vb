' Fills the font pickers on the job specifications form, saves the form's values into a JobSpecs
' object and the sidebar page definition, and validates the form before use. PopulateFontCombo
' reads currentFontCatalog, falling back to noIDFontCatalog, which UpdateNoIDFontCatalog fills
' with a four-style entry per font name. SetTextBoxFonts gives the small separator and marker text
' boxes the chosen family. ValidateSpecs first calls ClearValidationErrors, then the InDesign
' version check, then the tab validators in a fixed order, and finally the header/footer, composer
' and sidebar checks. Those checks share ErrorProvider1, m_Job and PAGlobal.IDApp.
#Region " Imports "

Imports System.IO
Imports System.Text.RegularExpressions

Imports SIL.Scripture
Imports Paratext.Data

Imports PtxUtils
Imports PtxUtils.UI
Imports PtxUtils.Wpf
Imports NetLoc

Imports PAControlExtenders

Imports PublishingAssistant.PAControlExtenders
Imports PublishingAssistant.PAForms
Imports Paratext.PdfRendering
#End Region

Namespace PublishingAssistant
Partial Public Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

#Region " Variables "

#End Region

#Region " Controls "
#End Region

#Region " Private (or LOCAL) routines "

    ''' <summary>
    ''' Rebuilds the list in three blocks: every catalog family, then a separator string, then extra
    ''' entries named by native font names. Native entries are kept only when the native name
    ''' differs from the family name, and also from the family name joined to its first style name.
    ''' Before comparing, whitespace is removed from all three names and hyphens from the first two.
    ''' Example: family "Noto Sans", native "NotoSans-Regular", first style "Regular" gives
    ''' "NotoSansRegular" = "NotoSans" + "Regular", so no native entry is added.
    ''' </summary>
    Private Sub PopulateFontCombo(ByVal fontCombo As ComboBoxFont)
        Dim sCurrentFont As String

        ' Counted before the list is cleared so a shrinking list can be logged at the end.
        Dim numItemsInComboBefore As Integer = fontCombo.Items.Count

        ' The current text is saved before Items.Clear so the same font can be selected again once
        ' the list is rebuilt.
        sCurrentFont = fontCombo.Text

        ' With no catalog loaded, the fallback catalog gains an entry for the job's default font
        ' and becomes the current catalog under an empty key.
        If currentFontCatalog Is Nothing Then
            ' We'll end up here if there isn't an InDesign directory on this machine.
            UpdateNoIDFontCatalog(DefaultJobFont())
            currentFontCatalog = noIDFontCatalog
            currentFontCatalogKey = ""
        End If

        ' clear the combo
        fontCombo.Items.Clear()

        ' add all the Font keys (the list of installed fonts), if they exist
        For Each newFont As FontFamilyItem In currentFontCatalog.Values
            fontCombo.Items.Add(newFont)
        Next

        ' The separator is a plain String, so the Items list holds both FontFamilyItem and String
        ' entries. Code reading the items has to allow for that.
        fontCombo.Items.Add("============== " + Localizer.Str("Native Font names") + " ==============")

        For Each newFont As FontFamilyItem In currentFontCatalog.Values
            Dim FNnormalized As String = Regex.Replace(newFont.FullNameNative, "\s", "").Replace("-", "")
            Dim FFNnormalized As String = Regex.Replace(newFont.FontFamilyName, "\s", "").Replace("-", "")
            ' Takes the first style in the dictionary as the regular one. First throws if a family
            ' has no styles, so every catalog family needs at least one.
            Dim FSNnormalized As String = Regex.Replace(newFont.FontStyleList.Values.First.FontStyleName, "\s", "")

            ' Add native font name only if it is not equal to the family name or
            ' to the family name + regular style name.
            If FNnormalized <> FFNnormalized AndAlso FNnormalized <> FFNnormalized + FSNnormalized Then
                ' The native entry is a new family named by the native full name. Its styles carry
                ' only the native style names.
                Dim nativeFontFamily As New FontFamilyItem
                nativeFontFamily.FontFamilyName = newFont.FullNameNative
                nativeFontFamily.FontStyleList = New Dictionary(Of String, FontStyleItem)

                For Each item As FontStyleItem In newFont.FontStyleList.Values
                    Dim nativeFontStyle As New FontStyleItem
                    nativeFontStyle.FontStyleName = item.FontStyleNameNative

                    ' Two styles can share one native name. Only the first is kept and the rest
                    ' are written to the trace.
                    If Not nativeFontFamily.FontStyleList.ContainsKey(nativeFontStyle.FontStyleName) Then
                        nativeFontFamily.FontStyleList.Add(nativeFontStyle.FontStyleName, nativeFontStyle)
                    Else
                        ' NB: This line will always be part of trace output
                        Trace.TraceInformation("##" + String.Format("# Duplicate native font style name. Font family: {0}; native font family: {1}; font style: {2}; native font style: {3}",
                        newFont.FontFamilyName, newFont.FullNameNative, item.FontStyleName, item.FontStyleNameNative))
                    End If
                Next

                ' Native entries are appended after the separator, so they always follow the full
                ' family list.
                fontCombo.Items.Add(nativeFontFamily)
            End If
        Next

        ' Reselects the font saved before clearing, now that the rebuilt list is in place.
        SetFontComboListIndex(sCurrentFont, fontCombo)

        Dim numItemsInComboAfter As Integer = fontCombo.Items.Count
        ' A smaller list is only logged with a stack trace. The combo keeps its new contents.
        If numItemsInComboBefore > numItemsInComboAfter Then
            ErrorUtils.LogStackTrace("### PAE-525: The number of fonts in the " & fontCombo.Name & " combo decreased from " & numItemsInComboBefore.ToString() & " to " & numItemsInComboAfter.ToString() & ".")
        End If
    End Sub

    ''' <summary>
    ''' Adds one family to the fallback catalog under fontName, with Regular, Bold, Italic and Bold
    ''' Italic styles. It is used when no InDesign font catalog exists, so a job's font can still be
    ''' shown and picked.
    ''' </summary>
    Private Sub UpdateNoIDFontCatalog(fontName As String)
        Dim newFont As FontFamilyItem
        Dim st As FontStyleItem

        ' Repeat calls for the same font return here, since Dictionary.Add would throw on a
        ' duplicate key.
        If noIDFontCatalog.Keys.Contains(fontName) Then Exit Sub

        ' New type-setting job containing a font name was opened by another profile without InDesign directory

        newFont = New FontFamilyItem
        newFont.FontFamilyName = fontName
        newFont.FontStyleList = New Dictionary(Of String, FontStyleItem)
        ' The native name equals the family name, so PopulateFontCombo never adds a separate
        ' native entry for fallback fonts.
        newFont.FullNameNative = fontName

        ' Set default style
        st = New FontStyleItem
        ' Regular is added first, so it is the style PopulateFontCombo reads with First.
        st.FontStyleName = "Regular"
        newFont.FontStyleList.Add(st.FontStyleName, st)

        ' Add other basic styles
        st = New FontStyleItem
        st.FontStyleName = "Bold"
        newFont.FontStyleList.Add(st.FontStyleName, st)

        st = New FontStyleItem
        st.FontStyleName = "Italic"
        newFont.FontStyleList.Add(st.FontStyleName, st)

        st = New FontStyleItem
        st.FontStyleName = "Bold Italic"
        newFont.FontStyleList.Add(st.FontStyleName, st)

        noIDFontCatalog.Add(fontName, newFont)
    End Sub

    ''' <summary>
    ''' Tries Regular, then Bold, then Italic, and keeps the first style the Font constructor
    ''' accepts for this family. A family that lacks a style makes the constructor throw
    ''' ArgumentException, and the loop moves on. If all three fail, textFont stays Nothing, and in
    ''' Windows Forms each box then falls back to its parent's font.
    ''' </summary>
    Private Sub SetTextBoxFonts(ByVal myFont As FontFamilyItem)
        Dim textFont As Font = Nothing
        For fontIndex As Integer = 1 To 3
            Dim newStyle As FontStyle
            Dim newSize As Single = Me.FontHeight

            Try
                Select Case fontIndex
                    Case 1
                        newStyle = FontStyle.Regular
                    Case 2
                        newStyle = FontStyle.Bold
                    Case 3
                        newStyle = FontStyle.Italic
                End Select
                textFont = New Font(myFont.FontFamilyName, newSize, newStyle)
            Catch ex As ArgumentException
                ' Just continue for now.
                Continue For
            End Try

            ' Reached only after a Font was built, so later styles are not tried.
            Exit For
        Next fontIndex

        ' These boxes hold separator and marker characters, so they use the job font to show those
        ' characters as the job will render them.
        ppChapterString.Font = textFont
        ppPsalmString.Font = textFont
        ppRunningHeaderChapterVerseSeparator.Font = textFont
        ppRunningHeaderConsecutiveSeparator.Font = textFont
        ppRunningHeaderNonConsecutiveSeparator.Font = textFont
        ppConcContinuationChar.Font = textFont
        ppGlossaryCaller.Font = textFont
        ppMarginalVersesTextMarker.Font = textFont
    End Sub


    ''' <summary>
    ''' Put all relevant Job Specification values into a JobSpecs object, that
    ''' holds the data embedded on each job. The object is saved in the relevant job.
    ''' </summary>
    ''' <param name="vrs">collection of values passed on to JobSpecs.SaveSpecs</param>
    Private Function SaveSpecs(vrs As System.Collections.Specialized.NameValueCollection) As JobSpecs
        ' Records the last project and typesetting job in the application settings before anything
        ' else is saved.
        PAGlobal.AppSettings.SaveSetting("Current", "LastPtwProject", m_ScrText.Settings.AnnotatedName)
        PAGlobal.AppSettings.SaveSetting("Current", "LastTypesettingJob", ppTypesettingJob.Text)
        ' Category controls are saved only when the page definition and its category list exist
        ' and the panel's first control is a CtlCategory. The loop then casts every panel control
        ' to CtlCategory.
        If m_SBPageDef IsNot Nothing AndAlso m_SBPageDef.CategoryDefs IsNot Nothing AndAlso FlowLayoutPanel1.Controls.Count > 0 AndAlso TypeOf FlowLayoutPanel1.Controls(0) Is CtlCategory Then
            For Each ctl As CtlCategory In FlowLayoutPanel1.Controls
                Dim cat As SBCategory
                ' Categories are matched by name. A missing one is created and then found by the
                ' same name, so two panel rows with one name both write to a single category and
                ' the later row wins.
                If Not m_SBPageDef.CategoryDefs.Any(Function(c) c.Name = ctl.txtCatName.Text) Then
                    cat = New SBCategory(ctl.txtCatName.Text)
                    m_SBPageDef.CategoryDefs.Add(cat)
                End If
                cat = m_SBPageDef.CategoryDefs.First(Function(c) c.Name = ctl.txtCatName.Text)
                ' The combo's SelectedIndex is cast straight to SBCategoryImageTypes, so the combo
                ' items must be in the enum's value order.
                cat.CategoryImageType = CType(ctl.ComboCatType.SelectedIndex, SBCategoryImageTypes)
                ' The category image path is read back from the button's tooltip text, which is
                ' where the control keeps it.
                cat.ImageFileName = ctl.ToolTip1.GetToolTip(ctl.ButtonCatImageFile)
                cat.UseCatStyles = ctl.CheckBoxCatStyles.Checked
                cat.UseCategorySettings = ctl.CheckBoxUseCatSettings.Checked
                ctl.Changed = False
            Next
            ' Complex layout is stored, and the page definition written to the job folder, only
            ' while that checkbox is enabled. Otherwise the category changes above stay in memory
            ' only.
            If ppCustomLayoutComplex.Enabled Then
                m_SBPageDef.ComplexLayout = ppCustomLayoutComplex.Checked
                m_SBPageDef.SaveChanges(m_Job.JobPath)
            End If
        End If
        ' The third argument is True when no specs file exists yet for this job.
        Dim js As New JobSpecs(m_Job.JobName, m_ScrText, Not IO.File.Exists(m_Job.JobSpecsPath), m_Job.JobSpecsPath)
        js.SaveSpecs(vrs)

        ' Make sure the saved data is up to date w/ the screen
        For Each ctl As Control In m_AllPPcontrols.Values
            ' Each control's Tag is set to the text that was just saved.
            ctl.Tag = ctl.Text
        Next

        Return js
    End Function

    ''' <summary>
    ''' Validate all fields that need it.
    ''' </summary>
    ''' <returns>True if all values are valid. False otherwise</returns>
    Private Function ValidateSpecs(Optional skipIDValidation As Boolean = False) As Boolean
        ' Starts as True-valued success. Only the InDesign and final checks flip it; tab failures
        ' return directly instead.
        Dim hasInidesignError As Boolean = False       ' Note that I assume the best.

        ' Clears earlier error icons first, so only errors from this run are shown.
        ClearValidationErrors()

        ' First... separately...
        If Not skipIDValidation AndAlso Not ValidateIDVersionAndFeatureSet() Then
            hasInidesignError = True
        End If

        ' Exit Function returns the default False. Checking stops at the first failing tab, so the
        ' tabs after it are not validated in that run.
        If Not ValidateBasicTabValues() Then
            Exit Function
        End If

        If Not ValidateCVTabValues() Then
            Exit Function
        End If

        ' PAE-810 Some JobSpecs enhancement #78
        If Not ValidateHeadingsTabValues() Then
            Exit Function
        End If

        If Not ValidateFootnotesTabValues() Then
            Exit Function
        End If

        If Not ValidateTextSpacingTabValues() Then
            Exit Function
        End If

        If Not ValidateHeaderFooterTabValues() Then
            Exit Function
        End If

        If Not ValidateOtherTabValues() Then
            Exit Function
        End If

        If Not ValidateLayoutTabValues() Then
            Exit Function
        End If

        If Not ValidateAlignmentHelperTabValues() Then
            Exit Function
        End If

        ' These last three checks always run once all tabs pass. Each may prompt the user, and any
        ' failure makes the whole result False.
        If Not ValidateHeaderFooterFields() Then
            hasInidesignError = True
        End If

        If Not skipIDValidation AndAlso Not ValidateWRComposerBug() Then
            hasInidesignError = True
        End If

        If Not ValidateSB() Then
            hasInidesignError = True
        End If

        Return Not hasInidesignError
    End Function

    ''' <summary>
    ''' Books with no Scripture need no header checks. Otherwise the first missing item found asks
    ''' one Yes/No question, and that answer is the result, so later items are not checked. Example:
    ''' empty headers asks only about emptiness and never about page numbers.
    ''' </summary>
    Private Function ValidateHeaderFooterFields() As Boolean
        If Not Utilities.ReferenceUtilities.BookSetContainsScripture(m_SelectedBooks) Then
            Return True
        End If

        ' Header or footer

        If Not ShowingHeaderOrFooter() Then
            Dim ans As MsgBoxResult = MsgBox(Localizer.Str("The headers and footers are empty. Is this OK?"), MsgBoxStyle.YesNo)
            Return ans = MsgBoxResult.Yes
        End If
        ' The English text goes in beside the localized one, which TestableMessageBox receives as
        ' a separate argument.
        If Not ShowingHeaderFooterPageNumber() Then
            ' No header or footer contains pagenumber
            Dim ans As DialogResult = UI.TestableMessageBox(
                "The headers and footers do not contain page numbers. Is this OK?",
                Localizer.Str("The headers and footers do not contain page numbers. Is this OK?"),
                Localizer.Str("Publishing Assistant"),
                MessageBoxButtons.YesNo,
                MessageBoxIcon.Question)
            Return ans = DialogResult.Yes
        End If
        If Not ShowingHeaderFooterCVReferences() Then
            ' No header or footer contains any ch:vs reference
            Dim ans As MsgBoxResult = MsgBox(Localizer.Str("The headers and footers do not contain references. Is this OK?"), MsgBoxStyle.YesNo)
            Return ans = MsgBoxResult.Yes
        End If
        ' Separate headers and footers for left and right pages
        If m_Job IsNot Nothing AndAlso m_Job.JobCreationPaVersion >= 3 Then
            If Not ShowingLPCVReferences() Then
                ' No header or footer contains any ch:vs reference
                Dim ans As MsgBoxResult = MsgBox(Localizer.Str("Left page headers and footers do not contain references. Is this OK?"), MsgBoxStyle.YesNo)
                Return ans = MsgBoxResult.Yes
            End If
            If Not ShowingRPCVReferences() Then
                ' No header or footer contains any ch:vs reference
                Dim ans As MsgBoxResult = MsgBox(Localizer.Str("Right page headers and footers do not contain references. Is this OK?"), MsgBoxStyle.YesNo)
                Return ans = MsgBoxResult.Yes
            End If
            If Not ShowingLPPageNumber() Then
                ' No header or footer contains page number
                Dim ans As MsgBoxResult =
                MsgBox(Localizer.Str("Left page headers and footers do not contain page numbers. Is this OK?"), MsgBoxStyle.YesNo)
                Return ans = MsgBoxResult.Yes
            End If
            If Not ShowingRPPageNumber() Then
                ' No header or footer contains page number
                Dim ans As MsgBoxResult =
                MsgBox(Localizer.Str("Right page headers and footers do not contain page numbers. Is this OK?"), MsgBoxStyle.YesNo)
                Return ans = MsgBoxResult.Yes
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Prompts only when InDesign is connected, the composer name starts with "Adobe World", the
    ''' InDesign version is below 6.0.3, and the job has not stored a don't-ask flag. Example:
    ''' version 5.0.4 is below 6.0.3 and prompts, while 6.0.3 returns True at once.
    ''' </summary>
    Private Function ValidateWRComposerBug() As Boolean
        If PAGlobal.IDApp IsNot Nothing Then
            If ppNRComposer.Text.StartsWith("Adobe World") Then
                Dim id_version = New Version(PAGlobal.IDApp.Version)
                Dim idVersionThatFixedTheBug = New Version("6.0.3")
                If id_version < idVersionThatFixedTheBug Then
                    If m_Job.AdjustmentProps.DontAskWRComposerBug Then Return True
                    Dim Msg = Localizer.Str("The World Ready Composer has a bug with auto-generated numbers over 99. The Page Num paragraph style will be set to use the Adobe Paragraph Composer!") +
                            vbCrLf + vbCrLf + Localizer.Str("OK to continue?")
                    Using fm As New WarningForm()
                        fm.SetStrings(Msg,
                                      "The World Ready Composer has a bug with auto-generated numbers over 99. The Page Num paragraph style will be set to use the Adobe Paragraph Composer! OK to continue?",
                                      Localizer.Str("Warning"), False, Localizer.Str("Do not tell me again"), "")
                        fm.ShowDialog()
                        ' Assigning to the function name sets the return value, which is then read
                        ' back for the checkbox test.
                        ValidateWRComposerBug = (fm.UserResponse = DialogResult.Yes)
                        ' The don't-ask flag is kept only after a Yes, so a No answer leads to the
                        ' question being asked again next time.
                        If ValidateWRComposerBug AndAlso fm.DoNotTellAgain Then
                            m_Job.AdjustmentProps.DontAskWRComposerBug = True
                        End If
                        fm.Close()
                    End Using
                    Return ValidateWRComposerBug
                Else
                    Return True
                End If
            Else
                Return True
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Connects to InDesign if needed, then checks that the running release and region match the
    ''' ones picked on the form. A mismatch marks the field with an error and logs both values.
    ''' Region mismatches are ignored when the AllowAllRegions setting is "True".
    ''' </summary>
    Private Function ValidateIDVersionAndFeatureSet() As Boolean
        Dim isValid As Boolean = True
        Dim idVersion As String = ""

        ErrorProvider1.SetError(ppIDVersion, "")
        ErrorProvider1.SetError(ppIDVersionRegion, "")

        If PAGlobal.IDApp IsNot Nothing Then
            Try
                idVersion = PAGlobal.IDApp.Version
            Catch ex As Exception
                ' An object that cannot report its version is dropped, so the checks below treat
                ' InDesign as not connected.
                PAGlobal.IDApp = Nothing
            End Try
        End If

        If Not Utilities.IDUtilities.IsIDAppRunning() Then
            ' Starts the version the user selected. If that fails, the name comparisons are
            ' skipped and the result is False.
            If Not Utilities.IDUtilities.CreateIdAppObject(UserSelectedIDVersion()) Then
                isValid = False
            End If
        End If

        If isValid AndAlso PAGlobal.IDApp IsNot Nothing Then
            idVersion = PAGlobal.IDApp.Version
        End If

        If isValid Then
            If PAGlobal.IDVersion.ReleaseName <> ppIDVersion.Text Then
                isValid = False
                ErrorProvider1.SetError(ppIDVersion, Localizer.Str("Wrong version of InDesign is running: ") + PAGlobal.IDVersion.ReleaseName)
                ErrorUtils.LogParameters("PAGlobal.IDVersion.ReleaseName", PAGlobal.IDVersion.ReleaseName, "ppIDVersion.Text", ppIDVersion.Text)
            End If
            If PAGlobal.IDVersion.RegionName <> ppIDVersionRegion.Text AndAlso PAGlobal.AppSettings.GetSetting("General", "AllowAllRegions", "False") <> "True" Then
                isValid = False
                ErrorProvider1.SetError(ppIDVersionRegion, Localizer.Str("Wrong version of InDesign is running: ") + PAGlobal.IDVersion.RegionName)
                ErrorUtils.LogParameters("PAGlobal.IDVersion.RegionName", PAGlobal.IDVersion.RegionName, "ppIDVersionRegion.Text", ppIDVersionRegion.Text)
            End If
        End If

        ' On a mismatch, if the settings allow it and the user has not refused, the running
        ' InDesign is shut down (asking about unsaved documents) and the selected version started.
        ' Success clears both error icons and turns the result back to True.
        If Not isValid AndAlso PAGlobal.AppSettings.AttemptOpenCorrectIDVersion AndAlso Not IDRegionRegistry.UserRefused Then
            If PAGlobal.IDApp IsNot Nothing Then
                Utilities.IDUtilities.ShutdownInDesign(InDesign.idSaveOptions.idAsk)
            End If
            If Utilities.IDUtilities.CreateIdAppObject(UserSelectedIDVersion()) Then
                isValid = True
                ErrorProvider1.SetError(ppIDVersion, Nothing)
                ErrorProvider1.SetError(ppIDVersionRegion, Nothing)
            End If
        End If

        Return isValid
    End Function

#End Region

#Region "Clear validation errors"
    ''' <summary>
    ''' An empty message removes the error icon from each control. Any control a validator marks
    ''' must be listed here, or its icon stays after the problem is fixed.
    ''' </summary>
    Private Sub ClearValidationErrors()
        ErrorProvider1.SetError(ppIDVersion, "")
        ErrorProvider1.SetError(ppIDVersionRegion, "")
        ErrorProvider1.SetError(ppFontSize, "")
        ErrorProvider1.SetError(ppSpacingInterline, "")
        ErrorProvider1.SetError(ppPageWidth, "")
        ErrorProvider1.SetError(ppPageHeight, "")
        ErrorProvider1.SetError(ppMarginTop, "")
        ErrorProvider1.SetError(ppMarginBottom, "")
        ErrorProvider1.SetError(ppMarginInside, "")
        ErrorProvider1.SetError(ppMarginOutside, "")
        ErrorProvider1.SetError(ppColumnGutter, "")
        ErrorProvider1.SetError(ppColumnGutterRuleTopOffset, "")
        ErrorProvider1.SetError(ppColumnGutterRuleBottomOffset, "")
        ErrorProvider1.SetError(ppFontTitleCenteredChapterSize, "")
        ErrorProvider1.SetError(ppSpacingTitleCenteredChapterInterline, "")
        ErrorProvider1.SetError(ppSpacingTitleCenteredChapterMarginTop, "")
        ErrorProvider1.SetError(ppSpacingTitleCenteredChapterMarginBottom, "")
        ErrorProvider1.SetError(ppTitleMainSize, "")
        ErrorProvider1.SetError(ppFontTitleSectionSize, "")
        ErrorProvider1.SetError(ppSpacingTitleSectionInterline, "")
        ErrorProvider1.SetError(ppSpacingTitleSectionMarginTop, "")
        ErrorProvider1.SetError(ppSpacingTitleSectionMarginBottom, "")
        ErrorProvider1.SetError(ppFontTitleSectionReferenceSize, "")
        ErrorProvider1.SetError(ppFontTitleMajorSectionSize, "")
        ErrorProvider1.SetError(ppSpacingTitleMajorSectionInterline, "")
        ErrorProvider1.SetError(ppSpacingTitleMajorSectionMarginTop, "")
        ErrorProvider1.SetError(ppSpacingTitleMajorSectionMarginBottom, "")
        ErrorProvider1.SetError(ppFontTitleMajorSectionReferenceSize, "")
        ErrorProvider1.SetError(ppFontTitleSubSectionSize, "")
        ErrorProvider1.SetError(ppSpacingTitleSubSectionInterline, "")
        ErrorProvider1.SetError(ppSpacingTitleSubSectionMarginTop, "")
        ErrorProvider1.SetError(ppSpacingTitleSubSectionMarginBottom, "")
        ErrorProvider1.SetError(ppFontTitleSubSectionReferenceSize, "")
        ErrorProvider1.SetError(ppFontSizeNotes, "")
        ErrorProvider1.SetError(ppSpacingInterlineNotes, "")
        ErrorProvider1.SetError(ppNoteFrameGutterWidth, "")
        ErrorProvider1.SetError(ppEFnoteNumbering, "")
        ErrorProvider1.SetError(ppSpacingWordBasic, "")
        ErrorProvider1.SetError(ppSpacingWordSquash, "")
        ErrorProvider1.SetError(ppSpacingWordStretch, "")
        ErrorProvider1.SetError(ppSpacingLetterBasic, "")
        ErrorProvider1.SetError(ppSpacingLetterSquash, "")
        ErrorProvider1.SetError(ppSpacingLetterStretch, "")
        ErrorProvider1.SetError(ppSpacingGlyphScaleBasic, "")
        ErrorProvider1.SetError(ppSpacingGlyphScaleSquash, "")
        ErrorProvider1.SetError(ppSpacingGlyphScaleStretch, "")
        ErrorProvider1.SetError(ppHyphenationZone, "")
        ErrorProvider1.SetError(ppFontRunningHeaderSize, "")
        ErrorProvider1.SetError(ppRunningHeaderSpaceBelow, "")
        ErrorProvider1.SetError(ppRunningHeaderChapterVerseSeparator, "")
        ErrorProvider1.SetError(ppTableSpaceBefore, "")
        ErrorProvider1.SetError(ppTableSpaceAfter, "")
        ErrorProvider1.SetError(ppDiglotSecondaryProject, "")
        ErrorProvider1.SetError(ppDiglotSecondaryProjectJob, "")
        ErrorProvider1.SetError(ppDiglotSecondaryProjectColWidth, "")
        ErrorProvider1.SetError(LabelNoteCategories, "")
        ErrorProvider1.SetError(ButtonEditSbLayout, "")
        ErrorProvider1.SetError(ppBISFootnoteBaselineOffset, "")
    End Sub

#End Region


End Class

End Namespace
