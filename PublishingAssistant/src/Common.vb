' Command handlers for a publishing tool that drives InDesign through COM, plus the shared
' plumbing they rely on. Most public functions take the shift, control and alt key states, turn
' them into options and log them, then stop when InDesign is not running. They then resolve the
' active document, its book and its job through CheckAndGetActiveDocumentLocation and call a
' ClsDocument operation. That resolution reuses a module-level cache while it still matches
' InDesign, and otherwise rebuilds it and checks the folder layout. Book-wide commands step
' through documents with CloseCurrentAndOpenNextDocInBook, and InitTask and FinalizeTask bracket
' each task.
#Region "Usings"
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports InDesign
Imports Microsoft.VisualBasic.PowerPacks
Imports NetLoc
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.PAForms
Imports PublishingAssistant.Utilities
Imports PublishingAssistant.Utilities.ActiveCacheUtilities
Imports PublishingAssistant.Utilities.ParseUtilities
Imports PublishingAssistant.Utilities.PathUtilities
Imports PublishingAssistant.Utilities.StringUtilities
Imports PtxUtils
Imports PtxUtils.Progress
Imports SIL.Scripture
Imports Application = System.Windows.Forms.Application
Imports loc = NetLoc.Localizer
Imports Path = System.IO.Path
#End Region

Namespace PublishingAssistant
Public Module Common

#Region "Form pointers"
    ''' <summary>
    ''' Main form. FinalizeTask reads its Visible property with no null check, and InitTask does the
    ''' same when hiding, so it must be assigned before either of them runs.
    ''' </summary>
    Public G_FrmPublishingAssistant As FrmPublishingAssistant = Nothing
    ''' <summary>
    ''' Two slots: index 0 holds the chapter and index 1 the verse typed into the go-to dialog.
    ''' GoToReference fills them and GoToRefWithProgress reads them, because the callback handed to
    ''' ProgressUtils.Execute takes no arguments.
    ''' </summary>
    Private ReadOnly m_Refs(1) As String
    ''' <summary>
    ''' Optional picture adjustment form. InitTask hides it only when it is not Nothing, and
    ''' FinalizeTask shows it only when it exists and is not disposed.
    ''' </summary>
    Public G_FrmFigGrp As FrmPictureAdjustments = Nothing

    ''' <summary>
    ''' Document found by GoToReference and searched by GoToRefWithProgress. It keeps its value
    ''' between calls.
    ''' </summary>
    Private m_Doc As ClsDocument = Nothing
#End Region

#Region "Active Class Cache"
    ''' <summary>
    ''' Cached ClsDocument for InDesign's active document. GetOrCreateActiveDoc reuses it while it
    ''' matches and disposes it before rebuilding. EditDocXmpData and EditDocumentMetadata set it to
    ''' Nothing, so the next command rebuilds it from the edited file.
    ''' </summary>
    Public WithEvents G_ActiveClsDoc As ClsDocument = Nothing
    ''' <summary>
    ''' Book and job cached together with G_ActiveClsDoc. SetCachedActiveClasses sets all three
    ''' together, and a failed rebuild in GetOrCreateActiveDoc clears these two.
    ''' </summary>
    Private m_ActiveClsBook As PABook = Nothing
    Private m_ActiveJob As Job = Nothing
