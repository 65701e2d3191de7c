' Runs a custom-layout InDesign document: it creates the document from imported text, adds and
' adjusts pages, refreshes and validates note and sidebar frames, and keeps two InDesign libraries
' of manual insertion items in step with what is placed. Most operations build a ClsSBPage for one
' page with InitSbClass, passing the shared m_CommonDoc and SBPageDefs, and delegate the page work
' to it; general document work is forwarded to ClsCommonDocumentProcedures. Init must run first,
' because nearly every member dereferences m_CommonDoc. m_SBPage holds the current page helper and
' is replaced as AdjustPage and PerformPageFunction walk forward, and both it and m_CommonDoc
' raise events that call back here to build missing header and footer frames. UpdateLibraries
' matches the Available and Used libraries against named groups in the document, and is called
' before any operation that relies on library status.
Option Explicit On

Imports System.IO
Imports System.Threading
Imports NetLoc
Imports PublishingAssistant.Utilities
Imports PublishingAssistant.Extensions
Imports PtxUtils

Namespace PublishingAssistant
''' <summary>
''' The IDocInterface members are declared Private, so code outside the class reaches them only
''' through an interface reference. Most of them are thin adapters over private workers or over
''' m_CommonDoc.
''' </summary>
Public Class ClsSBDocument
    Implements Interfaces.IDocInterface, Interfaces.ISBDocument
    ''' <summary>
    ''' Created in Init and shared with every ClsSBPage built here. Its CreateMissingHeaderFrame,
    ''' CreateMissingFooterFrame, CreateMissingNoteFrame and NeedToAddPage events are handled
    ''' further down.
    ''' </summary>
    Private WithEvents m_CommonDoc As ClsCommonDocumentProcedures
    ''' <summary>
    ''' Holds the page helper currently in use. Many methods assign a new ClsSBPage to it, and only
    ''' the object held here at the moment has its missing-frame events handled; the local sbPage
    ''' helpers are not declared WithEvents, so their events go unhandled.
    ''' </summary>
    Private WithEvents m_SBPage As ClsSBPage

    ''' <summary>
    ''' Cache behind the SBPageDefs property, reloaded whenever the layout file's last write time
    ''' differs from m_SBPageDefsFileDateTime.
    ''' </summary>
    Private m_SBPageDefs As SBPageDefinition
    Private m_SBPageDefsFileDateTime As Date = Date.MinValue
    ''' <summary>
    ''' Set to True after the first ValidateFrameDefinitions call in AdjustPage that reports no
    ''' errors. From then on, AdjustPage skips that check for the life of this object, even when
    ''' SBPageDefs reloads the definitions from disk.
    ''' </summary>
    Private alreadyValidated As Boolean = False
    ''' <summary>
    ''' Filled by GetExternalNotes from the imported notes file. Keys are docName_ followed by note
    ''' type and note id, and each value is the whole tagged line.
    ''' </summary>
    Private m_ExternalNotes As Dictionary(Of String, String)

    ''' <summary>
    ''' Keys of the InDesign event listeners that this document registered through
    ''' SetupEventListener. SBDocEventHandler ignores any event whose key is not in this set.
    ''' </summary>
    Private m_MyIdEvents As HashSet(Of String)
    ''' <summary>
    ''' Created on the first call to ShowLibraryManager and then reused, so repeated requests show
    ''' the same form.
    ''' </summary>
    Private m_FrmLibraryManager As FrmLibraryManager = Nothing
    ''' <summary>
    ''' Loaded on demand by the AvailableItemsLibrary and UsedItemsLibrary properties.
    ''' SetupManualItemsLibrary sets these fields back to Nothing when it closes an empty library
    ''' pair.
    ''' </summary>
    Private m_AvailableItemsLibrary As InDesign.Library = Nothing
    Private m_UsedItemsLibrary As InDesign.Library = Nothing
    ''' <summary>
    ''' Both names become part of the .indl file name that GetInDesignLibrary builds, so the two
    ''' libraries are kept per document and per job.
    ''' </summary>
    Private Const m_AvailableItemsLibName As String = "Available Items Lib"
    Private Const m_UsedItemsLibName As String = "Used Items Lib"

    ''' <summary>
    ''' Appending another document is not supported for this layout type, so the interface caller
    ''' always receives False.
    ''' </summary>
    Private Function Append(docName As String) As Boolean Implements Interfaces.IDocInterface.Append
        Return False
    End Function

    Private Sub ApplyDefaultMasterToAllPages() Implements Interfaces.IDocInterface.ApplyDefaultMasterToAllPages
        m_CommonDoc.ApplyDefaultMasterToAllPages()
    End Sub

    ''' <summary>
    ''' Has no body, so every ByRef total keeps the value the caller passed in.
    ''' </summary>
    Private Sub WhiteSpaceReport(ByRef totalBody_Primary As Double, ByRef totalFootnote_Primary As Double,
                                 ByRef extraBodySpace_Primary As Double, ByRef footNoteSpace_Primary As Double,
                                 ByRef totalBody_Secondary As Double, ByRef totalFootnote_Secondary As Double,
                                 ByRef extraBodySpace_Secondary As Double, ByRef footNoteSpace_Secondary As Double) Implements Interfaces.IDocInterface.WhiteSpaceReport
    End Sub

    ''' <summary>
    ''' Casts the interface arguments to the concrete preference and document classes. An
    ''' implementation of a different type fails here with InvalidCastException before Init runs.
    ''' </summary>
    Private Sub IDocInterface_Init(iddoc_ As InDesign.Document, docPrefs_ As Interfaces.IDocPreferences, scrText_ As Paratext.Data.ScrText,
                                   adjustmentProps_ As AdjustmentProperties, doc_ As Interfaces.IDocument, idBook_ As InDesign.Book, job_ As Job) Implements Interfaces.IDocInterface.Init
        Init(iddoc_, CType(docPrefs_, ClsDocPreferences), scrText_, adjustmentProps_, CType(doc_, ClsDocument), idBook_, job_)
    End Sub

    ''' <summary>
    ''' Passes True as the fifth argument, which the private AdjustPage takes as useLibraryContent.
    ''' The libraries are therefore reconciled before every adjustment made through the interface.
    ''' </summary>
    Private Function IDocInterface_AdjustPage(startPage As InDesign.Page, onePageOnly As Boolean, handleHeaders As Boolean,
                                              resetPagesFirst As Boolean, doNotShrink As Boolean) As Boolean Implements Interfaces.IDocInterface.AdjustPage
        Return AdjustPage(startPage, onePageOnly, handleHeaders, resetPagesFirst, True)
    End Function

    Private Function IDocInterface_Create(docName As String) As Boolean Implements Interfaces.IDocInterface.Create
        Return Create(docName)
    End Function

    ''' <summary>
    ''' DoSbAddPage appends a page at the end and refreshes its frames. The haltAutoAdj flag it sets
    ''' is not consulted here, so the follow-up AdjustPage runs whenever adjAfterInsert is True;
    ''' that call handles headers on the new page only and does not reset the page.
    ''' </summary>
    Private Sub AddPage(adjAfterInsert As Boolean, useLibraryContent As Boolean) Implements Interfaces.IDocInterface.AddPage
        Dim addedPage As InDesign.Page
        Dim haltAutoAdj As Boolean = False

        addedPage = DoSbAddPage(haltAutoAdj, adjAfterInsert, useLibraryContent)
        If adjAfterInsert Then AdjustPage(addedPage, True, True, False, useLibraryContent)
    End Sub

    Private Function IDocInterface_AdjustText(adjustType As AdjustTextTypes, oneLineOnly As Boolean) As Boolean Implements Interfaces.IDocInterface.AdjustText
        Return AdjustText(adjustType, oneLineOnly)
    End Function

    ''' <summary>
    ''' Closes the Available library, pauses 20 ms, then closes the Used library, and only while the
    ''' document is still open in InDesign. The getters load lazily, so a library file that exists
    ''' on disk but was not yet loaded is opened here only to be closed. A COM error with one
    ''' specific code is swallowed, and every other COM error is rethrown.
    ''' </summary>
    Private Sub Close() Implements Interfaces.IDocInterface.Close
        Dim docIsOpen As Boolean = CurrentDocumentIsOpen_ErrorMasked()

        If docIsOpen Then
            Try
                If Not AvailableItemsLibrary(False) Is Nothing Then AvailableItemsLibrary(False).Close()
                Thread.Sleep(20)
                If Not UsedItemsLibrary(False) Is Nothing Then UsedItemsLibrary(False).Close()
            Catch comex As Runtime.InteropServices.COMException
                If comex.ErrorCode <> 30476 Then Throw
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Hidden from the debugger's user-code stepping because it expects and masks exceptions. It
    ''' walks InDesign's 1-based Documents collection from the last item to the first, comparing
    ''' full paths case-insensitively against this document.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function CurrentDocumentIsOpen_ErrorMasked() As Boolean
        Try
            Dim docCount As Integer = PAGlobal.IDApp.Documents.Count

            For docIndex As Integer = docCount To 1 Step -1
                Try
                    If CType(PAGlobal.IDApp.Documents.Item(docIndex), InDesign.Document).FullName.Equals(m_CommonDoc.IdDoc.FullName, StringComparison.CurrentCultureIgnoreCase) Then
                        Return True
                    End If
                Catch comex As Runtime.InteropServices.COMException
                    ' A COM error with either of these two codes skips just that document and goes
                    ' on to the next. Any other COM error while reading one document is rethrown
                    ' to the outer handler.
                    If comex.ErrorCode = 30475 Then Continue For
                    If comex.ErrorCode = 25402 Then Continue For
                    Throw
                End Try
            Next
            Return False
        Catch ex As InvalidCastException
            Return False
        Catch ex As NullReferenceException
            Return False
        Catch comex As Runtime.InteropServices.COMException
            If PAUtilities.ObjectDisconnectedOrNoRPCServer(comex) Then Return False
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Has no body, because note edits are not saved separately for this document type.
    ''' </summary>
    Private Sub SaveNoteEdits(pg As InDesign.Page, allPages As Boolean, totalDocs As Integer, currentDoc As Integer) Implements Interfaces.IDocInterface.SaveNoteEdits
    End Sub

    Private Sub SaveCaptionEdits() Implements Interfaces.IDocInterface.SaveCaptionEdits
    End Sub

    ''' <summary>
    ''' Only shows an information message; startPage is not used, because illustrations come from
    ''' the libraries.
    ''' </summary>
    Private Sub InsertIllustrations(startPage As InDesign.Page) Implements Interfaces.IDocInterface.InsertIllustrations
        MessageBox.Show(Localizer.Str("Publishing Assistant 5.0 (and later) uses libraries to place illustrations into custom layouts."),
                        Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Reconciles the libraries first so that frame refreshes see current asset status. The method
    ''' then picks one of three paths: a selected note frame on startPage, a selected sidebar on the
    ''' pasteboard, or all frames from startPage onward.
    ''' </summary>
    Private Sub PlaceNotesOnPages(startPage As InDesign.Page, onePageOnly As Boolean, validate As Boolean) Implements Interfaces.IDocInterface.PlaceNotesOnPages
        UpdateLibraries()
        Dim tf As IDTextFrame = GetSelectedNoteFrameOnPage(startPage)

        If Not tf Is Nothing Then
            ' Refreshes only the selected frame and resets its validation status. Validation, when
            ' requested, still runs over startPage, or over every page from there when onePageOnly
            ' is False.
            DoSbRefreshNoteFrameOnPage(tf, True, False)
            If validate Then DoSBValidateAllFrames(startPage, onePageOnly, True)
        Else
            tf = IDUtilities.GetSelectedNoteFrame(m_CommonDoc.Doc, True)
            ' Handles a selected note frame that has no parent page and has identifying sidebar
            ' text. It is refreshed against the active page and is not validated.
            If Not tf Is Nothing AndAlso IDUtilities.MyParentPage(tf) Is Nothing AndAlso GetSideBarIdentifyingText(tf) <> "" Then
                DoSbRefreshNoteFrameOnPage(tf, True, True)
            Else
                DoSbRefreshAllFramesOnPage(startPage, onePageOnly, True)
                If validate Then DoSBValidateAllFrames(startPage, onePageOnly, True)
            End If
        End If
    End Sub

    Private Sub SetupObjectStyles() Implements Interfaces.IDocInterface.SetupObjectStyles
        m_CommonDoc.SetupObjectStyles()
    End Sub

    ''' <summary>
    ''' validateColumns is not used. Passing False for validateNotesOnly makes the page checks
    ''' include headers, and they may also update them, as decided inside DoSBValidateAllFrames.
    ''' </summary>
    Private Function ValidatePages(startPage As InDesign.Page, onePageOnly As Boolean, validateColumns As Boolean) As Boolean Implements Interfaces.IDocInterface.ValidatePages
        Return DoSBValidateAllFrames(startPage, onePageOnly, False)
    End Function

    ''' <summary>
    ''' Throws on every call, because this layout has no gutter rules to rebuild.
    ''' </summary>
    Private Function RebuildGutterRules(startPage As InDesign.Page, onePageOnly As Boolean) As Boolean Implements Interfaces.IDocInterface.RebuildGutterRules
        Throw New InvalidPADataException("Study Bibles and custom layout documents do not have gutter rules.", Localizer.Str("Study Bibles and custom layout documents do not have gutter rules."))
    End Function

    ''' <summary>
    ''' Reconciles the libraries first so that header text reflects the current library state, then
    ''' updates the headers page by page through PerformPageFunction.
    ''' </summary>
    Private Function IDocInterface_UpdateHeaders(startPage As InDesign.Page, onePageOnly As Boolean, withProgressBar As Boolean) As Boolean Implements Interfaces.IDocInterface.UpdateHeaders
        UpdateLibraries()
        Return UpdateHeaders(startPage, onePageOnly, withProgressBar)
    End Function

    ''' <summary>
    ''' The frame must sit on a page, because the page helper is built for that page; a frame on the
    ''' pasteboard raises the exception below.
    ''' </summary>
    Private Sub SplitNotesFrame(tf As IDTextFrame, unSplit As Boolean) Implements Interfaces.IDocInterface.SplitNotesFrame
        Dim page As InDesign.Page = tf.ParentPage

        If IsNothing(page) Then Throw New InvalidPADataException("It appears that this frame is not on a page so it cannot be split.", Localizer.Str("It appears that this frame is not on a page so it cannot be split."))

        Dim sbPage As New ClsSBPage

        sbPage.InitSbClass(m_CommonDoc.IdDoc, page, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, False)

        If unSplit Then
            sbPage.UnSplitNoteFrames(tf)
        Else
            sbPage.SplitNotesFrame(tf)
        End If

    End Sub

    ''' <summary>
    ''' Moves one note to a place the user clicks. First it selects the whole note and gets its text
    ''' range, highlight object and plain text. It then waits for the user to confirm, inserts the
    ''' text at the clicked body position, and only then deletes the original. Finally it refreshes
    ''' the note frames on the source and destination pages. Cancelling the dialog leaves the
    ''' document unchanged apart from whatever SelectEntireNote created.
    ''' </summary>
    Private Sub DoSBMoveNote(tf As IDTextFrame, idSel As InDesign.InsertionPoint) Implements Interfaces.IDocInterface.MoveNote
        Dim page As InDesign.Page = tf.ParentPage
        Dim sbPage As New ClsSBPage
        Dim hilite As Object = Nothing
        Dim noteText As String

        noteText = ""

        sbPage.InitSbClass(m_CommonDoc.IdDoc, page, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, False)
        ' hilite and noteText are filled through ByRef parameters. They are used later to remove
        ' the highlight and to re-create the note at the destination.
        Dim txt As InDesign.Text = sbPage.SelectEntireNote(tf, idSel, hilite, noteText)

        Dim msg As String = Localizer.Str("Click with the InDesign text cursor in the body frame location where you wish to move the note. Click OK when finished.")

        If TestableMessageBoxWithAction("Click with the InDesign text cursor in the body frame location where you wish to move the note. Click OK when finished.", msg, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
            Exit Sub
        End If

        ' The selection is read after the dialog closes, so it holds the position the user clicked
        ' while the message was shown.
        Dim oSel As Object = m_CommonDoc.IdDoc.IDSelection.IDFirst
        Dim insertPoint As InDesign.InsertionPoint

        ' The first insertion point of the selection must lie in a frame labelled "body", on any
        ' page. Anything else, including an empty selection, ends the move before the document is
        ' changed.
        If Not oSel Is Nothing AndAlso IDO.InsertionPoints(oSel).Count > 0 AndAlso IDUtilities.MyParentTextFrame(IDO.InsertionPoints(oSel).IDFirst).Label = "body" Then
            insertPoint = IDO.InsertionPoints(oSel).IDFirst
        Else
            MsgBox(Localizer.Str("You must click the text tool in a body frame on any page"))
            Trace.TraceInformation("~~~ {0}", "You must click the text tool in a body frame on any page")
            Exit Sub
        End If

        insertPoint.Contents = noteText
        insertPoint.Select(InDesign.idSelectionOptions.idReplaceWith)
        insertPoint.ApplyCharacterStyle(m_CommonDoc.IdDoc.CharacterStyles.IDItem("noteText"))
        ' If the character that follows the inserted text is also noteText, a hair space is added
        ' after the moved note. It carries the document's first character style, so the moved note
        ' does not run directly into the neighbouring note run.
        If IDUtilities.MyParentTextFrame(insertPoint).Characters.IDNext(insertPoint.Characters.IDLast).IDAppliedCharacterStyle.Name = "noteText" Then
            Dim interParaLongSpace As InDesign.InsertionPoint = insertPoint.InsertionPoints.IDLast
            interParaLongSpace.Contents = InDesign.idSpecialCharacters.idHairSpace
            interParaLongSpace.ApplyCharacterStyle(m_CommonDoc.IdDoc.CharacterStyles.IDFirst)
        End If

        ' The source text is deleted only after the copy has been placed, so a failure before this
        ' point leaves the note where it was.
        txt.Delete()
        IDO.Delete(hilite)
        DoSbRefreshNoteFrameOnPage(tf, False, False)
        Dim destPg As InDesign.Page = IDUtilities.MyParentPage(oSel)

        sbPage = New ClsSBPage
        sbPage.InitSbClass(m_CommonDoc.IdDoc, destPg, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, False)
        ' The destination page gets its own helper. Its note frame is found by the source frame's
        ' label, so both pages must define a frame with that label.
        DoSbRefreshNoteFrameOnPage(sbPage.GetSBFrame(tf.Label).InDesignTextFrame, False, False)

        ' Activates the earlier of the two pages by PageValue. When the note moves backwards, the
        ' destination page is shown; otherwise the source page is shown.
        If PageValue(page) > PageValue(destPg) Then
            MySetActivePage(destPg)
        Else
            MySetActivePage(page)
        End If

    End Sub

    ''' <summary>
    ''' Scans every group in the document and returns the first one whose Name equals label exactly,
    ''' or Nothing if none does. The cost grows with the number of groups, and UpdateLibraries calls
    ''' it once per asset.
    ''' </summary>
    Friend Function GetDocGroup(label As String) As InDesign.Group
        Dim grpCnt As Integer = m_CommonDoc.IdDoc.Groups.Count
        For i = 1 To grpCnt
            If m_CommonDoc.IdDoc.Groups.IDItem(i).Name = label Then
                Return m_CommonDoc.IdDoc.Groups.IDItem(i)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The default property, so an expression such as doc(True) refers to it. Once the field is
    ''' set, the create argument is ignored; while the field stays Nothing, each call searches
    ''' again, opening or creating the library as GetInDesignLibrary allows.
    ''' </summary>
    Default Friend ReadOnly Property AvailableItemsLibrary(ByVal create As Boolean) As InDesign.Library
        Get
            If m_AvailableItemsLibrary Is Nothing Then m_AvailableItemsLibrary = GetInDesignLibrary(m_AvailableItemsLibName, create)
            Return m_AvailableItemsLibrary
        End Get
    End Property

    ''' <summary>
    ''' Works like AvailableItemsLibrary but for the Used library. When the argument is omitted, a
    ''' missing library is not created.
    ''' </summary>
    Friend ReadOnly Property UsedItemsLibrary(Optional ByVal create As Boolean = False) As InDesign.Library
        Get
            If m_UsedItemsLibrary Is Nothing Then m_UsedItemsLibrary = GetInDesignLibrary(m_UsedItemsLibName, create)
            Return m_UsedItemsLibrary
        End Get
    End Property

    ''' <summary>
    ''' Creates the shared procedures object with the StudyBible page type, then checks the CJK
    ''' requirement and turns preflight off. Listener and library setup depend on which libraries
    ''' already exist.
    ''' </summary>
    Private Sub Init(ByVal idDoc As InDesign.Document, ByVal docPreferences As ClsDocPreferences,
                     ByVal scrText As Paratext.Data.ScrText, ByVal adjustmentProperties As AdjustmentProperties,
                     ByVal doc As ClsDocument, ByVal idBook As InDesign.Book, ByVal job As Job)
        m_CommonDoc = New ClsCommonDocumentProcedures()
        m_CommonDoc.Init(idDoc, docPreferences, scrText, adjustmentProperties, doc, idBook, job, ClsCommonDocumentProcedures.PageTypeClass.StudyBible)

        ' A document that is not Chinese or Japanese has no layout (0, see ClsDocPreferences): only a vertical one needs InDesign CJK
        If m_CommonDoc.DocPrefs.CJKLayout = CJKLayoutEnum.Vertical Then
            If Not IDUtilities.CJKIdInstalled() Then
                MsgBox(Localizer.Str("You must have InDesign Chinese or InDesign Japanese installed to typeset this project"))
                Trace.TraceInformation("~~~ {0}", "You must have InDesign Chinese or InDesign Japanese installed to typeset this project")
            End If
        End If
        ' Preflight is switched off on the InDesign document for as long as this layout works on
        ' it.
        m_CommonDoc.IdDoc.PreflightOptions.PreflightOff = True
        m_MyIdEvents = New HashSet(Of String)()
        ' A document with no text frames gets neither listeners nor library setup. With both
        ' libraries present, the place and delete listeners are registered. With both missing, the
        ' job is upgraded through SetupLibrariesForPA4Job. With only one present, nothing is done.
        If idDoc.TextFrames.Count > 0 Then
            If Not UsedItemsLibrary(False) Is Nothing And Not AvailableItemsLibrary(False) Is Nothing Then
                SetupEventListener(m_CommonDoc.IdDoc, "afterPlace", AddressOf SBDocEventHandler)
                SetupEventListener(m_CommonDoc.IdDoc, "afterDelete", AddressOf SBDocEventHandler)
            ElseIf AvailableItemsLibrary(False) Is Nothing AndAlso UsedItemsLibrary(False) Is Nothing Then
                SetupLibrariesForPA4Job()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs the item-library setup in upgrade mode, which may ask the user first, and then
    ''' reconciles the two libraries.
    ''' </summary>
    Private Sub SetupLibrariesForPA4Job()
        SetupManualItemsLibrary(True)
        UpdateLibraries()
    End Sub

#Region "IdocInterace Overridden methods."

    ''' <summary>
    ''' Adjusts startPage and, unless onePageOnly is set, keeps moving forward while text overflows
    ''' or more pages follow. When it reaches the end it appends pages, and it stops when the append
    ''' reports library items that need attention. The frame definitions are checked against the
    ''' page's text area before the first adjustment.
    ''' </summary>
    Private Function AdjustPage(startPage As InDesign.Page, onePageOnly As Boolean, handleHeaders As Boolean,
                                resetPagesFirst As Boolean, useLibraryContent As Boolean) As Boolean
        Dim result As Boolean

        If useLibraryContent Then UpdateLibraries() ' Make sure we have upto date data.
        Dim sbLast As InDesign.Page = startPage
        ' Is never reassigned in this method. With AutoColumnBalance on, it is False, so the loop
        ' continues only when IgnoreProblems is set, and the returned result is False.
        Dim blnFitContent As Boolean = Not PAGlobal.AppSettings.AutoColumnBalance 'assume that fit to content is desired unless autoColumnBalance is turned on

        Do
            If Not alreadyValidated Then
                ' The available area is the page size minus both margins on each axis. For
                ' example, a width of 6 with an outside margin of 0.5 and an inside margin of 0.75
                ' leaves 4.75 for the frame definitions, in the document's ruler units.
                Dim errString As String = SBPageDefs.ValidateFrameDefinitions(m_CommonDoc.DocPrefs.PageWidth - m_CommonDoc.DocPrefs.OutsideMargin - m_CommonDoc.DocPrefs.InsideMargin,
                                                                   m_CommonDoc.DocPrefs.PageHeight - m_CommonDoc.DocPrefs.TopMargin - m_CommonDoc.DocPrefs.BottomMargin,
                                                                   IDUnitsToMeasuringUnits(m_CommonDoc.IdDoc.ViewPreferences.HorizontalMeasurementUnits),
                                                                   IDUnitsToMeasuringUnits(m_CommonDoc.IdDoc.ViewPreferences.VerticalMeasurementUnits))
                If Not String.IsNullOrWhiteSpace(errString) Then
                    Dim engErrMsg As String = "There were errors in the custom page layout definition:" + vbCrLf + errString
                    Dim locErrMsg As String = Localizer.Str("There were errors in the custom page layout definition:") + vbCrLf + errString
                    Throw New InvalidPADataException(engErrMsg, locErrMsg)
                End If
                alreadyValidated = True
            End If

            ' Each pass builds a fresh helper for the current page, because the helper is bound to
            ' a single page.
            m_SBPage = New ClsSBPage
            m_SBPage.InitSbClass(m_CommonDoc.IdDoc, sbLast, m_CommonDoc.DocPrefs, SBPageDefs,
                                 m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, False)
            PAGlobal.ProgressCancel = False

            m_CommonDoc.Doc.ProgressFormSetMax(-1, m_CommonDoc.DocName & ": " & Localizer.Str("Adjusting note frames"))
            m_CommonDoc.Doc.ProgressFormSetValue(-1, False)

            If resetPagesFirst Then
                m_SBPage.ResetPageToDefaults()
            End If

            ' The result feeds every later step. Only a successful adjustment anchors marginal
            ' verses and updates the header, and the test for moving on depends on it as well.
            result = m_SBPage.AdjustPage(GetExternalNotes(), blnFitContent, useLibraryContent, False)
            CheckCancel()
            If result Then
                ClsMarginAnchoredObjects.AnchorMarginalVerses(m_SBPage.BodyFrames, m_CommonDoc.IdDoc,
                                                              m_CommonDoc.DocPrefs, m_CommonDoc.ScrText.Settings,
                                                              ClsCommonDocumentProcedures.PageTypeClass.StudyBible, SBPageDefs)

            End If

            If result AndAlso handleHeaders Then
                m_SBPage.UpdateSBHeader()
            End If

            If True Then
                ' Runs on every pass. When the current page does not overflow, it removes the
                ' empty pages that follow it, so the comparisons with the last page below see the
                ' trimmed document.
                DeleteEmptyPagesFromEnd()
            End If
            CheckCancel()
            ' Moves on only for a multi-page run where either this page succeeded with
            ' fit-to-content or problems are being ignored. In addition, there must be overflow to
            ' carry forward or later pages still to process.
            If Not onePageOnly AndAlso ((result AndAlso blnFitContent) OrElse PAGlobal.IgnoreProblems) AndAlso
                    (m_SBPage.BodyFrameOverflows OrElse sbLast.Name <> m_CommonDoc.IdDoc.Pages.IDLast.Name) Then
                ' Pages are compared by Name, so the loop depends on page names being unique
                ' within the document.
                If sbLast.Name <> m_CommonDoc.IdDoc.Pages.IDLast.Name Then 'There are more pages
                    sbLast = m_CommonDoc.IdDoc.Pages.IDNext(sbLast)
                Else
                    Dim blnResult As Boolean = False
                    ' blnResult comes back through ByRef as the new page's library-item warning
                    ' result. True ends the loop so the user can deal with the available items
                    ' before adjusting continues.
                    sbLast = DoSbAddPage(blnResult, False, True)
                    If blnResult Then Exit Do
                End If
                CheckCancel() ' see if the add page was cancelled by the user clicking on skip or cancel.
                MySetActivePage(sbLast)
            Else
                Exit Do
            End If
            CheckCancel()
        Loop
        CheckCancel()
        ' Because blnFitContent is the inverse of AutoColumnBalance, this condition reduces to
        ' AutoColumnBalance being on and IgnoreProblems being off.
        If PAGlobal.AppSettings.AutoColumnBalance AndAlso Not blnFitContent AndAlso Not PAGlobal.IgnoreProblems Then
            MsgBox(Localizer.Str("Failed to balance columns in body frame."), MsgBoxStyle.Exclamation)
            Trace.TraceInformation("~~~ {0}", "Failed to balance columns in body frame.")
        End If

        ' A successful adjustment counts as success only when fit-to-content was in force.
        If result Then result = blnFitContent

        Return result
    End Function

    ''' <summary>
    ''' Column and page operations are handled here through the page helpers. The three paragraph
    ''' operations go to m_CommonDoc, and any other value returns False without acting.
    ''' </summary>
    Private Function AdjustText(adjustType As AdjustTextTypes, oneLineOnly As Boolean) As Boolean
        Select Case adjustType
            Case AdjustTextTypes.ExpandCol
                Return ExpandSelectedColumn(oneLineOnly)
            Case AdjustTextTypes.ExpandPage
                Return ExpandSelectedPage()
            Case AdjustTextTypes.ResetCol
                Return ResetSelectedColumn()
            Case AdjustTextTypes.ResetPage
                Return ResetSelectedPage()
            Case AdjustTextTypes.ShrinkCol
                Return ShrinkSelectedColumn(oneLineOnly)
            Case AdjustTextTypes.ShrinkPage
                Return ShrinkSelectedPage()
            Case AdjustTextTypes.ShrinkPara, AdjustTextTypes.ResetPara, AdjustTextTypes.ExpandPara
                Return m_CommonDoc.AdjustText(adjustType, oneLineOnly)
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Builds three layers of wrapper for the selected column's frame: a page helper, a ClsSBFrame
    ''' using the frame definition matched by the frame's label, and a PATextFrame. PATextFrame does
    ''' the shrink. The method returns False when there is no selected column or the column has no
    ''' parent frame.
    ''' </summary>
    Private Function ShrinkSelectedColumn(oneLineOnly As Boolean) As Boolean
        Dim Column As InDesign.TextColumn = IDUtilities.GetSelectedTextColumn(m_CommonDoc.Doc)

        If Not Column Is Nothing Then
            Dim tf As IDTextFrame = IDUtilities.MyParentTextFrame(Column)

            If Not tf Is Nothing Then
                ' Frames without a label have no layout definition, so cls.FrameDef(tf.Label) would
                ' have nothing to look up.
                If String.IsNullOrEmpty(tf.Label) Then Throw New PublishingAssistant.InvalidPADataException("This frame was not created by Publishing Assistant so it cannot be shrunk by Publishing Assistant.", Localizer.Str("This frame was not created by Publishing Assistant so it cannot be shrunk by Publishing Assistant."))
                Dim cls As New ClsSBPage
                cls.InitSbClass(m_CommonDoc.IdDoc, tf.ParentPage, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, False)
                Dim sbf As New ClsSBFrame
                sbf.Init(m_CommonDoc.IdDoc, tf.ParentPage, m_CommonDoc.DocPrefs, tf, cls.FrameDef(tf.Label), SBPageDefs.CategoryDefs, cls, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, False, m_CommonDoc.Job)
                Dim newTf As PublishingAssistant.PATextFrame
                newTf = New PATextFrame(tf, m_CommonDoc.AdjustmentProps, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, cls, False, sbf)

                Return newTf.ShrinkColumn(Column, oneLineOnly)
            End If
        Else
            Return False
        End If
        Return False
    End Function

    Private Function ExpandSelectedColumn(oneLineOnly As Boolean) As Boolean
        Dim Column As InDesign.TextColumn = IDUtilities.GetSelectedTextColumn(m_CommonDoc.Doc)


        If Not Column Is Nothing Then
            Dim tf As IDTextFrame = IDUtilities.MyParentTextFrame(Column)

            If Not tf Is Nothing Then
                ' An unlabelled frame has no definition to look up, so the method throws instead
                ' of expanding it. Otherwise the same wrapper chain as ShrinkSelectedColumn is
                ' built.
                If String.IsNullOrEmpty(tf.Label) Then Throw New PublishingAssistant.InvalidPADataException("This frame was not created by Publishing Assistant so it cannot be expanded by Publishing Assistant.", Localizer.Str("This frame was not created by Publishing Assistant so it cannot be expanded by Publishing Assistant."))
                Dim cls As New ClsSBPage
                cls.InitSbClass(m_CommonDoc.IdDoc, tf.ParentPage, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, False)
                Dim sbf As New ClsSBFrame
                sbf.Init(m_CommonDoc.IdDoc, tf.ParentPage, m_CommonDoc.DocPrefs, tf, cls.FrameDef(tf.Label), SBPageDefs.CategoryDefs, cls, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, False, m_CommonDoc.Job)
                Dim newTf As PublishingAssistant.PATextFrame
                newTf = New PATextFrame(tf, m_CommonDoc.AdjustmentProps, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, cls, False, sbf)

                Return newTf.ExpandColumn(Column, oneLineOnly, False)
            End If
        Else
            Return False
        End If
        Return False
    End Function

    Private Function ResetSelectedColumn() As Boolean
        Dim Column As InDesign.TextColumn = IDUtilities.GetSelectedTextColumn(m_CommonDoc.Doc)

        If Not Column Is Nothing Then
            Dim tf As IDTextFrame = IDUtilities.MyParentTextFrame(Column)

            If Not tf Is Nothing Then
                ' An unlabelled frame is rejected here in the same way as in the shrink and expand
                ' paths, and the column reset itself is done by PATextFrame.
                If String.IsNullOrEmpty(tf.Label) Then Throw New PublishingAssistant.InvalidPADataException("This frame was not created by Publishing Assistant so it cannot be reset by Publishing Assistant.", Localizer.Str("This frame was not created by Publishing Assistant so it cannot be reset by Publishing Assistant."))
                Dim cls As New ClsSBPage
                cls.InitSbClass(m_CommonDoc.IdDoc, tf.ParentPage, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, False)
                Dim sbf As New ClsSBFrame
                sbf.Init(m_CommonDoc.IdDoc, tf.ParentPage, m_CommonDoc.DocPrefs, tf, cls.FrameDef(tf.Label), SBPageDefs.CategoryDefs, cls, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, False, m_CommonDoc.Job)
                Dim newTf As PublishingAssistant.PATextFrame
                newTf = New PATextFrame(tf, m_CommonDoc.AdjustmentProps, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, cls, False, sbf)

                Return newTf.ResetColumn(Column)
            End If
        Else
            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' A note frame selected on the selected page is shrunk by itself. When no note frame is
    ''' selected there, the page's body is shrunk instead. With no selected page, the result is
    ''' False.
    ''' </summary>
    Private Function ShrinkSelectedPage() As Boolean
        Dim pg As InDesign.Page = IDUtilities.GetSelectedPage(m_CommonDoc.Doc, False)

        If Not pg Is Nothing Then
            Dim tf As IDTextFrame = GetSelectedNoteFrameOnPage(pg)

            If Not pg Is Nothing Then
                Dim sbPage As New ClsSBPage

                sbPage.InitSbClass(m_CommonDoc.IdDoc, pg, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, False)
                If Not tf Is Nothing Then
                    Return sbPage.ShrinkNoteFrame(tf)
                Else
                    Return sbPage.ShrinkBody
                End If
            End If
        Else
            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' Follows the same choice as ShrinkSelectedPage: the selected note frame on the page, or else
    ''' the body.
    ''' </summary>
    Private Function ExpandSelectedPage() As Boolean
        Dim pg As InDesign.Page = IDUtilities.GetSelectedPage(m_CommonDoc.Doc, False)

        If Not pg Is Nothing Then
            Dim tf As IDTextFrame = GetSelectedNoteFrameOnPage(pg)

            If Not pg Is Nothing Then
                Dim sbPage As New ClsSBPage

                sbPage.InitSbClass(m_CommonDoc.IdDoc, pg, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, False)
                If Not tf Is Nothing Then
                    Return sbPage.ExpandNoteFrame(tf)
                Else
                    Return sbPage.ExpandBody
                End If
            End If
        Else
            Return False
        End If
        Return False
    End Function

    Private Function ResetSelectedPage() As Boolean
        Dim pg As InDesign.Page = IDUtilities.GetSelectedPage(m_CommonDoc.Doc, False)

        If Not pg Is Nothing Then
            Dim tf As IDTextFrame = GetSelectedNoteFrameOnPage(pg)

            If Not pg Is Nothing Then
                Dim sbPage As New ClsSBPage

                sbPage.InitSbClass(m_CommonDoc.IdDoc, pg, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, False)
                ' Warns about available library items on the page before resetting it. The
                ' warning's result does not stop the reset.
                sbPage.WarnIfAvailableLibItemsOnPage()
                If Not tf Is Nothing Then
                    Return sbPage.ResetNoteFrame(tf)
                Else
                    Return sbPage.ResetBody
                End If
            End If
        Else
            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' Applies only when the current helper's page is not the last page and its body does not
    ''' overflow. It then deletes the pages directly after it while they are empty, stopping at the
    ''' first page with content. For example, with page 5 current, pages 6 and 7 empty and page 8
    ''' holding text, pages 6 and 7 are deleted.
    ''' </summary>
    Private Sub DeleteEmptyPagesFromEnd()
        If m_SBPage.PageName <> m_CommonDoc.IdDoc.Pages.IDLast.Name AndAlso Not m_SBPage.BodyFrameOverflows Then    ' only test this if not last page of the book
            While m_SBPage.PageName <> m_CommonDoc.IdDoc.Pages.IDLast.Name
                ' After each deletion, IDNext returns the following page, and the loop condition
                ' checks again whether the current page is now last.
                Dim pgNext As InDesign.Page = m_CommonDoc.IdDoc.Pages.IDNext(m_SBPage.Page)
                Dim sbPage As New ClsSBPage
                sbPage.InitSbClass(m_CommonDoc.IdDoc, pgNext, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, False)
                CheckCancel()
                If sbPage.PageIsEmpty Then
                    pgNext.Delete()
                Else
                    Exit While
                End If
            End While
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Sets DocName first, because the library file paths and the imported file names are built
    ''' from it. The return value stays False until the final refresh, and it is returned early if
    ''' the layout definitions are missing or page setup fails.
    ''' </summary>
    Private Function Create(docName As String) As Boolean
        m_CommonDoc.DocName = docName
        Create = False
        CheckCancel()
        m_CommonDoc.Doc.ProgressFormSetMax(3, m_CommonDoc.DocName & ": " & Localizer.Str("Initializing"))
        ' The prefix for the job's imported files. For example, with ScrText.Name "ABC" and
        ' docName "41MAT" it is ABC_41MAT in ImportPath, extended to _styles.txt, _header.txt and
        ' so on.
        Dim bookFilePath As String = Path.Combine(m_CommonDoc.Job.ImportPath, m_CommonDoc.ScrText.Name & "_" & docName)
        m_AvailableItemsLibrary = Me.AvailableItemsLibrary(False) ' Make sure library is created before trying to delete the item, because the library is deleted if empty when closing the document.
        If Not m_AvailableItemsLibrary Is Nothing Then
            ' Takes the count once and deletes the first asset that many times, because each
            ' deletion shifts the remaining assets down.
            For n = 1 To m_AvailableItemsLibrary.Assets.Count
                Dim Asset As InDesign.Asset = m_AvailableItemsLibrary.Assets.IDFirst
                Asset.Delete()
            Next
        End If
        m_UsedItemsLibrary = UsedItemsLibrary(False) ' Make sure library is created before trying to delete the item, because the library is deleted if empty when closing the document.
        If Not m_UsedItemsLibrary Is Nothing Then
            For n = 1 To m_UsedItemsLibrary.Assets.Count
                Dim Asset As InDesign.Asset = m_UsedItemsLibrary.Assets.IDFirst
                Asset.Delete()
            Next
        End If
        m_CommonDoc.Doc.ProgressFormSetValue(1, False)

        m_CommonDoc.SetupDocumentPreferences()
        CheckCancel()
        m_CommonDoc.Doc.ProgressFormSetValue(2, False)
        CheckCancel()
        ' Without layout definitions, no styles, frames or pages are set up, and Create returns
        ' False.
        If SBPageDefs Is Nothing Then
            Exit Function
        End If

        m_CommonDoc.LoadAllStyles(bookFilePath & "_styles.txt")
        ' The first baseline offset is set before object styles and master pages are built, so
        ' that the frames they create use leading for the first baseline.
        m_CommonDoc.IdDoc.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset
        m_CommonDoc.SetupObjectStyles()
        SetupSBObjectStyles(SBPageDefs.FrameDefs)
        m_CommonDoc.SetupMasterPages()
        m_CommonDoc.Doc.ProgressFormSetValue(3, False)
        CheckCancel()
        m_SBPage = New ClsSBPage
        m_SBPage.InitSbClass(m_CommonDoc.IdDoc, m_CommonDoc.IdDoc.Pages.IDFirst, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, False)
        Dim tf As IDTextFrame = IDUtilities.GetFrameByLabel("body", m_CommonDoc.IdDoc.Pages.IDFirst, False)
        ' Places the body text, for example ABC_41MAT.txt, into the first page's body frame. The
        ' story is labelled docName_body.
        Dim idStory As InDesign.Story = IDUtilities.MyTextFramePlace(tf, Path.Combine(m_CommonDoc.Job.ImportPath, m_CommonDoc.ScrText.Name & "_" & docName & ".txt"))
        idStory.Label = docName & "_body"
        CreateHeaderFrame(m_CommonDoc.IdDoc.Pages.IDFirst, "")
        CreateFooterFrame(m_CommonDoc.IdDoc.Pages.IDFirst)
        CheckCancel()

        ' Adds header, footer and gutter rule to every page that the body text now occupies before
        ' the libraries are set up.
        If Not SetupCreatedPages(bookFilePath & "_header.txt") Then Exit Function

        m_CommonDoc.Doc.ProgressFormSetMax(-1, m_CommonDoc.DocName & ": " & Localizer.Str("Setting Up InDesign Document Libraries"))
        ' Lets pending window messages, including the progress form change just made, be processed
        ' before the long library setup.
        Application.DoEvents()
        SetupManualItemsLibrary(False)

        m_CommonDoc.Doc.ProgressFormSetMax(1, m_CommonDoc.DocName & ": " & Localizer.Str("Initializing first page"))
        ' The refresh of the first page gives Create its return value. Marginal-verse styling
        ' below does not affect it.
        Dim retVal As Boolean = DoSbRefreshAllFramesOnPage(m_CommonDoc.IdDoc.Pages.IDFirst, True, False)
        If m_CommonDoc.DocPrefs.MarginalAnchoredVerses Then
            ClsMarginAnchoredObjects.SetupAllAnchoredMarginalVersesStyles(m_CommonDoc.DocPrefs, m_CommonDoc.IdDoc)
            ClsMarginAnchoredObjects.HideVersesInDocument(m_CommonDoc.DocPrefs, m_CommonDoc.IdDoc, ClsCommonDocumentProcedures.PageTypeClass.StudyBible)
        End If

        Return retVal
    End Function


    ''' <summary>
    ''' Creates a missing object style for each frame definition. An existing style is changed only
    ''' while it has fewer than three columns: its column count is made to match the definition, and
    ''' for multi-column frames its gutter is matched too. General options are enabled only when
    ''' something changed.
    ''' </summary>
    Private Sub SetupSBObjectStyles(frameDefs As Dictionary(Of String, SBFrameProperties))
        For Each frDef In frameDefs.Values
            Dim docOs As InDesign.ObjectStyle = IDUtilities.IDItemOrNothing(m_CommonDoc.IdDoc.ObjectStyles, frDef.SbfName)

            If IsNothing(docOs) Then
                CreateNewSBFrameObjectStyle(frDef.SbfName, m_CommonDoc.IdDoc, False, m_SBPageDefs.FrameDefs, m_CommonDoc.DocPrefs)
            Else
                Dim tfpChanged As Boolean = False

                If docOs.TextFramePreferences.TextColumnCount < 3 Then
                    If frDef.SbfCols <> docOs.TextFramePreferences.TextColumnCount Then
                        docOs.TextFramePreferences.TextColumnCount = frDef.SbfCols
                        tfpChanged = True
                    End If
                    If frDef.SbfCols <> 1 Then
                        ' The gutter string is converted into the document's horizontal ruler
                        ' units relative to the page width. PrettyDarnClose then stops a
                        ' near-equal value from being written back.
                        Dim colGap As Double = ConvertStringValueToUnits(frDef.Gutter,
                                           IDUnitsToMeasuringUnits(m_CommonDoc.IdDoc.ViewPreferences.HorizontalMeasurementUnits),
                                           CDbl(m_CommonDoc.IdDoc.DocumentPreferences.PageWidth))
                        If Not PrettyDarnClose(colGap, docOs.TextFramePreferences.IDTextColumnGutter) Then
                            docOs.TextFramePreferences.TextColumnGutter = colGap
                            tfpChanged = True
                        End If
                    End If
                    If tfpChanged Then docOs.EnableTextFrameGeneralOptions = True
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the key from the document's full path and the event type. The key is remembered only
    ''' when registration returns a listener, and that membership is what SBDocEventHandler tests.
    ''' </summary>
    Private Sub SetupEventListener(ByVal document As InDesign.Document,
                                   ByVal eventType As String,
                                   ByVal eventHandler As EventFilter.EventCallback)
        Dim key As String = EventFilter.CreateIdEventKey(document.FullName, eventType)
        Dim listener As InDesign.EventListener = PAGlobal.PAEventFilter.RegisterIdEventListener(document, key, eventType, eventHandler)

        If Not listener Is Nothing Then m_MyIdEvents.Add(key)
    End Sub

    ''' <summary>
    ''' Responds only to events registered by this document. The event type and target type are
    ''' joined with "|", and placing, moving or deleting an image or link, or a deletion on the
    ''' document, reconciles the libraries. The work runs inside CatchClickExceptions rather than
    ''' letting exceptions go back to the InDesign callback.
    ''' </summary>
    Private Sub SBDocEventHandler(idev As IdEvent)
        CatchClickExceptions(Sub()
                                 If m_MyIdEvents.Contains(idev.Key) Then
                                     Select Case idev.EventType & "|" & idev.TargetType
                                         Case "afterPlace|[object Image]", "afterMove|[object Image]",
                                                     "afterPlace|[object Link]", "afterMove|[object Link]",
                                                     "afterDelete|[object Link]",
                                                     "afterDelete|[object Image]", "afterDelete|[object Document]"
                                             UpdateLibraries()
                                     End Select
                                 End If
                             End Sub)
    End Sub

    ''' <summary>
    ''' The file lives under JobPath\Libraries. For example, DocName "41MAT" in job "Demo" gives
    ''' 41MAT_Available Items Lib (Demo).indl. The method looks first among libraries open in
    ''' InDesign, using an exact string match on the path, then at the file on disk, and creates the
    ''' library only when asked. The Libraries folder is created even when the library is not.
    ''' </summary>
    Private Function GetInDesignLibrary(ByVal libName As String, ByVal createIfNecessary As Boolean) As InDesign.Library
        Dim libparentFolder As String = Path.Combine(m_CommonDoc.Job.JobPath, "Libraries")
        Dim libraryFilePath As String = Path.Combine(libparentFolder, m_CommonDoc.DocName & "_" & libName & " (" & m_CommonDoc.Job.JobName & ")" & ".indl")
        Dim result As InDesign.Library

        If Not Directory.Exists(libparentFolder) Then PathUtilities.CreateFolder(libparentFolder)
        For x = 1 To PAGlobal.IDApp.Libraries.Count
            result = PAGlobal.IDApp.Libraries.IDItem(x)
            If result.FullName = libraryFilePath Then Return result
        Next
        If File.Exists(libraryFilePath) Then
            Return CType(PAGlobal.IDApp.Open(libraryFilePath, True, InDesign.idOpenOptions.idDefaultValue), InDesign.Library)
        End If
        If createIfNecessary Then Return PAGlobal.IDApp.Libraries.Add(libraryFilePath) Else Return Nothing
    End Function

    ''' <summary>
    ''' Returns without work when the job has no specs or the document yields no manual items. In
    ''' upgrade mode it may ask the user first, and it renames image groups after their figure
    ''' files. It then builds both libraries and fills Available. If Available ends up empty, both
    ''' library files are closed and deleted; otherwise the place and delete listeners are
    ''' registered.
    ''' </summary>
    Private Sub SetupManualItemsLibrary(pa40Job As Boolean)
        If IsNothing(m_CommonDoc.Job.JobSpecs) Then Return

        Dim manualInsertionItems As SortedDictionary(Of String, ManualInsertionItem) = CreateManualInsertionItemsCollection()

        If manualInsertionItems.Count = 0 Then Return

        If pa40Job Then
            Dim doUpgrade As Boolean = True
            Dim saveIniNeeded As Boolean
            ' Prefixing "0" lets a missing or empty setting convert to 0 instead of failing. For
            ' example, "" becomes "0", giving 0, and "2" becomes "02", giving 2.
            Dim upgradeSettings As PA40UpgradeToLibrariesTypes = CType(Convert.ToInt32("0" & m_CommonDoc.Job.JobSpecs.GetValue("Pa40UpgradeToLibraries")), PA40UpgradeToLibrariesTypes)
            If upgradeSettings = PA40UpgradeToLibrariesTypes.DoNotKnow Then
                Using warnForm As New PublishingAssistant.PAForms.WarningForm()
                    Try
                        warnForm.SetStrings(Localizer.Str("Beginning with PA5.0, custom layout jobs use libraries to organize illustrations. Would you like this document upgraded to support libraries?"),
                                            "Beginning with PA5.0, custom layout jobs use libraries to organize illustrations. Would you like this document upgraded to support libraries?",
                                            Localizer.Str("Warning!"), True, Localizer.Str("Do not ask me again for this job"),
                                            "")
                        warnForm.ShowDialog()
                        ' Cancel leaves the method at once, so no settings are saved and no
                        ' libraries are built.
                        If warnForm.UserResponse = DialogResult.Cancel Then Exit Sub
                        saveIniNeeded = warnForm.DoNotTellAgain
                        doUpgrade = (warnForm.UserResponse = DialogResult.Yes)
                    Finally
                        warnForm.Close()
                    End Try
                End Using
                If saveIniNeeded Then
                    m_CommonDoc.Job.JobSpecs.SetValue("Pa40UpgradeToLibraries", Convert.ToInt32(If(doUpgrade, PA40UpgradeToLibrariesTypes.AlwaysUpgrade, PA40UpgradeToLibrariesTypes.DoNotUpgrade)).ToString())
                    m_CommonDoc.Job.JobSpecs.SaveIni()
                End If
            End If
            ' The upgrade stops here when the user just declined or when the job's saved setting
            ' says not to upgrade.
            If Not doUpgrade OrElse upgradeSettings = PA40UpgradeToLibrariesTypes.DoNotUpgrade Then Exit Sub

            For Each gImg As Object In m_CommonDoc.IdDoc.AllGraphics.IDToList
                For Each pair As KeyValuePair(Of String, ManualInsertionItem) In manualInsertionItems
                    With pair.Value
                        If .ItemType = ManualInsertionItem.ManualInsertionItemType.Illustration Then
                            ' Matches a placed graphic to an illustration item through its label,
                            ' which must equal "fig" followed by the figure's LinkID. Only a
                            ' graphic inside a rectangle that is itself in a group is renamed.
                            If ("fig" & FigureOf(pair.Value).LinkID) = IDO.Label(gImg) Then
                                Dim rec As InDesign.Rectangle = TryCast(IDO.Parent(gImg), InDesign.Rectangle)

                                If Not IsNothing(rec) Then
                                    Dim imageGroup As InDesign.Group = TryCast(rec.Parent, InDesign.Group)

                                    If Not IsNothing(imageGroup) Then
                                        Dim pbName As String = FigureOf(pair.Value).ParatextFileName

                                        ' Keeps only the file name. For example, pics\lion.jpg
                                        ' becomes lion.jpg, and that name becomes the group's
                                        ' name, which UpdateLibraries later uses as the key.
                                        If pbName.Contains("\") Then pbName = pbName.Substring(pbName.LastIndexOf("\", StringComparison.Ordinal) + 1)
                                        imageGroup.Name = pbName
                                    End If
                                End If
                            End If
                        End If
                    End With
                Next
            Next
        End If
        m_UsedItemsLibrary = UsedItemsLibrary(True)
        m_AvailableItemsLibrary = AvailableItemsLibrary(True)
        AddItemsToLibrary(manualInsertionItems)
        ' An empty Available library means nothing is left to place. Both libraries are closed,
        ' their fields cleared so the getters search again, and their files deleted.
        If AvailableItemsLibrary(False).Assets.Count = 0 Then
            Dim libFn As String = AvailableItemsLibrary(False).FullName
            AvailableItemsLibrary(False).Close()
            m_AvailableItemsLibrary = Nothing
            WaitForInDesignToCloseTheLibrary(libFn)
            libFn = UsedItemsLibrary(False).FullName
            UsedItemsLibrary(False).Close()
            m_UsedItemsLibrary = Nothing
            WaitForInDesignToCloseTheLibrary(libFn)
        Else 'existing job has available items
            SetupEventListener(m_CommonDoc.IdDoc, "afterPlace", AddressOf SBDocEventHandler)
            SetupEventListener(m_CommonDoc.IdDoc, "afterDelete", AddressOf SBDocEventHandler)
        End If
        ' Exits at once inside UpdateLibraries when the libraries were just closed and removed
        ' above.
        UpdateLibraries()
    End Sub

    ''' <summary>
    ''' Tries the delete five times. On an IOException whose HRESULT has 32 in its low 16 bits, it
    ''' waits 500 ms and tries again; any other I/O error is rethrown. File.Delete does not throw
    ''' for a file that is already gone, so attempts after a success do nothing. After five failed
    ''' tries the method returns without an error.
    ''' </summary>
    Private Sub WaitForInDesignToCloseTheLibrary(fname As String)
        For i = 1 To 5
            Try
                File.Delete(fname)
            Catch ex As IO.IOException
                Dim errCode = System.Runtime.InteropServices.Marshal.GetHRForException(ex) And &HFFFF
                If errCode <> 32 Then Throw

                'file still open by another process
                Thread.Sleep(500)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Builds each manual item as a group on a temporary page at the end, stores the group in the
    ''' Available library, and removes it from the page. Automatic book pagination is turned off
    ''' first. Items are stored in the SortedDictionary's key order, that is by reference, and the
    ''' panel is then sorted oldest first.
    ''' </summary>
    Public Sub AddItemsToLibrary(manualInsertionItems As SortedDictionary(Of String, ManualInsertionItem))
        Dim addedPg As InDesign.Page = Nothing
        Dim sbPage As New ClsSBPage
        Dim addedBlankPage As InDesign.Page = Nothing
        Dim smallLibPanel As InDesign.LibraryPanel

        Try
            If Not m_CommonDoc.IdBook Is Nothing Then m_CommonDoc.IdBook.AutomaticPagination = False
            addedPg = m_CommonDoc.IdDoc.Pages.Add(InDesign.idLocationOptions.idAtEnd, Type.Missing)
            ' When the first temporary page lands on the right-hand side, a second page is added
            ' and used instead. In the Finally block, deleting addedPg removes that second page,
            ' and deleting the last page then removes the first one. For example, on a 10-page
            ' document, pages 11 and 12 are added and both are removed.
            If addedPg.Side = InDesign.idPageSideOptions.idRightHand Then
                addedPg.AppliedMaster = m_CommonDoc.IdDoc.MasterSpreads.FirstItem()
                sbPage.InitSbClass(m_CommonDoc.IdDoc, addedPg, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, True)
                addedPg = m_CommonDoc.IdDoc.Pages.Add(InDesign.idLocationOptions.idAtEnd, Type.Missing)
                addedBlankPage = addedPg
                sbPage = New ClsSBPage
            End If
            addedPg.AppliedMaster = m_CommonDoc.IdDoc.MasterSpreads.FirstItem()
            sbPage.InitSbClass(m_CommonDoc.IdDoc, addedPg, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, True)
            For Each item As ManualInsertionItem In manualInsertionItems.Values
                Select Case item.ItemType
                    Case ManualInsertionItem.ManualInsertionItemType.SidebarNote
                        Dim sidebarGroup As InDesign.Group = sbPage.AddManualSidebarToPage(item, GetExternalNotes())

                        AddSidebarGroupToLibrary(AvailableItemsLibrary(False), item, sidebarGroup)
                        sidebarGroup.Delete()
                    Case ManualInsertionItem.ManualInsertionItemType.Illustration
                        Dim figureGroup As InDesign.Group = sbPage.AddFigToPage(item)
                        If Not figureGroup Is Nothing Then
                            AddFigGroupToLibrary(AvailableItemsLibrary(False), item, figureGroup)
                            figureGroup.Delete()
                        End If
                End Select
            Next
            smallLibPanel = AvailableItemsLibrary(False).MyAssociatedLibraryPanel
            If Not IsNothing(smallLibPanel) Then
                smallLibPanel.SortOrder = InDesign.idSortAssets.idOldestFirst
            End If
        Finally
            ' The Finally block removes the temporary pages even when building or storing an item
            ' throws.
            If Not addedPg Is Nothing Then addedPg.Delete()
            If Not addedBlankPage Is Nothing Then m_CommonDoc.IdDoc.Pages.IDLast.Delete()
        End Try
    End Sub

    ''' <summary>
    ''' Stores the sidebar group and tags the asset with the note id as its key, its type,
    ''' identifying text from the group's last frame, and the hidden chapter reference. The
    ''' reference must have at least two "|"-separated parts. For example, "3|16|JHN" names the
    ''' asset "sbar [3:16]".
    ''' </summary>
    Private Sub AddSidebarGroupToLibrary(l As InDesign.Library, mii As ManualInsertionItem, esbNoteGroup As InDesign.Group)

        Dim newAsset As InDesign.Asset = l.Store(esbNoteGroup)

        newAsset.Description = Localizer.Str("*item available")
        newAsset.KeySet(mii.NoteItem.NoteId)
        newAsset.TypeSet(IDExtensionsForSBAssets.AssetTypes.Sidebar)
        newAsset.IdentifyingTextSet(GetSideBarIdentifyingText(esbNoteGroup.TextFrames.IDLast))
        newAsset.ReferenceSet(mii.HiddenChapText)
        Dim refList() As String = mii.HiddenChapText.Split("|"c)

        If refList.GetLength(0) > 0 Then newAsset.Name = "sbar [" & refList(0) & ":" & refList(1) & "]"
    End Sub

    ''' <summary>
    ''' Joins text ranges that are not in the noteId or cat character styles and are not blank. It
    ''' stops after passing 35 characters or after a range whose paragraph style name ends in "ms".
    ''' For example, 50 gathered characters are cut to the first 35 followed by "...", and the
    ''' result is trimmed.
    ''' </summary>
    Private Function GetSideBarIdentifyingText(tf As IDTextFrame) As String
        Dim identifyingText As String = ""
        Dim strCnt As Integer = tf.TextStyleRanges.Count

        For i As Integer = 1 To strCnt
            Dim TextStyleRange As InDesign.TextStyleRange = tf.TextStyleRanges.IDItem(i)

            If TextStyleRange.IDAppliedCharacterStyle.Name <> "noteId" AndAlso
            TextStyleRange.IDAppliedCharacterStyle.Name <> "cat" AndAlso
            Not String.IsNullOrWhiteSpace(TextStyleRange.IDContents) Then
                identifyingText += TextStyleRange.IDContents
                If identifyingText.Length > 35 OrElse
            TextStyleRange.IDAppliedParagraphStyle.Name.ToString.EndsWith("ms") Then Exit For
            End If
        Next

        If identifyingText.Length > 35 Then identifyingText = identifyingText.Substring(0, 35) & "..."

        Return identifyingText.Trim
    End Function

    ''' <summary>
    ''' The key is the group's Name, which is also what the document lookups in UpdateLibraries
    ''' match on. No description is set here; UpdateAssetDescription writes it when the libraries
    ''' are reconciled. A reference of "3|16|JHN" names the asset "fig [3:16]".
    ''' </summary>
    Private Sub AddFigGroupToLibrary(l As InDesign.Library, mii As ManualInsertionItem, figGroup As InDesign.Group)
        Dim newAsset As InDesign.Asset = l.Store(figGroup)

        newAsset.KeySet(figGroup.Name)
        newAsset.TypeSet(IDExtensionsForSBAssets.AssetTypes.Fig)
        newAsset.ReferenceSet(mii.HiddenChapText)
        newAsset.IdentifyingTextSet(FigureOf(mii).Caption)
        Dim refList() As String = mii.HiddenChapText.Split("|"c)

        If refList.GetLength(0) > 0 Then newAsset.Name = "fig [" & refList(0) & ":" & refList(1) & "]"
    End Sub

    ''' <summary>The Figure of a figure item this document made (Nothing for other items).</summary>
    Public Shared Function FigureOf(mii As ManualInsertionItem) As Figure
        ' Plain ManualInsertionItem instances, such as sidebar items, give Nothing. Callers
        ' dereference the result only for illustration items, and
        ' CreateManualInsertionItemsCollection builds those as SBManualInsertionItem.
        Dim item As SBManualInsertionItem = TryCast(mii, SBManualInsertionItem)
        Return If(item Is Nothing, Nothing, item.FigureItem)
    End Function

    ''' <summary>
    ''' Collects sidebar notes and figures from the first page's body story and the imported notes
    ''' file, and gives each a reference through ParseRef. A missing body frame throws. A canonical
    ''' book without hidden chapter markers also throws, while a non-canonical one falls back to
    ''' chapter and verse 0.
    ''' </summary>
    Public Function CreateManualInsertionItemsCollection() As SortedDictionary(Of String, ManualInsertionItem)
        Dim result As New SortedDictionary(Of String, ManualInsertionItem)
        Dim idPage As InDesign.Page = m_CommonDoc.IdDoc.Pages.IDFirst
        Dim tf As IDTextFrame = IDUtilities.GetFrameByLabel("body", idPage, True)

        If IsNothing(tf) Then
            Dim eMsg As String = String.Format("There are no body frames on page {0}. You should close the open document. You may need to create it again.", idPage.Name)
            Dim locMsg As String = String.Format(Localizer.Str("There are no body frames on page {0}. You should close the open document. You may need to create it again."), idPage.Name)
            Throw New InvalidPADataException(eMsg, locMsg)
        End If
        Dim idStory As InDesign.Story = tf.ParentStory
        Dim hiddenChapMarkers As List(Of TextMetadata) = TextMetadataUtilities.ExtractTextMetadata(idStory, "HiddenChapter", New BreakingChanges(m_CommonDoc.DocPrefs))
        Dim sideBarNotes As List(Of NoteInfo) = New List(Of NoteInfo)()

        If SBPageDefs.ManualSideBars Then sideBarNotes = GatherNotesInObject(idStory, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, "esb")
        Dim bodyFigures As Dictionary(Of String, Figure) = GatherFigsInObject(idStory, m_CommonDoc.Job, Nothing)
        Dim efFigs As New Dictionary(Of String, Figure)
        Dim sbFigs As New Dictionary(Of String, Figure)

        GatherFigsInFile(Path.Combine(m_CommonDoc.Job.ImportPath, m_CommonDoc.DocName & "_notes.txt"), sbFigs, efFigs)
        If Not hiddenChapMarkers.Any Then
            If SIL.Scripture.Canon.IsCanonical(m_CommonDoc.DocPrefs.GuessBookNum) Then
                Throw New InvalidPADataException("This book does not seem to have any hidden chapter markers.", Localizer.Str("This book does not seem to have any hidden chapter markers."))
            End If
        End If

        For Each sideBarNote As NoteInfo In sideBarNotes
            Dim mii As ManualInsertionItem = New ManualInsertionItem()
            Dim lastReference As String

            mii.NoteItem = sideBarNote
            mii.ItemType = ManualInsertionItem.ManualInsertionItemType.SidebarNote
            If hiddenChapMarkers.Any Then
                lastReference = ReferenceUtilities.GetPreviousReference(mii.NoteItem.NoteText, hiddenChapMarkers)
            Else
                ' With no markers to take a reference from, a sidebar gets chapter 0, verse 0 of
                ' the document's book.
                lastReference = "0|0|" + m_CommonDoc.DocPrefs.BookId
            End If

            mii.ParseRef(lastReference, m_CommonDoc.ScrText.Settings.Versification)
            Dim sortKey As String = mii.BBBCCCVVV.ToString() & mii.ItemType.ToString()

            ' Keys combine the parsed reference with the item type. A clash is resolved by
            ' appending "1" until the key is unique, so K becomes K1 and then K11. Items with the
            ' same reference therefore keep the order in which they were added.
            While result.ContainsKey(sortKey)
                sortKey = sortKey + "1"
            End While
            result.Add(sortKey, mii)
        Next

        ' Figures are taken from the body story first, then from the two notes-file collections,
        ' which sets the order of items that share a reference.
        For Each dic As Dictionary(Of String, Figure) In New List(Of Dictionary(Of String, Figure)) From {bodyFigures, efFigs, sbFigs}

            For Each pair As KeyValuePair(Of String, Figure) In dic
                Dim mii As New SBManualInsertionItem()

                mii.FigureItem = pair.Value
                mii.ItemType = ManualInsertionItem.ManualInsertionItemType.Illustration

                If mii.FigureItem.FigTextObject Is Nothing Then
                    Try
                        ' Builds the reference from the figure's own text. For example, "3:16"
                        ' with ":" as the separator and DocName "41MAT" becomes "3|16|" followed
                        ' by BookIdToName("MAT"), because characters 3 to 5 of DocName are taken
                        ' as the book id.
                        Dim refVal As String = mii.FigureItem.Reference.Replace(m_CommonDoc.ScrText.Settings.ChapterVerseSeparator, "|") & "|" & Paratext.Data.CanonX.BookIdToName(m_CommonDoc.DocName.Substring(2, 3))

                        mii.ParseRef(refVal, m_CommonDoc.ScrText.Settings.Versification)
                    Catch FE As FormatException
                        ErrorUtils.LogException(FE)
                        Dim eMsg As String = String.Format("Could not parse the figure reference: ""{0}"". Make sure that the marker and reference checks are clean.", mii.FigureItem.Reference)
                        Dim locMsg As String = String.Format(Localizer.Str("Could not parse the figure reference: ""{0}"". Make sure that the marker and reference checks are clean."), mii.FigureItem.Reference)
                        Throw New InvalidPADataException(eMsg, locMsg)
                    End Try
                Else
                    ' The hidden chapter marker before the figure's text (the first one when none is before it).
                    Dim figIndex As Integer = mii.FigureItem.FigTextObject.Index
                    ' When hiddenChapMarkers is empty, marker is Nothing, and ParseRef receives an
                    ' empty string.
                    Dim marker As TextMetadata = If(hiddenChapMarkers.LastOrDefault(Function(h) h.StartOffset.Index < figIndex), hiddenChapMarkers.FirstOrDefault())
                    Dim lastRef As String = If(marker Is Nothing, "", marker.Data)

                    mii.ParseRef(lastRef, m_CommonDoc.ScrText.Settings.Versification)
                End If

                Dim sortKey As String = mii.BBBCCCVVV.ToString() & mii.ItemType.ToString()

                While result.ContainsKey(sortKey)
                    sortKey = sortKey + "1"
                End While
                result.Add(sortKey, mii)
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Splits on CR and LF separately, so each CRLF leaves an empty entry, and reading starts at
    ''' index 1. Only lines where the fig character-style tag appears after the first character are
    ''' parsed. The id, the skipped tag and the style text are read with successive NextDelimiter
    ''' calls.
    ''' </summary>
    Private Sub GatherFigsInFile(sFileSpec As String, efFigs As Dictionary(Of String, Figure), sbFigs As Dictionary(Of String, Figure))
        If File.Exists(sFileSpec) Then
            Dim fileContents As String = File.ReadAllText(sFileSpec)

            If Not fileContents Is Nothing Then
                Dim sLines() As String = fileContents.Split(vbCrLf.ToCharArray())
                For i As Integer = 1 To UBound(sLines)
                    If sLines(i).IndexOf("<CharStyle:fig\>", StringComparison.Ordinal) > 0 Then
                        Dim lineText As String = sLines(i)
                        Dim id As String = StringUtilities.NextDelimiter(lineText, "|")
                        StringUtilities.NextDelimiter(lineText, "\<CharStyle:fig\>")
                        Dim actualStyle As String = StringUtilities.NextDelimiter(lineText, "\<CharStyle:\>")
                        Dim ff As Figure = New Figure(id, actualStyle, m_CommonDoc.Job)

                        ' Figures that parse are filed by style. Styles starting with "sb" go into
                        ' the second parameter keyed by id; the rest go into the first, keyed by
                        ' "fig" followed by LinkID. Dictionary.Add throws on a repeated key.
                        If ff.Parse() Then
                            If actualStyle.StartsWith("sb") Then 'just file it all under the fig key.
                                sbFigs.Add(id, ff)
                            Else
                                efFigs.Add("fig" & ff.LinkID, ff)
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    Public Function HarvestFigureInformation() As String Implements Interfaces.IDocInterface.HarvestFigureInformation
        Return m_CommonDoc.HarvestFigureInformation()
    End Function

    ' Before we can do anything we must create the header and footer frame and place the body text.
    ' Once complete then call SetupCreatedPages()
    Private Function CreateHeaderFrame(pg As InDesign.Page, Optional ByVal headerFileName As String = "") As IDTextFrame
        ' Returns the page's existing header frame if GetFrameByLabel finds one. Otherwise it
        ' creates one sized to the "head" style's leading plus 1 pt, placed so its bottom sits
        ' HeaderSpaceBelow above the top margin. For example, with a page top of 0, a margin of
        ' 54, a leading of 12 and a space of 6, the top is 36 and the bottom 49.
        Dim tf As IDTextFrame = IDUtilities.GetFrameByLabel("headerRef", pg, True)
        If Not tf Is Nothing Then Return tf
        If pg.Side = InDesign.idPageSideOptions.idRightHand Then
            IDUtilities.EnsureParagraphStyleExists("head RightPg", Me.m_CommonDoc.IdDoc, "head")
        End If
        If pg.Side = InDesign.idPageSideOptions.idLeftHand Then
            IDUtilities.EnsureParagraphStyleExists("head LeftPg", Me.m_CommonDoc.IdDoc, "head")
        End If
        Dim ps As InDesign.ParagraphStyle = Me.m_CommonDoc.IdDoc.ParagraphStyles.IDItem("head")
        Dim leading As Double = IDUtilities.ParaLeading(ps)
        leading = UnitUtilities.ConvertUnits(leading, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, Me.m_CommonDoc.IdDoc)
        tf = pg.TextFrames.IDAdd

        'This sets the correct direction.
        SetStoryDirection(tf, m_CommonDoc.DocPrefs)

        Dim gb As Double() = Module1.DoubleArray(tf.GeometricBounds)
        gb(0) = pg.IDBounds()(0) + Me.m_CommonDoc.DocPrefs.TopMargin - (leading + Me.m_CommonDoc.DocPrefs.HeaderSpaceBelow)
        gb(2) = gb(0) + leading + UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, Me.m_CommonDoc.IdDoc)
        tf.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idTopAlign
        ' When DefaultHeader is empty, the header file is placed and its contents are saved as
        ' DefaultHeader. Later calls then copy that text, so per-page setup places the file at
        ' most once while DefaultHeader stays filled. A COM error with one specific code is
        ' ignored during placing.
        If Len(Me.m_CommonDoc.DocPrefs.DefaultHeader) > 0 Then
            tf.ParentStory.Contents = Me.m_CommonDoc.DocPrefs.DefaultHeader
        ElseIf Len(headerFileName) > 0 Then
            Try
                IDUtilities.MyTextFramePlace(tf, headerFileName)
            Catch com As Runtime.InteropServices.COMException
                If com.ErrorCode = 2 Then
                    'If the file to be placed is not there there is almost always a Smart Text Reflow panel. This setting is located in "Type->Preferences->Story"
                Else
                    Throw
                End If
            End Try
            m_CommonDoc.DocPrefs.DefaultHeader = tf.ParentStory.IDContents
        End If
        ' Right-to-left binding is applied to the header margins only when RequiresIDME is also
        ' set. The footer passes RTLPageBinding directly.
        AdjustGbLeftRightMargins(pg, gb, m_CommonDoc.DocPrefs.RequiresIDME AndAlso m_CommonDoc.DocPrefs.RTLPageBinding)
        tf.GeometricBounds = gb
        tf.Label = "headerRef" & pg.Name
        tf.TextFramePreferences.TextColumnCount = 1
        IDUtilities.MySetTextWrapType(tf, "idBoundingBoxTextWrap")
        IDUtilities.ApplyObjectStyleToObject(Me.m_CommonDoc.IdDoc, tf, "ReferenceHeaderFrame", False, False, False)

        tf.ParentStory.AppliedParagraphStyle = Me.m_CommonDoc.IdDoc.ParagraphStyles.IDItem("head")

        Return tf
    End Function

    ''' <summary>
    ''' Returns the page's existing footer frame if there is one. Otherwise it picks one of three
    ''' shapes. A non-empty footer sits below the bottom margin and is sent to the back. A special
    ''' first-page footer ends at the margin and is bottom-aligned. All other footers are a thin
    ''' placeholder frame.
    ''' </summary>
    Private Function CreateFooterFrame(pg As InDesign.Page) As IDTextFrame
        Dim tf As IDTextFrame = IDUtilities.GetFrameByLabel("footer", pg, True)

        If Not tf Is Nothing Then Return tf

        Dim gb As Double()
        Dim leading As Double
        Dim ps As InDesign.ParagraphStyle
        Dim blnIsFirstPage As Boolean = (pg.Name = m_CommonDoc.IdDoc.Pages.IDFirst.Name)

        tf = pg.TextFrames.IDAdd
        'This sets the correct direction.
        SetStoryDirection(tf, m_CommonDoc.DocPrefs)

        IDUtilities.EnsureParagraphStyleExists("foot", Me.m_CommonDoc.IdDoc, "head")
        IDUtilities.EnsureParagraphStyleExists("foot RightPg", Me.m_CommonDoc.IdDoc, "foot")
        IDUtilities.EnsureParagraphStyleExists("foot LeftPg", Me.m_CommonDoc.IdDoc, "foot")
        ps = m_CommonDoc.IdDoc.ParagraphStyles.IDItem("foot")
        leading = IDUtilities.ParaLeading(ps)
        leading = UnitUtilities.ConvertUnits(leading, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)

        gb = Module1.DoubleArray(tf.GeometricBounds)
        If m_CommonDoc.DocPrefs.FooterNotEmpty Then
            ' The bottom edge is the page bottom minus BottomMargin plus leading plus
            ' HeaderSpaceBelow, and the height is leading plus 1 pt.
            gb(2) = pg.IDBounds()(2) - m_CommonDoc.DocPrefs.BottomMargin + (leading + m_CommonDoc.DocPrefs.HeaderSpaceBelow)
            gb(0) = gb(2) - leading - UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
            gb(0) = gb(2) - leading - UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
            If Me.m_CommonDoc.DocPrefs.CJKLayout = CJKLayoutEnum.Vertical Then
                Call IDO.SetStoryOrientation(tf.ParentStory.StoryPreferences, InDesign.idHorizontalOrVertical.idVertical)
            End If
            tf.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idTopAlign
            If m_CommonDoc.DocPrefs.FooterContainsPageNumber Then tf.Contents = CStr(ChrW(24))
            tf.SendToBack()
        Else
            If blnIsFirstPage AndAlso m_CommonDoc.DocPrefs.NeedSpecialFirstPageFooterPageNumbers Then
                gb(2) = pg.IDBounds()(2) - m_CommonDoc.DocPrefs.BottomMargin
                gb(0) = gb(2) - (leading + m_CommonDoc.DocPrefs.HeaderSpaceBelow / 2.0)
                tf.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idBottomAlign

                tf.BringToFront()
            Else
                ' The placeholder footer uses 0.1 pt in place of the style's leading. Its bottom
                ' lies 5 × (0.1 + 1) = 5.5 pt below the bottom margin, and it is 1.1 pt tall.
                leading = UnitUtilities.ConvertUnits(0.1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
                gb(2) = pg.IDBounds()(2) - m_CommonDoc.DocPrefs.BottomMargin + 5 * (leading + UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc))
                gb(0) = gb(2) - leading - UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
            End If
        End If
        tf.TextFramePreferences.TextColumnCount = 1
        AdjustGbLeftRightMargins(pg, gb, m_CommonDoc.DocPrefs.RTLPageBinding)
        tf.GeometricBounds = gb
        tf.Label = "footer" & pg.Name
        IDUtilities.MySetTextWrapType(tf, "idBoundingBoxTextWrap")
        tf.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset
        IDUtilities.ApplyObjectStyleToObject(m_CommonDoc.IdDoc, tf, "ReferenceHeaderFrame", False, False, False)
        tf.ParentStory.AppliedParagraphStyle = ps

        Return tf
    End Function


    ' Go through each page on the new document and mark where each event ends.
    Private Function SetupCreatedPages(headerFileName As String, Optional ByVal startPage As Integer = 1) As Boolean
        Dim pg As InDesign.Page
        Dim idf As IDTextFrame
        Dim pgnum As Integer

        m_CommonDoc.Doc.ProgressFormSetMax(m_CommonDoc.IdDoc.Pages.Count, m_CommonDoc.DocName & ": " & Localizer.Str("Adding Header/Note frames to each page"))
        For pgnum = startPage To m_CommonDoc.IdDoc.Pages.Count
            m_CommonDoc.Doc.ProgressFormSetValue(pgnum, False)
            CheckCancel()
            pg = m_CommonDoc.IdDoc.Pages.IDItem(pgnum)
            CreateHeaderFrame(pg, headerFileName)
            CreateFooterFrame(pg)
            CreateGutterRule(pg, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, -1, -1)
        Next
        ' After a VB For loop the counter is one past its end value, so with 10 pages pgnum here
        ' is 11.
        m_CommonDoc.Doc.ProgressFormSetValue(pgnum, True)
        CheckCancel()
        pg = Me.m_CommonDoc.IdDoc.Pages.IDItem(startPage)

        idf = IDUtilities.GetFrameByLabel("body1", pg, True)

        If Not idf Is Nothing Then
            SetupOMA(idf, Me.m_CommonDoc.DocPrefs, Me.m_CommonDoc.IdDoc)
        End If
        MySetActivePage(pg)

        Return True
    End Function

    ''' <summary>
    ''' The new frame goes back to the raiser through ByRef tf.
    ''' </summary>
    Private Sub m_commonDoc_CreateMissingHeaderFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_CommonDoc.CreateMissingHeaderFrame
        tf = CreateHeaderFrame(pg)
    End Sub


    Private Sub m_commonDoc_CreateMissingFooterFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_CommonDoc.CreateMissingFooterFrame
        tf = CreateFooterFrame(pg)
    End Sub

    ''' <summary>
    ''' tf keeps whatever the raiser passed in, because this layout does not build note frames in
    ''' response.
    ''' </summary>
    Private Sub m_commonDoc_CreateMissingNoteFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_CommonDoc.CreateMissingNoteFrame
        ' NoOp.
    End Sub


    ''' <summary>
    ''' Appends a page and refreshes it with library content. The halt flag in Result is not looked
    ''' at, and neither event argument is used.
    ''' </summary>
    Private Sub m_commonDoc_NeedToAddPage(previousTextFrame As IDTextFrame, existingPage As InDesign.Page) Handles m_CommonDoc.NeedToAddPage
        Dim Result As Boolean = False

        DoSbAddPage(Result, False, True)
    End Sub

    ' ********************************************************************
    ' *                                                                  *
    ' *                          Study Bible Code                        *
    ' *                                                                  *
    ' ********************************************************************

    Public ReadOnly Property SBPageDefs As SBPageDefinition Implements Interfaces.ISBDocument.SBPageDefs
        Get
            ' Reloads when nothing is cached, when no timestamp was stored, or when the file's
            ' last write time has changed. InitializeFromFile is given the job folder, not the
            ' file path.
            Dim defsFileName As String = Path.Combine(m_CommonDoc.Job.JobPath, "StudyBibleLayout.xml")

            If m_SBPageDefs Is Nothing OrElse m_SBPageDefsFileDateTime = Nothing OrElse m_SBPageDefsFileDateTime <> File.GetLastWriteTime(defsFileName) Then
                m_SBPageDefs = SBPageDefinition.InitializeFromFile(m_CommonDoc.Job.JobPath)
                m_SBPageDefsFileDateTime = File.GetLastWriteTime(defsFileName)
            End If

            Return m_SBPageDefs
        End Get
    End Property

    ''' <summary>
    ''' The action uses m_SBPage, which PerformPageFunction sets to the current page's helper before
    ''' each call, instead of its idPage argument. Each page is warned about available library
    ''' items, and its frames are then refreshed with the external notes.
    ''' </summary>
    Private Function DoSbRefreshAllFramesOnPage(startPage As InDesign.Page, onePageOnly As Boolean, resetValidationStatus As Boolean) As Boolean
        Dim AllFramesAreDone As Boolean

        AllFramesAreDone = PerformPageFunction(startPage, onePageOnly, Localizer.Str("Refreshing All Frames on Page"),
                                               True, True,
                                               Function(idPage As InDesign.Page) As Boolean
                                                   m_SBPage.WarnIfAvailableLibItemsOnPage()
                                                   Return m_SBPage.RefreshAllFrames(GetExternalNotes, False, resetValidationStatus)
                                               End Function)
        Return AllFramesAreDone
    End Function


    ''' <summary>
    ''' A pasteboard sidebar has no parent page, so it is refreshed against the active layout page,
    ''' or the first page when none is active.
    ''' </summary>
    Private Sub DoSbRefreshNoteFrameOnPage(tf As IDTextFrame, resetValidationStatus As Boolean, Optional sidebarOnPasteBoard As Boolean = False)
        m_SBPage = New ClsSBPage
        Dim pg As InDesign.Page

        If sidebarOnPasteBoard Then
            pg = PAGlobal.IDApp.IDActiveLayoutWindow.ActivePage
            If pg Is Nothing Then pg = m_CommonDoc.IdDoc.Pages.IDFirst
        Else
            pg = IDUtilities.MyParentPage(tf)
        End If
        m_SBPage.InitSbClass(m_CommonDoc.IdDoc, pg, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, False)
        m_CommonDoc.Doc.ProgressFormSetMax(-1, m_CommonDoc.DocName & ": " & Localizer.Str("Refreshing All Frames on Page"))
        m_CommonDoc.Doc.ProgressFormSetValue(-1, False)
        m_SBPage.RefreshNoteFrame(tf, GetExternalNotes, resetValidationStatus)
    End Sub


    ''' <summary>
    ''' The function name doubles as the return variable. Automatic book pagination is switched off
    ''' before the page is added at the end, the first master is applied, and the new page's helper
    ''' becomes m_SBPage. Its frames are then refreshed. haltAutoAdj reports library warnings only
    ''' when library content is in use and no adjustment follows right away.
    ''' </summary>
    Public Function DoSbAddPage(Optional ByRef haltAutoAdj As Boolean = False,
                                Optional ByVal adjAfterInsert As Boolean = False,
                                Optional ByVal useLibraryContent As Boolean = True) As InDesign.Page
        If useLibraryContent Then UpdateLibraries() ' Make sure we have upto date data.

        If Not m_CommonDoc.IdBook Is Nothing Then m_CommonDoc.IdBook.AutomaticPagination = False
        DoSbAddPage = m_CommonDoc.IdDoc.Pages.Add(InDesign.idLocationOptions.idAtEnd, Type.Missing)

        DoSbAddPage.AppliedMaster = m_CommonDoc.IdDoc.MasterSpreads.FirstItem()

        m_SBPage = New ClsSBPage
        m_SBPage.InitSbClass(m_CommonDoc.IdDoc, DoSbAddPage, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, False)

        m_SBPage.RefreshAllFrames(GetExternalNotes(), False, False)

        If useLibraryContent AndAlso Not adjAfterInsert Then
            haltAutoAdj = m_SBPage.WarnIfAvailableLibItemsOnPage()
        Else
            haltAutoAdj = False
        End If
    End Function


    ''' <summary>
    ''' Returns the cache only when it holds entries, so an empty result, including the empty
    ''' dictionary left after an import error, is read again on the next call. A missing file
    ''' throws. The file is read as UTF-16 and split on CRLF.
    ''' </summary>
    Public Function GetExternalNotes() As Dictionary(Of String, String)
        If Not m_ExternalNotes Is Nothing AndAlso m_ExternalNotes.Any Then Return m_ExternalNotes

        Dim sNoteFiles As String = Path.Combine(m_CommonDoc.Job.ImportPath, m_CommonDoc.DocName & "_notes.txt")

        If Not File.Exists(sNoteFiles) Then
            Dim engMsg As String = String.Format("{0} is missing from your computer.", sNoteFiles)
            Dim locMsg As String = String.Format(Localizer.Str("{0} is missing from your computer."), sNoteFiles)
            Throw New InvalidPADataException(engMsg, locMsg)
        End If
        Try
            Dim fileContents As String = File.ReadAllText(sNoteFiles, System.Text.Encoding.Unicode)
            Dim sLines() As String = Split(fileContents, vbCrLf)

            m_ExternalNotes = SBNoteArrayToDictionary(sLines, m_CommonDoc.DocName)
        Catch
            m_ExternalNotes = New Dictionary(Of String, String)
            MessageBox.Show(String.Format(Localizer.Str("Problem importing notes from file: {0}, error={1}"), sNoteFiles, Err.Description),
                            Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Trace.TraceInformation("~~~ {0}", String.Format("Problem importing notes from file: {0}, error={1}", sNoteFiles, Err.Description))
        End Try

        Return m_ExternalNotes
    End Function

    ''' <summary>
    ''' Skips empty lines and keys each line by docName, an underscore, the note type and the note
    ''' id. For example, docName "41MAT", type "f" and id "12" give "41MAT_f12". A repeated key
    ''' makes Add throw.
    ''' </summary>
    Private Shared Function SBNoteArrayToDictionary(arr() As String, docName As String,
                                                    Optional ByVal col As Dictionary(Of String, String) = Nothing) As Dictionary(Of String, String)
        Dim lineCnt As Integer
        Dim strNoteId, strNoteType, sKey As String
        Dim dic As Dictionary(Of String, String)

        If col Is Nothing Then
            dic = New Dictionary(Of String, String)
        Else
            dic = col
        End If

        For lineCnt = 0 To UBound(arr)
            If arr(lineCnt).Length > 0 Then
                strNoteType = TaggedTextUtilities.GetNoteType(arr(lineCnt))
                strNoteId = TaggedTextUtilities.GetNoteId(arr(lineCnt))
                sKey = docName & "_" & strNoteType & strNoteId
                dic.Add(sKey, arr(lineCnt))
            End If
        Next
        Return dic
    End Function


    ''' <summary>
    ''' Reconciles the libraries and scans once for problem library items, then validates page by
    ''' page. Frame errors build up in strErrMsg through the lambda's ByRef argument. Frame errors
    ''' and library problems are shown together in one message with English and localized texts.
    ''' </summary>
    Private Function DoSBValidateAllFrames(startPage As InDesign.Page, onePageOnly As Boolean, validateNotesOnly As Boolean) As Boolean
        Dim strErrMsg As String
        Dim validationResult As Boolean

        UpdateLibraries()
        strErrMsg = ""
        Dim ProblemLibItemMsgPair As Tuple(Of String, String) = ScanForProblemLibraryItems()
        validationResult = PerformPageFunction(startPage, onePageOnly, Localizer.Str("Validating note frames"),
                                               True, True,
                                               Function(idPage As InDesign.Page) As Boolean

                                                   ' Headers are updated only for a single-page full
                                                   ' validation with the setting on. Headers are
                                                   ' checked unless validation is limited to notes and
                                                   ' the ValidateHeadersWithPage setting is off.
                                                   Dim updateHeaderOnValidate As Boolean = Not validateNotesOnly AndAlso PAGlobal.AppSettings.UpdateHeaderOnValidate AndAlso onePageOnly
                                                   Dim validateHeaderOnPage As Boolean = Not validateNotesOnly OrElse PAGlobal.AppSettings.ValidateHeadersWithPage
                                                   Dim frameValidationResult As Boolean = m_SBPage.ValidateAllFrames(strErrMsg, updateHeaderOnValidate, validateHeaderOnPage)

                                                   ' A page with available library items fails
                                                   ' validation, so PerformPageFunction stops at that
                                                   ' page in a multi-page run.
                                                   If m_SBPage.WarnIfAvailableLibItemsOnPage Then
                                                       frameValidationResult = False
                                                       ' do not show rest of page.
                                                   End If
                                                   Return frameValidationResult
                                               End Function)
        If strErrMsg.Length > 0 OrElse ProblemLibItemMsgPair.Item1.Length > 0 Then
            TestableMessageBox(strErrMsg + ProblemLibItemMsgPair.Item1, strErrMsg + ProblemLibItemMsgPair.Item2, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Return validationResult
    End Function


    ''' <summary>
    ''' Checks every named group that has a matching asset in the Used library. A group on the
    ''' pasteboard is reported. On a page, a last frame threaded to a frame off the pages is
    ''' reported, and an unthreaded last frame that overflows is reported. A reference "3|16|JHN" is
    ''' shown as "JHN 3:16". Item1 holds the English text and Item2 the localized text, each
    ''' starting with a line break when not empty.
    ''' </summary>
    Private Function ScanForProblemLibraryItems() As Tuple(Of String, String)
        Dim errMsg As String = ""
        Dim locErrMsg As String = ""

        If Not UsedItemsLibrary(False) Is Nothing Then
            For i As Integer = 1 To m_CommonDoc.IdDoc.Groups.Count
                Dim grp As InDesign.Group = m_CommonDoc.IdDoc.Groups.IDItem(i)

                If String.IsNullOrWhiteSpace(grp.Name) Then Continue For
                Dim asset As InDesign.Asset = UsedItemsLibrary(False).AssetGet(grp.Name)

                If asset Is Nothing Then Continue For
                Dim refList() As String = asset.ReferenceGet.Split("|"c)
                Dim partialErr As String = refList(2) + " " + refList(0) + ":" + refList(1)
                Dim assetType As String = If(asset.TypeGet = IDExtensionsForSBAssets.AssetTypes.Fig, Localizer.Str("Figure"), Localizer.Str("Sidebar"))

                If Not asset Is Nothing Then
                    If IDUtilities.MyParentPage(grp) Is Nothing Then 'group on a pasteboard.
                        Dim parentSpread As InDesign.Spread = grp.Parent

                        locErrMsg += If(locErrMsg.Length = 0, "", vbCrLf) + String.Format(Localizer.Str("""{0}"" {1}: ""{2}"" is on the pasteboard near page {3}."), assetType, partialErr, asset.IdentifyingTextGet(), parentSpread.Pages.IDFirst.Name) + vbCrLf
                        errMsg += If(errMsg.Length = 0, "", vbCrLf) + String.Format("""{0}"" {1}: ""{2}"" is on the pasteboard near page {3}.", assetType, partialErr, asset.IdentifyingTextGet(), parentSpread.Pages.IDFirst.Name) + vbCrLf
                    Else 'pointing to a frame on a page.
                        Dim tf As IDTextFrame = grp.TextFrames.IDLast
                        Dim linkTf As IDTextFrame = tf.IDNextTextFrame(True)

                        If linkTf.IsValid Then
                            If linkTf.ParentPage Is Nothing Then
                                locErrMsg += If(locErrMsg.Length = 0, "", vbCrLf) + String.Format(Localizer.Str("""{0}"" {1}: ""{2}"" has an unused linked frame on the pasteboard."), assetType, partialErr, asset.IdentifyingTextGet()) + vbCrLf
                                errMsg += If(errMsg.Length = 0, "", vbCrLf) + String.Format("""{0}"" {1}: ""{2}"" has an unused linked frame on the pasteboard.", assetType, partialErr, asset.IdentifyingTextGet()) + vbCrLf
                            End If
                        Else
                            If tf.Overflows Then
                                locErrMsg += If(locErrMsg.Length = 0, "", vbCrLf) + String.Format(Localizer.Str("""{0}"" {1}: ""{2}"" has an overflow condition on page {3}."), assetType, partialErr, asset.IdentifyingTextGet(), IDUtilities.MyParentPage(tf).Name) + vbCrLf
                                errMsg += If(errMsg.Length = 0, "", vbCrLf) + String.Format("""{0}"" {1}: ""{2}"" has an overflow condition on page {3}.", assetType, partialErr, asset.IdentifyingTextGet(), IDUtilities.MyParentPage(tf).Name) + vbCrLf
                            End If
                        End If
                    End If
                End If
            Next
        End If
        If errMsg.Length > 0 Then errMsg = vbCrLf + errMsg
        If locErrMsg.Length > 0 Then locErrMsg = vbCrLf + locErrMsg
        Return New Tuple(Of String, String)(errMsg, locErrMsg)
    End Function

    Public Sub RebuildMarginalVerses(startPage As InDesign.Page, onePageOnly As Boolean) Implements Interfaces.IDocInterface.RebuildMarginalVerses

        m_CommonDoc.RebuildMarginalVerses(startPage, onePageOnly)

    End Sub

    ''' <summary>
    ''' The action returns True for every page, so in multi-page mode headers are updated through to
    ''' the last page. No progress form is shown for a single page.
    ''' </summary>
    Private Function UpdateHeaders(startPage As InDesign.Page, onePageOnly As Boolean, withProgressBar As Boolean) As Boolean

        Return PerformPageFunction(startPage, onePageOnly, Localizer.Str("Updating Headers"), withProgressBar, False,
                                   Function(idPage As InDesign.Page) As Boolean
                                       m_SBPage.UpdateSBHeader()
                                       Return True
                                   End Function)

    End Function

    ''' <summary>
    ''' A second request makes the existing form visible and selects it instead of opening another
    ''' form.
    ''' </summary>
    Public Sub ShowLibraryManager() Implements Interfaces.IDocInterface.ShowLibraryManager

        If Not m_FrmLibraryManager Is Nothing Then
            m_FrmLibraryManager.Visible = True
            m_FrmLibraryManager.Select()

        Else
            m_FrmLibraryManager = New FrmLibraryManager(Me)
            m_FrmLibraryManager.Show()

        End If
    End Sub

    ''' <summary>
    ''' Returns the selected note frame only when it sits on a page with the same name as pg. A
    ''' frame on the pasteboard or on another page gives Nothing.
    ''' </summary>
    Private Function GetSelectedNoteFrameOnPage(pg As InDesign.Page) As IDTextFrame
        Dim tf As IDTextFrame = IDUtilities.GetSelectedNoteFrame(m_CommonDoc.Doc, True)

        If Not tf Is Nothing AndAlso Not IDUtilities.MyParentPage(tf) Is Nothing AndAlso IDUtilities.MyParentPage(tf).Name = pg.Name Then Return tf

        Return Nothing
    End Function

    ''' <summary>
    ''' Handles events from whichever ClsSBPage currently sits in m_SBPage, returning the new frame
    ''' through ByRef tf.
    ''' </summary>
    Private Sub m_SBPage_CreateMissingHeaderFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_SBPage.CreateMissingHeaderFrame
        tf = CreateHeaderFrame(pg)
    End Sub

    Private Sub m_SBPage_CreateMissingFooterFrame(pg As InDesign.Page, ByRef tf As IDTextFrame) Handles m_SBPage.CreateMissingFooterFrame
        tf = CreateFooterFrame(pg)
    End Sub

    ''' <summary>
    ''' Exits when there is no Available library and creates Used if it is missing. It then makes
    ''' the libraries match the document: placed groups end up with an entry in Used, unplaced ones
    ''' with an entry in Available, and entries marked NotUsing stay in Used. Both passes run
    ''' backwards because moving or deleting an asset shifts the ones after it.
    ''' </summary>
    Public Sub UpdateLibraries()
        If AvailableItemsLibrary(False) Is Nothing Then Exit Sub
        If UsedItemsLibrary(False) Is Nothing Then m_UsedItemsLibrary = UsedItemsLibrary(True)
        Dim cnt As Integer

        Try
            cnt = UsedItemsLibrary(False).Assets.Count
        Catch comex As System.Runtime.InteropServices.COMException
            ' A COM error with one specific code while reading the Used library is turned into a
            ' message telling the user how to re-create the libraries. Any other COM error is
            ' rethrown.
            If comex.ErrorCode = 30476 Then
                'Trying to access a closed library.
                Throw New PublishingAssistant.InvalidPADataException("It appears that you closed the libraries while Publishing Assistant was running. You can validate the page to create them again.", Localizer.Str("It appears that you closed the libraries while Publishing Assistant was running. You can validate the page to create them again."))
            Else
                Throw
            End If
        End Try

        For assetIndex = cnt To 1 Step -1
            Dim Asset As InDesign.Asset = UsedItemsLibrary(False).Assets.IDItem(assetIndex)

            If String.IsNullOrEmpty(Asset.KeyGet) Then Continue For

            Dim status As IDExtensionsForSBAssets.AssetStatusTypes = Asset.StatusGet()
            Dim item As InDesign.Group = GetDocGroup(Asset.KeyGet)

            ' A used asset whose group is gone, and which is not marked NotUsing, goes back to
            ' Available, or is simply removed when Available already has that key. An asset whose
            ' group is still there only has its description refreshed.
            If item Is Nothing AndAlso Not status = IDExtensionsForSBAssets.AssetStatusTypes.NotUsing Then
                If AvailableItemsLibrary(False).AssetGet(Asset.KeyGet) Is Nothing Then
                    'Move the asset to the AvailableItems Library
                    UpdateAssetDescription(MoveAsset(Asset, UsedItemsLibrary(False), AvailableItemsLibrary(False)))
                Else
                    'The object was not deleted (maybe from this lib)
                    'So nothing was physically removed, and so we don't need to add it to the AvailLib. We do need 
                    'to remove it from the UsedLib.
                    Asset.Delete()
                End If
            Else
                UpdateAssetDescription(Asset)
            End If
        Next

        'Now make sure that all of the doc objects are in the UsedItemsLibrary
        Dim aCnt As Integer = AvailableItemsLibrary(False).Assets.Count

        For n = aCnt To 1 Step -1
            Dim Asset As InDesign.Asset = AvailableItemsLibrary(False).Assets.IDItem(n)
            Dim docObj As InDesign.Group = GetDocGroup(Asset.KeyGet)
            Dim assetToUpdate As InDesign.Asset = UsedItemsLibrary(False).AssetGet(Asset.KeyGet)

            ' Four cases per Available asset. Group gone and no Used copy: refresh the
            ' description. Group gone with a Used copy: delete the copy. Group present and no Used
            ' copy: store it into Used. Group present with a Used copy: drop the Available entry.
            If docObj Is Nothing Then
                If assetToUpdate Is Nothing Then
                    UpdateAssetDescription(Asset) 'This really should not happen
                Else
                    assetToUpdate.Delete()
                End If
            Else
                'docObject is in the document
                If assetToUpdate Is Nothing Then
                    'Just add it to the used items library
                    UpdateAssetDescription(MoveAsset(docObj, AvailableItemsLibrary(False), UsedItemsLibrary(False)))
                Else
                    Asset.Delete()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds a status line to the asset's identifying text, chosen by which library holds it,
    ''' compared by name. Used assets show NotUsing, the no-warning flag, or where the group lies,
    ''' either on a page or on the pasteboard near a page. Available assets show availability. The
    ''' description is written only when it differs, so an unchanged asset is not rewritten.
    ''' </summary>
    Friend Sub UpdateAssetDescription(Asset As InDesign.Asset)

        Dim identifyingText As String = Asset.IdentifyingTextGet

        If Asset.Parent.Name = UsedItemsLibrary(False).Name Then 'i.e. used item
            If Asset.StatusGet = IDExtensionsForSBAssets.AssetStatusTypes.NotUsing Then
                identifyingText += vbCrLf + Localizer.Str("Not Using Item")
            ElseIf Asset.StatusGet = IDExtensionsForSBAssets.AssetStatusTypes.NoWarning Then
                identifyingText += vbCrLf + Localizer.Str("*item available - don't warn again has been set")
            Else
                Dim onPgFrame As InDesign.Group = m_CommonDoc.IdDoc.Groups.IDItem(Asset.KeyGet)

                If Not onPgFrame Is Nothing Then
                    If IDUtilities.MyParentPage(onPgFrame) Is Nothing Then
                        Dim prSprd As InDesign.Spread = onPgFrame.Parent

                        identifyingText += vbCrLf + String.Format(Localizer.Str("Placed on pasteboard near page {0}."), prSprd.Pages.IDFirst.Name)
                    Else
                        identifyingText += vbCrLf + String.Format(Localizer.Str("Placed on page {0}."), IDUtilities.MyParentPage(onPgFrame).Name)

                    End If
                ElseIf Asset.StatusGet = IDExtensionsForSBAssets.AssetStatusTypes.NotUsing Then
                    identifyingText += vbCrLf + Localizer.Str("Not Using Item")
                End If
            End If
        ElseIf Asset.Parent.Name = AvailableItemsLibrary(False).Name Then
            If Asset.StatusGet = IDExtensionsForSBAssets.AssetStatusTypes.NoWarning Then
                identifyingText += vbCrLf + Localizer.Str("*item available - don't warn again has been set")
            Else
                identifyingText += vbCrLf + Localizer.Str("*item available")

            End If
        End If
        If Not Asset.Description = identifyingText Then Asset.Description = identifyingText
    End Sub

    ''' <summary>
    ''' Sets m_SBPage to the start page's helper before the action runs, and replaces it for each
    ''' later page so the action can work through m_SBPage. A single page runs the action once and
    ''' returns its result. Otherwise the loop returns False at the first failing page and True
    ''' after the last page, compared by Id.
    ''' </summary>
    Private Function PerformPageFunction(startPage As InDesign.Page, onePageOnly As Boolean, actionName As String, withProgressBar As Boolean, onePageProgressBar As Boolean, action As Func(Of InDesign.Page, Boolean)) As Boolean
        Dim sbLast As InDesign.Page
        Dim retVal As Boolean
        sbLast = startPage
        m_SBPage = New ClsSBPage
        m_SBPage.InitSbClass(m_CommonDoc.IdDoc, startPage, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, False)

        PAGlobal.ProgressCancel = False
        If onePageOnly Then
            If onePageProgressBar Then
                m_CommonDoc.Doc.ProgressFormSetMax(-1, m_CommonDoc.DocName & ": " & actionName)
                m_CommonDoc.Doc.ProgressFormSetValue(-1, False)
            End If
            retVal = action(sbLast)
        Else
            ' The progress maximum is the number of pages from startPage to the end. For example,
            ' with 20 pages and a start page that is 5 past the first, it is 20 − 5 = 15.
            If withProgressBar Then _
                m_CommonDoc.Doc.ProgressFormSetMax(m_CommonDoc.IdDoc.Pages.Count - (PageValue(sbLast) - PageValue(m_CommonDoc.IdDoc.Pages.IDFirst)), m_CommonDoc.DocName & ": " & actionName)
            Do
                CheckCancel()
                If Not action(sbLast) Then Return False
                If sbLast.Id = m_CommonDoc.IdDoc.Pages.IDLast.Id Then Return True

                sbLast = m_CommonDoc.IdDoc.Pages.IDNext(sbLast)
                m_SBPage = New ClsSBPage
                m_SBPage.InitSbClass(m_CommonDoc.IdDoc, sbLast, m_CommonDoc.DocPrefs, SBPageDefs, m_CommonDoc.AdjustmentProps, m_CommonDoc.ScrText, Me, m_CommonDoc, False, False)
                MySetActivePage(sbLast)
                If withProgressBar Then _
                    m_CommonDoc.Doc.ProgressFormSetValue(PageValue(sbLast) - PageValue(startPage), False)
                CheckCancel()
            Loop
        End If
        Return retVal
    End Function

End Class

''' <summary>
''' A manual insertion item of the VB study Bible document: the program's item with the VB
''' document's Figure (its text object gives the frame the image is sized for).
''' </summary>
Public Class SBManualInsertionItem
    Inherits ManualInsertionItem
    ''' <summary>
    ''' Filled in CreateManualInsertionItemsCollection for illustration items and read through
    ''' FigureOf. It is Nothing on a newly constructed instance.
    ''' </summary>
    Public FigureItem As Figure
End Class
End Namespace
