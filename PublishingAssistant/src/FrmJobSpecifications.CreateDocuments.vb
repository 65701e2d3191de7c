' Runs the job specifications form's command buttons and fills its "pp" controls from defaults or
' from a saved template. Creating and appending follow the same path: gather the user's choices,
' validate them, save them as the job's specs, hide the form, then hand the selected books to the
' job's AddDocsToJob. Choosing a template reads its stylesheet lines and routes each setting
' through SetControlValue into the matching control; a starred setting also locks that control.
' The font catalog is cached in currentFontCatalog under currentFontCatalogKey and is rebuilt only
' when the chosen InDesign version's key differs. The methods share form state, chiefly m_Job,
' m_SelectedBooks and m_IgnoreClick.
Imports System.IO
Imports SIL.Windows.Forms
Imports SIL.Scripture

Imports Paratext.Data
Imports Paratext.Data.Checking
Imports Paratext.Data.ProjectSettingsAccess
Imports Paratext.PublicationDesign.LungoPublisher
Imports PublishingAssistant.Utilities

Imports InDesign

Namespace PublishingAssistant
Partial Public Class FrmJobSpecifications
    Inherits Form

#Region "***** Specifications Form - command buttons *****"

    ''' <summary>
    ''' Returns True when some check has not passed and the user answers No or Cancel, so the caller
    ''' should stop. It returns False when there are no errors, or when the user chooses Yes to
    ''' proceed anyway.
    ''' </summary>
    Private Function CheckingStatusProblems() As Boolean
        ' The project-files write lock is taken and then released at once, before any checking
        ' status is read.
        Dim lockObtained As WriteLock = WriteLockManager.Default.ObtainLock(
            WriteScope.ProjectFiles(m_ScrText.Name), "", Nothing, False)
        lockObtained.ReleaseAndNotify(Nothing)

        ' Maps each check type to the label that starts its lines in the error list. This copy
        ' holds untranslated text for the first message, and the copy at checkTypes2 holds
        ' localized text for the second.
        Dim checkTypes As New Dictionary(Of PtxUtils.Enum(Of CheckType), String)
        checkTypes.Add(CheckType.ChapterVerse, "Chapter-verse check:")
        checkTypes.Add(CheckType.Marker, "Marker check:")
        checkTypes.Add(CheckType.Reference, "Reference check:")

        Dim errMessage = ""
        Dim errorList = CheckingStatuses.FormatErrors(m_ScrText, m_ScrText.Settings.BooksPresentSet, checkTypes)
        For Each msg As String In errorList
            errMessage += msg + vbCrLf + vbCrLf
        Next

        ' An empty error list means every present book passed the three checks, so no question is
        ' asked.
        If errMessage.Length = 0 Then Return False

        Dim m1 =
            "The following checks have not been successfully run on the following books:" & vbCrLf & vbCrLf
        m1 += errMessage & vbCrLf &
              "Without clean checks Publishing Assistant may not function properly so we strongly encourage you to return to Paratext to run these checks." & vbCrLf & vbCrLf
        m1 += "Do you wish to ignore this warning and proceed with typesetting?"

        ' The same message is built again from localized strings; TestableMessageBox is given both
        ' the untranslated and the localized text.
        Dim checkTypes2 As New Dictionary(Of PtxUtils.Enum(Of CheckType), String)
        checkTypes2.Add(CheckType.ChapterVerse, NetLoc.Localizer.Str("Chapter-verse check:"))
        checkTypes2.Add(CheckType.Marker, NetLoc.Localizer.Str("Marker check:"))
        checkTypes2.Add(CheckType.Reference, NetLoc.Localizer.Str("Reference check:"))

        Dim errMessage2 = ""

        Dim errorList2 = CheckingStatuses.FormatErrors(m_ScrText, m_ScrText.Settings.BooksPresentSet, checkTypes2)
        For Each msg As String In errorList2
            errMessage2 = errMessage2 + msg + vbCrLf + vbCrLf
        Next

        Dim m2 =
            NetLoc.Localizer.Str(
                "The following checks have not been successfully run on the following books:") & vbCrLf & vbCrLf
        m2 = m2 + errMessage2 & vbCrLf &
             NetLoc.Localizer.Str(
                 "Without clean checks Publishing Assistant may not function properly so we strongly encourage you to return to Paratext to run these checks.") & vbCrLf & vbCrLf
        m2 = m2 +
             NetLoc.Localizer.Str("Do you wish to ignore this warning and proceed with typesetting?")

        Return UI.TestableMessageBox(m1, m2, NetLoc.Localizer.Str("Publishing Assistant"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation) <> DialogResult.Yes
    End Function

    ''' <summary>
    ''' Returns True only when the selected books were added to the open InDesign document. It
    ''' returns False if InDesign cannot be reached, no document is open, the document's location is
    ''' not recognised, or the specs fail validation.
    ''' </summary>
    Private Function AppendToOpenDoc() As Boolean

        If Not IDUtilities.CreateIdAppObject(UserSelectedIDVersion()) Then
            Return False
        End If

        ' Appending needs an existing document to extend, so an empty InDesign session stops here.
        If PAGlobal.IDApp.Documents.Count = 0 Then
            MsgBox(NetLoc.Localizer.Str("You must have a document open before using this command"), If(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, MsgBoxStyle.ApplicationModal))
            Return False
        End If

        Dim appendedDoc As ClsDocument = Nothing
        Dim appendedPaBook As PABook = Nothing
        ' On success, appendedDoc and appendedPaBook describe the active document. The job adopts
        ' that book, and the active PA document wraps the open InDesign document instead of a new
        ' one.
        If Common.CheckAndGetActiveDocumentLocation(appendedDoc, appendedPaBook) Then
            m_Job.JobBook = appendedPaBook
            ' The job's document creation appends to the open document as the program's document
            ActiveCacheUtilities.ActiveDocument = Documents.PADocument.CreatePADocument(m_Job, New BreakingChanges(appendedDoc.DocPrefs), appendedDoc.IdDoc)
        Else
            Return False
        End If

        'Users should not be able to append everything included in the doc. If they try, the doc is actually being erased & so shouldn't be called an append.
        For Each bookId In m_SelectedBooks.SelectedBookIds
            ' Any selected book equal to the open document's own book aborts the append before any
            ' specs are gathered or saved.
            If appendedDoc.DocPrefs.BookId = bookId Then
                Throw New InvalidPADataException(
                    "You are not allowed to append a book onto itself.",
                    NetLoc.Localizer.Str("You are not allowed to append a book onto itself."))
            End If
        Next

        ' The choices are gathered before validation, and nothing is saved when validation fails.
        Dim specsFromUser = GatherUserChoices(True)

        If Not ValidateSpecs(False) Then Return False

        m_Job.JobSpecs = SaveSpecs(specsFromUser)

        ' Hiding the form and pumping messages lets the hide take effect on screen before the long
        ' InDesign work starts.
        Visible = False
        System.Windows.Forms.Application.DoEvents()

        Dim docType = GetDocumentType(specsFromUser)
        Paratext.Base.UsageTracker.TrackUsage("Layout Type", docType, "Append")
        Paratext.Base.UsageTracker.TrackUsage("ID Version", ppIDVersion.Text, "Append")
        Paratext.Base.UsageTracker.TrackUsage("ID Region", ppIDVersionRegion.Text, "Append")
        Paratext.Base.UsageTracker.TrackUsage("Project GUID", Me.m_ScrText.Settings.Guid.ToString(), "Append")

        ' The first selected book is the one reported with the layout-type usage record.
        Dim SecondBookID As String = m_SelectedBooks.SelectedBookIds.First
        ' Counts as a diglot only when a secondary project is also named; that project's GUID is
        ' then tracked as well.
        If ppDiglot.Text = "Yes" AndAlso ppDiglotSecondaryProject.Text <> "" Then
            Dim SecondProject = ScrTextCollection.Get(Paratext.Base.ParatextUtils.GetNameFromProjectCombo(ppDiglotSecondaryProject.Text), False, False)
            Common.TrackProjectUsage("Diglot", Me.m_ScrText, SecondProject, "Append", SecondBookID)
            Paratext.Base.UsageTracker.TrackUsage("Secondary Project GUID", SecondProject.Settings.Guid.ToString(), "Append")
        ElseIf ppStudyBible.Text = "Yes" Then
            Common.TrackProjectUsage("Custom", Me.m_ScrText, Nothing, "Append", SecondBookID)
        Else
            Common.TrackProjectUsage("Basic", Me.m_ScrText, Nothing, "Append", SecondBookID)
        End If

        For Each bookId In m_SelectedBooks.SelectedBookIds
            Paratext.Base.UsageTracker.TrackUsage("Book ID", bookId, "Append")
        Next

        Trace.TraceInformation("~~~ {0}", "Append " & m_SelectedBooks.AllIds)

        ' Records the project directory, job name and a book name for the first selected book. The
        ' book name is its file-name digits followed by its three-letter Canon id.
        ActiveCacheUtilities.RecordActiveNames(m_ScrText.Directory, m_Job.JobName,
                          PAUtilities.BookFileNameDigits(m_SelectedBooks.FirstSelectedBookNum) &
                          Canon.BookNumberToId(m_SelectedBooks.FirstSelectedBookNum))

        appendedDoc.DebugSave()
        Dim doResult As JobResultTypes
        ' If AddDocsToJob throws, the Finally block still runs and the exception passes on to the
        ' click handler's CatchClickExceptions. When it returns normally, doResult is NoProblem.
        Try
            m_Job.AddDocsToJob(m_SelectedBooks, Me, False, True)
            doResult = JobResultTypes.NoProblem
        Finally
            ' Runs whether or not the append succeeded. It closes the progress window, writes the
            ' current book selection back into the saved specs, and refreshes the books button and
            ' the create/append buttons.
            PAGlobal.ProgressForm.Close()

            'Get rid of any books changed during the operation
            specsFromUser.Set("Books", m_SelectedBooks.Books)
            SaveSpecs(specsFromUser)

            cmdBooks.Text = BookSetX.Summary(m_SelectedBooks, Nothing)

            EnableDisableCreateAppendButtons()
        End Try

        ' NoProblem and CreateFinished count as success, and every other result counts as failure.
        Select Case doResult
            Case JobResultTypes.UserCancelled, JobResultTypes.TaggedTextFailed, JobResultTypes.IdCreateFailed, JobResultTypes.AdjustFailed
                Return False
            Case JobResultTypes.NoProblem, JobResultTypes.CreateFinished
                Return True
            Case Else
                Return False
        End Select

    End Function

    ''' <summary>
    ''' Exceptions from job creation are caught by CatchClickExceptions, after which the controls
    ''' are re-enabled for the job's new state.
    ''' </summary>
    Private Sub ButtonCreate_New_Job_Click(sender As Object, e As EventArgs) Handles ButtonCreate_New_Job.Click
        DebugUtilities.CatchClickExceptions(AddressOf CreateNewJob)
        EnableDisableControls()
    End Sub

    Private Sub ButtonCreateIDDocs_Click(sender As Object, e As EventArgs) Handles ButtonCreateIDDocs.Click,
            CreateInDesignDocumentsToolStripMenuItem.Click
        DebugUtilities.CatchClickExceptions(AddressOf CreateIDDocs)
    End Sub

    Private Sub ButtonAppendToOpenDocument_Click(sender As Object, e As EventArgs) Handles ButtonAppendToOpenDocument.Click,
            AppendToolStripMenuItem.Click
        ' The form closes with OK only after an append that reports success.
        DebugUtilities.CatchClickExceptions(Sub() If AppendToOpenDoc() Then DialogResult = DialogResult.OK)
    End Sub

    ''' <summary>
    ''' Saves the checked specifications, then makes the documents of the chosen books in the job's
    ''' InDesign book. As when appending, the form steps aside for the work in InDesign.
    ''' </summary>
    Private Sub CreateIDDocs()
        ' Validation runs on the gathered choices before anything is saved; invalid specs leave
        ' the form open.
        Dim specsFromUser = GatherUserChoices(True)
        If Not ValidateSpecs(False) Then Return
        SaveSpecs(specsFromUser)
        ' The job reloads its specs from what SaveSpecs just stored, so AddDocsToJob works from
        ' the saved values.
        m_Job.RefreshJobSpecs()
        Visible = False
        m_Job.AddDocsToJob(m_SelectedBooks, Me, False, False)
        ' Setting DialogResult closes the modal form with OK once the documents are made.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdBooks_Click(sender As Object, e As EventArgs) Handles cmdBooks.Click
        ' The chooser offers only books present in the project and starts from the current
        ' selection.
        Using chooser As New Paratext.Base.CommonForms.BookChooserForm(NetLoc.Localizer.Str("Books to typeset"),
                m_ScrText.Settings.BooksPresentSet, m_SelectedBooks)
            If chooser.ShowDialog(Me) = DialogResult.OK Then
                ' Books chosen by priority instead of by name leave the selection as it was.
                Dim books = CType(chooser.SelectedPassages, BookSet)
                ' The chosen set is copied into a new BookSet instead of being kept as the
                ' chooser's object.
                If books IsNot Nothing Then m_SelectedBooks = New BookSet(books)
            End If
        End Using
        ' The summary and buttons are refreshed even when the chooser was cancelled.
        cmdBooks.Text = BookSetX.Summary(m_SelectedBooks, Nothing)
        EnableDisableCreateAppendButtons()
    End Sub

    Private Sub cmdPODAdjust_Click(sender As Object, e As EventArgs) Handles cmdPODAdjust.Click, AdjustJobForPODToolStripMenuItem.Click
        ' The print on demand settings are asked for only when the page size or margins do not suit.
        If SetupPODJob(False) Then
            UI.TestableMessageBox("This job's specifications are already POD compliant.",
                NetLoc.Localizer.Str("This job's specifications are already POD compliant."), NetLoc.Localizer.Str("Print on Demand"),
                MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If
        EnableDisableControls()
    End Sub
#End Region

#Region "***** Specifications Form - Save and Read dialog box *****"
    ''' <summary>
    ''' Walks the control tree recursively and passes only controls without children to
    ''' SetComboIndexToFirstItem. A container is searched, but is not itself reset.
    ''' </summary>
    Private Sub LoadSpecificationCombosDefaults(ctrls As Control.ControlCollection)
        Dim tc As Control
        For Each tc In ctrls
            If tc.Controls.Count > 0 Then
                LoadSpecificationCombosDefaults(tc.Controls)
            Else
                SetComboIndexToFirstItem(tc)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resets a "pp" combo box to its first item. It skips face-name combos, title style combos,
    ''' the job and project pickers, and every InDesign version combo, because other code sets
    ''' those. For example, ppTitleMainStyle ends in "Style" and contains "Title", so it keeps its
    ''' value.
    ''' </summary>
    Private Shared Sub SetComboIndexToFirstItem(ByVal ctl As Control)
        If Not ctl.Name.StartsWith("pp") Then Return
        Dim cmb As ComboBox = TryCast(ctl, ComboBox)
        If IsNothing(cmb) Then Return
        If ctl.Name.EndsWith("FaceName") OrElse (ctl.Name.EndsWith("Style") AndAlso ctl.Name.Contains("Title")) Then Return
        If ctl.Name.EndsWith("TypesettingJob") OrElse ctl.Name.EndsWith("PtwProject") Then Return
        If ctl.Name.Contains("IDVersion") Then Return

        ' A combo with an empty list is left unselected, since index 0 would be out of range.
        If cmb.Items.Count = 0 Then Return
        cmb.SelectedIndex = 0
    End Sub

    Private Sub SetSpecificationDefaults()

        ' Combos are reset to their first items first, so the explicit values below override them.
        LoadSpecificationCombosDefaults(Controls)

        ppUseSavedStylesheet.Text = "None"

        ' The face name is set after the font, because the faces offered depend on the chosen
        ' font.
        ppFontName.Text = DefaultJobFont()
        SetDefaultFaceName()
        ppFontSize.Text = "9 pt"

        ppSpacingInterline.Text = "10 pt"

        ppPageWidth.Text = "139 mm"
        ppPageHeight.Text = "215 mm"
        ppMarginTop.Text = "12 mm"
        ppMarginBottom.Text = "12 mm"
        ppMarginInside.Text = "14 mm"
        ppMarginOutside.Text = "10 mm"

        ppColumnGutter.Text = "5 mm"
        PictureBoxTemplate.Image = Nothing

        ' An empty text leaves the field blank instead of giving it a value.
        ppColumnGutterRuleTopOffset.Text = ""
        ppColumnGutterRuleBottomOffset.Text = ""

        ppPsalmString.Text = "Psalm"
        ppChapterString.Text = ""

        ppFontTitleCenteredChapterSize.Text = ""
        ' The title combos were skipped by the combo reset, so this one gets its value here.
        ppFontTitleCenteredChapterStyle.Text = "Bold"
        ppSpacingTitleCenteredChapterInterline.Text = ""
        ppSpacingTitleCenteredChapterMarginTop.Text = ""
        ppSpacingTitleCenteredChapterMarginBottom.Text = ""

        ppTitleMainFontName.Text = DefaultJobFont()
        SetDefaultTitleMainStyle()
        ppTitleMainSize.Text = ""

        ppFontTitleSectionFontName.Text = DefaultJobFont()
        SetDefaultTitleSectionStyle()
        ppFontTitleSectionSize.Text = ""
        ppSpacingTitleSectionInterline.Text = ""
        ppSpacingTitleSectionMarginTop.Text = ""
        ppSpacingTitleSectionMarginBottom.Text = ""
        ppFontTitleSectionReferenceSize.Text = ""

        ppFontTitleMajorSectionFontName.Text = DefaultJobFont()
        SetDefaultTitleMajorSectionStyle()
        ppFontTitleMajorSectionSize.Text = ""
        ppSpacingTitleMajorSectionInterline.Text = ""
        ppSpacingTitleMajorSectionMarginTop.Text = ""
        ppSpacingTitleMajorSectionMarginBottom.Text = ""
        ppFontTitleMajorSectionReferenceSize.Text = ""

        ppFontTitleSubSectionFontName.Text = DefaultJobFont()
        SetDefaultTitleSubSectionStyle()
        ppFontTitleSubSectionSize.Text = ""
        ppSpacingTitleSubSectionInterline.Text = ""
        ppSpacingTitleSubSectionMarginTop.Text = ""
        ppSpacingTitleSubSectionMarginBottom.Text = ""
        ppFontTitleSubSectionReferenceSize.Text = ""

        ppFontSizeNotes.Text = "7.5 pt"

        ppSpacingInterlineNotes.Text = "8 pt"
        ppNoteFrameRuleLeading.Text = ""
        ppNoteFrameGutterWidth.Text = ""

        ppBISFootnoteBaselineOffset.Text = "0"
        ppNoteframeBIS.Text = ""

        ppSpacingWordBasic.Text = "100"
        ppSpacingWordSquash.Text = "90"
        ppSpacingWordStretch.Text = "125"

        ppSpacingLetterBasic.Text = "0"
        ppSpacingLetterSquash.Text = "-5"
        ppSpacingLetterStretch.Text = "5"

        ppSpacingGlyphScaleBasic.Text = "100"
        ppSpacingGlyphScaleSquash.Text = "97"
        ppSpacingGlyphScaleStretch.Text = "103"

        ppHyphenLimit.Text = "1"
        ppHyphenateWordsWithAtLeast.Text = "5"
        ppHyphenationZone.Text = "0 mm"

        ' The header combos are set by the key of a HeaderContentsEnum value, not by display text.
        ' Both page sides get a chapter-verse range in the centre and a chapter range on the
        ' outside.
        SetComboListIndexByKey(HeaderContentsEnum.ChapterVerseRefRange.ToString(), ppHeaderCenterLP)
        SetComboListIndexByKey(HeaderContentsEnum.ChapterVerseRefRange.ToString(), ppHeaderCenterRP)
        SetComboListIndexByKey(HeaderContentsEnum.ChapterRefRange.ToString(), ppHeaderOutsideLP)
        SetComboListIndexByKey(HeaderContentsEnum.ChapterRefRange.ToString(), ppHeaderOutsideRP)

        ppFontRunningHeaderSize.Text = ""
        ppRunningHeaderSpaceBelow.Text = ""
        ' Each running-header separator takes the project's own setting when that setting is
        ' non-empty, and otherwise falls back to the literal default.
        If Not IsNothing(m_ScrText) AndAlso m_ScrText.Settings.ChapterVerseSeparator <> "" Then
            ppRunningHeaderChapterVerseSeparator.Text = m_ScrText.Settings.ChapterVerseSeparator
        Else
            ppRunningHeaderChapterVerseSeparator.Text = "."
        End If

        If Not IsNothing(m_ScrText) AndAlso (m_ScrText.Settings.GetSetting(Setting.ConsecutiveVerseSeparator, "") <> "") Then
            ppRunningHeaderConsecutiveSeparator.Text = m_ScrText.Settings.GetSetting(Setting.ConsecutiveVerseSeparator, "")
        Else
            ppRunningHeaderConsecutiveSeparator.Text = ",figurespace"
        End If

        If Not IsNothing(m_ScrText) AndAlso (m_ScrText.Settings.GetSetting(Setting.VerseRangeSeparator, "") <> "") Then
            ppRunningHeaderNonConsecutiveSeparator.Text = m_ScrText.Settings.GetSetting(Setting.VerseRangeSeparator, "")
        Else
            ppRunningHeaderNonConsecutiveSeparator.Text = "endash"
        End If

        If Not IsNothing(m_ScrText) AndAlso (m_ScrText.Settings.GetSetting(Setting.Intro_RangeOfRefs_VerseSeparator, "") <> "") Then
            ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Text = m_ScrText.Settings.GetSetting(Setting.Intro_RangeOfRefs_VerseSeparator, "")
        Else
            ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Text = "-"
        End If

        ppImageToCaptionSpace.Text = ""
        ppTableSpaceBefore.Text = ""
        ppTableSpaceAfter.Text = ""
        ppGlossaryCaller.Text = "*"

        ppMarginalVersesOffset.Text = "1.5 mm"
        ppMarginalVersesTextMarker.Text = "§"
        ppHorizontalScaling.Text = "100"

        ppDiglotSecondaryProject.Text = ""
        ppDiglotSecondaryProjectJob.Text = ""
        ppDiglotSecondaryProjectColWidth.Text = ""

        ppConcContinuationChar.Text = "»"

        ppCustomLayoutSimple.Checked = True

        ppASHDescenderPadding.Text = ""
        ppASHNotePercentage.Text = "75 %"

        ppTTMEffectiveHeaderHeight.Text = ""
        ppTTMMarginToTopOfHeaderOffset.Text = ""

        ' The custom print-on-demand size starts at the first size in the POD calculator's list,
        ' written in millimetres.
        m_CustomPODWidth = Archiving.PODCalculator.PageSizes()(0).Width.ToString & " mm"
        m_CustomPODHeight = Archiving.PODCalculator.PageSizes()(0).Height.ToString & " mm"
    End Sub

    ''' <summary>
    ''' Test mode uses a fixed test font so results do not depend on the fonts of the machine.
    ''' </summary>
    Private Shared Function DefaultJobFont() As String
        If UI.TestMode Then Return "Charis SIL PA Test"
        Return "Times New Roman"
    End Function

    ''' <summary>
    ''' Refills the template list. With keepSelection, the previous choice is restored if it is
    ''' still listed; otherwise the first entry is chosen.
    ''' </summary>
    Private Sub PopulateStylesheets(Optional keepSelection As Boolean = False)
        Dim currSelection As String = ""
        If keepSelection Then currSelection = ppUseSavedStylesheet.Text

        PopulateStylesheetsControl(ppUseSavedStylesheet, m_Job, False)
        If keepSelection Then
            ' m_IgnoreClick makes the selection handler return at once, so restoring the same name
            ' does not reload the template into the form.
            m_IgnoreClick = True
            Dim foundIt = SetComboBoxIndex(currSelection, ppUseSavedStylesheet)
            m_IgnoreClick = False
            ' The fallback to index 0 happens after m_IgnoreClick is cleared, so the selection
            ' handler can run for it.
            If Not foundIt Then ppUseSavedStylesheet.SelectedIndex = 0
            Return
        End If

        ppUseSavedStylesheet.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Unpacks the bundle from the styles and templates folder into the job and returns the name of
    ''' the stylesheet to load.
    ''' </summary>
    Private Function LoadTemplateBundle(tbName As String) As String
        Dim tb = New TemplateBundle(Path.Combine(PAGlobal.StylesAndTemplatesFolder, tbName), True)
        Return tb.ExtractFilesInTemplateBundle(m_Job)
    End Function

    ''' <summary>
    ''' Returns the names of bundle files that differ from the job's copies; the selection handler
    ''' treats an empty result as no change.
    ''' </summary>
    Private Function CompareTemplateBundle(tbName As String) As String
        Dim tb = New TemplateBundle(Path.Combine(PAGlobal.StylesAndTemplatesFolder, tbName), True)
        Return tb.CompareFilesInTemplateBundle(m_Job)
    End Function

    ''' <summary>
    ''' Returns False only when a named template yields no stylesheet text. "None" or an empty name
    ''' returns True without changing any settings.
    ''' </summary>
    Private Function LoadTemplate(templateName As String) As Boolean

        Dim refLoc As String = ""
        Dim includeVerses As String = ""
        Dim pgNumLoc As String = ""
        ' Every pp control is enabled first, which clears the locks that a previous template's
        ' starred settings left behind.
        For Each cc As Control In m_AllPPcontrols.Values
            cc.Enabled = True
        Next

        If templateName.EndsWith(".isty", StringComparison.CurrentCultureIgnoreCase) Then
            ShowTemplateImage(templateName)
        Else
            PictureBoxTemplate.Image = Nothing
        End If

        If templateName = "None" OrElse templateName = "" Then
            Return True
        End If

        Dim allSettings = m_Job.ReadCurrentStylesheet(templateName)
        If allSettings.Length = 0 Then Return False
        ' Lines are split on line feeds only. Because both name and value are trimmed, a trailing
        ' carriage return is dropped.
        Dim settingsLines() As String = allSettings.Split(New Char() {ControlChars.Lf})

        For Each settings As String In settingsLines
            If settings.Trim.StartsWith("pp") OrElse settings.Trim.StartsWith("*pp") Then
                Dim i As Integer = settings.IndexOf("=", StringComparison.Ordinal)
                Dim thisName As String = settings.Substring(0, i).Trim
                Dim value As String = settings.Substring(i + 1).Trim
                ' Every layer of enclosing braces is stripped, so "{{9 pt}}" becomes "9 pt".
                Do While value.StartsWith("{") AndAlso value.EndsWith("}")
                    value = value.Substring(1, value.Length - 2)
                Loop
                Select Case thisName
                    ' Project, job, InDesign version and template selections are never taken from
                    ' a template, whether starred or not.
                    Case "ppPtwProject",
                     "ppTypesettingJob",
                     "ppIDVersion",
                     "ppIDVersionRegion",
                     "ppUseSavedStylesheet",
                     "ppIDME",
                     "*ppPtwProject",
                     "*ppTypesettingJob",
                     "*ppIDVersion",
                     "*ppIDVersionRegion",
                     "*ppUseSavedStylesheet",
                     "*ppIDME"
                        'Do nothing. These settings will all need to be set by the user.
                    Case "ppRunningHeaderReferenceLocation"
                        ' The three old-style header locations are only collected here, because
                        ' they are applied together once every line has been read.
                        refLoc = value
                    Case "ppRunningHeaderPageNumberLocation"
                        pgNumLoc = value
                    Case "ppRunningHeaderIncludeVerses"
                        includeVerses = value
                    Case Else
                        SetControlValue(thisName, value)
                End Select
            End If
        Next

        ' Only jobs created before version 3 need their old header and footer locations converted
        ' into the header and footer combos.
        If m_Job.JobCreationPaVersion < JobCreatedTypes.PA3 Then
            SetHeaderFooterCombosFromPA2Data(refLoc, includeVerses, pgNumLoc)
        End If

        EnableDisableGroups()
        EnableDisableControls()

        Refresh()
        Return True
    End Function

    ''' <summary>
    ''' Looks for a "#sampleimage=" line within the template's first eleven lines; its value is a
    ''' file name in the styles and templates folder.
    ''' </summary>
    Private Sub ShowTemplateImage(ByVal templateName As String)
        Dim templateContents As String = ""
        Dim imageName As String = ""
        If FileUtilities.MyReadFileUnicode(Path.Combine(PAGlobal.StylesAndTemplatesFolder, templateName), templateContents) Then
            Dim lines() As String = templateContents.Split(New Char() {vbLf})
            For i As Integer = 0 To lines.Length - 1
                Dim thisLine As String = lines(i)
                If thisLine.StartsWith("#sampleimage", StringComparison.OrdinalIgnoreCase) Then
                    Dim eqPos As Integer = thisLine.IndexOf("=", StringComparison.Ordinal)
                    imageName = Path.Combine(PAGlobal.StylesAndTemplatesFolder, thisLine.Substring(eqPos + 1).Trim)
                    Exit For
                End If
                If i > 9 Then Exit For
            Next
        End If

        ' Without a usable sample-image line, the picture is the template's name plus ".jpg", so
        ' "Basic.isty" shows "Basic.isty.jpg" if that file exists.
        If imageName = "" OrElse Not File.Exists(imageName) Then imageName = Path.Combine(PAGlobal.StylesAndTemplatesFolder, templateName) & ".jpg"
        If File.Exists(imageName) Then
            PictureBoxTemplate.Load(imageName)
        Else
            PictureBoxTemplate.Image = Nothing
        End If
    End Sub

    ''' <summary>
    ''' A leading "*" marks a setting the template locks: the value is applied and the control is
    ''' then disabled. Names without a matching pp control are ignored.
    ''' </summary>
    Private Sub SetControlValue(ByVal name_ As String, ByVal value As String)
        Dim wasStarred As Boolean = False
        If name_.StartsWith("*") Then
            wasStarred = True
            name_ = name_.Substring(1)
        End If

        If m_AllPPcontrols.ContainsKey(name_) Then
            Dim thisCtl As Control = m_AllPPcontrols(name_)
            If TypeOf thisCtl Is RadioButton Then
                ' Only the exact text "True" checks the box; any other value, including "true",
                ' leaves it unchecked.
                CType(thisCtl, RadioButton).Checked = (value = "True")
            ElseIf TypeOf thisCtl Is CheckBox Then
                CType(thisCtl, CheckBox).Checked = (value = "True")
            ElseIf TypeOf thisCtl Is ComboBox Then
                ' For jobs from version 3 on, header, footer and note-numbering combos store enum
                ' keys and are matched by key. The header-labels font style is the exception and
                ' is matched by its text, as older jobs' combos are.
                If (name_.StartsWith("ppHeader") OrElse name_.StartsWith("ppFooter") OrElse name_ = "ppFnoteNumbering" OrElse name_ = "ppEFnoteNumbering" OrElse name_ = "ppXrefNumbering") AndAlso (m_Job.JobCreationPaVersion >= JobCreatedTypes.PA3) AndAlso (name_ <> "ppHeaderLabelsFontStyle") Then
                    SetComboListIndexByKey(value, CType(thisCtl, ComboBox))
                Else
                    SetComboBoxIndex(value, CType(thisCtl, ComboBox), True)
                End If
            Else
                thisCtl.Text = value
            End If
            thisCtl.Enabled = Not wasStarred
            ' Message pumping after each setting lets change handlers and repaints run as the
            ' template is applied.
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Lists the faces of the font chosen in fontCombo. It selects defaultFace when it is among
    ''' them, and otherwise selects the first face.
    ''' </summary>
    Private Shared Sub PopulateTypeFacesCombo(fontCombo As ComboBox, faceCombo As ComboBox, defaultFace As String)
        Dim fontSelected As FontFamilyItem = CType(fontCombo.SelectedItem, FontFamilyItem)
        faceCombo.Items.Clear()
        For Each fsi As FontStyleItem In fontSelected.FontStyleList.Values
            faceCombo.Items.Add(fsi.FontStyleName)
        Next
        If defaultFace <> "" AndAlso faceCombo.Items.Contains(defaultFace) Then
            faceCombo.SelectedItem = defaultFace
        Else
            faceCombo.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' When idVersion is passed in empty, it is filled, by reference, with the catalog key of the
    ''' version chosen on the form.
    ''' </summary>
    Private Function NeedToUpdateFontCatalog(ByRef idVersion As String) As Boolean

        PtxUtils.ErrorUtils.LogStackTrace("PAE-525")

        ' With no InDesign version or region chosen, no catalog is loaded.
        If ppIDVersion.SelectedIndex = -1 OrElse ppIDVersionRegion.SelectedIndex = -1 Then Return False
        If idVersion = "" Then idVersion = GetIdVersionInFontCatalogFormat()
        ' In Visual Basic, comparing a string to Nothing with = is also true for an empty string,
        ' so an empty key always calls for an update.
        Return (currentFontCatalogKey = Nothing OrElse currentFontCatalogKey <> idVersion)
    End Function

    Private Function GetIdVersionInFontCatalogFormat() As String
        Return UserSelectedIDVersion().FontCatalogKey
    End Function

    ''' <summary>
    ''' If the keyed version of the font catalog is empty or different from the passed ID version then
    ''' populate the font catalog with the font names and data appropriate for the passed ID version.
    ''' </summary>
    ''' <param name="idVersion"></param>
    ''' <returns>True if the font catalog was changed; False otherwise</returns>
    Private Function UpdateFontCatalog(idVersion As String) As Boolean
        ' A non-empty idVersion is compared directly with the current catalog key.
        If idVersion = "" Then
            ' NeedToUpdateFontCatalog fills idVersion by reference, so the catalog below is loaded
            ' for the version chosen on the form.
            If Not NeedToUpdateFontCatalog(idVersion) Then Return False
        ElseIf currentFontCatalogKey = idVersion Then
            Return False
        End If
        Dim hasFonts = False
        Dim invalidIDLibraryVersion = False
        Dim incomingFontCatalog As Dictionary(Of String, FontFamilyItem) = FontCatalog.GetFontCatalog(idVersion, hasFonts, invalidIDLibraryVersion)
        If hasFonts Then
            ' The catalog is rebuilt keyed by family name in a sorted dictionary, so font lists
            ' come out alphabetically. A family name that appears twice makes Add throw.
            currentFontCatalog = New SortedDictionary(Of String, FontFamilyItem)
            For Each ffi As FontFamilyItem In incomingFontCatalog.Values
                currentFontCatalog.Add(ffi.FontFamilyName, ffi)
            Next
            currentFontCatalogKey = idVersion
            PtxUtils.ErrorUtils.LogParameters("PAE-525, PAE-10274", "currentFontCatalogKey", currentFontCatalogKey)
            Return True
        Else
            ' With no fonts for that version, the fallback catalog is used and the key is cleared,
            ' so the next call tries again.
            currentFontCatalog = noIDFontCatalog
            currentFontCatalogKey = ""
            Return False
        End If
    End Function

    ''' <summary>
    ''' A chosen template's settings fill the form; a bundle is first unpacked into the job and its
    ''' stylesheet applied.
    ''' </summary>
    Private Sub ppUseSavedStylesheet_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ppUseSavedStylesheet.SelectedIndexChanged
        ' Skips changes made while the list is being restored or the form is loading, and also
        ' when no job is open.
        If m_IgnoreClick OrElse m_Loading OrElse m_Job Is Nothing Then Return
        Dim templateName As String = ppUseSavedStylesheet.Text
        ' Headings and blank lines of the list are not templates.
        If templateName.StartsWith("==============", StringComparison.Ordinal) OrElse templateName.Trim() = "" Then Return
        DebugUtilities.CatchEventExceptions(
            Sub()
                If templateName.EndsWith(".tb", StringComparison.OrdinalIgnoreCase) Then
                    ' A bundle changed since this job last took it overwrites the job's files only if the user agrees
                    ' (No applies the stylesheet the job took from it before); the job keeps the bundle's name and time.
                    Dim timeStamp = FileUtils.GetModificationDate(Path.Combine(PAGlobal.StylesAndTemplatesFolder, templateName)).ToString("O")
                    ' Files are compared only when this job last used this same bundle and the
                    ' bundle has changed since. A different bundle, or a first use, gives "" and
                    ' is extracted without asking.
                    Dim changedFiles = If(templateName = m_Job.JobSettings.TemplateName AndAlso timeStamp <> m_Job.JobSettings.TemplateTime, CompareTemplateBundle(templateName), "")
                    Dim msg = "It appears that the template bundle has been modified since the last time you used it for this job. " &
                              "The changed files are: {0}. Do you wish to use the template bundle files and overwrite the job's existing files?"
                    Dim answer = If(changedFiles = "", DialogResult.Yes, PAForms.WarningForm.ShowWarning(String.Format(msg, changedFiles), String.Format(NetLoc.Localizer.Str(msg), changedFiles),
                        NetLoc.Localizer.Str("Overwrite From Template"), MessageBoxButtons.YesNoCancel, m_Job, PAForms.WarningForm.WarningKey.OverwriteTemplateBundleFiles))
                    If answer = DialogResult.Cancel Then Return
                    If answer = DialogResult.No Then
                        ' No keeps the job's files and loads the stylesheet extracted earlier, so
                        ' "Study.tb" loads "tb_Study.isty".
                        templateName = "tb_" & Path.GetFileNameWithoutExtension(templateName) & ".isty"
                    Else
                        ' The bundle's name and time are saved before extraction, so the next
                        ' selection compares against this version.
                        m_Job.JobSettings.TemplateName = templateName
                        m_Job.JobSettings.TemplateTime = timeStamp
                        m_Job.JobSettings.Save()
                        templateName = LoadTemplateBundle(templateName)
                    End If
                End If
                LoadTemplate(templateName)
            End Sub)
    End Sub

    ''' <summary>
    ''' The kind of layout, as the usage statistics name it.
    ''' </summary>
    Private Shared Function GetDocumentType(vrs As System.Collections.Specialized.NameValueCollection) As String
        ' Checked in this order, so a job marked both diglot and study Bible counts as "Diglot".
        If vrs("ppDiglot") = "Yes" Then Return "Diglot"
        If vrs("ppStudyBible") = "Yes" Then Return "Custom"
        If vrs("ppConcordance") = "Yes" Then Return "Concordance"
        Return "Basic"
    End Function

    ''' <summary>
    ''' Jobs older than version 3 kept one reference and one page number location ("Inside",
    ''' "Center" or "Outside"; the page number also "Bottom") instead of the header and footer lists.
    ''' </summary>
    Private Sub SetHeaderFooterCombosFromPA2Data(refLoc As String, includeVerses As String, pgNumLoc As String)
        ' Only the left-page header combos and the footers are cleared; the right-page header
        ' combos keep their values.
        For Each combo As ComboBox In {ppHeaderInsideLP, ppHeaderCenterLP, ppHeaderOutsideLP, ppFooterInside, ppFooterCenter, ppFooterOutside}
            SetComboListIndexByKey(HeaderContentsEnum.None.ToString(), combo)
        Next
        ' includeVerses "Yes" makes the header show chapter-verse ranges, and any other value
        ' shows chapter ranges only.
        Dim reference = If(includeVerses = "Yes", HeaderContentsEnum.ChapterVerseRefRange, HeaderContentsEnum.ChapterRefRange)
        If refLoc <> "" Then SetComboListIndexByKey(reference.ToString(), HeaderComboAt(refLoc, False))
        ' A page-number location starting with "Bottom" goes into the footer, so "BottomOutside"
        ' lands in ppFooterOutside and "Outside" in ppHeaderOutsideLP.
        If pgNumLoc <> "" Then SetComboListIndexByKey(HeaderContentsEnum.PageNumber.ToString(), HeaderComboAt(pgNumLoc, pgNumLoc.StartsWith("Bottom")))
    End Sub

    ''' <summary>
    ''' "Inside" is tested first, then "Center" or exactly "Bottom"; any other text falls to the
    ''' outside combo. "BottomCenter" therefore picks the centre position.
    ''' </summary>
    Private Function HeaderComboAt(location As String, inFooter As Boolean) As ComboBox
        If location.Contains("Inside") Then Return If(inFooter, ppFooterInside, ppHeaderInsideLP)
        If location.Contains("Center") OrElse location = "Bottom" Then Return If(inFooter, ppFooterCenter, ppHeaderCenterLP)
        Return If(inFooter, ppFooterOutside, ppHeaderOutsideLP)
    End Function

#End Region

End Class
End Namespace