#End Region

    ''' <summary>
    ''' Stores the time of the last update check in manual mode. CheckForUpdatesAsync writes it in
    ''' the "u" format and compares it with the current time to space checks at least seven days
    ''' apart.
    ''' </summary>
    Private m_updateTimerFilename As String = Path.Combine(Utilities.PathUtilities.WritableDataPath, "updatetimer.txt")

    ''' <summary>
    ''' Starts a task by clearing the per-task state: the idling flag, the list that
    ''' DataVersionUpdate keeps of documents not to use, and the three ignore flags. Each task
    ''' therefore starts with problems and warnings shown. By default it also hides the main form
    ''' and the picture form, and FinalizeTask shows them again.
    ''' </summary>
    Public Sub InitTask(Optional ByVal hideMainForm As Boolean = True)
        FontCatalog.JustIdling = False
        ' InitActiveDoc consults DataVersionUpdate.DoNotUseActiveIdDoc before it accepts a
        ' document. Resetting that state here means a document refused during an earlier task can
        ' be accepted again.
        DataVersionUpdate.ResetDoNotUseActiveIdDoc()

        IgnoreProblemsReportWrittenTo = False
        IgnoreProblems = False
        IgnoreWarnings = False

        If hideMainForm Then
            G_FrmPublishingAssistant.Visible = False
            If G_FrmFigGrp IsNot Nothing Then G_FrmFigGrp.Visible = False
        End If

    End Sub


    ''' <summary>
    ''' Ends a task that InitTask began. It shows the forms again, pumping messages so they repaint,
    ''' and offers the ignored-problems log. It then returns focus to InDesign and clears
    ''' ProgressCancel and the idling flag, so the next task does not start out cancelled.
    ''' </summary>
    Public Sub FinalizeTask()

        'Show the main Form (it was turned off in InitTask()
        If Not G_FrmPublishingAssistant.Visible Then
            G_FrmPublishingAssistant.Visible = True
            Application.DoEvents()
        End If

        If G_FrmFigGrp IsNot Nothing AndAlso Not G_FrmFigGrp.IsDisposed Then
            G_FrmFigGrp.Visible = True
            Application.DoEvents()
        End If

        ' Two conditions must both hold: problems or warnings were being ignored, and the log was
        ' actually written. Example: IgnoreWarnings True with IgnoreProblemsReportWrittenTo False
        ' shows no prompt.
        If (IgnoreProblems OrElse IgnoreWarnings) AndAlso IgnoreProblemsReportWrittenTo Then
            Dim msg As String = loc.Str("Some warnings and/or validation problems occurred but were not shown. These problems were saved in the file:") _
                & vbCrLf & vbCrLf _
                & Path.Combine(Paratext.Data.ScrTextCollection.SettingsDirectory, "IgnoredProblemsLog.txt") _
                & vbCrLf & vbCrLf _
                & loc.Str("Do you want to view the file now?")
            If MessageBox.Show(msg, loc.Str("Publishing Assistant"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ClickViewIgnoredProblemsLog()
            End If
        End If

        WindowUtilities.SetFocusToId()

        ProgressCancel = False
        FontCatalog.JustIdling = True

    End Sub

    ''' <summary>
    ''' After a task that stopped, the program's cleanup, then this program's main form shown again
    ''' (InitTask hid it), as FinalizeTask shows it; the program's own relaunch shows its own form.
    ''' </summary>
    Public Sub CleanupAndRelaunchMainForm(options As OperationOptions)
        PAUtilities.CleanupProgram()
        If Not Exiting Then FinalizeTask()
    End Sub

    ''' <summary>
    ''' Opens the same file, in the same settings directory, that the FinalizeTask message names.
    ''' </summary>
    Public Sub ClickViewIgnoredProblemsLog()
        ShellUtilities.OpenFileInApplication("IgnoredProblemsLog.txt", Paratext.Data.ScrTextCollection.SettingsDirectory, "")
    End Sub

    ''' <summary>
    ''' Adds pages until the body frame on the last page is empty, then deletes that empty page.
    ''' Control sets resetPagesFirst and shift clears keepEndingParas. The book's automatic
    ''' pagination is off during the loop and on again afterwards. With no document open it does
    ''' nothing, and it returns the InDesign document, or Nothing when none resolves.
    ''' </summary>
    Public Function ClickAddAllPages(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing

        Dim resetPagesFirst As Boolean = controlKey
        Dim keepEndingParas As Boolean = Not shiftKey

        DebugUtilities.LogKeys("ClickAddAllPages", Not keepEndingParas, resetPagesFirst, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then

            ' The sum of characters already laid out in the body frames of all pages. It is the
            ' progress numerator, and the loop adds the count of each new page's frames to it.
            Dim numBodyCharacters As Integer = doc.IdDoc.Pages _
                .IDToList _
                .Select(Function(x) IDUtilities.GetBodyFrames(x)) _
                .Sum(Function(x) x.Sum(Function(y) y.Characters.Count))

            ' An empty list of body frames on the last page stops the command here. Otherwise the
            ' call to Last on that list, just below, could not run.
            Dim lastPageBodyFrames As List(Of IDTextFrame) = IDUtilities.GetBodyFrames(doc.IdDoc.Pages.IDLast)
            If Not lastPageBodyFrames.Any() Then
                Throw New InvalidPADataException("The last page of this document does not have any body frames. You should delete it.", loc.Str("The last page of this document does not have any body frames. You should delete it."))
            End If

            ' Figure out how many characters are in the body story of the last page
            Dim numBodyCharactersLastPage As Integer = lastPageBodyFrames.Last().ParentStory.Characters.Count

            ' Keep track which page we are working with, as an ID object
            Dim currentPage As Page = doc.IdDoc.Pages.IDLast

            ' Pagination is switched off while pages are added one by one, and it is switched back
            ' on only after the loop and the page deletion.
            book.AutomaticPagination = False

            ' Update the document
            doc.DebugSave()

            Using progForm As ProgressForm = PAForms.ProgressForm.Reinitialize()
                progForm.Show()
                progForm.ProgressSetMax(100, loc.Str("Adding Pages..."))

                ' While the last page still has content, keep adding pages
                While IDUtilities.GetFrameByLabel("body", currentPage, True).IDContents() <> ""
                    ' The denominator is the length of the whole story that the last page's body
                    ' frame belongs to. Example: 5,000 characters placed out of a 20,000-character
                    ' story shows 25. Math.Min caps the value at 100.
                    progForm.ProgressSetValue(Math.Min(CInt(numBodyCharacters / numBodyCharactersLastPage * 100), 100), False)
                    doc.DoAddPage(resetPagesFirst, keepEndingParas)
                    ' The progress count and the loop test both need the page just added, so
                    ' currentPage is updated before the character count is taken.
                    currentPage = doc.IdDoc.Pages.IDLast

                    ' Update number of visible code units in the document so far
                    ' (most accurate way we have right now to track progress)
                    numBodyCharacters += IDUtilities.GetBodyFrames(currentPage).Sum(Function(x) x.Characters.Count)

                    CheckCancel()
                End While
            End Using
            ' Delete last empty page
            currentPage.Delete()

            book.AutomaticPagination = True
        End If
        Return doc?.IdDoc
    End Function

    ''' <summary>
    ''' Adds one page when a page is selected. The page only decides whether the add runs and is not
    ''' passed to DoAddPage. Unlike ClickAddAllPages, it throws when no InDesign document is open
    ''' and always keeps ending paragraphs. It returns the document's last page, or Nothing when no
    ''' document resolves.
    ''' </summary>
    Public Function ClickAddPage(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim resetPagesFirst As Boolean = controlKey

        DebugUtilities.LogKeys("ClickAddPage", False, resetPagesFirst, False)

        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 Then
            If CheckAndGetActiveDocumentLocation(doc, book) Then
                TrackProjectUsage(doc.DocPrefs, "AddPage")
                Dim page As Page = IDUtilities.GetSelectedPage(doc, False)
                If page IsNot Nothing Then
                    doc.DebugSave()
                    Const keepEndingParas As Boolean = True
                    doc.DoAddPage(resetPagesFirst, keepEndingParas)
                    Application.DoEvents()
                    ' Pagination is turned on after the single add, and messages are pumped on
                    ' both sides so InDesign can settle.
                    book.AutomaticPagination = True

                    Application.DoEvents()

                End If
            End If
        Else
            Throw New InvalidPADataException("You must have an InDesign document open in order to add a page.", loc.Str("You must have an InDesign document open in order to add a page."))
        End If
        Return doc?.IdDoc.Pages.IDLast
    End Function

    ''' <summary>
    ''' Shift sets the module-wide IgnoreProblems flag, which AdjustNotesAllPgs reads both to log
    ''' and to decide whether to go on after a failed page. Control becomes resetPagesFirst, and alt
    ''' becomes continueToNextBook.
    ''' </summary>
    Public Function ClickAdjustAll(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        IgnoreProblems = shiftKey
        DebugUtilities.LogKeys("ClickAdjustAll", IgnoreProblems, controlKey, altKey)
        Return AdjustNotesAllPgs(controlKey, altKey)
    End Function

    ''' <summary>
    ''' Rebuilds the gutter rules on the selected page, and with alt repeats this for each later
    ''' document in the book. The loop stops on a failed rebuild, at the last document of the book,
    ''' or when the next document cannot be opened. If no page is selected, the rebuild is skipped
    ''' but the loop still advances. It always returns Nothing.
    ''' </summary>
    Public Function ClickRebuildRuleAll(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        DebugUtilities.LogKeys("ClickRebuildRuleAll", False, False, altKey)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "RebuildRulePages")
            ' The same loop shape appears in the header, validation and marginal-verse commands:
            ' process the current document, check for cancel, then leave unless alt asks for the
            ' next document.
            While True
                Dim page As Page = IDUtilities.GetSelectedPage(doc, True)
                If page IsNot Nothing Then
                    If doc.DoRebuildGutterRules(page, False) Then
                        IDUtilities.MySetActivePage(page)
                    Else
                        Exit While
                    End If
                End If
                CheckCancel()
                If Not altKey Then Exit While
                If Not CloseCurrentAndOpenNextDocInBook(doc, book) Then
                    Exit While
                End If
            End While
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Adjusts the notes on the selected page. Control validates afterwards, and shift ignores
    ''' problems for this call only, unlike ClickAdjustAll, which sets the module flag. Alt moves to
    ''' the next page after a clean adjustment. Nothing is done if HandleNewChangesFolder declines.
    ''' It returns the page, or Nothing.
    ''' </summary>
    Public Function ClickAdjustSelected(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim page As Page = Nothing
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim job As Job = Nothing

        Dim validateAfterAdjust As Boolean = controlKey
        Dim ignoreProblems As Boolean = shiftKey
        Dim allPages As Boolean = altKey

        DebugUtilities.LogKeys("ClickAdjustSelected", ignoreProblems, validateAfterAdjust, allPages)

        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book, job) Then
            TrackProjectUsage(doc.DocPrefs, "AdjustPage")

            ' Handle new changes folder
            If Not MigrationUtilities.HandleNewChangesFolder(job) Then
                Return Nothing
            End If

            page = IDUtilities.GetSelectedPage(doc, True)
            doc.DebugSave()

            If page IsNot Nothing Then
                Const resetPagesFirst As Boolean = True
                ' resetPagesFirst is fixed to True here. The result is read as "no problems", and
                ' only that result allows the move to the next page.
                Dim noProblems As Boolean = doc.DoAdjustNotes(page, resetPagesFirst, True, validateAfterAdjust, ignoreProblems)

                If noProblems Then
                    ' If we successfully adjusted the page and "All pages" is checked, then go to the next page
                    If allPages Then
                        ' On the last page nothing moves. Otherwise the next page becomes active
                        ' and its body frame is selected, so repeating the command works on that
                        ' page.
                        If page.Name <> doc.IdDoc.Pages.IDLast.Name Then
                            IDUtilities.MySetActivePage(doc.IdDoc.Pages.IDNext(page))
                            Dim frame As IDTextFrame = IDUtilities.GetFrameByLabel("body", IDApp.IDActiveLayoutWindow().ActivePage, True)
                            If frame IsNot Nothing Then frame.Select()
                        End If
                    End If
                End If

                ' Repaginates only when pagination is off. The caption is the book name cut before
                ' ".indb". Example: "Job1.indb" gives InStr 5, and Left(name, 4) gives "Job1".
                If Not book.AutomaticPagination Then
                    PAGlobal.ProgressForm.ProgressSetMax(2, Left(book.Name, InStr(book.Name, ".indb") - 1) & ": " & loc.Str("Repaginating! Please wait..."))
                    PAGlobal.ProgressForm.ProgressSetValue(1, True)
                    book.AutomaticPagination = True
                    Application.DoEvents()
                End If
            End If

        End If
        Return page
    End Function


    ''' <summary>
    ''' Single-page counterpart of ClickRebuildRuleAll. It passes True where the loop passes False,
    ''' and ignores the result.
    ''' </summary>
    Public Function ClickRebuildRuleSelected(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim page As Page = Nothing
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing

        DebugUtilities.LogKeys("ClickRebuildRuleSelected", False, False, False)

        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "RebuildRulePage")
            page = IDUtilities.GetSelectedPage(doc, True)
            If page IsNot Nothing Then
                doc.DoRebuildGutterRules(page, True)
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Places illustrations on the selected page. It returns Nothing in every case, so the caller
    ''' gets no object to act on.
    ''' </summary>
    Public Function ClickImportIllustrations(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim page As Page = Nothing
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        DebugUtilities.LogKeys("ClickImportIllustrations", False, False, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "PlaceFigures")
            page = IDUtilities.GetSelectedPage(doc, True)
            If page IsNot Nothing Then
                doc.DoInsertIllustrations(page)
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Places notes on the selected page. Alt turns off validation afterwards, and shift turns off
    ''' resetting pages first. It returns the page when validating, otherwise the InDesign document,
    ''' and Nothing when no page or document resolves.
    ''' </summary>
    Public Function ClickPlaceNotes(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim validateAfterwards As Boolean = Not altKey
        Dim resetPagesFirst As Boolean = Not shiftKey

        DebugUtilities.LogKeys("ClickPlaceNotes", Not resetPagesFirst, False, Not validateAfterwards)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "PlaceNotes")
            Dim page As Page = IDUtilities.GetSelectedPage(doc, True)
            doc.DebugSave()

            If page IsNot Nothing Then
                ' The return value of Reinitialize is ignored, and the form is reached through
                ' PAGlobal.ProgressForm, as in the other commands here.
                PAForms.ProgressForm.Reinitialize()
                PAGlobal.ProgressForm.Show()
                doc.DoPlaceNotesCurrentPage(page, validateAfterwards, resetPagesFirst)
                PAGlobal.ProgressForm.Close()
                Return IIf(validateAfterwards, page, doc.IdDoc)
            End If

        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Edits the XMP data of InDesign's active document directly, without building a ClsDocument.
    ''' After the dialog it checks the file for changed metadata.
    ''' </summary>
    Public Function EditDocXmpData(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        DebugUtilities.LogKeys("EditDocXmpData", False, False, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 Then
            Dim activeDocument As Document = IDApp.ActiveDocument
            If activeDocument IsNot Nothing Then
                Dim xmpForm As New FrmEditDocXmpData(activeDocument)
                xmpForm.ShowDialog()
                xmpForm.Close()
                ' The check runs after the dialog closes, so changes made in the form are seen.
                ' Clearing the cached document just below then forces the next command to rebuild
                ' it.
                DocumentMetadata.CheckForChangedMetadata(activeDocument.FullName, True)

                G_ActiveClsDoc = Nothing
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Turns on six of the active document's text highlight preferences. Nothing here ever turns
    ''' them off again.
    ''' </summary>
    Public Function HighlightViolations(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        DebugUtilities.LogKeys("HighlightViolations", False, False, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 Then
            Dim activeDocument As Document = IDApp.ActiveDocument
            If activeDocument IsNot Nothing Then
                activeDocument.TextPreferences.HighlightCustomSpacing = True
                activeDocument.TextPreferences.HighlightHjViolations = True
                activeDocument.TextPreferences.HighlightKeeps = True
                activeDocument.TextPreferences.HighlightKinsoku = True
                activeDocument.TextPreferences.HighlightSubstitutedFonts = True
                activeDocument.TextPreferences.HighlightSubstitutedGlyphs = True
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Non-developers must confirm a warning first, and Cancel ends the command. It needs both a
    ''' document and a book, tested directly rather than through the resolver's result, since the
    ''' resolver can leave a book set while the document stays Nothing.
    ''' </summary>
    Public Function EditDocumentMetadata(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        If Not PADeveloper.IsDeveloper Then
            Dim response As Microsoft.VisualBasic.MsgBoxResult = MsgBox(loc.Str("WARNING! Editing the metadata of a document can seriously damage the document. Please do not continue unless you understand the consequences."),
                         Microsoft.VisualBasic.MsgBoxStyle.OkCancel Or
                         Microsoft.VisualBasic.MsgBoxStyle.Exclamation)

            If response = Microsoft.VisualBasic.MsgBoxResult.Cancel Then
                Return Nothing
            End If
        End If

        DebugUtilities.LogKeys("EditDocumentMetadata", False, False, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        Dim clsDoc As ClsDocument = Nothing
        Dim book As PABook = Nothing

        CheckAndGetActiveDocumentLocation(clsDoc, book)

        If book Is Nothing OrElse clsDoc Is Nothing Then
            ' The style argument asks for right-to-left reading when the interface is
            ' right-to-left, and is 0 otherwise.
            MsgBox(loc.Str("You must have a document open in InDesign before you can edit the metadata."), IIf(UiIsRTL, Microsoft.VisualBasic.MsgBoxStyle.MsgBoxRtlReading, 0))
            Return Nothing
        End If

        TrackProjectUsage(clsDoc.DocPrefs, "EditDocumentMetadata")

        If Not IsNothing(book) Then
            Using metadataForm = New FrmEditDocMetadata(clsDoc, book)
                metadataForm.ShowDialog()
                ' InDesign can be closed while the modal form is open, so there is a warning
                ' before the metadata check reads from it.
                IDUtilities.WarnIfIDAppNotRunning()
                metadataForm.CheckForChangedMetadata()
                metadataForm.Close()
                G_ActiveClsDoc = Nothing
            End Using
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Delegates entirely to AugmentedReality. No document is resolved here, and Nothing is
    ''' returned.
    ''' </summary>
    Public Function ProduceAugmentedRealityJSON(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim augment As New AugmentedReality
        augment.ProduceAugmentedRealityJSON()

        Return Nothing
    End Function

    ''' <summary>
    ''' Adds the next selected book of the project, after the active document's book, to the job.
    ''' Shift is passed to AddDocsToJob as createFromCurrentBook. If the job is missing or no later
    ''' book exists, only a message or nothing follows, and Nothing is returned.
    ''' </summary>
    Public Function ClickNextBook(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim createFromCurrentBook As Boolean = shiftKey
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim job As Job = Nothing

        DebugUtilities.LogKeys("ClickNextBook", createFromCurrentBook, False, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book, job) Then
            TrackProjectUsage(doc.DocPrefs, "NextDocument")

            If job IsNot Nothing Then
                Dim bookNum As Integer = Canon.BookIdToNumber(doc.BookId, True)
                Dim nextBookNum As Integer = job.ScrText.Settings.BooksPresentSet.NextSelected(bookNum)

                ' NextSelected returns the same number when no later selected book exists, for
                ' example when the active book is the project's last.
                If nextBookNum = bookNum Then
                    MessageBox.Show(loc.Str("The last book in this project is already open. There is no ""next"" book for creating."), loc.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    ' A range from one book to the same book, so exactly one book is added.
                    Dim bs As BookSet = New BookSet(nextBookNum, nextBookNum)
                    job.AddDocsToJob(bs, G_FrmPublishingAssistant, createFromCurrentBook, False)
                    ' The resolver runs again so that doc refers to whatever is active after the
                    ' add. The returned InDesign document comes from that second resolution.
                    CheckAndGetActiveDocumentLocation(doc, book, job)
                    Return doc.IdDoc
                End If
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Updates headers on the selected page only, after the changes-folder step. It returns that
    ''' page, or Nothing.
    ''' </summary>
    Public Function ClickUpdateHeader(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim job As Job = Nothing

        DebugUtilities.LogKeys("ClickUpdateHeader", False, False, False)
        Dim page As Page = Nothing
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book, job) Then
            TrackProjectUsage(doc.DocPrefs, "UpdateHeaderPage")

            ' Handle new changes folder
            If Not MigrationUtilities.HandleNewChangesFolder(job) Then
                Return Nothing
            End If

            page = IDUtilities.GetSelectedPage(doc, True)

            If page IsNot Nothing Then
                doc.DoUpdateHeaders(page, True, True)
            End If
        End If
        Return page
    End Function

    ''' <summary>
    ''' Updates headers page by page, with alt covering later documents in the same way as
    ''' ClickRebuildRuleAll. It returns the full names of documents whose update succeeded. Nothing
    ''' is returned when no document resolves or the changes-folder step declines.
    ''' </summary>
    Public Function ClickUpdateHeaderAll(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim job As Job = Nothing
        Dim docsUpdated As New List(Of String)
        Dim doAllPages As Boolean = altKey

        DebugUtilities.LogKeys("ClickUpdateHeaderAll", False, False, doAllPages)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book, job) Then
            TrackProjectUsage(doc.DocPrefs, "UpdateHeaderPages")

            ' Handle new changes folder
            If Not MigrationUtilities.HandleNewChangesFolder(job) Then
                Return Nothing
            End If

            While True
                Dim page As Page = IDUtilities.GetSelectedPage(doc, True)
                If page IsNot Nothing Then
                    If doc.DoUpdateHeaders(page, False, True) Then
                        IDUtilities.MySetActivePage(page)
                        ' Only a successful update adds the name. A failure leaves the loop before
                        ' the name is recorded, so the list ends with the last document that
                        ' succeeded.
                        docsUpdated.Add(doc.Fullname)
                    Else
                        Exit While
                    End If
                End If
                CheckCancel()
                If Not doAllPages Then Exit While
                If Not CloseCurrentAndOpenNextDocInBook(doc, book) Then
                    Exit While
                End If
            End While
            Return docsUpdated
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Validates pages, and with alt does so for each later document. Control turns off the
    ''' anchoring check.
    ''' </summary>
    Public Function ClickValidateAll(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim checkAnchoring = Not controlKey
        Dim job As Job = Nothing
        Dim doAllPages As Boolean = altKey

        DebugUtilities.LogKeys("ClickValidateAll", False, Not checkAnchoring, doAllPages)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        ' FixSwappedDiglotColumns is module-wide and is cleared once before the loop, so a value
        ' set while validating one document carries over to the later documents in this run.
        FixSwappedDiglotColumns = False 'start off thinking no swapped diglot columns will need fixing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book, job) Then
            TrackProjectUsage(doc.DocPrefs, "ValidatePages")

            ' Handle new changes folder
            If Not MigrationUtilities.HandleNewChangesFolder(job) Then
                Return Nothing
            End If

            ' A failed validation ends the run on the failing document. Its page is not made
            ' active, so the view stays where DoValidatePage left it.
            While True
                Dim page As Page = IDUtilities.GetSelectedPage(doc, True)
                If page IsNot Nothing Then
                    If doc.DoValidatePage(page, False, checkAnchoring) Then
                        IDUtilities.MySetActivePage(page)
                    Else
                        Exit While
                    End If
                End If
                CheckCancel()
                If Not doAllPages Then Exit While
                If Not CloseCurrentAndOpenNextDocInBook(doc, book) Then
                    Exit While
                End If
            End While
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Validates the selected page through ValidatePage. Alt moves on after success, and control
    ''' turns off the anchoring check. The result is discarded.
    ''' </summary>
    Public Function ClickValidateSelected(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim checkAnchoring = Not controlKey
        Dim allPages As Boolean = altKey

        DebugUtilities.LogKeys("ClickValidateSelected", False, Not checkAnchoring, allPages)

        ValidatePage(allPages, checkAnchoring)
        Return Nothing
    End Function


    ''' <summary>
    ''' Shift keeps the page as it is without validating, and control clears applyAll. Validation
    ''' afterwards also needs the ValidateAfterShrinkExpand setting.
    ''' </summary>
    Public Function ClickColumnExpand(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim done As Boolean
        Dim stayHere As Boolean = shiftKey
        Dim applyAll As Boolean = Not controlKey

        DebugUtilities.LogKeys("ClickColumnExpand", stayHere, Not applyAll, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "ExpandColumn")
            done = doc.DoAdjustText(AdjustTextTypes.ExpandCol, applyAll)
        End If

        ' done is set only inside the branch where a document resolved. So doc is never Nothing
        ' when KeepSelectionValidatePage receives it.
        If done AndAlso Not stayHere AndAlso AppSettings.ValidateAfterShrinkExpand Then
            KeepSelectionValidatePage(doc)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Validates the active page without moving on, then selects again the item that was first in
    ''' the selection, so the user's selection is the same before and after. It returns the
    ''' validation result, which ClickPageReset uses to end its loop.
    ''' </summary>
    Private Function KeepSelectionValidatePage(doc As ClsDocument) As Boolean
        Dim currentItem As Object = Nothing
        If doc.IdDoc.IDSelection.Count > 0 Then
            currentItem = doc.IdDoc.IDSelection.IDFirst
        End If
        ' ValidatePage resolves the document again by itself. It gets False, False: stay on the
        ' page, and pass False on to DoValidatePage for the column check.
        Dim isValidV As Boolean = ValidatePage(False, False)
        If Not IsNothing(currentItem) Then
            ' Only the first selected item is restored, so a selection of several items comes back
            ' as one.
            doc.IdDoc.Select(currentItem, idSelectionOptions.idReplaceWith)
        End If
        Return isValidV
    End Function

    ''' <summary>
    ''' In a diglot document, control chooses ResetColHeight, which also resets the height.
    ''' Elsewhere control has no effect. The reset always applies to all.
    ''' </summary>
    Public Function ClickColumnReset(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim done As Boolean
        Dim stayHere As Boolean = shiftKey
        Dim doDiglotColumns As Boolean = controlKey

        DebugUtilities.LogKeys("ClickColumnReset", stayHere, doDiglotColumns, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "ResetColumn")
            Dim how = If((doc.DocPrefs.Diglot AndAlso doDiglotColumns),
                         AdjustTextTypes.ResetColHeight, AdjustTextTypes.ResetCol)
            done = doc.DoAdjustText(how, True)
        End If
        If done AndAlso Not stayHere AndAlso AppSettings.ValidateAfterShrinkExpand Then
            KeepSelectionValidatePage(doc)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Mirror of ClickColumnExpand with ShrinkCol: shift stays without validating, and control
    ''' clears applyAll.
    ''' </summary>
    Public Function ClickColumnShrink(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim done As Boolean
        Dim stayHere As Boolean = shiftKey
        Dim applyAll As Boolean = Not controlKey

        DebugUtilities.LogKeys("ClickColumnShrink", stayHere, Not applyAll, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "ShrinkColumn")
            done = doc.DoAdjustText(AdjustTextTypes.ShrinkCol, applyAll)
        End If
        If done AndAlso Not stayHere AndAlso AppSettings.ValidateAfterShrinkExpand Then
            KeepSelectionValidatePage(doc)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Expands the paragraph, always with applyAll True. It then validates unless shift is held or
    ''' the setting is off.
    ''' </summary>
    Public Function ClickParaExpand(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing

        Dim done As Boolean
        Dim stayHere As Boolean = shiftKey

        DebugUtilities.LogKeys("ClickParaExpand", stayHere, False, False)

        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "ExpandParagraph")
            done = doc.DoAdjustText(AdjustTextTypes.ExpandPara, True)
        End If
        If done AndAlso Not stayHere AndAlso AppSettings.ValidateAfterShrinkExpand Then
            KeepSelectionValidatePage(doc)
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Unlike its siblings, this validates whenever the expansion succeeded and shift is not held,
    ''' without consulting ValidateAfterShrinkExpand.
    ''' </summary>
    Public Function ClickPageExpand(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing

        Dim done As Boolean
        Dim stayHere As Boolean = shiftKey

        DebugUtilities.LogKeys("ClickPageExpand", stayHere, False, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "ExpandPage")
            done = doc.DoAdjustText(AdjustTextTypes.ExpandPage, True)
        End If
        If done AndAlso Not stayHere Then
            KeepSelectionValidatePage(doc)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Resets the selected page. In a diglot document control also resets column heights, and alt
    ''' continues through the later pages. Progress is shown only with alt and shift together,
    ''' because without shift each page may be validated and can end the loop.
    ''' </summary>
    Public Function ClickPageReset(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim page As Page
        Dim firstPageValue As Integer

        Dim isValid As Boolean
        ' The progress form is created even when it is not shown, so the Close call at the end
        ' always has a form to close.
        Dim resetProgress As ProgressForm = PAForms.ProgressForm.Reinitialize()

        Dim stayHere As Boolean = shiftKey
        Dim doDiglotColumns As Boolean = controlKey
        Dim allPages As Boolean = altKey

        DebugUtilities.LogKeys("ClickPageReset", stayHere, doDiglotColumns, allPages)
        If Not IDUtilities.IsIDAppRunning() Then
            Return Nothing
        End If

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "ResetPage")
            page = IDUtilities.GetSelectedPage(doc, False)
            firstPageValue = PageValue(page)

            If allPages AndAlso stayHere Then
                resetProgress.Show()
                ' The maximum is the number of pages from the selected one to the end. Example: 10
                ' pages, selected PageValue 4, first PageValue 1, gives 10 - (4 - 1) = 7.
                resetProgress.ProgressSetMax(doc.IdDoc.Pages.Count - (PageValue(page) - PageValue(doc.IdDoc.Pages.IDFirst)), Left(doc.IdDoc.Name, InStr(doc.IdDoc.Name, ".indd") - 1) & ": " & loc.Str("Resetting pages"))
            End If
            ' The loop ends when a reset fails, when validation after a reset fails, when alt is
            ' not held, or when the last page is reached, whichever comes first.
            Do
                Dim how = If((doc.DocPrefs.Diglot AndAlso doDiglotColumns),
                    AdjustTextTypes.ResetPageColsHeight, AdjustTextTypes.ResetPage)


                ' DoAdjustText takes no page. It works on whichever page is active, which is why
                ' each pass below makes the next page active first.
                isValid = doc.DoAdjustText(how, True)
                If isValid Then
                    ' Validation is skipped with shift. When it runs, a failed page ends the run
                    ' on that page.
                    If Not stayHere AndAlso AppSettings.ValidateAfterShrinkExpand Then
                        If Not KeepSelectionValidatePage(doc) Then
                            Exit Do
                        End If
                    End If
                    If allPages Then
                        If stayHere Then
                            ' Example: first PageValue 4 and current PageValue 6 gives 2 pages
                            ' done.
                            resetProgress.ProgressSetValue(PageValue(page) - firstPageValue, False)
                        End If

                        CheckCancel()
                        ' Ids are compared because the page reference is replaced on each pass, so
                        ' identity through the reference would not work.
                        If page.Id = doc.IdDoc.Pages.IDLast.Id Then
                            Exit Do
                        End If
                        page = doc.IdDoc.Pages.IDNext(page)
                        IDUtilities.MySetActivePage(page)
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop
        End If
        ' Closes the form whether or not it was shown.
        resetProgress?.Close()
        Return Nothing
    End Function

    ''' <summary>
    ''' Shrinks the page. It validates afterwards unless shift is held or the setting is off.
    ''' </summary>
    Public Function ClickPageShrink(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing

        Dim done As Boolean

        Dim stayHere As Boolean = shiftKey

        DebugUtilities.LogKeys("ClickPageShrink", stayHere, False, False)

        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "ShrinkPage")
            done = doc.DoAdjustText(AdjustTextTypes.ShrinkPage, True)
        End If
        If done AndAlso Not stayHere AndAlso AppSettings.ValidateAfterShrinkExpand Then
            KeepSelectionValidatePage(doc)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Resets the paragraph. It validates afterwards unless shift is held or the setting is off.
    ''' </summary>
    Public Function ClickParaReset(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing

        Dim done As Boolean
        Dim stayHere As Boolean = shiftKey

        DebugUtilities.LogKeys("ClickParaReset", stayHere, False, False)

        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "ResetParagraph")
            done = doc.DoAdjustText(AdjustTextTypes.ResetPara, True)
        End If
        If done AndAlso Not stayHere AndAlso AppSettings.ValidateAfterShrinkExpand Then

            KeepSelectionValidatePage(doc)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Shrinks the paragraph. It validates afterwards unless shift is held or the setting is off.
    ''' </summary>
    Public Function ClickParaShrink(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing

        Dim done As Boolean
        Dim stayHere As Boolean = shiftKey

        DebugUtilities.LogKeys("ClickParaShrink", stayHere, False, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "ShrinkParagraph")
            done = doc.DoAdjustText(AdjustTextTypes.ShrinkPara, True)
        End If
        If done AndAlso Not stayHere AndAlso AppSettings.ValidateAfterShrinkExpand Then
            KeepSelectionValidatePage(doc)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Convenience overload. filename "" means InDesign's active document, and the resolved job is
    ''' dropped.
    ''' </summary>
    Public Function GetOrCreateActiveDoc(ByRef doc As ClsDocument, ByRef book As PABook) As Boolean
        Dim job As Job = Nothing
        Return GetOrCreateActiveDoc(doc, book, "", job)
    End Function

    ''' <summary>
    ''' Resolves the active document and, only on success, checks its folders. That check throws for
    ''' a misplaced document instead of returning False. True therefore means resolved and correctly
    ''' placed. False means nothing usable, though the ByRef outputs may still hold values from a
    ''' partly completed rebuild.
    ''' </summary>
    Public Function CheckAndGetActiveDocumentLocation(ByRef doc As ClsDocument, ByRef book As PABook) As Boolean
        CheckAndGetActiveDocumentLocation = GetOrCreateActiveDoc(doc, book)
        If CheckAndGetActiveDocumentLocation Then CheckActiveDocumentLocation(doc, book)
    End Function

    Public Function GetOrCreateActiveDoc(ByRef doc As ClsDocument, ByRef book As PABook, filename As String) As Boolean
        Dim job As Job = Nothing
        Return GetOrCreateActiveDoc(doc, book, filename, job)
    End Function

    Public Function CheckAndGetActiveDocumentLocation(ByRef doc As ClsDocument, ByRef book As PABook, ByRef job As Job) As Boolean
        CheckAndGetActiveDocumentLocation = GetOrCreateActiveDoc(doc, book, "", job)
        If CheckAndGetActiveDocumentLocation Then CheckActiveDocumentLocation(doc, book)
    End Function

    ''' <summary>
    ''' Requires the document at
    ''' &lt;settings&gt;\&lt;project&gt;\InDesign\&lt;job&gt;\&lt;name&gt;.indd and the book under
    ''' the same project and job folder, with the book listing the document. Every failure throws
    ''' InvalidPADataException with English and localized text. The folder regexes and folder
    ''' comparison ignore case.
    ''' </summary>
    Private Sub CheckActiveDocumentLocation(doc As ClsDocument, book As PABook)
        'Check that the document is in the right location:
        Dim docPath As String = doc.IdDoc.FullName
        ' String.StartsWith(String) is case-sensitive here, unlike the (?i) patterns below, so the
        ' settings prefix must match exactly.
        If Not docPath.StartsWith(Paratext.Data.ScrTextCollection.SettingsDirectory) Then
            Throw New InvalidPADataException($"The open InDesign document (""{docPath}"") is not in your Paratext Projects folder (""{Paratext.Data.ScrTextCollection.SettingsDirectory}"").",
                String.Format(loc.Str("The open InDesign document (""{0}"") is not in your Paratext Projects folder (""{1}"")."), docPath, Paratext.Data.ScrTextCollection.SettingsDirectory))
        End If
        ' The remainder after the settings directory (and its separator) must start with the project
        ' folder name, because the pattern begins with [^\\]+. The patterns' separators are the system's.
        Dim sep As String = Regex.Escape(Path.DirectorySeparatorChar.ToString())
        ' Example: "<settings>\PRJ\InDesign\Job1\MAT.indd" gives "PRJ\InDesign\Job1\MAT.indd" once
        ' the leading separator is trimmed. That matches, and the capture just below gives
        ' "PRJ\InDesign\Job1".
        Dim docChars As String = docPath.Substring(Paratext.Data.ScrTextCollection.SettingsDirectory.Length).TrimStart(Path.DirectorySeparatorChar)
        If Not Regex.IsMatch(docChars, "^(?i)[^\\]+\\InDesign\\[^\\]+\\[^\\]+.indd".Replace("\\", sep)) Then
            Throw New InvalidPADataException($"The open InDesign document (""{docPath}"") is not in the correct folder. It should be in ""{Paratext.Data.ScrTextCollection.SettingsDirectory}<Project>\InDesign\<Job>"".",
                String.Format(loc.Str("The open InDesign document (""{0}"") is not in the correct folder. It should be in ""{1}<Project>\InDesign\<Job>""."), docPath, Paratext.Data.ScrTextCollection.SettingsDirectory))
        End If
        ' Group 1 is the project, InDesign and job part. It is compared with the book's capture
        ' below to require the same job folder.
        Dim docFolder As String = Regex.Match(docChars, "^(?i)([^\\]+\\InDesign\\[^\\]+)\\[^\\]+.indd".Replace("\\", sep)).Groups(1).Value

        Dim bookPath As String = book.IdBook.FullName
        If Not bookPath.StartsWith(Paratext.Data.ScrTextCollection.SettingsDirectory) Then
            Throw New InvalidPADataException($"The open InDesign book (""{bookPath}"") is not in your Paratext Projects folder (""{Paratext.Data.ScrTextCollection.SettingsDirectory}"").",
                String.Format(loc.Str("The open InDesign book (""{0}"") is not in your Paratext Projects folder (""{1}"")."), bookPath, Paratext.Data.ScrTextCollection.SettingsDirectory))
        End If
        Dim bookChars As String = bookPath.Substring(Paratext.Data.ScrTextCollection.SettingsDirectory.Length).TrimStart(Path.DirectorySeparatorChar)
        If Not Regex.IsMatch(bookChars, "^(?i)[^\\]+\\InDesign\\[^\\]+\\[^\\]+.indb".Replace("\\", sep)) Then
            Throw New InvalidPADataException($"The open InDesign book (""{bookPath}"") is not in the correct folder. It should be in ""{Paratext.Data.ScrTextCollection.SettingsDirectory}<Project>\InDesign\<Job>"".",
                String.Format(loc.Str("The open InDesign book (""{0}"") is not in the correct folder. It should be in ""{1}<Project>\InDesign\<Job>""."), bookPath, Paratext.Data.ScrTextCollection.SettingsDirectory))
        End If
        Dim bookFolder As String = Regex.Match(bookChars, "^(?i)([^\\]+\\InDesign\\[^\\]+)\\[^\\]+.indb".Replace("\\", sep)).Groups(1).Value
        ' Example: a book at "PRJ\InDesign\Job2\Job2.indb" with the document above throws here,
        ' since "PRJ\InDesign\Job2" differs from "PRJ\InDesign\Job1".
        If Not bookFolder.Equals(docFolder, StringComparison.InvariantCultureIgnoreCase) Then
            Throw New InvalidPADataException($"The open InDesign document (""{docPath}"") is not in the same folder as the open InDesign book (""{bookPath}""). You should only use Publishing Assistant to copy Publishing Assistant jobs.",
                String.Format(loc.Str("The open InDesign document (""{0}"") is not in the same folder as the open InDesign book (""{1}""). You should only use Publishing Assistant to copy Publishing Assistant jobs."), docPath, bookPath))
        End If
        ' Looks up the document's full path in the book's contents. Nothing means the book does
        ' not list this document even though it sits in the same folder.
        Dim contentItem As InDesign.BookContent = IDUtilities.IDItemOrNothing(book.IdBook.BookContents, docPath)
        If contentItem Is Nothing Then
            Throw New InvalidPADataException($"The open InDesign document (""{docPath}"") is not part of the open InDesign book (""{bookPath}""). You should only use Publishing Assistant to copy Publishing Assistant jobs.",
                String.Format(loc.Str("The open InDesign document (""{0}"") is not part of the open InDesign book (""{1}""). You should only use Publishing Assistant to copy Publishing Assistant jobs."), docPath, bookPath))
        End If
    End Sub

    ''' <summary>
    ''' All or nothing: if any argument is Nothing, the cache and the recorded last-active paths
    ''' stay as they were.
    ''' </summary>
    Public Sub SetCachedActiveClasses(doc As ClsDocument, book As PABook, job As Job)
        If IsNothing(doc) OrElse IsNothing(book) OrElse IsNothing(job) Then
            Return
        End If

        G_ActiveClsDoc = doc
        m_ActiveClsBook = book
        m_ActiveJob = job

        ' The program records the document's, its book's and its job's own paths (this program's job
        ' folder, <project>/InDesign/<job>, is not the one that RecordActiveNames builds from names).
        ActiveCacheUtilities.LastActiveDocumentPath = doc.Fullname
        ActiveCacheUtilities.LastActiveBookPath = book.IdBook.FullName
        ActiveCacheUtilities.LastActiveJobDirectory = job.JobDirectory
    End Sub

    ''' <summary>
    ''' Returns the cached document, book and job while all three still match InDesign, and, when
    ''' filename is given, while the document has that name ignoring case. Otherwise it clears the
    ''' cache, builds new objects through InDesign and caches them. A False result leaves the cache
    ''' empty.
    ''' </summary>
    Public Function GetOrCreateActiveDoc(ByRef doc As ClsDocument, ByRef book As PABook, filename As String, ByRef job As Job) As Boolean

        'If the classes are out of synch with the open ID document then we'll reload them
        Try
            ' Order matters. CachedJobIsCurrentJob reads G_ActiveClsDoc.IdDoc, which is known to
            ' be set only after CachedClsDocIsActiveDoc returns True, and AndAlso stops before it
            ' otherwise.
            If CachedClsDocIsActiveDoc() AndAlso
            CachedPABookIsActiveBook() AndAlso
            CachedJobIsCurrentJob() AndAlso
            (filename = "" OrElse G_ActiveClsDoc.IdDoc.FullName.Equals(filename, StringComparison.CurrentCultureIgnoreCase)) Then
                doc = G_ActiveClsDoc
                book = m_ActiveClsBook
                job = m_ActiveJob
                ' Passing the cached objects back in only repeats the stored values and refreshes
                ' the recorded last-active paths.
                SetCachedActiveClasses(doc, book, job)
                Return True
            End If
        Catch ex As COMException
            ' A COMException with this one error code counts as a stale cache and falls through to
            ' the rebuild. Every other COM error propagates to the caller.
            If ex.ErrorCode <> &H80010108 Then Throw
        End Try

        ' Reset the search replace engine because existence of a different document confuses the search palette
        ResetNotesCache()

        ' The old document is disposed and cleared before InitActiveDoc runs, so a failing or
        ' throwing rebuild cannot leave a stale document cached.
        If Not IsNothing(G_ActiveClsDoc) Then G_ActiveClsDoc.Dispose()
        G_ActiveClsDoc = Nothing

        If InitActiveDoc(doc, book, filename, job) Then
            SetCachedActiveClasses(doc, book, job)
            Return True
        End If

        ' G_ActiveClsDoc is already Nothing at this point. Clearing these two leaves the whole
        ' cache empty, so the next call rebuilds.
        m_ActiveClsBook = Nothing
        m_ActiveJob = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Matches when a cached document with an InDesign document exists, InDesign has an active
    ''' document whose Saved flag is True, and the full names are equal; String.Equals is ordinal
    ''' and case-sensitive. The assertion requires the main UI thread.
    ''' </summary>
    Private Function CachedClsDocIsActiveDoc() As Boolean
        ProgressUtils.AssertOnMainUiThread()
        Dim idDoc As Document = IDUtilities.GetActiveIdDoc
        Return G_ActiveClsDoc IsNot Nothing AndAlso G_ActiveClsDoc.IdDoc IsNot Nothing AndAlso Not IsNothing(idDoc) AndAlso idDoc.Saved AndAlso G_ActiveClsDoc.Fullname_ErrorMasked.Equals(idDoc.FullName)
    End Function

    ''' <summary>
    ''' The book matches only when a book is open and its full name equals the cached one. With no
    ''' book open the cache counts as stale.
    ''' </summary>
    Private Function CachedPABookIsActiveBook() As Boolean
        Dim IDBook = GetActiveIdBook
        Return m_ActiveClsBook IsNot Nothing AndAlso IDBook IsNot Nothing AndAlso m_ActiveClsBook.IdBook.FullName = IDBook.FullName
    End Function

    Private Function GetActiveIdBook() As InDesign.Book
        ' The count test keeps ActiveBook from being read when no book is open.
        If IDApp.Books.Count > 0 Then
            Return IDApp.ActiveBook
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The job matches when its name and path equal the name that JobNameFromPath derives from the
    ''' cached document's folder and that folder itself. A job from another folder forces a rebuild.
    ''' </summary>
    Private Function CachedJobIsCurrentJob() As Boolean
        If m_ActiveJob Is Nothing Then Return False

        Dim filePath As String = G_ActiveClsDoc.IdDoc.FilePath
        Dim jobName As String = JobNameFromPath(filePath)

        Return m_ActiveJob.JobName = jobName AndAlso m_ActiveJob.JobPath = filePath
    End Function

    ''' <summary>
    ''' Builds new objects for the active document, or for filename opened in InDesign when it is
    ''' not empty. It returns False for no active document, a refused or non-.indd document, no
    ''' containing book, no job, a job too new, or a declined version check. On failure the outputs
    ''' may be partly set: the book before the job, and all three when only the version check fails.
    ''' </summary>
    Private Function InitActiveDoc(ByRef doc As ClsDocument, ByRef book As PABook, Optional filename As String = "", Optional ByRef job As Job = Nothing) As Boolean
        ' Get or open the active doc
        Dim idDoc As InDesign.Document
        If filename = "" Then
            idDoc = IDUtilities.GetActiveIdDoc()
            If IsNothing(idDoc) Then
                Return False
            End If
        Else
            idDoc = IDUtilities.OpenDocumentAndWindow(filename)
        End If

        ' A document whose Saved flag is False makes this throw with the converted-version
        ' explanation, instead of returning False quietly.
        If Not idDoc.Saved Then
            Throw New InvalidPADataException("It appears that the open InDesign document has been converted from another version of InDesign. If this is your intention, you must save this document before PA can operate on it.", loc.Str("It appears that the open InDesign document has been converted from another version of InDesign. If this is your intention, you must save this document before PA can operate on it."))
        End If

        ' Don't init if the doc isn't saved (and was updated due to an ID upgrade?)
        If Not idDoc.Saved OrElse DataVersionUpdate.DoNotUseActiveIdDoc(idDoc.FullName) OrElse Not idDoc.FullName.EndsWith(".indd", StringComparison.CurrentCultureIgnoreCase) Then
            Return False
        End If

        ' A document that no InDesign book contains cannot form a job, so it ends here.
        Dim idBook As InDesign.Book = IDUtilities.GetInDesignBook(idDoc, "")
        If idBook Is Nothing Then Return False

        book = New PABook(idBook)

        ' Init the job (and some housekeeping for the previous document)
        job = InitJob(idDoc, book)
        If IsNothing(job) Then Return False

        ' Init the clsDocument real class
        If DataVersionUpdate.IsJobVersionTooNew(job) Then
            Return False
        Else
            ' Find preferences and the search settings are reset before the new ClsDocument is
            ' built from the job and the InDesign document.
            FindPreferencesWereReset = False
            IDUtilities.ResetSearchReplace(False)

            doc = New ClsDocument(job, idDoc)
            If doc.IdDoc Is Nothing Then
                doc = Nothing
                book = Nothing
                job = Nothing
                Return False
            Else
                ' book becomes job.JobBook, the book held by the job, instead of the PABook
                ' created above.
                book = job.JobBook
                Dim IdVersionOK As Boolean
                ' The version check needs both preference objects. When either is missing, the
                ' result is False and the caller does not cache the objects.
                If doc IsNot Nothing AndAlso doc.DocPrefs IsNot Nothing AndAlso job IsNot Nothing AndAlso job.AdjustmentProps IsNot Nothing Then
                    IdVersionOK = ValidateIDVersion(doc.DocPrefs, job.AdjustmentProps)
                Else
                    IdVersionOK = False
                End If

                ' Button visibility is refreshed only for an accepted version and outside test
                ' mode.
                If IdVersionOK AndAlso
                    Not UI.TestMode Then
                    FrmPublishingAssistant.ShowHideButtons(doc.Job)
                End If

                ' Compulsively wait till everything is settled before continuing
                ' 'Cuz computers can do stuff faster than InDesign can release control of the data it is updating.
                Threading.Thread.Sleep(100)

                ' Runs on every successful rebuild, not just the first time a document is seen.
                IDUtilities.CreateNoteErrorColor(idDoc)

                Return IdVersionOK
            End If
        End If
    End Function

    ''' <summary>
    ''' Opens the job given the idDoc and book
    ''' </summary>
    ''' <param name="iddoc"></param>
    ''' <param name="book"></param>
    ''' <returns>Nothing if we are unable to open the job</returns>
    Public Function InitJob(iddoc As InDesign.Document, book As PABook) As Job

        Dim docFolderPath As String = iddoc.FilePath
        Dim jobName As String = JobNameFromPath(docFolderPath)

        ' As a side-effect, this may record that the document has an object
        ' using a Teckit CC (Compose Character) keyboard. Not a big deal unless
        ' the user has switched to 64-bit mode in ID.
        If CheckForTeckitCc64BitModeProblem(ScrTextNameFromPath(docFolderPath), True) Then Return Nothing

        ' The project is found by the name ScrTextNameFromPath takes from the same folder that
        ' gives the job name.
        Dim scrTxt As Paratext.Data.ScrText = Paratext.Data.ScrTextCollection.Get(ScrTextNameFromPath(docFolderPath))

        Dim job As New Job(jobName, docFolderPath, scrTxt, book)

        Return job
    End Function

    ''' <summary>
    ''' The VB job as the program's own classes read it: its specifications converted from the VB
    ''' job's, as its documents' creation reads them (the program reads e.g. the job type, which a VB
    ''' JobSpecs.ini does not name).
    ''' </summary>
    Public Function ProgramJob(job As Job) As Job
        Return New Job(job.JobName, job.JobDirectory, job.ScrText, job.JobBook) With {.JobSpecs = MigrationUtilities.ConvertedJobSpecs(job)}
    End Function

    ''' <summary>
    ''' Accepts without asking when no version is required, the running release matches, the program
    ''' is in test mode, or the user earlier asked not to be asked again for this job. Otherwise a
    ''' warning asks. Only Yes accepts.
    ''' </summary>
    Public Function ValidateIDVersion(docPrefs As ClsDocPreferences, adjustmentProps As AdjustmentProperties) As Boolean
        Dim result As Boolean
        ' An empty RequiredIDVersion means any InDesign version is accepted.
        If docPrefs.RequiredIDVersion = "" Then
            Return True ' nothing to do
        End If

        Dim idReleaseName As String = IDVersion.ReleaseName
        If idReleaseName = docPrefs.RequiredIDVersion Then
            Return True ' we are good to continue (user will be asked later, for obsolete templates, if conversion to latest layout is OK.)
        End If

        ' If we're in test mode then no warning will appear, so just go ahead
        If UI.TestMode OrElse adjustmentProps.DoNotAskDifferentIdVersion Then
            ' Test mode cannot answer a dialog, so it never sees the warning.
            Return True
        End If

        Using frmWarning As New WarningForm
            Dim l2 As String = String.Format(loc.Str("InDesign {0} was specified for this document in Publishing Assistant. You may encounter problems if you use a different version of InDesign. Do you want to continue?"), docPrefs.RequiredIDVersion)
            Dim l1 As String = String.Format("InDesign {0} was specified for this document in Publishing Assistant. You may encounter problems if you use a different version of InDesign. Do you want to continue?", docPrefs.RequiredIDVersion)
            frmWarning.SetStrings(l2, l1, loc.Str("Wrong Version of InDesign"), False, loc.Str("Do not ask me again for this job."), loc.Str("Warning"))
            frmWarning.ShowDialog()
            result = frmWarning.UserResponse = DialogResult.Yes
            ' "Do not ask again" is stored only together with Yes. With No it is dropped and the
            ' question returns next time.
            If result AndAlso frmWarning.DoNotTellAgain Then adjustmentProps.DoNotAskDifferentIdVersion = True
            frmWarning.Close()
        End Using
        Return result
    End Function

    ''' <summary>
    ''' The loc parameter shadows the module's loc alias inside this function. The specifications
    ''' form opens even when no document resolves, with job as Nothing. Afterwards the job's specs
    ''' are read again from its specs file so later commands see the edits. It returns False only
    ''' for DialogResult.No; OK and Cancel both give True.
    ''' </summary>
    Public Function EditPublishingSpecifications(loc As ParatextLocalizer) As Boolean
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim job As Job = Nothing

        ' We can't do any adjusting until we can find the active document and figure out if it is a PA doc.
        Cursor.Current = Cursors.WaitCursor

        Application.DoEvents()
        IgnoreProblems = False
        IgnoreWarnings = False
        ProgressCancel = False
        ' A document is resolved only when InDesign and at least one document are present.
        If IDApp IsNot Nothing Then
            If IDApp.Documents.Count > 0 Then
                CheckAndGetActiveDocumentLocation(doc, book, job)
            End If
        End If
        Dim result As DialogResult
        Using JobSpecificationForm As New FrmJobSpecifications(job, loc)
            ' The hook points at the form only while it is shown and is cleared right after.
            UI.JobSpecificationsHook = JobSpecificationForm
            result = JobSpecificationForm.ShowDialog()
            UI.JobSpecificationsHook = Nothing
        End Using

        ' Rebuilding JobSpecs from JobSpecsPath replaces the instance the form may have changed
        ' with what was saved to disk.
        If IsNothing(job) = False Then
            job.JobSpecs = New JobSpecs(job.JobName, job.ScrText, False, job.JobSpecsPath)
        End If
        Cursor.Current = Cursors.Default

        ' Return True unless the adjustment was aborted.
        Return Not (result = System.Windows.Forms.DialogResult.No)
    End Function

    ''' <summary>
    ''' Exports the style sheet for the resolved document and its job.
    ''' </summary>
    Public Function ClickExportStyles(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        DebugUtilities.LogKeys("ClickExportStyles", False, False, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        Dim doc As ClsDocument = Nothing
        Dim noDocOpen As Boolean = True
        Dim book As PABook = Nothing
        Dim job As Job = Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book, job) Then
            doc.DoExportStylesheet(job, False)
            noDocOpen = False
        End If
        ' The message also appears when documents are open but none of them resolves.
        If noDocOpen Then
            MsgBox(loc.Str("You must have a document open before using this command"))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Exports to USFM through ClsExportToPtw. Like ClickExportStyles, it shows the no-document
    ''' message whenever nothing resolves.
    ''' </summary>
    Public Function ClickExportToUSFM(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        DebugUtilities.LogKeys("ClickExportToUSFM", False, False, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        Dim doc As ClsDocument = Nothing
        Dim noDocOpen As Boolean = True
        Dim book As PABook = Nothing
        Dim job As Job = Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book, job) Then
            TrackProjectUsage(doc.DocPrefs, "ExportUSFM")
            ClsExportToPtw.ExportToPtw(doc, book, job)
            noDocOpen = False
        End If
        If noDocOpen Then
            MsgBox(loc.Str("You must have a document open before using this command"))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Collects figure data for every document in the book into a CSV file, then resolves the
    ''' active document again, since the loop closed and reopened documents. When the loop returns
    ''' False, the user has declined after skipped documents and that second resolution is skipped.
    ''' </summary>
    Public Function CreateFigureReport(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        DebugUtilities.LogKeys("CreateFigureReport", False, False, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        Dim doc As ClsDocument = Nothing
        Dim noDocOpen As Boolean = True
        Dim book As PABook = Nothing
        Dim job As Job = Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book, job) Then
            If Not CreateFigureReportLoop(doc, book, job) Then Return Nothing

            ' Back to where we started
            CheckAndGetActiveDocumentLocation(doc, book, job)
            noDocOpen = False
        End If
        If noDocOpen Then
            MsgBox(loc.Str("You must have a document open before using this command"))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Walks the book from its first entry to its last. Each document is opened, resolved and
    ''' harvested, and the previous one is saved and closed. The rows are then written to a CSV in
    ''' the job folder, and the starting document is reopened by path. It returns False only when
    ''' the user declines the skipped-documents warning.
    ''' </summary>
    Private Function CreateFigureReportLoop(doc As ClsDocument, book As PABook, job As Job) As Boolean
        Dim fullPath As String = Path.Combine(job.JobPath, "FigureReport")
        Dim destLogPath As String = PathUtils.GetCyclicFileName(fullPath, "csv")
        Dim fileName As String
        Dim currentDocPath As String = doc.IdDoc.FullName
        Dim keepGoing As Boolean
        ' Header row of ten quoted columns. Each document's HarvestFigureInformation output is
        ' appended below it.
        Dim ReportData As String = """Document"",""Description"",""File name"",""Size"",""Location"",""Copyright"",""Caption"",""Reference"",""Page"",""Sort""" & vbCrLf
        Dim prevBookFullName As String

        PAForms.ProgressForm.Reinitialize()
        PAGlobal.ProgressForm.Show()
        PAGlobal.ProgressForm.ProgressSetMax(book.BookContents.Count, loc.Str("Collecting figure information"))
        ProgressCancel = False

        Dim message As String = ""
        ClsCommonDocumentProcedures.InitializeFigureHarvest()

        ' The starting book's name without ".indb". A document whose own book has a different name
        ' is cross-listed.
        prevBookFullName = StringUtilities.EnsureNotEndsWith(book.IdBook.Name, ".indb")

        ' Book contents are indexed from 1 here. The progress value i - 1 counts the documents
        ' already done.
        For i = 1 To book.BookContents.Count
            PAGlobal.ProgressForm.ProgressSetValue(i - 1, False)

            fileName = book.BookContents.IDItem(i).FullName

            Application.DoEvents()

            ' On the first pass this saves and closes the document the command started from, which
            ' is why its path was kept for reopening at the end.
            If doc IsNot Nothing Then
                IDUtilities.SaveDocument(doc.IdDoc, Nothing)
                doc.CloseLibraries()
                doc.IdDoc.Close(idSaveOptions.idYes, , , True)
                Application.DoEvents()
                doc = Nothing
            End If

            ' Skip over this document in the developer edition if it isn't present
            If PADeveloper.IsDeveloper AndAlso Not File.Exists(fileName) Then
                Continue For
            End If

            ' Opening makes the document active, so the resolver without a filename picks it up
            ' next.
            IDApp.Open(fileName)
            Try

                Dim bk As PABook = Nothing
                If GetOrCreateActiveDoc(doc, bk) Then
                    ' Documents whose name contains "cnc", ignoring case, are skipped. They stay
                    ' open until the next pass closes them, because doc is already set.
                    If doc.DocName.Contains("cnc", StringComparison.InvariantCultureIgnoreCase) Then Continue For
                    CheckCancel()
                    Dim fullBookName As String = StringUtilities.EnsureNotEndsWith(bk.IdBook.Name, ".indb")
                    ' Example: the report runs for "Job1" and a document belongs to "Job2". The
                    ' user is asked, and No throws QuietPACancel, so no CSV is written.
                    If prevBookFullName <> fullBookName Then
                        Dim msg = $"You have cross-listed documents. ""{doc.IdDoc.Name}"" is referenced in this job (""{prevBookFullName}"") but it is actually part of another job (""{fullBookName}""). Do you wish to continue collecting figure information?"
                        Dim msgLoc = String.Format(loc.Str("You have cross-listed documents. ""{0}"" is referenced in this job (""{1}"") but it is actually part of another job (""{2}""). Do you wish to continue collecting figure information?"), doc.IdDoc.Name, prevBookFullName, fullBookName)
                        Dim title = loc.Str("Figure Report Error")
                        If DialogResult.No = UI.TestableMessageBox(msg, msgLoc, title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) Then
                            Throw New QuietPACancel("The user chose to check the cross-linked document.", Nothing)
                        End If
                    End If
                    ReportData &= doc.HarvestFigureInformation()
                Else
                    MessageBox.Show(loc.Str("Problem analyzing ") & fileName & ": " & Err.Description, loc.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As NotPAFileException
                ' Only NotPAFileException is collected and the loop goes on. Other exceptions
                ' leave the loop.
                message &= String.Format(loc.Str("Problem analyzing {0}."), fileName) & vbCrLf
            End Try

        Next

        ' UTF8Encoding(True) writes a byte order mark at the start of the file.
        File.WriteAllText(destLogPath, ReportData, New UTF8Encoding(True))

        ' In test mode the CSV is written but not opened in another application.
        If Not UI.TestMode AndAlso File.Exists(destLogPath) Then
            ShellUtilities.OpenFileInApplication(destLogPath, job.JobPath, "")
        End If

        ' The last harvested document is still open after the loop, so it is saved and closed
        ' here.
        If Not doc Is Nothing AndAlso Not doc.IdDoc Is Nothing Then
            IDUtilities.SaveDocument(doc.IdDoc, Nothing)
            doc.IdDoc.Close(idSaveOptions.idYes, , , True)
            Application.DoEvents()
        End If

        IDApp.Open(currentDocPath) ' Reopen the current document.

        PAGlobal.ProgressForm.Close()

        ' The warning appears only when documents were skipped, and only Yes lets the caller go
        ' on.
        If Not message = "" Then
            Dim warning As New WarningForm
            warning.SetStrings(message, message, loc.Str("The following docs were skipped. Do you want to continue?"), False, "", "")
            warning.ShowDialog()
            keepGoing = warning.UserResponse = DialogResult.Yes
            warning.Close()
        Else
            keepGoing = True
        End If
        Return keepGoing
    End Function

    ''' <summary>
    ''' Saves note frame edits for the selected page only, passing False to DoSaveNoteEdits, and
    ''' then saves caption edits.
    ''' </summary>
    Public Function ClickSaveNoteFrameEdits_SelectedPage(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        DebugUtilities.LogKeys("ClickSaveNoteFrameEdits_SelectedPage", False, False, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        Dim page As Page = Nothing
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "SaveNotesPage")
            page = IDUtilities.GetSelectedPage(doc, True)
            If page IsNot Nothing Then
                ' The all-pages variants pass True here. The two zeros are the same in every
                ' caller in this module.
                doc.DoSaveNoteEdits(page, False, 0, 0)
                doc.DoSaveCaptionEdits()
            End If
        End If
        Return page
    End Function

    '''<summary>
    ''' Save Note Edits for all pages and Advance to the next doc in book.
    ''' </summary>
    ''' <param name="shiftKey">unused</param>
    ''' <param name="controlKey">unused</param>
    ''' <param name="altKey">unused</param>
    ''' <returns>the InDesign book that was processed</returns>
    Public Function ClickSaveNoteFrameEdits_AllPages_ContinueToNextBook(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        DebugUtilities.LogKeys("ClickSaveNoteFrameEdits_AllPages_ContinueToNextBook", False, False, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        Dim page As Page
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "SaveNotesPages")

            PAForms.ProgressForm.Reinitialize()
            ' The maximum is the number of entries from the current document on. Example: 12
            ' documents with BookIndex 3 gives 9.
            PAGlobal.ProgressForm.ProgressSetMax(book.BookContents.Count - book.BookIndex(doc.Fullname), loc.Str("Saving Note Frame Edits: "))
            PAGlobal.ProgressForm.Show()

            Dim progress As Integer = 0

            ' The loop ends at the book's last document or when the next document cannot be
            ' opened. CheckCancel runs between documents.
            Do
                ' Revisit doc and page since they may have
                ' changed in CloseCurrentAndOpenNextDocInBook
                If GetOrCreateActiveDoc(doc, book) Then
                    page = IDUtilities.GetSelectedPage(doc, True)
                    If page IsNot Nothing Then
                        PAGlobal.ProgressForm.ProgressSetValue(progress, False)
                        doc.DoSaveNoteEdits(page, True, 0, 0)
                        doc.DoSaveCaptionEdits()
                        Application.DoEvents()
                        ' progress counts only documents that had a selected page, so the bar can
                        ' stop short of its maximum.
                        progress += 1
                    End If
                End If
                CheckCancel()
                If Not CloseCurrentAndOpenNextDocInBook(doc, book) Then
                    Exit Do
                End If
            Loop
        End If

        PAGlobal.ProgressForm.Close()

        Return book?.IdBook
    End Function

    ''' <summary>
    ''' Saves note and caption edits for all pages of the current document only, and returns its
    ''' InDesign document.
    ''' </summary>
    Public Function ClickSaveNoteFrameEdits_AllPages(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        DebugUtilities.LogKeys("ClickSaveNoteFrameEdits_AllPages", False, False, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        Dim page As Page
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "SaveNotesPages")
            page = IDUtilities.GetSelectedPage(doc, True)
            If page IsNot Nothing Then
                doc.DoSaveNoteEdits(page, True, 0, 0)
                doc.DoSaveCaptionEdits()
            End If
        End If
        Return doc?.IdDoc
    End Function

    Public Sub ClickAbout()
        WindowUtilities.ShowSplashScreen(True)
    End Sub

    ''' <summary>
    ''' Whatever the resolver produced, possibly Nothing, is passed to the report form. Resolution
    ''' is tried only when InDesign runs with a document open.
    ''' </summary>
    Public Sub ClickReportAProblem()

        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim job As Job = Nothing
        DebugUtilities.LogKeys("ClickReportAProblem", False, False, False)

        If IDUtilities.IsIDAppRunning() AndAlso IDApp.Documents.Count > 0 Then CheckAndGetActiveDocumentLocation(doc, book, job)

        ' The form is disposed by Using after the modal dialog closes, and the cursor is then
        ' reset.
        Using frmRptProblem As New FrmReportProblem(book, doc, job)
            frmRptProblem.ShowDialog()
        End Using
        Cursor.Current = Cursors.Default
    End Sub

    Public Sub ClickHelp()
        DebugUtilities.LogKeys("ClickHelp", False, False, False)

        ' Show the main help page (normally hidden behind the splash screen).
        System.Diagnostics.Process.Start("https://pubassist-docs.paratext.org/articles/#!pa-6-1-user-manual/")
    End Sub

    Public Sub ClickWhatsNew()
        DebugUtilities.LogKeys("ClickWhatsNew", False, False, False)
        System.Diagnostics.Process.Start("https://pubassist.paratext.org/2019/12/10/whats-new-in-pubassist-6-1/")
    End Sub

    ''' <summary>
    ''' Opens job settings when the resolver left a document. The form is disposed after its modal
    ''' dialog.
    ''' </summary>
    Public Function ClickJobSettings(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing

        DebugUtilities.LogKeys("ClickJobSettings", False, False, False)
        If IDApp.Documents.Count > 0 Then
            CheckAndGetActiveDocumentLocation(doc, book)
        End If

        ' Testing doc rather than the resolver's result means a document set by a resolution that
        ' failed afterwards, such as a declined version check, still opens the form.
        If doc Is Nothing Then
            MsgBox(loc.Str("You must have opened an existing InDesign document, or saved a new document before you can change Job Settings."))
        Else
            Dim jobSettingsForm As New FrmJobSettings
            jobSettingsForm.Init(doc)
            jobSettingsForm.ShowDialog()
            jobSettingsForm.Dispose()
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs the white space report over documents picked in the selector. The same metric variables
    ''' are passed for every document and then to the report form. numVerseLines adds up the page
    ''' counts of the picked documents. Documents whose Modified flag was False when resolved are
    ''' closed without saving afterwards.
    ''' </summary>
    Public Function ClickWhiteSpaceReport(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim maxVerseLines As Double
        Dim wordLength As Double
        Dim wordSpace As Double
        Dim maxOblSpace As Double
        Dim charsWidth As Double
        Dim lineWidth As Double
        Dim lineHeight As Double
        Dim maxLineHeight As Double
        Dim numVerseLines As Integer = 0
        Dim job As Job = Nothing
        Dim docNames As List(Of String)
        Dim allPics As Boolean
        Dim selectedDoc As String
        Dim docJustOpenedFromDisk As Boolean
        DebugUtilities.LogKeys("ClickWhiteSpaceReport", False, False, False)
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book, job) Then

            ' The selector returns full paths. An empty result, for example from Cancel, skips the
            ' report entirely.
            docNames = SelectDocsInBook(book, allPics, FrmDocSelector.DocSelectorModes.whiteSpaceReport, Nothing)

            If docNames.Count > 0 Then
                For Each selectedDoc In docNames
                    If GetOrCreateActiveDoc(doc, book, selectedDoc) Then
                        ' The flag is read right after resolution, before the report runs, so
                        ' changes made by the report do not affect it.
                        docJustOpenedFromDisk = doc.IdDoc.Modified
                        PAForms.ProgressForm.Reinitialize()
                        PAGlobal.ProgressForm.Show()
                        doc.DoWhiteSpaceReport(
                            maxVerseLines,
                            wordLength,
                            wordSpace,
                            charsWidth,
                            maxOblSpace,
                            lineWidth,
                            lineHeight,
                            maxLineHeight)
                        ' The total is a page count, not a line count.
                        numVerseLines += doc.IdDoc.Pages.Count
                        PAGlobal.ProgressForm.Close()
                        CheckCancel()

                        ' Documents that had unsaved changes stay open and keep them. The others
                        ' close, discarding whatever the report changed.
                        If Not docJustOpenedFromDisk Then
                            doc.IdDoc.Close(idSaveOptions.idNo, , , True)
                            doc = Nothing
                        End If
                    End If
                Next

                ' The first picked document is resolved again so that doc, which the loop may have
                ' set to Nothing, can supply DocPrefs for the form.
                GetOrCreateActiveDoc(doc, book, docNames.First)
                FrmDiglotWhiteSpaceReport.Init(maxVerseLines,
                                               wordLength,
                                               wordSpace,
                                               charsWidth,
                                               maxOblSpace,
                                               lineWidth,
                                               lineHeight,
                                               maxLineHeight,
                                               numVerseLines,
                                               doc.DocPrefs)
                FrmDiglotWhiteSpaceReport.ShowDialog()
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Control asks for the split to be undone instead of made.
    ''' </summary>
    Public Function ClickSBSplitNotesFrame(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        DebugUtilities.LogKeys("ClickSBSplitNotesFrame", False, controlKey, False)
        Return SBSplitNotesFrame(controlKey)
    End Function

    ''' <summary>
    ''' Works only in study Bible documents, which the message calls Custom Layout jobs. It splits
    ''' the selected note frame, or with unSplit undoes the split, then repaginates if pagination is
    ''' off. It returns the InDesign document, or Nothing.
    ''' </summary>
    Public Function SBSplitNotesFrame(unSplit As Boolean)
        Dim noteFrame As IDTextFrame
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing

        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "SplitNoteFrames")
            ' Other job types get a message and no change.
            If Not doc.DocPrefs.StudyBible Then
                MsgBox(loc.Str("Function available for Custom Layout jobs only"), MsgBoxStyle.Exclamation)
                Return Nothing
            End If
            ' Update the document
            doc.DebugSave()

            'Get the noteframe.
            noteFrame = IDUtilities.GetSelectedNoteFrame(doc, False)

            ' Without a selected note frame nothing changes and no message appears.
            If noteFrame IsNot Nothing Then

                ' Split the NoteFrame or undo the split.
                doc.DoSplitNotesFrame(noteFrame, unSplit)

                ' Same repagination step as ClickAdjustSelected, with the book name cut before
                ' ".indb" as the caption.
                If Not book.AutomaticPagination Then
                    PAGlobal.ProgressForm.ProgressSetMax(2, Left(book.Name, InStr(book.Name, ".indb") - 1) & ": " & loc.Str("Repaginating! Please wait..."))
                    PAGlobal.ProgressForm.ProgressSetValue(1, True)
                    book.AutomaticPagination = True
                    Application.DoEvents()
                End If
            End If
        End If
        Return doc?.IdDoc
    End Function

    ''' <summary>
    ''' Moves the selected note frame to the user's insertion point and threads it there. The
    ''' command needs a study Bible document, a note frame, a selection with at least one insertion
    ''' point, and a selection that is not itself a text frame. Otherwise the prompt is shown.
    ''' </summary>
    Public Function ClickSBMoveNote(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim noteFrame As IDTextFrame
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim job As Job = Nothing
        DebugUtilities.LogKeys("ClickSBMoveNote", False, False, False)

        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book, job) Then
            TrackProjectUsage(doc.DocPrefs, "MoveNote")
            If Not doc.DocPrefs.StudyBible Then
                MsgBox(loc.Str("Function available for Custom Layout jobs only"), MsgBoxStyle.Exclamation)
                Return Nothing
            End If
            Dim prompt As String
            prompt = loc.Str("Before you click on the ""Move Note"" icon you must use the text tool to click on the note in a note frame.")

            'Get the selected eNote Frame or get the Notes frame the cursor is in.
            noteFrame = IDUtilities.GetSelectedNoteFrame(doc, True)

            ' A sidebar frame, labelled "sbar", may only move automatically when the job's page
            ' definition does not use manual sidebars. Either way the prompt changes to the drag
            ' instruction.
            If Not IsNothing(noteFrame) AndAlso noteFrame.Label = "sbar" Then
                Dim SBpgDef As SBPageDefinition = SBPageDefinition.InitializeFromFile(job.JobPath)
                ' Clearing noteFrame makes the test below fail, so a manual sidebar always ends in
                ' the drag prompt.
                If SBpgDef.ManualSideBars Then
                    noteFrame = Nothing
                End If
                prompt = loc.Str("If you want to move a manual sidebar just drag it to the new location.")
            End If

            ' Update the document
            doc.DebugSave()

            'Get the alternate location specified by the user.
            Dim newLoc = doc.IdDoc.IDSelection.IDFirst '= user insertion point
            ' The first insertion point of the first selected item becomes the target. A selected
            ' text frame is refused because it is an object rather than a place in the text.
            If Not IsNothing(noteFrame) AndAlso Not IsNothing(newLoc) AndAlso IDO.InsertionPoints(newLoc).Count > 0 AndAlso TypeOf newLoc IsNot TextFrame Then

                ' Move the noteFrame to the user choice and thread it.
                doc.DoMoveNote(noteFrame, IDO.InsertionPoints(newLoc).IDFirst)

                If Not book.AutomaticPagination Then
                    PAGlobal.ProgressForm.ProgressSetMax(2, Left(book.Name, InStr(book.Name, ".indb") - 1) & ": " & loc.Str("Repaginating! Please wait..."))
                    PAGlobal.ProgressForm.ProgressSetValue(1, True)
                    book.AutomaticPagination = True
                    Application.DoEvents()
                End If
            Else
                MsgBox(prompt)
            End If
        End If
        Return doc?.IdDoc
    End Function


    ''' <summary>
    ''' Opens the library manager for study Bible documents only. Usage is recorded only after the
    ''' job-type check passes.
    ''' </summary>
    Public Sub ClickLibraryManager()
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing

        DebugUtilities.LogKeys("ClickLibraryManager", False, False, False)
        If Not IDUtilities.IsIDAppRunning() Then Return
        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then

            If Not doc.DocPrefs.StudyBible Then
                MsgBox(loc.Str("Function available for Custom Layout jobs only"), MsgBoxStyle.Exclamation)
                Return
            End If

            TrackProjectUsage(doc.DocPrefs, "LibraryManager")
            doc.ShowLibraryManager()
        End If
    End Sub

    Public Sub ClickImportPA5xJob()
        Using migrateForm As New FrmMigrateJob
            migrateForm.ShowDialog()
        End Using
    End Sub

    Public Sub ClickCopyPAJob()
        Using copyForm As New CopyJobForm()
            copyForm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' The buttons are refreshed with no job unless the open dialog was cancelled.
    ''' </summary>
    Public Sub ClickOpenPAJob()
        Dim result As DialogResult
        Using openForm As FrmOpenJob = New FrmOpenJob
            result = openForm.ShowDialog()
        End Using

        ' Any result other than Cancel counts, so a dialog closed some other way also refreshes.
        If Not (result = DialogResult.Cancel) Then FrmPublishingAssistant.ShowHideButtons(Nothing)
    End Sub

    Public Sub ClickOpenInDesign()
        Using frmOpenDesign As New OpenIDForm
            frmOpenDesign.ShowDialog()
        End Using
    End Sub

    Public Sub ClickUpdateEmailAddress()
        Using emailForm As New UpdateEmailForm()
            emailForm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Resizes a figure group by a percentage. An amount of 0 takes the job's
    ''' IllustrationAdjustAmount. Nothing happens without a group, a resolved document or a job.
    ''' JustIdling is False during the work.
    ''' </summary>
    Public Sub ResizePicture(makeSmaller As Boolean, figGrp As ClsFigGroup, Optional amount As Double = 0)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim job As Job = Nothing
        If figGrp Is Nothing Then
            Exit Sub
        End If

        FontCatalog.JustIdling = False    ' Indicate that we are busily resizing.

        ' We cant do any adjusting until we can find the active document and figure out if it is a PA doc.
        If IDUtilities.IsIDAppRunning() AndAlso IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book, job) Then
            TrackProjectUsage(doc.DocPrefs, "ResizeFigure")
            If Not job Is Nothing Then
                If amount = 0 Then
                    amount = job.AdjustmentProps.IllustrationAdjustAmount
                End If
                If makeSmaller Then
                    ' Shrinking undoes an enlargement of the same amount. Example: 10 gives -(10 -
                    ' 10/110 * 10) = -9.09, and 1.10 * 0.9091 = 1.0. The general form is -amount *
                    ' 100 / (amount + 100).
                    amount = -(amount - ((amount / (amount + 100)) * amount))
                End If

                figGrp.ResizeByRelativePercent(amount, amount)
            End If
        End If
        FontCatalog.JustIdling = True    ' Indicate that we are done resizing.
    End Sub

    ''' <summary>
    ''' Wraps the given rectangle, or InDesign's active picture image when none is given. It returns
    ''' Nothing when neither exists.
    ''' </summary>
    Public Function GetActivePicImageCls(Optional ByVal activeObj As InDesign.Rectangle = Nothing) As ClsFigImage

        ' Initialize
        If activeObj Is Nothing Then
            activeObj = IDUtilities.GetActivePicImage()
        End If
        If activeObj IsNot Nothing Then
            Dim clsFigImg As New ClsFigImage(activeObj)
            Return clsFigImg
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Same pattern as GetActivePicImageCls, for a picture group.
    ''' </summary>
    Public Function GetActivePicGrpCls(Optional ByVal activeObj As InDesign.Group = Nothing) As ClsFigGroup

        ' Initialize
        If activeObj Is Nothing Then
            activeObj = IDUtilities.GetActivePicGrp()
        End If

        If activeObj Is Nothing Then
            Return Nothing
        End If
        Dim figGroup As New ClsFigGroup(activeObj)

        Return figGroup
    End Function

    ''' <summary>
    ''' Asks for a chapter and verse and makes the first page showing them active. Cancel closes the
    ''' dialog and stops. The search runs under ProgressUtils.Execute without cancelling, reading
    ''' m_Doc and m_Refs.
    ''' </summary>
    Public Sub GoToReference()
        ' Initialize
        If IDApp Is Nothing Then
            Return
        End If

        Dim book As PABook = Nothing
        If IDApp.Documents.Count > 0 Then
            ' The result goes into the module field m_Doc, which GoToRefWithProgress reads.
            CheckAndGetActiveDocumentLocation(m_Doc, book)
        End If
        If m_Doc Is Nothing Then
            Exit Sub
        End If
        TrackProjectUsage(m_Doc.DocPrefs, "GoTo")
        Dim frm As New FrmChapterVerse
        If frm.ShowDialog = DialogResult.Cancel Then
            frm.Close()
            Exit Sub
        End If
        ' The text boxes are copied as typed. An empty box gives an empty part in the search
        ' string, such as "3||".
        m_Refs(0) = frm.TextBoxChapter.Text
        m_Refs(1) = frm.TextBoxVerse.Text
        Trace.TraceInformation("~~~ Go to: {0}:{1}", m_Refs(0), m_Refs(1))
        ' Close the dialog
        frm.Close()

        ' Do the stuff
        ProgressUtils.Execute(loc.Str("Searching..."), CancelModes.NoCancel, AddressOf GoToRefWithProgress, False)
    End Sub

    ''' <summary>
    ''' Restores a backup zip. In test mode the supplied response is used as the path, with no
    ''' prompts.
    ''' </summary>
    Public Sub ClickRestoreDebugBackup()
        If UI.TestMode Then
            BackupRestorer.Restore(UI.inputBoxResponse, Nothing)
        Else

            If Not PADeveloper.IsDeveloper Then

                Dim response As Microsoft.VisualBasic.MsgBoxResult = MsgBox(loc.Str("WARNING! The restore function does not validate file overwrites. Please do not continue unless you understand the consequences."),
                             Microsoft.VisualBasic.MsgBoxStyle.OkCancel Or Microsoft.VisualBasic.MsgBoxStyle.Exclamation)

                If response = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If

            Dim dlog As New OpenFileDialog
            dlog.CheckFileExists = True
            dlog.CheckPathExists = True
            dlog.DefaultExt = "zip"
            dlog.Filter = "Zip Files|*.zip"
            ' The last restore folder is remembered in the settings. When none is stored, the
            ' settings folder is the starting point.
            Dim lastRestoreFolder = AppSettings.GetSetting("General", "lastRestoreFolder", PAGlobal.SettingsFolder)
            dlog.InitialDirectory = lastRestoreFolder
            dlog.Title = loc.Str("Select File to Restore")


            ' The folder of the chosen file is saved before restoring, so the next dialog starts
            ' there.
            If dlog.ShowDialog(FrmPublishingAssistant) <> DialogResult.Cancel Then
                AppSettings.SaveSetting("General", "lastRestoreFolder", Paratext.Data.FileUtils.GetFolderName(dlog.FileName))
                BackupRestorer.Restore(dlog.FileName, Nothing)
            End If
            Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Opens the backup form with whatever the resolver produced. Book, document and job may each
    ''' be Nothing when nothing resolves.
    ''' </summary>
    Public Sub ClickDebugBackup()
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim job As Job = Nothing

        ' We cant do any adjusting until we can find the active document and figure out if it is a PA doc.
        If IDApp IsNot Nothing Then
            If IDApp.Documents.Count > 0 Then
                CheckAndGetActiveDocumentLocation(doc, book, job)
            End If
        End If

        ' Handle new changes folder
        If Not MigrationUtilities.HandleNewChangesFolder(job) Then
            Return
        End If

        ' UI.BackupJobHook points at the form only while it is shown.
        Dim backupForm As New FrmBackupJob(book, doc, job)
        UI.BackupJobHook = backupForm
        backupForm.ShowDialog()
        UI.BackupJobHook = Nothing
        backupForm.Close()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Needs a resolved document. It explains what reverting discards, then shows the revert form
    ''' for the job's book.
    ''' </summary>
    Public Function ClickRevertJobToPrePA5State(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim job As Job = Nothing

        If IDApp IsNot Nothing Then
            If IDApp.Documents.Count > 0 Then
                CheckAndGetActiveDocumentLocation(doc, book, job)
            End If
        End If

        If IsNothing(doc) Then
            MsgBox(loc.Str("You must have a document open to use this feature"), MsgBoxStyle.Exclamation)
            Return Nothing
        End If

        ' The explanation is informational only. The form itself does the selecting and may still
        ' be closed without reverting.
        MsgBox(loc.Str("This feature allows you to select and then revert document(s) to the state they were in before you upgraded them to Publishing Assistant 6.x compatibility.") & vbCrLf & vbCrLf _
             & loc.Str("Note! Any changes you made to the the document(s) after you upgraded them to PA6 will be discarded."), MsgBoxStyle.Exclamation)

        Dim frmRevert As New FrmRevertPA5Docs(book, job)
        frmRevert.ShowDialog()
        frmRevert.Close()

        Cursor.Current = Cursors.Default
        Return Nothing
    End Function

    ''' <summary>
    ''' Throws when no document resolves. It clears the label "ok" on every rectangle page item.
    ''' Other labels and other item types keep their values.
    ''' </summary>
    Public Function ResetIllustrationTags(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim job As Job = Nothing

        If IDApp IsNot Nothing Then
            If IDApp.Documents.Count > 0 Then
                CheckAndGetActiveDocumentLocation(doc, book, job)
            End If
        End If

        If IsNothing(doc) Then Throw New InvalidPADataException("You must have a document open to use this feature.", loc.Str("You must have a document open to use this feature."))

        ' AllPageItems is converted to a list first, so the labels are changed on a fixed set of
        ' items.
        For Each obj In doc.IdDoc.AllPageItems.IDToList
            Dim idFigImage As InDesign.Rectangle = TryCast(obj, InDesign.Rectangle)
            If Not IsNothing(idFigImage) Then
                If idFigImage.Label = "ok" Then
                    idFigImage.Label = ""
                End If
            End If
        Next

        Cursor.Current = Cursors.Default
        Return Nothing
    End Function

    ''' <summary>
    ''' Skipped while testing or debugging. With automatic updates the background updater checks and
    ''' the timer file is not used. Otherwise a check runs only when more than seven whole days have
    ''' passed since the stored time.
    ''' </summary>
    Public Sub CheckForUpdatesAsync()
        If DebugUtilities.TestingOrDebugging Then Return

        If My.Settings.AutomaticUpdates Then
            Paratext.Base.BITSUpdater.CheckForUpdateAsync()
            Return
        End If

        ' A missing file is created with the current time. The first run in manual mode therefore
        ' waits more than seven days before checking.
        If Not File.Exists(m_updateTimerFilename) Then
            File.WriteAllText(m_updateTimerFilename, System.DateTime.Now.ToString("u"))
        End If

        Dim timerText As String = File.ReadAllText(m_updateTimerFilename)
        Dim lastCheck As System.DateTime = System.DateTime.MinValue

        ' Unparseable content leaves lastCheck at MinValue, so this run checks. The file is
        ' rewritten with the current time first.
        Try
            lastCheck = System.DateTime.Parse(timerText, System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat)
        Catch ex As FormatException
            File.WriteAllText(m_updateTimerFilename, System.DateTime.Now.ToString("u"))
        End Try

        ' The background updater is cancelled before the interval test, so in manual mode it stops
        ' even when no check follows. TimeSpan.Days counts whole days: 7 days 23 hours gives 7 and
        ' returns, while 8 days checks.
        Paratext.Base.BITSUpdater.Cancel()
        ' Check for updates at most once every 7 days.
        If (System.DateTime.Now - lastCheck).Days <= 7 Then Return

        ' The stored time is updated only after a check starts.
        Paratext.Base.UpdaterForm.CheckForUpdateAsync(Paratext.Base.UpdateInfo.Priorities.Any)
        File.WriteAllText(m_updateTimerFilename, System.DateTime.Now.ToString("u"))

    End Sub

    ''' <summary>
    ''' Explicit update check. It throws when Internet access is off. With automatic updates the
    ''' background updater checks. Otherwise the form-based check runs and the seven-day timer
    ''' starts again. A False result shows a connection message with proxy advice.
    ''' </summary>
    Public Sub CheckForUpdateSync()
        If DebugUtilities.TestingOrDebugging Then Return

        ' Any status other than 0 counts as disabled. The version passed into the message is fixed
        ' text.
        If Paratext.Data.InternetAccess.Status <> 0 Then Throw New InvalidPADataException(
            String.Format("You cannot check for Publishing Assistant updates while your Internet access is disabled. If you wish, you could enable it in Paratext {0}.", "9.0"),
            String.Format(loc.Str("You cannot check for Publishing Assistant updates while your Internet access is disabled. If you wish, you could enable it in Paratext {0}."), "9.0"))

        Dim updated As Boolean
        If My.Settings.AutomaticUpdates Then
            updated = Paratext.Base.BITSUpdater.CheckForUpdateSync()
        Else
            Paratext.Base.BITSUpdater.Cancel()
            updated = Paratext.Base.UpdaterForm.CheckForUpdateSync(Paratext.Base.UpdateInfo.Priorities.Any)

            ' Reset the timer so we don't autocheck for upgrades for another 7 days.
            File.Delete(m_updateTimerFilename)
            ' The current time is written with the parameterless ToString, unlike the "u" format
            ' CheckForUpdatesAsync writes. That method parses it with the invariant culture.
            File.WriteAllText(m_updateTimerFilename, System.DateTime.Now.ToString)
        End If

        ' The message is also traced so a failed check leaves a log entry.
        If Not updated Then
            Dim msgText = loc.Str("Unable to connect to Update Server. Please try later or visit:") & vbCrLf & "http://pubassist.paratext.org/download/" & vbCrLf & vbCrLf & loc.Str("Does your system use a proxy server? Click on the Tools\Options menu for proxy configuration options.")
            MessageBox.Show(msgText, loc.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Trace.TraceInformation("~~~ {0}", "Unable to connect to Update Server. Please try later or visit ...")
        End If
    End Sub

    ''' <summary>
    ''' Synchronises the help content. super is passed to SyncHelp, and both outcomes are reported
    ''' by message box.
    ''' </summary>
    Public Sub UpdateHelp(f As Form)
        ' GetKeyState gives a negative value when that key is down, which is how super is
        ' detected. Test mode never sets it.
        Dim super As Boolean = Not UI.TestMode AndAlso GetKeyState(16) < 0
        DebugUtilities.LogKeys("UpdateHelp", super, False, False)
        ' Super mode requires the upload password of the application's settings (General, HelpUploadPassword);
        ' while none is set, no entry is right. A wrong entry stops before any sync. Normal mode syncs without a prompt.
        Dim uploadPassword As String = PAGlobal.AppSettings.GetSetting("General", "HelpUploadPassword", "")
        If super AndAlso (Paratext.Base.CommonForms.InputBoxForm.Show(f, loc.Str("Enter help upload password")) <> uploadPassword OrElse uploadPassword = "") Then
            MessageBox.Show(loc.Str("Incorrect password"), loc.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' The wait cursor is restored in Finally whether the sync succeeds or throws.
        Try
            f.Cursor = Cursors.WaitCursor
            HelpSystem.HelpManager.Default.SyncHelp(super)

            MessageBox.Show(loc.Str("Update succeeded."), loc.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As System.Exception
            Dim message As String = String.Format(loc.Str("Update failed: {0}"), ex.Message) & vbCr & vbLf & loc.Str("The problem may be caused by your firewall blocking port 1433.") & vbCr & vbLf & loc.Str("Please contact your system administrator")
            MessageBox.Show(message, loc.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            f.Cursor = Cursors.Default
        End Try
    End Sub

#Region "Private Methods"

    ''' <summary>
    ''' Searches only the story of the first page's body frame. A missing body frame there throws.
    ''' </summary>
    Private Sub GoToRefWithProgress()
        ' Search whole document
        Dim page As Page = m_Doc.IdDoc.Pages.IDFirst
        Dim bodyFrame As IDTextFrame = IDUtilities.GetFrameByLabel("body", page, True)

        If IsNothing(bodyFrame) Then
            Dim msg = $"There needs to be a body frame on page {page.Name}. You could try deleting the page or creating the document again."
            Dim locMsg = String.Format(loc.Str("There needs to be a body frame on page {0}. You could try deleting the page or creating the document again."), page.Name)
            Throw New InvalidPADataException(msg, locMsg)
        End If
        ' The search text is chapter and verse joined and terminated by "|". Example: chapter 3
        ' verse 16 gives "3|16|". Only the first hit is used, and no hit produces no message. The
        ' chapters and verses are marked in the body story as the program's text metadata
        ' (HiddenChapter entries), where the hit is the place of its entry.
        Dim foundCR As List(Of Object) = bodyFrame.ParentStory.ExtractTextMetadata("HiddenChapter", New BreakingChanges(m_Doc.DocPrefs)) _
            .Where(Function(tm) tm.Data.Contains(m_Refs(0) & "|" & m_Refs(1) & "|")).Select(Function(tm) CObj(tm.StartOffset)).ToList()

        ' With several hits, only the first offset is used. It is mapped to its text frame and
        ' then to that frame's page.
        If foundCR.Count > 0 Then
            Dim o As Object = foundCR.First
            Dim tf As IDTextFrame = IDUtilities.MyParentTextFrame(o)
            Dim pg As Page = IDUtilities.MyParentPage(tf)
            If Not IsNothing(pg) Then
                IDUtilities.MySetActivePage(pg)
                IDO.Select(pg, idSelectionOptions.idReplaceWith)
            Else
                ' With no page, the text is not in a visible frame.
                MsgBox(loc.Str("Reference not found in this document's visible text. Perhaps it is in some overflow text?"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the maximize or minimize preference to the main window of the first running InDesign
    ''' process. Maximize wins when both are set, and with no process nothing changes.
    ''' </summary>
    Public Sub ResizeID()

        ' Without either preference the process lookup is skipped.
        If Not MinimizeID AndAlso Not MaximizeID Then Return ' No preference => quick return.

        Dim show As Integer

        If MaximizeID Then

            show = 3 ' SW_MAXIMIZE = 3

        Else

            show = 6 ' SW_MINIMIZE = 6

        End If

        ' 1/11/2013: Found that the old approach to finding the InDesign process is not working with CS6.  Now look for "CoreSync" instead.  See <http://stackoverflow.com/questions/2898442/c-c-how-to-iterate-throught-all-processes-in-windows-xp>
        Dim idProcess As Process = IDUtilities.LookForRunningIDProcesses.FirstOrDefault()

        If Not idProcess Is Nothing Then

            '12/18/2015: See http://stackoverflow.com/questions/1078375/is-there-a-way-to-listen-for-window-un-minimization-events
            'for approaches to finding when an app is un-minimized.
            'The best way is to set on a timer and watch for it.
            If MaximizeID Then WindowUtilities.SetFocusToId()
            ' With maximize, focus moves to InDesign before the window is shown.
            WindowUtilities.ShowWindow(idProcess.MainWindowHandle, show)

        End If

    End Sub

    ''' <summary>
    ''' Reports whether InDesign's main window is minimized. No running process counts as minimized.
    ''' </summary>
    Public Function IsIDMinimized() As Boolean
        Dim idProcess As Process = IDUtilities.LookForRunningIDProcesses.FirstOrDefault()
        If IsNothing(idProcess) Then Return True
        Return WindowUtilities.IsIconic(idProcess.MainWindowHandle)
    End Function

    ''' <summary>
    ''' Shows the units accepted in measurement fields. Each line is localized on its own, so
    ''' translations keep the line breaks.
    ''' </summary>
    Public Sub ShowHelpOnMeasurementUnits()
        Dim msg As String = loc.Str("All Publishing Assistant measurement specification fields will accept input in the following units:") _
            & vbCrLf & loc.Str("   a) millimeters: entered as 13mm or 13 mm") _
            & vbCrLf & loc.Str("   b) points: entered as 9pt or 9 pt") _
            & vbCrLf & loc.Str("   c) picas & points: entered as 1p9") _
            & vbCrLf & loc.Str("   d) inches: entered as .5in or .5 in") _
            & vbCrLf & loc.Str("The default measurement system is displayed in the help for each specification.") _
            & vbCrLf & loc.Str("(Click on the label beside each box for a description.)")
        MessageBox.Show(msg, loc.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Adjusts notes on the selected page, and with continueToNextBook on each later document.
    ''' Every processed document's name is added to docsUpdated, whether its adjustment succeeded or
    ''' not. Without continuing it returns the InDesign document. When continuing it returns the
    ''' list at the end of the book, or at the first failure while problems are not ignored.
    ''' </summary>
    Private Function AdjustNotesAllPgs(resetPagesFirst As Boolean, continueToNextBook As Boolean)
        Dim book As PABook = Nothing
        Dim page As Page
        Dim doc As ClsDocument = Nothing
        Dim job As Job = Nothing
        Dim docsUpdated = New List(Of String)
        Dim del As Boolean = False

        ' We cant do any adjusting until we can find the active document and figure out if it is a PA doc.
        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        ' The changes-folder step can stop the command before any page is touched.
        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book, job) Then
            TrackProjectUsage(doc.DocPrefs, "AdjustPages")

            ' Handle new changes folder
            If Not MigrationUtilities.HandleNewChangesFolder(job) Then Return Nothing

            ' With IgnoreProblems, one record with the book name and True as its fourth argument
            ' is written before the loop.
            If IgnoreProblems Then
                IDUtilities.RecordIgnoredProblem("", Nothing, "", True, book.Name)
            End If
            Do
                ' Go to the current page
                page = IDUtilities.GetSelectedPage(doc, True)

                If page IsNot Nothing Then
                    'Keep track whether the page was adjusted successfully.
                    del = doc.DoAdjustNotes(page, False, True, resetPagesFirst, False)
                    ' The name is added right after the adjustment, before its result is looked
                    ' at.
                    docsUpdated.Add(doc.Fullname)

                    ' Go to the top of the page
                    If del Then
                        ' Study Bible documents are not scrolled back to the page after a
                        ' successful adjustment.
                        If Not doc.DocIsStudyBible Then
                            IDUtilities.MySetActivePage(page)
                        End If
                    End If

                End If
                Application.DoEvents()
                CheckCancel()

                ' A new progress form is made on every pass, for the repagination caption.
                PAForms.ProgressForm.Reinitialize()
                PAGlobal.ProgressForm.Show()

                ' Repaginate
                If Not book.AutomaticPagination Then
                    ' When pagination was off it is turned on and the book is saved, so each
                    ' document's changes reach the book before the next document opens.
                    PAGlobal.ProgressForm.ProgressSetMax(2, Left(book.Name, InStr(book.Name, ".indb") - 1) & ": " & loc.Str("Repaginating! Please wait..."))
                    book.AutomaticPagination = True
                    Application.DoEvents()
                    book.Save(False)
                    Application.DoEvents()
                End If

                Application.DoEvents()
                PAGlobal.ProgressForm.Close()
                ' Any cancel request after the final adjust process is allowed to go thru without error.
                CheckCancel()

                ' Example: del False, IgnoreProblems False and continuing returns the list so far.
                ' del False with IgnoreProblems True continues to the next document.
                If del OrElse IgnoreProblems Then
                    If Not continueToNextBook Then
                        Return doc.IdDoc
                    End If
                Else
                    Return IIf(continueToNextBook, docsUpdated, doc.IdDoc)
                End If

                ' Ends at the book's last document, or when the next one cannot be opened,
                ' returning the list.
                If Not CloseCurrentAndOpenNextDocInBook(doc, book) Then
                    Return docsUpdated
                End If
            Loop

        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The result lives in the function name and is False by default. The page validation gets True
    ''' as its second argument, where ClickValidateAll's loop passes False.
    ''' </summary>
    Private Function ValidatePage(goToNextPageIfSuccessful As Boolean, Optional validateColumns As Boolean = False) As Boolean
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim job As Job = Nothing
        If Not IDUtilities.IsIDAppRunning() Then Return False
        ' Every early exit and every failed branch returns this False.
        ValidatePage = False
        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book, job) Then
            TrackProjectUsage(doc.DocPrefs, "ValidatePage")

            ' Handle new changes folder
            If Not MigrationUtilities.HandleNewChangesFolder(job) Then Return False

            Dim page As Page = IDUtilities.GetSelectedPage(doc, True)
            If page IsNot Nothing Then
                ValidatePage = doc.DoValidatePage(page, True, validateColumns)
                If (ValidatePage) Then
                    ' Go to the top of the page
                    If goToNextPageIfSuccessful AndAlso (page.Id <> doc.IdDoc.Pages.IDLast.Id) Then
                        ' Only after success, and only when not on the last page. The next page
                        ' becomes active and its body frame is selected for a repeated command.
                        IDUtilities.MySetActivePage(doc.IdDoc.Pages.IDNext(page))

                        Dim Frame As IDTextFrame = IDUtilities.GetFrameByLabel("body", IDApp.IDActiveLayoutWindow().ActivePage, True)
                        If Frame IsNot Nothing Then Frame.Select()

                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns False at the book's last document without closing anything. Otherwise it moves to
    ''' the next entry by full name.
    ''' </summary>
    Public Function CloseCurrentAndOpenNextDocInBook(ByRef doc As ClsDocument, ByRef book As PABook) As Boolean
        ' Increment to the next doc in the book and close the current one
        If book.BookContents.IDItem(doc.Fullname).FullName = book.BookContents.IDLast.FullName Then
            Return False
        Else
            Return CloseCurrentAndOpenNamedDocInBook(doc, book, book.BookContents.IDNext(book.BookContents.IDItem(doc.Fullname)).FullName)
        End If
    End Function

    ''' <summary>
    ''' Returns True without closing anything when already on the first document.
    ''' </summary>
    Public Function CloseCurrentAndOpenFirstDocInBook(ByRef doc As ClsDocument, ByRef book As PABook) As Boolean
        ' Go to the first doc in the book and close the current one
        If book.BookContents.IDItem(doc.Fullname).FullName = book.BookContents.IDFirst.FullName Then
            Return True
        Else
            Return CloseCurrentAndOpenNamedDocInBook(doc, book, book.BookContents.IDFirst.FullName)
        End If
    End Function

    ''' <summary>
    ''' When the current document already is name, it only pumps messages. Otherwise it closes and
    ''' saves the current document, opens name, resolves it into doc and book, and makes its first
    ''' page active. On a missing file or a failed resolve it returns False with doc left Nothing,
    ''' so calling loops must stop rather than use doc.
    ''' </summary>
    Public Function CloseCurrentAndOpenNamedDocInBook(ByRef doc As ClsDocument, ByRef book As PABook, name As String) As Boolean
        Dim nextDoc As BookContent = book.BookContents.IDItem(doc.Fullname)
        Dim target As BookContent
        ' Names are compared as written, so the same file spelled with a different case is treated
        ' as a different document.
        If nextDoc.FullName <> name Then
            target = book.BookContents.IDItem(name)
            ' The ClsDocument is closed first, then its InDesign document with saving. doc.IdDoc
            ' is still read after doc.Close, so Close must leave IdDoc readable.
            doc.Close()
            doc.IdDoc.Close(idSaveOptions.idYes)
            Application.DoEvents()
            doc = Nothing
            Application.DoEvents()

            ' The current document is already closed at this point, so a missing target leaves no
            ' document resolved.
            If Not System.IO.File.Exists(target.FullName) Then
                MsgBox(String.Format(loc.Str("File missing: {0}"), target.FullName), MsgBoxStyle.Exclamation)
                Return False
            End If
            Try
                ' Opening makes the target InDesign's active document, which the resolver without
                ' a filename then picks up.
                IDApp.Open(target.FullName)
            Catch ex As COMException
                ErrorUtils.LogException(ex)
                If ex.ErrorCode = &H7305 Then
                    'File is open in different application
                    'This situation can happen when PA tries to open a document and find that it is already open somewhere else in ID
                    '  Sometimes the document has vanished. Sometimes the document comes to the front and waits for the user to do something about it.
                    Throw New InvalidPADataException($"InDesign says that ""{name}"" is already open by another user or another application. If you can't figure out the problem, try restarting your computer.",
                String.Format(loc.Str("InDesign says that ""{0}"" is already open by another user or another application. If you can't figure out the problem, try restarting your computer."), name))
                End If
                Throw
            End Try

            ' IsNothing(doc) is tested too, so a True result is also refused when no document came
            ' back.
            If Not GetOrCreateActiveDoc(doc, book) OrElse IsNothing(doc) Then
                MsgBox(String.Format(loc.Str("Could not open: {0}"), target.FullName), MsgBoxStyle.Exclamation)
                Return False
            End If

            ' The first page is made active so page-based commands start at the top of the new
            ' document.
            IDUtilities.MySetActivePage(doc.IdDoc.Pages.IDFirst)
        End If
        Application.DoEvents()
        Return True
    End Function

    ''' <summary>
    ''' Lets the user pick documents of the book, by full path. In test mode the supplied response
    ''' is the only pick. Without OK, the passed list, or an empty list, is returned.
    ''' backupAllPictures is set only in test mode or on OK.
    ''' </summary>
    Public Function SelectDocsInBook(book As PABook,
                                     ByRef backupAllPictures As Boolean,
                                     docSelectorMode As FrmDocSelector.DocSelectorModes,
                                     Optional currentlySelectedDocuments As List(Of String) = Nothing) As List(Of String)
        Dim docNames As List(Of String) = New List(Of String)
        Dim result As List(Of String) = New List(Of String)
        For Each i In book.BookContents.IDToList
            docNames.Add(i.FullName)
        Next i
        If currentlySelectedDocuments IsNot Nothing Then
            ' The passed list itself becomes the result, not a copy, so changes below show up in
            ' the caller's list.
            result = currentlySelectedDocuments
        End If

        ' Bug HU-228 - inconsistent behavior in whitespace report
        ' If there is only one doc in the book then we should default to that doc.
        If docNames.Count = 1 Then
            ' With one document, it is added to the preselection, which is the caller's list when
            ' one was passed. With no list passed, result stays empty until the dialog returns OK.
            If currentlySelectedDocuments Is Nothing Then
                currentlySelectedDocuments = New List(Of String)
            End If
            ' Contains prevents a duplicate entry when the single document was already selected.
            If Not currentlySelectedDocuments.Contains(docNames(0)) Then
                currentlySelectedDocuments.Add(docNames(0))
            End If
        End If

        ' The test path ignores the book's contents and the preselection entirely.
        If UI.TestMode Then
            result = New List(Of String)
            result.Add(UI.inputBoxResponse)
            ' The answer is read from the supplied results under "backup pictures", and only Yes
            ' sets the flag.
            backupAllPictures = UI.NextSuppliedResult("backup pictures") = DialogResult.Yes
        Else
            Dim docSelector = New FrmDocSelector
            docSelector.TopMost = True
            docSelector.DocNames = docNames
            If currentlySelectedDocuments IsNot Nothing Then
                docSelector.DocNamesToSelect = currentlySelectedDocuments
            End If
            docSelector.Init(docSelectorMode, "")
            docSelector.ShowDialog()
            ' Only OK replaces the result.
            If docSelector.DialogResult = DialogResult.OK Then
                result = docSelector.SelectedDocuments
                backupAllPictures = docSelector.BackupAllPictures
            End If
            docSelector.Close()
        End If
        ' The empty default means callers can test Count without checking for Nothing.
        Return result
    End Function

    ''' <summary>
    ''' Rebuild the marginal verse numbers in one document.
    ''' </summary>
    ''' <param name="shiftKey">unused</param>
    ''' <param name="controlKey">unused</param>
    ''' <param name="altKey">unused</param>
    ''' <returns>The page being processed</returns>
    Public Function RebuildMarginalVerses(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim page As Page = Nothing
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        DebugUtilities.LogKeys("RebuildMarginalVerses", False, False, False)

        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "RebuildMarginalVersesPage")

            page = IDUtilities.GetSelectedPage(doc, True)

            If page IsNot Nothing Then
                ' True is passed here, and False in the loop version.
                doc.DoRebuildMarginalVerses(page, True)

            End If
        End If
        Return page
    End Function

    ''' <summary>
    ''' Rebuild the marginal verse numbers in every document of a book.
    ''' </summary>
    ''' <param name="shiftKey">unused</param>
    ''' <param name="controlKey">unused</param>
    ''' <param name="altKey">process all docs in the book if true</param>
    ''' <returns>the book if altKey is true, else the document being processed</returns>
    Public Function RebuildMarginalVersesAll(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean)
        Dim page As Page
        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        Dim doAllPages As Boolean = altKey
        DebugUtilities.LogKeys("RebuildMarginalVersesAll", False, False, doAllPages)

        If Not IDUtilities.IsIDAppRunning() Then Return Nothing

        If IDApp.Documents.Count > 0 AndAlso CheckAndGetActiveDocumentLocation(doc, book) Then
            TrackProjectUsage(doc.DocPrefs, "RebuildMarginalVersesPages")

            ' The page is made active after each rebuild, even when alt then moves on to the next
            ' document.
            While True ' Iterate through all pages or just the selected page
                page = IDUtilities.GetSelectedPage(doc, True)

                If page IsNot Nothing Then
                    doc.DoRebuildMarginalVerses(page, False)

                    ' Go to the top of the page
                    IDUtilities.MySetActivePage(page)
                End If

                CheckCancel()
                ' Go to the next doc
                If Not doAllPages Then Exit While
                If Not CloseCurrentAndOpenNextDocInBook(doc, book) Then
                    Exit While
                End If
            End While

        End If
        ' IIf evaluates both branches. The ?. operators keep either from throwing when book or doc
        ' is Nothing.
        Return IIf(doAllPages, book?.IdBook, doc?.IdDoc)

    End Function


    ''' <summary>
    ''' Sends one usage event. Its extra data is separated by semicolons: release and region key
    ''' joined, job type, first project's original GUID, second project's GUID (empty when none),
    ''' and whether the book is canonical. Example for a Basic job:
    ''' "&lt;release&gt;&lt;region&gt;;Basic;&lt;guid&gt;;;True". project1 is always read, so it
    ''' must be set.
    ''' </summary>
    Public Sub TrackProjectUsage(
            jobType As String,
            project1 As Paratext.Data.ScrText,
            project2 As Paratext.Data.ScrText,
            action As String,
            bookID As String)
        Dim overridenJobType As String = jobType
        ' "Custom" is split by the first project's IsStudyBible into "Custom-Study" or
        ' "Custom-Standard". Other types pass through unchanged.
        If jobType = "Custom" Then
            If project1.Settings.IsStudyBible Then
                overridenJobType = "Custom-Study"
            Else
                overridenJobType = "Custom-Standard"
            End If
        End If
        ' The book ID is turned into a number before the canonical test.
        Dim canonical As Boolean = Canon.IsCanonical(Canon.BookIdToNumber(bookID, True))
        Dim extraData As String
        ' Release name and region key are joined with no separator between them.
        extraData = PAGlobal.IDVersion.ReleaseName & PAGlobal.IDVersion.RegionKey & ";"
        extraData = extraData & overridenJobType & ";"
        extraData = extraData & PAProjectSettings.GetOriginalProjectGuid(project1).ToString() & ";"
        ' Without a second project the field is empty, but the separator after it is still
        ' written, so the field count stays the same.
        If Not IsNothing(project2) Then extraData = extraData & PAProjectSettings.GetOriginalProjectGuid(project2).ToString()
        extraData = extraData & ";"
        extraData = extraData & If(canonical, "True", "False")
        Paratext.Base.UsageTracker.TrackUsage("V0+", extraData, action, Nothing)
    End Sub

    ''' <summary>
    ''' Picks the job type from the document preferences. Diglot is tested before StudyBible, so a
    ''' diglot study Bible is reported as Diglot.
    ''' </summary>
    Public Sub TrackProjectUsage(preferences As ClsDocPreferences, action As String)
        'the legal types: Basic, Diglot, Custom-Standard, Custom-Study
        Dim bookID As String = preferences.BookId
        ' For Diglot, the secondary project is looked up by its stored name to supply the second
        ' GUID.
        If preferences.Diglot Then
            TrackProjectUsage("Diglot", preferences.ScrText, Paratext.Data.ScrTextCollection.Get(preferences.DiglotSecondaryProjectName), action, bookID)
        ElseIf preferences.StudyBible Then
            TrackProjectUsage("Custom", preferences.ScrText, Nothing, action, bookID)
        Else
            TrackProjectUsage("Basic", preferences.ScrText, Nothing, action, bookID)
        End If
    End Sub

#End Region
End Module
End Namespace
