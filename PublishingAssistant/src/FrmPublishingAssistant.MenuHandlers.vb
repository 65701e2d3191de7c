' Event handlers for the main form's tool strips and menus, plus the code that sizes the form to
' fit its tool strips. Most page-tool buttons and menu items pass a Common routine as a delegate
' to PageToolsExecute, or to PageToolsExecuteWithoutInDesign. ShowIcons switches tagged items
' between image and text display and then calls ResizeMe, which sets strip and button padding and
' then snaps the form's width and height to the toolbar layout. Many handlers set
' FontCatalog.JustIdling to False before their work and back to True afterwards. The
' DropDownOpening handlers resolve the active document first, so menu items can be enabled only
' when a document exists.
#Region "Namespaces"

Imports Paratext.Data.ProblemReporter
Imports PtxUtils
Imports PtxUtils.Progress
Imports PtxUtils.UI
Imports PtxUtils.Extensions
Imports PublishingAssistant.Utilities

#End Region

Namespace PublishingAssistant
Partial Public Class FrmPublishingAssistant
    Inherits Form

#Region " Tool bar code"

    ''' <summary>
    ''' Sets padding on every toolbar strip and button for the current icon or text mode, then fits
    ''' the form around the toolbar. The width is cut to exactly the validate column, and the height
    ''' is set to reach the bottom of the NextBook strip. It is called after the display style
    ''' changes and when the form is first shown.
    ''' </summary>
    Private Sub ResizeMe()

        ' A Static local keeps its value between calls. Any call that arrives while an earlier
        ' call is still changing padding or size returns at once instead of nesting.
        Static InAdjustWidthCode As Boolean = False
        If InAdjustWidthCode Then Return

        'No point in resizing when form is minimised
        If Me.WindowState = FormWindowState.Minimized Then Return

        ' The guard is raised while padding changes. It is cleared before the size changes below,
        ' and each size assignment raises it again around itself.
        InAdjustWidthCode = True

        ' The AddPage button's current left padding is read once and reused in every branch. The
        ' AddPage button and strip therefore keep that left offset, whichever layout is chosen.
        Dim z As Integer = ToolStripButtonAddPage.Padding.Left

        'Adjust padding to reduce the width of the form
        If ShowIconsToolStripMenuItem.Checked Then
            ToolStripAdjust.Padding = New Padding(0, 0, 0, 0)
            ToolStripValidate.Padding = New Padding(0, 0, 0, 0)
            ToolStripUpdateHeader.Padding = New Padding(0, 0, 0, 0)
            ToolStripRule.Padding = New Padding(0, 0, 0, 0)
            ToolStripAddPage.Padding = New Padding(0, 0, 0, 0)
            ToolStripImportPic.Padding = New Padding(0, 0, 0, 0)
            ToolStripStudyBible.Padding = New Padding(0, 0, 0, 0)
            ToolStripPlaceNotes.Padding = New Padding(0, 0, 0, 0)
            ToolStripMoveNote.Padding = New Padding(0, 0, 0, 0)
            ToolStripNextBook.Padding = New Padding(0, 0, 0, 0)
            ' If the paragraph strip is more than twice as tall as its shrink button, its items
            ' are treated as stacked. For example, a 25 px button and a 60 px strip gives 60 > 50,
            ' so the stacked branch is taken.
            If ToolStripParas.Height > (ToolStripButtonParaShrink.Height * 2) Then
                'Buttons text stacks vertically, so leave buttons in first column narrow
                ToolStripButtonAdjustPage.Padding = New Padding(0, 0, 0, 0)
                ToolStripButtonValidatePage.Padding = New Padding(0, 0, 0, 0)
                ToolStripButtonUpdateHeaderPage.Padding = New Padding(0, 0, 0, 0)
                ToolStripButtonRebuildRulePg.Padding = New Padding(0, 0, 0, 0)
                ToolStripButtonAddPage.Padding = New Padding(z, 0, 0, 0)
                ToolStripButtonImportPic.Padding = New Padding(0, 0, 0, 0)
                ToolStripButtonSBSplitNotesFrame.Padding = New Padding(0, 0, 0, 0)
                ToolStripButtonSBMoveNote.Padding = New Padding(0, 0, 0, 0)
                ToolStripButtonPlaceNotes.Padding = New Padding(0, 0, 0, 0)
                ToolStripButtonNextBook.Padding = New Padding(0, 0, 0, 0)
            Else
                'text is side by side with the buttons
                ToolStripButtonAdjustPage.Padding = New Padding(6, 0, 0, 0)
                ToolStripButtonValidatePage.Padding = New Padding(3, 0, 0, 0)
                ToolStripButtonUpdateHeaderPage.Padding = New Padding(6, 0, 0, 0)
                ToolStripButtonRebuildRulePg.Padding = New Padding(6, 0, 0, 0)
                ToolStripButtonAddPage.Padding = New Padding(z, 0, 0, 0)
                ToolStripButtonImportPic.Padding = New Padding(17, 0, 18, 0)
                ToolStripButtonSBSplitNotesFrame.Padding = New Padding(6, 0, 0, 0)
                ToolStripButtonSBMoveNote.Padding = New Padding(3, 0, 0, 0)
                ToolStripButtonPlaceNotes.Padding = New Padding(18, 0, 22, 0)
                ToolStripButtonNextBook.Padding = New Padding(14, 0, 22, 0)
            End If
        Else
            'Buttons text are stacked vertically
            ToolStripAdjust.Padding = New Padding(0, 3, 0, 3)
            ToolStripValidate.Padding = New Padding(0, 3, 0, 3)
            ToolStripUpdateHeader.Padding = New Padding(0, 3, 0, 3)
            ToolStripRule.Padding = New Padding(0, 3, 0, 3)
            ToolStripAddPage.Padding = New Padding(z, 3, 0, 3)
            ToolStripImportPic.Padding = New Padding(0, 3, 0, 3)
            ' The two Study Bible strips get vertical padding only when the split-notes button is
            ' visible. Otherwise their padding is zero.
            If ToolStripButtonSBSplitNotesFrame.Visible Then
                ToolStripStudyBible.Padding = New Padding(0, 3, 0, 3)
                ToolStripMoveNote.Padding = New Padding(0, 3, 0, 3)
            Else
                ToolStripStudyBible.Padding = New Padding(0, 0, 0, 0)
                ToolStripMoveNote.Padding = New Padding(0, 0, 0, 0)
            End If
            ToolStripPlaceNotes.Padding = New Padding(0, 3, 0, 3)
            ToolStripNextBook.Padding = New Padding(0, 3, 0, 3)
        End If
        ' The guard is dropped here, so a later call is not blocked if the strip lookup below
        ' returns early.
        InAdjustWidthCode = False

        ' The strip is found by name in the form's Controls. If no control has that name, the
        ' lookup gives Nothing, and the size fitting is skipped.
        Dim MyToolStrip As ToolStripEx = DirectCast(Me.Controls(ToolStripValidate.Name), ToolStripEx)
        If MyToolStrip Is Nothing Then Return

        ' Half the difference between the window width and the client width is taken as one side
        ' border. For example, Width 300 and ClientSize.Width 284 gives 8. The second value is the
        ' remaining non-client height once two such borders are removed: Height 500 and client
        ' height 461 gives 39 - 16 = 23.
        Dim TopHorizontalBorderHeight As Integer = CInt(Math.Round((Me.Width - Me.ClientSize.Width) / 2))
        Dim BottomHorizontalBorderHeight As Integer = Me.Height - Me.ClientSize.Height - 2 * TopHorizontalBorderHeight

        Dim ItemValidatePage As ToolStripItem = MyToolStrip.Items(ToolStripButtonValidatePage.Name)
        Dim ItemValidateAll As ToolStripItem = MyToolStrip.Items(ToolStripButtonValidateAll.Name)
        ' The target width is two side borders plus the ValidatePage and ValidateAll item widths,
        ' for example 8*2 + 120 + 110 = 246. The form is only ever narrowed to this value, never
        ' widened.
        Dim WidthOfLastColumnInToolbar As Integer = TopHorizontalBorderHeight * 2 + ItemValidatePage.Width + ItemValidateAll.Width
        If Me.Width > WidthOfLastColumnInToolbar Then
            InAdjustWidthCode = True
            Me.Width = WidthOfLastColumnInToolbar
            InAdjustWidthCode = False
        End If

        ' The height is set so the client area ends at the bottom of the NextBook strip. For
        ' example, a strip at Y 400 with height 30, plus 23 and 16, gives 469.
        Dim LastRowInToolbar As ToolStripEx = DirectCast(Me.Controls(ToolStripNextBook.Name), ToolStripEx)
        InAdjustWidthCode = True
        Me.Height = LastRowInToolbar.Location.Y + LastRowInToolbar.Height + BottomHorizontalBorderHeight + 2 * TopHorizontalBorderHeight
        InAdjustWidthCode = False
    End Sub

    Private Sub ShowIcons(show As Boolean)
        ' True maps to image-only display and False to text-only display.
        Dim DisplayStyle As ToolStripItemDisplayStyle = CType(If(show, ToolStripItemDisplayStyle.Image, ToolStripItemDisplayStyle.Text), ToolStripItemDisplayStyle)

        ' Only items whose Tag is the string "it" are switched; other items keep their style.
        ' DisplayStyle is assigned only when it differs from the target.
        For Each ctrl As Control In Controls
            Dim ts As ToolStripEx = TryCast(ctrl, ToolStripEx)
            If ts IsNot Nothing Then
                For Each item As ToolStripItem In ts.Items
                    If Not IsNothing(item.Tag) Then
                        If item.Tag.ToString = "it" Then
                            If item.DisplayStyle <> DisplayStyle Then item.DisplayStyle = DisplayStyle
                        End If
                    End If
                Next
            End If
        Next

        ' Switching between text and images changes item sizes, so padding and form size are
        ' recomputed afterwards.
        ResizeMe()
    End Sub

    Private Sub ShowIconsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowIconsToolStripMenuItem.Click
        ' The check mark is flipped here by the handler, and the new state then drives ShowIcons.
        DirectCast(sender, ToolStripMenuItem).Checked = Not DirectCast(sender, ToolStripMenuItem).Checked
        ShowIcons(DirectCast(sender, ToolStripMenuItem).Checked)
    End Sub

    ''' <summary>
    ''' Each toolbar handler below passes the matching Common routine as a delegate to
    ''' PageToolsExecute.
    ''' </summary>
    Private Sub ToolStripButtonAdjustAll_Click(sender As Object, e As EventArgs) Handles ToolStripButtonAdjustAll.Click
        PageToolsExecute(AddressOf Common.ClickAdjustAll)
    End Sub

    Private Sub ExportToUSFMToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportToUSFMToolStripMenuItem.Click
        PageToolsExecute(AddressOf Common.ClickExportToUSFM)
    End Sub

    Private Sub JobSettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles JobSettingsandAdjustmentOverridesToolStripMenuItem.Click
        PageToolsExecute(AddressOf Common.ClickJobSettings)
    End Sub

    Private Sub ExportStylesToCurrentStylesheetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportStylesToCurrentStylesheetToolStripMenuItem.Click
        PageToolsExecute(AddressOf Common.ClickExportStyles)
    End Sub

    Private Sub SaveNoteFrameEditsSelectedPageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveNoteFrameEditsSelectedPageToolStripMenuItem.Click
        PageToolsExecute(AddressOf Common.ClickSaveNoteFrameEdits_SelectedPage)
    End Sub

    Private Sub SaveNoteFrameEditsAllPagesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveNoteFrameEditsAllPagesToolStripMenuItem.Click
        PageToolsExecute(AddressOf Common.ClickSaveNoteFrameEdits_AllPages)
    End Sub

    Private Sub SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem.Click
        PageToolsExecute(AddressOf Common.ClickSaveNoteFrameEdits_AllPages_ContinueToNextBook)
    End Sub

    Private Sub CreateDiglotWhiteSpaceReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateDiglotWhiteSpaceReportToolStripMenuItem.Click
        PageToolsExecute(AddressOf Common.ClickWhiteSpaceReport)
    End Sub

    Private Sub ViewIgnoredProblemsLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewIgnoredProblemsLogToolStripMenuItem.Click
        ' This handler and the two below go through PageToolsExecuteWithoutInDesign rather than
        ' PageToolsExecute.
        PageToolsExecuteWithoutInDesign(AddressOf Common.ClickViewIgnoredProblemsLog)
    End Sub

    Private Sub ReportAProblemToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReportAProblemToolStripMenuItem.Click
        PageToolsExecuteWithoutInDesign(AddressOf Common.ClickReportAProblem)
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        PageToolsExecuteWithoutInDesign(AddressOf Common.ClickAbout)
    End Sub

    Private Sub ToolStripButtonParaExpand_Click(sender As Object, e As EventArgs) Handles ToolStripButtonParaExpand.Click
        PageToolsExecute(AddressOf Common.ClickParaExpand)
    End Sub

    Private Sub ToolStripButtonParaReset_Click(sender As Object, e As EventArgs) Handles ToolStripButtonParaReset.Click
        PageToolsExecute(AddressOf Common.ClickParaReset)
    End Sub

    Private Sub ToolStripButtonColShrink_Click(sender As Object, e As EventArgs) Handles ToolStripButtonColShrink.Click
        PageToolsExecute(AddressOf Common.ClickColumnShrink)
    End Sub

    Private Sub ToolStripButtonColExpand_Click(sender As Object, e As EventArgs) Handles ToolStripButtonColExpand.Click
        PageToolsExecute(AddressOf Common.ClickColumnExpand)
    End Sub

    Private Sub ToolStripButtonColReset_Click(sender As Object, e As EventArgs) Handles ToolStripButtonColReset.Click
        PageToolsExecute(AddressOf Common.ClickColumnReset)
    End Sub

    Private Sub ToolStripButtonPageShrink_Click(sender As Object, e As EventArgs) Handles ToolStripButtonPageShrink.Click
        PageToolsExecute(AddressOf Common.ClickPageShrink)
    End Sub

    Private Sub ToolStripButtonPageExpand_Click(sender As Object, e As EventArgs) Handles ToolStripButtonPageExpand.Click
        PageToolsExecute(AddressOf Common.ClickPageExpand)
    End Sub

    Private Sub ToolStripButtonPageReset_Click(sender As Object, e As EventArgs) Handles ToolStripButtonPageReset.Click
        PageToolsExecute(AddressOf Common.ClickPageReset)
    End Sub

    Private Sub ToolStripButtonValidatePage_Click(sender As Object, e As EventArgs) Handles ToolStripButtonValidatePage.Click
        PageToolsExecute(AddressOf Common.ClickValidateSelected)
    End Sub

    Private Sub ToolStripButtonValidateAll_Click(sender As Object, e As EventArgs) Handles ToolStripButtonValidateAll.Click
        PageToolsExecute(AddressOf Common.ClickValidateAll)
    End Sub

    Private Sub ToolStripButtonUpdateHeaderPage_Click(sender As Object, e As EventArgs) Handles ToolStripButtonUpdateHeaderPage.Click
        PageToolsExecute(AddressOf Common.ClickUpdateHeader)
    End Sub

    Private Sub ToolStripButtonUpdateHeaderAll_Click(sender As Object, e As EventArgs) Handles ToolStripButtonUpdateHeaderAll.Click
        PageToolsExecute(AddressOf Common.ClickUpdateHeaderAll)
    End Sub

    Private Sub ToolStripButtonRebuildRulePg_Click(sender As Object, e As EventArgs) Handles ToolStripButtonRebuildRulePg.Click
        PageToolsExecute(AddressOf Common.ClickRebuildRuleSelected)
    End Sub

    Private Sub ToolStripButtonRebuildRuleAll_Click(sender As Object, e As EventArgs) Handles ToolStripButtonRebuildRuleAll.Click
        PageToolsExecute(AddressOf Common.ClickRebuildRuleAll)
    End Sub

    Private Sub ToolStripButtonAddPage_Click(sender As Object, e As EventArgs) Handles ToolStripButtonAddPage.Click
        PageToolsExecute(AddressOf Common.ClickAddPage)
    End Sub

    Private Sub ToolStripButtonAddAllPages_Click(sender As Object, e As EventArgs) Handles ToolStripButtonAddAllPages.Click
        PageToolsExecute(AddressOf Common.ClickAddAllPages)
    End Sub

    Private Sub ToolStripButtonImportPic_Click(sender As Object, e As EventArgs) Handles ToolStripButtonImportPic.Click
        PageToolsExecute(AddressOf Common.ClickImportIllustrations)
    End Sub

    Private Sub ToolStripButtonPlaceNotes_Click(sender As Object, e As EventArgs) Handles ToolStripButtonPlaceNotes.Click
        PageToolsExecute(AddressOf Common.ClickPlaceNotes)
    End Sub

    Private Sub ToolStripButtonNextBook_Click(sender As Object, e As EventArgs) Handles ToolStripButtonNextBook.Click
        PageToolsExecute(AddressOf Common.ClickNextBook)
    End Sub
#End Region

#Region " Menu strip code "

    ''' <summary>
    ''' Before the File menu opens, the active document is resolved, but only if the app reported by
    ''' IDUtilities is running and has at least one document open. The resolved values are not used
    ''' in this handler. Exceptions are routed through CatchClickExceptions.
    ''' </summary>
    Private Sub FileToolStripMenuItem_DropDownOpening(sender As Object, e As System.EventArgs) Handles FileToolStripMenuItem.DropDownOpening
        DebugUtilities.CatchClickExceptions(Sub()
                                                Dim ActiveClsDoc As ClsDocument = Nothing
                                                Dim ActivePaBook As PABook = Nothing
                                                If IDUtilities.IsIDAppRunning Then
                                                    If PAGlobal.IDApp.Documents.Count > 0 Then
                                                        Common.GetOrCreateActiveDoc(ActiveClsDoc, ActivePaBook)
                                                    End If
                                                End If
                                            End Sub)
    End Sub

    Private Sub ToolsToolStripMenuItem_DropDownOpening(sender As Object, e As System.EventArgs) Handles ToolsToolStripMenuItem.DropDownOpening
        DebugUtilities.CatchClickExceptions(Sub()
                                                Dim ActiveClsDoc As ClsDocument = Nothing
                                                Dim ActivePaBook As PABook = Nothing
                                                ' AndAlso short-circuits, so the Documents count is
                                                ' not read when the app is not running.
                                                If IDUtilities.IsIDAppRunning AndAlso PAGlobal.IDApp.Documents.Count > 0 Then
                                                    Common.GetOrCreateActiveDoc(ActiveClsDoc, ActivePaBook)
                                                End If
                                                ' Backup Job is enabled only if an active
                                                ' ClsDocument was resolved. With no running app or
                                                ' no open documents, it is disabled.
                                                BackupJobToolStripMenuItem.Enabled = ActiveClsDoc IsNot Nothing
                                            End Sub)
    End Sub

    Private Shared Sub UserManualStripMenuItem_Click(sender As Object, e As EventArgs) Handles UserManualToolStripMenuItem.Click
        Common.ClickHelp()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ToolStripMenuItemMinimize_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemMinimize.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' Runs the publishing-specifications editor as a task between InitTask(True) and FinalizeTask.
    ''' If an exception occurs, FinalizeTask is skipped. A PAException is shown to the user and any
    ''' other exception goes to ErrorReporter; in both cases the main form is cleaned up and
    ''' relaunched with default options.
    ''' </summary>
    Private Sub CreateInDesignDocumentsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateInDesignDocumentsToolStripMenuItem.Click
        Try
            Common.InitTask(True)

            ' The editor's result is negated. A False result counts as success and closes this
            ' form; a True result clears the shared active document instead.
            Dim success As Boolean = Not Common.EditPublishingSpecifications(m_Localizer)
            Common.FinalizeTask()

            If success Then
                Me.Close()
            Else
                Common.G_ActiveClsDoc = Nothing

            End If
        Catch ex As PAException
            ex.ReportToUser()
            CleanupAndRelaunchMainForm(New OperationOptions())

        Catch ex As Exception
            ErrorReporter.Default.ReportException(ex)
            CleanupAndRelaunchMainForm(New OperationOptions())
        End Try
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OptionsToolStripMenuItem.Click
        PageToolsExecuteWithoutInDesign(AddressOf ShowOptions)
    End Sub

    ''' <summary>
    ''' Opens the options dialog modally, using the same right-to-left setting as this form.
    ''' </summary>
    Private Sub ShowOptions()
        Dim frmOptions As FrmOptions = New FrmOptions()
        frmOptions.RightToLeft = Me.RightToLeft
        frmOptions.ShowDialog()
    End Sub

    ''' <summary>
    ''' Each time the Help menu opens, the Backup Job enabled state, the Advanced item's visibility
    ''' and the auto-update check mark are recomputed.
    ''' </summary>
    Private Sub HelpToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem.DropDownOpening
        DebugUtilities.CatchClickExceptions(Sub()
                                                Dim activeClsDoc As ClsDocument = Nothing
                                                Dim activePaBook As PABook = Nothing
                                                If IDUtilities.IsIDAppRunning Then
                                                    If PAGlobal.IDApp.Documents.Count > 0 Then
                                                        Common.GetOrCreateActiveDoc(activeClsDoc, activePaBook)
                                                    End If
                                                End If

                                                Dim haveActiveDoc As Boolean = (activeClsDoc IsNot Nothing)
                                                BackupJobToolStripMenuItem.Enabled = haveActiveDoc

                                                ' Advanced is shown only outside test mode, and only
                                                ' while the key with virtual-key code 16 is held.
                                                ' GetKeyState sets the sign bit of its result for a
                                                ' pressed key, so "< 0" tests for that.
                                                AdvancedToolStripMenuItem.Visible = Not UI.TestMode AndAlso GetKeyState(16) < 0
                                                ' The check mark mirrors the saved setting each time
                                                ' the menu opens, so changes made elsewhere show up
                                                ' here.
                                                AutomaticallyUpdatePublishingAssistantToolStripMenuItem.Checked = My.Settings.AutomaticUpdates
                                            End Sub)
    End Sub

    Private Shared Sub IncreaseSizeOfPicture_Click(sender As Object, e As EventArgs) Handles IncreaseSizeOfPicture.Click
        ' Both picture-size handlers act on the active picture group returned by
        ' GetActivePicGrpCls. Only the first Boolean argument differs: False here, True in the
        ' Decrease handler.
        Common.ResizePicture(False, Common.GetActivePicGrpCls(Nothing), 0.0)
    End Sub

    Private Shared Sub DecreaseSizeOfPicture_Click(sender As Object, e As EventArgs) Handles DecreaseSizeOfPicture.Click
        Common.ResizePicture(True, Common.GetActivePicGrpCls(Nothing), 0.0)
    End Sub

    Private Shared Sub ToolStripButtonAdjustPage_Click(sender As Object, e As EventArgs) Handles ToolStripButtonAdjustPage.Click
        ' A toolbar button handled in this region; it follows the same PageToolsExecute pattern as
        ' the others.
        PageToolsExecute(AddressOf Common.ClickAdjustSelected)
    End Sub

    ''' <summary>
    ''' The Chapter/Verse item is enabled only when an active document can be resolved while the
    ''' menu opens.
    ''' </summary>
    Private Sub GoToToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles GoToToolStripMenuItem.DropDownOpening
        DebugUtilities.CatchClickExceptions(Sub()
                                                Dim activeclsDoc As ClsDocument = Nothing
                                                Dim activePaBook As PABook = Nothing
                                                If IDUtilities.IsIDAppRunning Then
                                                    If PAGlobal.IDApp.Documents.Count > 0 Then
                                                        Common.GetOrCreateActiveDoc(activeclsDoc, activePaBook)
                                                    End If
                                                End If
                                                ChapterVerseToolStripMenuItem.Enabled = (activeclsDoc IsNot Nothing)
                                            End Sub)
    End Sub

    Private Shared Sub ChapterVerseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ChapterVerseToolStripMenuItem.Click
        ' Idle events are normally bypassed during this code.  We don't want the IDApp events turned off while this is running
        ' or we will lose our ClsDocument events.
        FontCatalog.JustIdling = False

        ' The routine runs inside CatchClickExceptions, so the flag reset on the next line follows
        ' whenever that wrapper returns.
        DebugUtilities.CatchClickExceptions(AddressOf Common.GoToReference)

        FontCatalog.JustIdling = True
    End Sub

    ''' <summary>
    ''' The shared picture form is stored in Common and opened modelessly with this form's text
    ''' direction. Show returns at once, so JustIdling goes back to True while that form is still
    ''' open.
    ''' </summary>
    Private Sub AdjustPicturesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AdjustPicturesToolStripMenuItem.Click
        FontCatalog.JustIdling = False

        Common.G_FrmFigGrp = FrmPictureAdjustments
        Common.G_FrmFigGrp.RightToLeft = Me.RightToLeft
        Common.G_FrmFigGrp.Show()

        FontCatalog.JustIdling = True
    End Sub

    Private Shared Sub MeasurementUnitsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MeasurementUnitsToolStripMenuItem.Click
        ' Uses the same two-tier handling as the other guarded handlers: PAException goes to the
        ' user, other exceptions go to ErrorReporter, and the main form is relaunched either way.
        Try
            Common.ShowHelpOnMeasurementUnits()
        Catch ex As PAException
            ex.ReportToUser()
            CleanupAndRelaunchMainForm(New OperationOptions())
        Catch ex As Exception
            ErrorReporter.Default.ReportException(ex)
            CleanupAndRelaunchMainForm(New OperationOptions())
        End Try

    End Sub

    Private Shared Sub CheckForUpdatesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckForUpdatesToolStripMenuItem.Click
        FontCatalog.JustIdling = False
        ' The synchronous update check runs with idling off for its whole duration.
        DebugUtilities.CatchClickExceptions(AddressOf Common.CheckForUpdateSync)
        FontCatalog.JustIdling = True
    End Sub

    Private Sub LocalizationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ChangeUserInterfaceToolStripMenuItem.Click
        FontCatalog.JustIdling = False

        ' The dialog is modal and is disposed once it closes. Any LanguageChanged event it
        ' triggers is handled below while the dialog is still open.
        Dim frmChangeUserInterface As New FrmChangeUserInterfaceLanguage(m_Localizer)
        frmChangeUserInterface.RightToLeft = Me.RightToLeft
        frmChangeUserInterface.ShowDialog()
        frmChangeUserInterface.Dispose()

        FontCatalog.JustIdling = True
    End Sub

    ''' <summary>
    ''' Saves the new language id to the app settings and picks the text direction from it. Only
    ''' "ar" switches the form and PAGlobal to right-to-left; every other id sets left-to-right. The
    ''' help manager, if one exists, gets the same language and direction.
    ''' </summary>
    Private Sub m_localizer_LanguageChanged(sender As Object, e As EventArgs) Handles m_Localizer.LanguageChanged
        PAGlobal.AppSettings.InterfaceLanguageId = NetLoc.Localizer.Default.LanguageId
        If (NetLoc.Localizer.Default.LanguageId = "ar") Then
            Me.RightToLeft = RightToLeft.Yes
            PAGlobal.UiIsRTL = True
        Else
            Me.RightToLeft = RightToLeft.No
            PAGlobal.UiIsRTL = False
        End If
        If Not IsNothing(HelpSystem.HelpManager.Default) Then
            HelpSystem.HelpManager.Default.Language = NetLoc.Localizer.Default.LanguageId
            HelpSystem.HelpManager.Default.RightToLeft = PAGlobal.UiIsRTL
        End If
    End Sub

    Private Shared Sub EditAllChangesFilesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditAllChangesFilesToolStripMenuItem.Click
        ' Opens the five changes files one after another. Each call resolves the active document
        ' on its own and opens nothing if there is none.
        EditChangesText("changes.txt") 'edit changes.txt
        EditChangesText("undoChanges.txt") 'edit undoChanges.txt
        EditChangesText("finalChanges.txt") 'edit finalChanges.txt
        EditChangesText("headerChanges.txt")
        EditChangesText("captionChanges.txt")
    End Sub

    Private Shared Sub EditChangestxtToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditChangestxtToolStripMenuItem.Click
        EditChangesText("changes.txt")
    End Sub

    Private Shared Sub EditUndoChangestxtToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditUndoChangestxtToolStripMenuItem.Click
        EditChangesText("undoChanges.txt")
    End Sub

    Private Shared Sub EditFinalChangestxtToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditFinalChangestxtToolStripMenuItem.Click
        EditChangesText("finalChanges.txt")
    End Sub

    Private Shared Sub EditHeaderChangestxtToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditHeaderChangestxtToolStripMenuItem.Click
        EditChangesText("headerChanges.txt")
    End Sub

    Private Shared Sub EditCaptionChangestxtToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditCaptionChangestxtToolStripMenuItem.Click
        EditChangesText("captionChanges.txt")
    End Sub

    ''' <summary>
    ''' Finds the active document and its job with idling turned off, then turns idling back on
    ''' before the file is shown. If the app is not running or has no documents, clsDoc stays
    ''' Nothing and no file is opened. Errors use the same report-and-relaunch handling as the other
    ''' guarded handlers.
    ''' </summary>
    Private Shared Sub EditChangesText(filename As String)
        Try
            FontCatalog.JustIdling = False

            Dim clsDoc As ClsDocument = Nothing
            Dim paBook As PABook = Nothing
            Dim job As Job = Nothing
            If IDUtilities.IsIDAppRunning AndAlso PAGlobal.IDApp.Documents.Count > 0 Then
                Common.CheckAndGetActiveDocumentLocation(clsDoc, paBook, job)
            End If

            FontCatalog.JustIdling = True

            If clsDoc IsNot Nothing Then
                ' The job found for the active document is passed along with the file name.
                ShellUtilities.ShowChangesFile(filename, job)
            End If
        Catch ex As PAException
            ex.ReportToUser()
            CleanupAndRelaunchMainForm(New OperationOptions())
        Catch ex As Exception
            ErrorReporter.Default.ReportException(ex)
            CleanupAndRelaunchMainForm(New OperationOptions())
        End Try
    End Sub

    Private Shared Sub WhatsNewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WhatsNewToolStripMenuItem.Click
        Common.ClickWhatsNew()
    End Sub

    Private Shared Sub ViewTraceLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewTraceLogToolStripMenuItem.Click
        FontCatalog.JustIdling = False
        ' Idling is turned off only while the trace log viewer is opened.
        DebugUtilities.ViewTraceLog()
        FontCatalog.JustIdling = True
    End Sub


    ''' <summary>
    ''' After the form first appears, the following steps run in order: right-to-left layout is
    ''' applied if needed, the form is marked ready, idling is turned on, and the toolbar is sized.
    ''' The assert checks that Shown ran on the main UI thread.
    ''' </summary>
    Private Sub frmPublishingAssistant_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If PAGlobal.UiIsRTL Then
            WindowUtilities.SetControlsToRTL(Me)
        End If

        isReady = True

        FontCatalog.JustIdling = True

        ResizeMe()

        Trace.Assert(ProgressUtils.OnMainUiThread)
    End Sub

    Private Sub UpdateHelpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UpdateHelpToolStripMenuItem.Click
        ' The help update is wrapped in a local method so it can be passed as a parameterless
        ' delegate that still receives this form.
        PageToolsExecuteWithoutInDesign(AddressOf MyUpdateHelp)
    End Sub

    Private Sub MyUpdateHelp()
        Common.UpdateHelp(Me)
    End Sub

    ''' <summary>Handles the Timer.Tick event of the TimerCheckForUpdates control.</summary>
    Private Shared Sub TimerCheckForUpdates_Tick(sender As Object, e As EventArgs) Handles TimerCheckForUpdates.Tick
        Common.CheckForUpdatesAsync()
    End Sub

    ''' <summary>
    ''' Flips and saves the auto-update setting, then starts an update check right away, so the
    ''' check runs with the value just saved.
    ''' </summary>
    Private Shared Sub AutomaticallyUpdatePublishingAssistantToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AutomaticallyUpdatePublishingAssistantToolStripMenuItem.Click
        FontCatalog.JustIdling = False
        My.Settings.AutomaticUpdates = Not My.Settings.AutomaticUpdates
        My.Settings.SafeSave()
        Common.CheckForUpdatesAsync()
        FontCatalog.JustIdling = True
    End Sub

    Private Shared Sub BackupJobToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BackupJobToolStripMenuItem.Click
        ' The backup and restore handlers below use PageToolsExecuteWithoutInDesign, while the
        ' Study Bible buttons use PageToolsExecute.
        PageToolsExecuteWithoutInDesign(AddressOf Common.ClickDebugBackup)
    End Sub

    Private Shared Sub ToolStripButtonSBSplitNotesFrame_Click(sender As Object, e As EventArgs) Handles ToolStripButtonSBSplitNotesFrame.Click
        PageToolsExecute(AddressOf Common.ClickSBSplitNotesFrame)
    End Sub

    Private Shared Sub RestoreJobToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RestoreJobToolStripMenuItem.Click
        PageToolsExecuteWithoutInDesign(AddressOf Common.ClickRestoreDebugBackup)
    End Sub

    Private Shared Sub RestoreJobSafeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RestoreJobSafeToolStripMenuItem.Click
        PageToolsExecuteWithoutInDesign(AddressOf BackupRestorer.ClickRestoreJob)
    End Sub

    ''' <summary>
    ''' On each timer tick, a usage-data upload is started.
    ''' </summary>
    Private Shared Sub TimerUploadUsageData_Tick(sender As Object, e As EventArgs) Handles TimerUploadUsageData.Tick
        UploadUsageData()
    End Sub

    Private Shared Sub ToolStripButtonSBMoveNote_Click(sender As Object, e As EventArgs) Handles ToolStripButtonSBMoveNote.Click
        PageToolsExecute(AddressOf Common.ClickSBMoveNote)
    End Sub

    ''' <summary>
    ''' Re-resolves the active document with idling off. Unlike the DropDownOpening handlers, it
    ''' checks only that PAGlobal.IDApp is set; it does not check whether the app is running or
    ''' whether any document is open.
    ''' </summary>
    Private Shared Sub RefreshToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RefreshToolStripMenuItem.Click
        FontCatalog.JustIdling = False

        Dim LastClsDocument As ClsDocument = Nothing
        Dim LastPABook As PABook = Nothing

        If PAGlobal.IDApp IsNot Nothing Then
            Common.GetOrCreateActiveDoc(LastClsDocument, LastPABook)
        End If

        FontCatalog.JustIdling = True
    End Sub

    Private Shared Sub DeleteJobsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteJobsToolStripMenuItem.Click
        PublishingAssistant.FontCatalog.JustIdling = False
        ' The dialog is built with an empty string and Nothing as its arguments, and JustIdling
        ' stays False for as long as it is open.
        Dim frmDeleteJob As New FrmDeleteJob("", Nothing)
        ' UI.DeleteJobHook points at the dialog only while it is open and is cleared before the form
        ' is disposed.
        UI.DeleteJobHook = frmDeleteJob
        frmDeleteJob.ShowDialog()
        UI.DeleteJobHook = Nothing
        frmDeleteJob.Dispose()
        PublishingAssistant.FontCatalog.JustIdling = True
    End Sub

    ''' <summary>
    ''' The library manager runs after InitTask(False). JustIdling is then set to True, which
    ''' matches the end state of the other handlers.
    ''' </summary>
    Private Shared Sub LibraryManagerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LibraryManagerToolStripMenuItem.Click
        Common.InitTask(False)
        Common.ClickLibraryManager()
        PublishingAssistant.FontCatalog.JustIdling = True
    End Sub

    Private Shared Sub EditDocXmpDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditDocXmpDataToolStripMenuItem.Click
        ' The XMP editing and violation highlighting commands also go through PageToolsExecute
        ' with a Common delegate.
        PageToolsExecute(AddressOf Common.EditDocXmpData)
    End Sub

    Private Shared Sub HighlightViolationsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HighlightViolationsToolStripMenuItem.Click
        PageToolsExecute(AddressOf Common.HighlightViolations)
    End Sub

#End Region

End Class

End Namespace
