Imports InDesign
Imports System.Collections.Generic
Imports NetLoc
Imports PublishingAssistant.Utilities
Imports PublishingAssistant.Utilities.IDUtilities
Imports PublishingAssistant.Extensions

Namespace PublishingAssistant
''' <summary>
''' Lays out one diglot book. Primary text flows through frames labelled "body" and secondary text
''' through frames labelled "body_DiglotSecondaryText". Each page also gets a "headerRef", a
''' "footer", a "noteDGPrimary" and a "noteDGSecondary" frame, plus an optional "gutter" line.
''' Frames are always found by these labels, so the master pages, AddPage and the page helpers must
''' all agree on them.
''' </summary>
Friend Class ClsDGDocument
    Implements Interfaces.IDocInterface

    Private m_IdDoc As Document
    Private m_DocPrefsDGPrimary As ClsDocPreferences
    Private m_DocPrefsDGSecondary As ClsDocPreferences
    Private m_ScrDGPrimary As Paratext.Data.ScrText
    Private m_IdBook As Book
    Private m_DocName As String
    Private m_AdjustmentProps As AdjustmentProperties
    Private m_ExternalNotesDGPrimary As Dictionary(Of String, String)
    Private m_ExternalNotesDGSecondary As Dictionary(Of String, String)
    Private m_Doc As ClsDocument
    Private m_FirstBaselineOffset_Primary As Double
    Private m_FirstBaselineOffset_Secondary As Double
    Private m_HeaderFirstBaselineOffset As Double
    Private m_HeaderFrameheight As Double
    Private m_JobPrimary As Job
    Private m_JobSecondary As Job
    Private WithEvents m_DGPage As ClsDGPage
    Private WithEvents m_CommonDoc As ClsCommonDocumentProcedures

    Private Sub Init(ByVal idDoc As Document, ByVal docPreferences As ClsDocPreferences, ByVal scrText As Paratext.Data.ScrText,
                     ByVal adjustmentProperties As AdjustmentProperties, ByVal doc As ClsDocument, ByVal job As Job, ByVal idBook As Book)

        ' Initializes the DG document
        m_CommonDoc = New ClsCommonDocumentProcedures()
        ' Call the common init
        m_CommonDoc.Init(idDoc, docPreferences, scrText, adjustmentProperties, doc, idBook, job, ClsCommonDocumentProcedures.PageTypeClass.Diglot)

        ' Nearly all asian scripts set their vertical text to layout to the right (Chinese, Japanese, and manchurian "traditional)
        ' Only mongolian lays out to the left.
        ' The affect of this is the column (for laying out vertical writing) is placed on the right hand margin (with a zero left margin)
        If m_CommonDoc.DocPrefs.CJKLayout <> 0 Then
            ' Only a warning is shown; initialisation continues.
            If Not Utilities.IDUtilities.CJKIdInstalled() Then
                MsgBox(Localizer.Str("You must have InDesign Chinese or InDesign Japanese installed to typeset this project"))
            End If
        End If

        ' local set for where refs is used later on. To remove we will need to convert everything
        m_JobPrimary = job
        ' These fields mirror the values held by the common procedures.
        m_IdDoc = idDoc
        m_IdBook = idBook
        m_DocPrefsDGPrimary = docPreferences
        m_ScrDGPrimary = scrText
        m_AdjustmentProps = adjustmentProperties
        m_Doc = doc

        ' Used to create the external notes file for the diglot text
        Dim scrDGtext As Paratext.Data.ScrText = Paratext.Data.ScrTextCollection.Get(m_DocPrefsDGPrimary.DiglotSecondaryProjectName, False, False)
        ' Takes the name up to ".indd"; for example, "MAT.indd" gives "MAT". The document name is
        ' expected to contain ".indd".
        m_DocName = Strings.Left(m_IdDoc.Name, InStr(m_IdDoc.Name, ".indd") - 1)
        m_DocPrefsDGSecondary = m_DocPrefsDGPrimary.SecondaryDocPrefs

        Dim secondaryPrjName As String = m_CommonDoc.DocPrefs.DiglotSecondaryProjectName

        ' The secondary job lives under <secondary project directory>\InDesign\<secondary name>.
        m_JobSecondary = New Job(secondaryPrjName,
                            IO.Path.Combine(scrDGtext.Directory, "InDesign", secondaryPrjName),
                            scrDGtext, Nothing)
    End Sub

    ''' <summary>
    ''' Adjusts one page, or every page from startPage to the end. After a page with no overflow,
    ''' the empty pages that follow are deleted. The walk stops on a failed page unless problems are
    ''' ignored. The result is that of the last page processed, and a failure beeps.
    ''' </summary>
    Private Function AdjustPage(startPage As Page, onePageOnly As Boolean, handleHeaders As Boolean, resetPagesFirst As Boolean,
                                doNotShrink As Boolean) As Boolean

        Dim okay As Boolean
        Dim InPage As Page
        Dim OutPage As Page

        m_DGPage = New ClsDGPage
        OutPage = startPage
        m_DGPage.Init(OutPage, m_IdDoc, m_DocPrefsDGPrimary, m_ScrDGPrimary, m_AdjustmentProps, m_Doc, m_JobPrimary, m_CommonDoc, m_DocPrefsDGSecondary)
        PAGlobal.ProgressCancel = False
        If onePageOnly Then
            m_Doc.ProgressFormSetMax(2, m_CommonDoc.DocName & ": " & Localizer.Str("Adjusting note frames"))
            m_Doc.ProgressFormSetValue(1, False)
            ' With resetPagesFirst, the page returns to its defaults before it is adjusted.
            If resetPagesFirst Then
                m_DGPage.ResetPageToDefaults(False)
            End If
            okay = DoAdjustPage(OutPage, m_DGPage, handleHeaders, doNotShrink)
            If okay Then
                ' Marginal verses are anchored only after a successful adjustment.
                ClsMarginAnchoredObjects.AnchorMarginalVerses(m_DGPage.BodyFrames, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs,
                                                              m_CommonDoc.ScrText.Settings, ClsCommonDocumentProcedures.PageTypeClass.Diglot, Nothing)
            End If
        Else
            ' Progress maximum is the page count plus 10%, rounded; for example, 40 pages gives
            ' 44. This leaves room beyond the current count.
            m_Doc.ProgressFormSetMax(CInt(Math.Round(m_IdDoc.Pages.Count * 1.1)), m_CommonDoc.DocName & ": " & Localizer.Str("Adjusting note frames"))
            ' Progress is the page's offset from the first page.
            m_Doc.ProgressFormSetValue(ParseUtilities.PageValue(OutPage) - ParseUtilities.PageValue(m_IdDoc.Pages.IDFirst()), False)
            Do
                m_Doc.ProgressFormSetValue(ParseUtilities.PageValue(OutPage) - ParseUtilities.PageValue(m_IdDoc.Pages.IDFirst()), False)   ' May be more messages at the end of each loop.
                If resetPagesFirst Then
                    m_DGPage.ResetPageToDefaults(False)
                End If
                okay = DoAdjustPage(OutPage, m_DGPage, handleHeaders, doNotShrink)
                If okay Then
                    ClsMarginAnchoredObjects.AnchorMarginalVerses(m_DGPage.BodyFrames, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs,
                                                                m_CommonDoc.ScrText.Settings, ClsCommonDocumentProcedures.PageTypeClass.Diglot, Nothing)
                End If

                ' If we are moving text to the next page, then the next page should be empty and
                ' have at least 80 characters in the first paragraph and it's paragraph style is a
                ' single the same style as the primary.  If so, just delete the next page as
                ' the text will naturally flow onto it.
                If Not m_DGPage.Overflows Then
                    ' Pages are compared by Name. Only a run of empty pages directly after this
                    ' one is removed, stopping at the first non-empty page.
                    While OutPage.Name <> m_IdDoc.Pages.IDLast().Name
                        InPage = m_IdDoc.Pages.IDNext(OutPage)
                        ' A separate page object checks emptiness, so m_DGPage stays bound to
                        ' OutPage.
                        Dim empty As New ClsDGPage()
                        empty.Init(InPage, m_IdDoc, m_DocPrefsDGPrimary, m_ScrDGPrimary, m_AdjustmentProps, m_Doc, m_JobPrimary, m_CommonDoc, m_DocPrefsDGSecondary)
                        If empty.PageIsEmpty Then
                            ' if the page doesn't overflow and the next page has less than 80 chars
                            ' then just delete it.
                            InPage.Delete()
                        Else
                            Exit While
                        End If
                    End While
                End If

                ' If the current page is the last page in the document, the user indicated that
                ' re-adjusting problems was okay, or there is no need to readjust, bail.
                PAGlobal.CheckCancel()
                ' Cancellation is checked first. The loop then ends at the last page, or on a
                ' failure while problems are not ignored.
                If OutPage.Name = m_IdDoc.Pages.IDLast().Name OrElse (Not okay AndAlso Not PAGlobal.IgnoreProblems) Then
                    Exit Do
                End If

                ' If the current page (possibly after adjusting) overflows, then unfortunately, we
                ' need to insert a page after the next page and before the current one.  Once
                ' we do that, we will loop and handle the just inserted page.
                OutPage = m_IdDoc.Pages.IDNext(OutPage)
                ' Assigning a new instance to the WithEvents field moves the event handlers below
                ' onto it.
                MySetActivePage(OutPage)
                m_DGPage = New ClsDGPage()
                m_DGPage.Init(OutPage, m_IdDoc, m_DocPrefsDGPrimary, m_ScrDGPrimary, m_AdjustmentProps, m_Doc, m_JobPrimary, m_CommonDoc, m_DocPrefsDGSecondary)
            Loop
        End If

        ' A failure skipped while problems are ignored does not affect the result; only the last
        ' page does.
        AdjustPage = okay
        If Not AdjustPage Then
            UI.Beep()
        End If
    End Function

    ''' <summary>
    ''' Validates all six input files, then builds styles, masters and pages. It returns False if
    ''' placing the files or setting up pages fails, and throws InvalidPADataException for missing
    ''' or malformed input.
    ''' </summary>
    Private Function Create(docName As String) As Boolean

        Dim success As Boolean
        Dim FileName As String
        Dim FileNameDGPrimary As String
        Dim headerFrame As IDTextFrame

        m_DocName = docName
        ' Creation counts as successful only after every step completes.
        success = False
        m_Doc.ProgressFormSetMax(4, m_CommonDoc.DocName & ": " & Localizer.Str("Initializing"))
        m_Doc.ProgressFormSetValue(1, True)

        FileName = IO.Path.Combine(m_JobPrimary.ImportPath, m_ScrDGPrimary.Name & "_" & docName)
        ' The secondary file set: the secondary project name under ImportPathDiglot. ValidateFile
        ' stops creation at the first missing or invalid file.
        FileNameDGPrimary = IO.Path.Combine(m_JobPrimary.ImportPathDiglot, m_DocPrefsDGPrimary.DiglotSecondaryProjectName & "_" & docName)

        ' verify that the files exist
        ValidateFile(FileName & "_intro.txt", False)
        ' The primary intro, body and header files must all exist and be valid.
        ValidateFile(FileName & ".txt", False)
        ValidateFile(FileName & "_header.txt", False)
        ValidateFile(FileNameDGPrimary & "_intro.txt", True)
        ValidateFile(FileNameDGPrimary & ".txt", True)
        ValidateFile(FileNameDGPrimary & "_header.txt", True)

        ' This style isn't in the diglots master doc.  Rather than change that (and force
        ' everyone to start over again), just check to see if it is there, and if not, create it.
        Dim paraStyleEmpty As ParagraphStyle = IDUtilities.IDItemOrNothing(m_IdDoc.ParagraphStyles, "DiglotExtraSpace")
        ' The style is near-zero in size, leading and spacing and is kept with the next paragraph,
        ' so a paragraph in it adds almost no height.
        If IsNothing(paraStyleEmpty) Then
            paraStyleEmpty = m_IdDoc.ParagraphStyles.Add()
            paraStyleEmpty.Leading = 0
            paraStyleEmpty.PointSize = 0.1
            paraStyleEmpty.RuleAbove = False
            paraStyleEmpty.RuleBelow = False
            paraStyleEmpty.SpaceAfter = 0
            paraStyleEmpty.SpaceBefore = 0
            paraStyleEmpty.KeepWithNext = 1
            paraStyleEmpty.Name = "DiglotExtraSpace"
            paraStyleEmpty.Composer = "$ID/HL Single"
        End If

        m_Doc.ProgressFormSetValue(1, False)
        ' Must come before LoadAllStyles and the master pages. Both depend on the preferences and
        ' baseline offsets set here.
        SetupDocumentPreferences()

        ' Load the styles after setting up the document preferences.
        m_CommonDoc.LoadAllStyles(FileName & "_styles.txt")

        ' Synchronize the default/overridden change in indesign for baseline offset effect in Asian documents.
        ' Earlier, this change was not yet made as an extra space was appearing before the body text frame in Asian documents.
        ' Apparently, this issue is no longer happening.
        m_CommonDoc.IdDoc.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset

        SetupObjectStyles()
        m_Doc.ProgressFormSetValue(2, False)
        PAGlobal.CheckCancel()

        ' setup the masterpages
        If m_DocPrefsDGPrimary.DiglotColumnLayout = DiglotColumnLayouts.PrimaryTextInOutsideColumn Then
            ' Both master builders rely on the NoteFrame style and baseline offsets set above.
            SetupMasterPagesMirrored()
        Else
            SetupMasterPages()
        End If

        m_Doc.ProgressFormSetValue(3, False)
        PAGlobal.CheckCancel()

        ' Verify that all the needed files exist and flow the files into the document.
        If Not PlaceFiles(FileName & "_intro.txt", FileName & ".txt",
                          FileNameDGPrimary & "_intro.txt", FileNameDGPrimary & ".txt") Then
            ' Placing the files failed, so creation stops with False.
            Exit Function
        End If

        ' head_Diglot takes the justification of head.
        If m_DocPrefsDGPrimary.DiglotRunningHeaderSource <> DiglotRunningHeaderSources.PrimaryText Then
            ' the running header doesn't have to match the text style so update it if needed.
            Dim paraStyleScripture As ParagraphStyle = m_IdDoc.ParagraphStyles.IDItem("head")
            Dim paraStyleScriptureDG As ParagraphStyle = m_IdDoc.ParagraphStyles.IDItem("head_Diglot")
            paraStyleScriptureDG.Justification = paraStyleScripture.Justification
        End If

        ' Create all the body frames and add the header and footer frames
        If Not SetupCreatedPages() Then
            ' Page setup failed, so creation stops with False.
            Exit Function
        End If

        ' If the user specified that the defaults of the document
        ' should be used, then
        If m_DocPrefsDGPrimary.DefaultHeader = "" Then
            ' An empty header means the book's default header is used.
            m_DocPrefsDGPrimary.DefaultHeader = m_DocPrefsDGPrimary.BookNameInfos.DefaultHeader
        End If
        ' Handle the same thing for the secondary diglot text.
        If m_DocPrefsDGSecondary.DefaultHeader = "" Then
            m_DocPrefsDGSecondary.DefaultHeader = m_DocPrefsDGSecondary.BookNameInfos.DefaultHeader
        End If

        ' setup the marginal verse setup an all of the pages.
        Dim myPage As Page = m_IdDoc.Pages.IDFirst()
        ' Only the first page's primary and secondary body frames receive SetupOMA. A missing
        ' frame is skipped.
        headerFrame = IDUtilities.GetFrameByLabel("body", myPage, False)
        If Not IsNothing(headerFrame) Then
            SetupOMA(headerFrame, m_DocPrefsDGPrimary, m_IdDoc)
        End If
        headerFrame = IDUtilities.GetFrameByLabel("body_DiglotSecondaryText", myPage, False)
        If Not IsNothing(headerFrame) Then
            SetupOMA(headerFrame, m_DocPrefsDGSecondary, m_IdDoc)
        End If

        ' Setup marginal anchored verses
        If m_CommonDoc.DocPrefs.MarginalAnchoredVerses Then
            ' Marginal anchored verses are set up only when the preferences ask for them.
            ClsMarginAnchoredObjects.SetupAllAnchoredMarginalVersesStyles(m_CommonDoc.DocPrefs, m_CommonDoc.IdDoc)
            ClsMarginAnchoredObjects.HideVersesInDocument(m_CommonDoc.DocPrefs, m_CommonDoc.IdDoc, ClsCommonDocumentProcedures.PageTypeClass.Diglot)
        End If

        MySetActivePage(myPage)
        success = True

        ' An early exit leaves the result False.
        Create = success

    End Function

    ''' <summary>
    ''' Input must be UTF-16 tagged text containing both "&lt;UNICODE-WIN&gt;" and
    ''' "&lt;DefineParaStyle:default". The secondary flag only adds advice to recreate the secondary
    ''' project.
    ''' </summary>
    Private Shared Sub ValidateFile(fileName As String, secondary As Boolean)
        Dim message As String, localizedMessage As String
        If Not IO.File.Exists(fileName) Then
            message = $"File is missing: {fileName}"
            localizedMessage = String.Format(Localizer.Str("File is missing: {0}"), fileName)
            Throw New InvalidPADataException(message, localizedMessage)
        End If
        ' The file is read as UTF-16.
        Dim contents As String = IO.File.ReadAllText(fileName, System.Text.Encoding.Unicode)
        If contents.Contains("<UNICODE-WIN>") AndAlso contents.Contains("<DefineParaStyle:default") Then
            ' seems to be ok
        ElseIf secondary Then
            message = $"{fileName} is not a valid PA tagged text file. Try creating your secondary project again."
            localizedMessage = String.Format(Localizer.Str("{0} is not a valid PA tagged text file. Try creating your secondary project again."), fileName)
            Throw New InvalidPADataException(message, localizedMessage)
        Else
            message = $"{fileName} is not a valid PA tagged text file."
            localizedMessage = String.Format(Localizer.Str("{0} is not a valid PA tagged text file."), fileName)
            Throw New InvalidPADataException(message, localizedMessage)
        End If
    End Sub

    ''' <summary>
    ''' Appends one page at the end and turns the master items into page items. It links the new
    ''' body frames after the given previous frames, then adds the header, footer, note frames and
    ''' gutter rule. The ByRef frame arguments come back as the new page's frames, so repeated calls
    ''' keep chaining both threads.
    ''' </summary>
    Private Sub AddPage(Optional ByRef previousBodyFrame As IDTextFrame = Nothing, Optional ByRef previousDGSecondaryFrame As IDTextFrame = Nothing)
        Dim firstInPage As Page
        Dim x As Integer
        Dim bodyFrame As IDTextFrame
        Dim DGSecondaryPage As Page = Nothing
        Dim applyMaster As MasterSpread

        Dim headerFramePrevPg As IDTextFrame = Nothing
        Dim boundsHeaderAnchor As Double() = Nothing
        Dim bodyFramePrevPg As IDTextFrame = Nothing
        Dim boundsBodyAnchor As Double() = Nothing
        Dim anchorPage As String = ""
        Dim anchorObject As Page = Nothing      ' lastPage (facing page of anchored page) anchor to fix for page flipping
        ' Get the applied master spread of the last page in the document.
        applyMaster = m_IdDoc.Pages.IDLast().IDAppliedMaster()

        ' Throw error when the applied master spread is not found which is necessary for adding page.
        If IsNothing(applyMaster) Then
            Throw New InvalidPADataException(
                "The last page in this document does not have an applied master spread. You need to delete that page before more pages can be added.",
                Localizer.Str(
                    "The last page in this document does not have an applied master spread. You need to delete that page before more pages can be added."))
        End If

        ' handle pending events
        System.Windows.Forms.Application.DoEvents()
        ' Automatic pagination in the book is turned off before pages are added.
        If Not (m_IdBook Is Nothing) Then
            m_IdBook.AutomaticPagination = False
        End If

        ' handle pending events
        System.Windows.Forms.Application.DoEvents()
        ' Prevent duplicate anchor issues for "Page Flipping Index" corner tabs.
        If m_DocPrefsDGPrimary.RequiresIDME And m_DocPrefsDGPrimary.RTLPageBinding Then
            headerFramePrevPg = GetFrameByLabel("header", m_IdDoc.Pages.IDLast(), True)
            bodyFramePrevPg = GetFrameByLabel("body", m_IdDoc.Pages.IDLast(), False)
            If IsNothing(headerFramePrevPg) OrElse IsNothing(bodyFramePrevPg) Then
                Throw New InvalidPADataException(String.Format("The last page (page ""{0}"") appears to be laid out incorrectly. Maybe you should delete it.", m_IdDoc.Pages.IDLast().Name),
                                                 String.Format(Localizer.Str("The last page (page ""{0}"") appears to be laid out incorrectly. Maybe you should delete it."), m_IdDoc.Pages.IDLast().Name))
            End If
            boundsHeaderAnchor = headerFramePrevPg.IDGeometricBounds()
            boundsBodyAnchor = bodyFramePrevPg.IDGeometricBounds()
            anchorObject = IDUtilities.MyParentPage(bodyFramePrevPg)
            anchorPage = anchorObject.Name
        End If

        ' now add the pages
        firstInPage = m_IdDoc.Pages.Add(idLocationOptions.idAtEnd)
        ' Geometric bounds are {top, left, bottom, right}, so only entries 1 and 3 are shifted, by
        ' the anchor page's left edge. For example, a frame at 36..396 whose parent page changed
        ' and whose anchor page starts at 432 is moved to 468..828.
        If m_DocPrefsDGPrimary.RequiresIDME And m_DocPrefsDGPrimary.RTLPageBinding Then
            If IDUtilities.MyParentPage(headerFramePrevPg).Name <> anchorPage Then
                boundsHeaderAnchor(1) = boundsHeaderAnchor(1) + anchorObject.IDBounds()(1)
                boundsHeaderAnchor(3) = boundsHeaderAnchor(3) + anchorObject.IDBounds()(1)
            End If
            If IDUtilities.MyParentPage(bodyFramePrevPg).Name <> anchorPage Then
                boundsBodyAnchor(1) = boundsBodyAnchor(1) + anchorObject.IDBounds()(1)
                boundsBodyAnchor(3) = boundsBodyAnchor(3) + anchorObject.IDBounds()(1)
            End If
            ' Bounds are written back only when they differ. An unchanged frame is left untouched.
            If boundsHeaderAnchor(1) <> headerFramePrevPg.IDGeometricBounds(1) OrElse
                boundsHeaderAnchor(3) <> headerFramePrevPg.IDGeometricBounds(3) Then
                headerFramePrevPg.GeometricBounds = boundsHeaderAnchor
            End If
            If boundsBodyAnchor(1) <> bodyFramePrevPg.IDGeometricBounds(1) OrElse
                boundsBodyAnchor(3) <> bodyFramePrevPg.IDGeometricBounds(3) Then
                bodyFramePrevPg.GeometricBounds = boundsBodyAnchor
            End If
        End If

        ' Find the correct page in the master spread to apply the overrides to.
        applyMaster = firstInPage.IDAppliedMaster()
        ' Chooses the master page on the same side as the new page. If neither side matches, the
        ' last page examined (item 2) is used.
        For x = 1 To 2
            DGSecondaryPage = applyMaster.Pages.IDItem(x)
            If DGSecondaryPage.Side = firstInPage.Side Then
                Exit For
            End If
        Next

        ' Step thorugh every item on the master spread and override it for this page.
        Dim iFirstSpreadPgIndex As Integer
        Dim pageItm As Object, ovrdObj As Object
        ' Every master item is overridden, so the page gets real, labelled frames that
        ' GetFrameByLabel can find and that text can be threaded into.
        For iFirstSpreadPgIndex = 1 To DGSecondaryPage.AllPageItems.Count
            pageItm = DGSecondaryPage.AllPageItems.Item(iFirstSpreadPgIndex)
            ' Do something not to fail when the page item is some invisible item in the master spread. 
            Try
                ovrdObj = IDO.Override(pageItm, firstInPage)
                IDBugFixUtilities.FixOverrideMasterPageItemBug(pageItm, ovrdObj, firstInPage)
            Catch ex As Runtime.InteropServices.COMException
                ' 30614 The specified text node has no character value.
                If ex.ErrorCode = 5122 OrElse ex.ErrorCode = 30614 Then
                    Continue For
                End If
                Throw
            End Try
        Next

        ' Setup the body frame.
        bodyFrame = GetFrameByLabel("body", firstInPage, False)
        If IsNothing(bodyFrame) Then
            Throw New InvalidPADataException("It appears that a body frame has been deleted from the master spread. You may need to create the document again.",
                                             Localizer.Str("It appears that a body frame has been deleted from the master spread. You may need to create the document again."))
        End If

        ' The minimum first-baseline offset is read back from the overridden frame. This replaces
        ' the value chosen in SetupDocumentPreferences for all later frames of this column.
        m_FirstBaselineOffset_Primary = bodyFrame.TextFramePreferences.IDMinimumFirstBaselineOffset()
        SetStoryDirection(bodyFrame, m_DocPrefsDGPrimary)
        ' With no previous frame given, the frame is taken from the page before. If that page has
        ' no body frame, the new page is deleted before throwing, so no unthreaded page is left
        ' behind.
        If previousBodyFrame Is Nothing Then
            ' Get the previous body frame.
            previousBodyFrame = GetFrameByLabel("body", m_IdDoc.Pages.IDPrevious(firstInPage), False)
            If IsNothing(previousBodyFrame) Then
                Dim lastPageName As String = m_IdDoc.Pages.IDPrevious(firstInPage).Name
                firstInPage.Delete()
                Throw New InvalidPADataException(
                    $"Publishing Assistant could not find the body frame on page {lastPageName}. You should delete that page and add it again.",
                    String.Format(Localizer.Str("Publishing Assistant could not find the body frame on page {0}. You should delete that page and add it again."), lastPageName))
            End If
        End If

        ' Needed for InDesign 2017.1.  For no reason, ID isn't linking the text frames
        ' when we load the secondary primary text.  It has to be using an undocumented path.
        bodyFrame.PreviousTextFrame = previousBodyFrame
        ' The frame is linked to the previous one before its defaults are applied.
        SetupTextFrameDefaults(bodyFrame, m_FirstBaselineOffset_Primary)

        ' The object style is applied after the frame is linked and its defaults set.
        ApplyObjectStyleToObject(m_IdDoc, bodyFrame, "BodyFrame", False, False, False)
        ' applying the objectStyle could split the text contents as we changes text wrap options.
        previousBodyFrame = bodyFrame

        ' Setup the secondary diglot text
        bodyFrame = GetFrameByLabel("body_DiglotSecondaryText", firstInPage, True)

        ' The secondary frame's minimum offset is read back from the overridden frame, as for the
        ' primary.
        m_FirstBaselineOffset_Secondary = bodyFrame.TextFramePreferences.IDMinimumFirstBaselineOffset()
        SetStoryDirection(bodyFrame, m_DocPrefsDGSecondary)
        SetupTextFrameDefaults(bodyFrame, m_FirstBaselineOffset_Secondary)

        If previousDGSecondaryFrame Is Nothing Then
            ' Get the previous body frame.
            previousDGSecondaryFrame = GetFrameByLabel("body_DiglotSecondaryText", m_IdDoc.Pages.IDPrevious(firstInPage), True)
        End If
        ' The secondary frame is threaded the same way. The ByRef argument now points at it, so
        ' the caller's next AddPage continues the chain.
        bodyFrame.PreviousTextFrame = previousDGSecondaryFrame
        previousDGSecondaryFrame = bodyFrame

        ApplyObjectStyleToObject(m_IdDoc, bodyFrame, "BodyFrameSecondary", False, False, False)

        ' Create the header and footer frames, the note frames and the gutter rule.
        CreateHeaderFrame(firstInPage)
        ' The footer, note frames and gutter rule are created after both body frames because
        ' CreateNoteFrames and CreateGutterRule read the bounds of the two body frames on this
        ' page.
        CreateFooterFrame(firstInPage)
        CreateNoteFrames(firstInPage)
        CreateGutterRule(firstInPage, m_IdDoc, m_DocPrefsDGPrimary)

    End Sub

    ''' <summary>
    ''' Body-frame defaults: no wrap, a leading-based first baseline with the given minimum, and
    ''' fixed column width. With vertical justify on, the threshold is 0, meaning no limit.
    ''' </summary>
    Private Sub SetupTextFrameDefaults(tf As IDTextFrame, minimumFirstBaselineOffset As Double)
        IDUtilities.MySetTextWrapType(tf, "idNone")
        With tf.TextFramePreferences
            .FirstBaselineOffset = idFirstBaseline.idLeadingOffset
            ' set standard defaults
            .MinimumFirstBaselineOffset = minimumFirstBaselineOffset
            .UseFixedColumnWidth = True
            If m_DocPrefsDGPrimary.VerticalJustify Then
                .VerticalJustification = idVerticalJustification.idJustifyAlign
                .VerticalThreshold = 0    ' no limit (normal is 10%)
            Else
                .VerticalJustification = idVerticalJustification.idTopAlign
            End If
        End With
    End Sub

    ''' <summary>
    ''' Saves note edits for one page or for all pages, re-initialising one page object per page.
    ''' The suffix shows only when either count is non-zero; for example, 3 and 7 give " (3 of 7)".
    ''' </summary>
    Private Sub SaveNoteEdits(pg As Page, allPages As Boolean, totalDocs As Integer, currentDoc As Integer)

        Dim x As Integer
        Dim additionalNotesMsg As String
        Dim TempPage As Page

        m_DGPage = New ClsDGPage
        ' The suffix appears when either count is non-zero.
        If totalDocs > 0 OrElse currentDoc > 0 Then
            additionalNotesMsg = " (" & currentDoc & " of " & totalDocs & ")"
        Else
            additionalNotesMsg = ""
        End If

        If allPages Then
            TempPage = m_IdDoc.Pages.IDFirst()
            MySetActivePage(TempPage)
            m_Doc.ProgressFormSetMax(m_IdDoc.Pages.Count, Localizer.Str("Exporting Notes: ") & m_DocName & additionalNotesMsg)
            x = 0
            m_Doc.ProgressFormSetValue(x, False)
            Do
                ' let other events go thru
                System.Windows.Forms.Application.DoEvents()
                m_DGPage.Init(TempPage, m_IdDoc, m_DocPrefsDGPrimary, m_ScrDGPrimary, m_AdjustmentProps, m_Doc, m_JobPrimary,
                              m_CommonDoc, m_DocPrefsDGSecondary)
                m_DGPage.SaveNoteEdits()

                System.Windows.Forms.Application.DoEvents()
                PAGlobal.CheckCancel()
                ' The walk stops at the last page, compared by Name.
                If TempPage.Name = m_IdDoc.Pages.IDLast().Name Then
                    Exit Do
                End If
                TempPage = m_IdDoc.Pages.IDNext(TempPage)
                MySetActivePage(TempPage)
                x = x + 1
                m_Doc.ProgressFormSetValue(x, False)
            Loop
        Else

            m_DGPage.Init(pg, m_IdDoc, m_DocPrefsDGPrimary, m_ScrDGPrimary, m_AdjustmentProps, m_Doc, m_JobPrimary,
                          m_CommonDoc, m_DocPrefsDGSecondary)

            ' really only handles one page unless we fix the page function later.
            m_DGPage.SaveNoteEdits()
        End If
    End Sub

    ''' <summary>
    ''' With no column selected, notes are placed in the primary column and then the secondary.
    ''' Otherwise only the selected column is done. The lambda always returns True, so every page is
    ''' visited.
    ''' </summary>
    Private Sub DgPlaceNotesOnPages(startPage As Page, onePageOnly As Boolean, validate As Boolean)

        PerformPageFunction(startPage, onePageOnly, Localizer.Str("Placing Notes"), True,
            Function(idPage As Page) As Boolean
                Dim column As ClsDGPage.DGCols

                ' The active column comes from the current selection.
                column = m_DGPage.DetermineActiveColFromSelection()

                ' With no column selected, both columns are processed.
                If column = ClsDGPage.DGCols.DGNone Then
                    PlaceNotesInColumn(ClsDGPage.DGCols.DGPrimary, validate)
                    column = ClsDGPage.DGCols.DGSecondary
                End If
                PlaceNotesInColumn(column, validate)

                m_DGPage.AdjustGutterRule(True)

                Return True
            End Function)
    End Sub

    Private Sub PlaceNotesInColumn(col As ClsDGPage.DGCols, validate As Boolean)

        ' The active column must be set first, because every call below acts on it.
        m_DGPage.SetActiveColumn(col)
        m_DGPage.PlaceNotesActiveCol()

        ' A zero-height note frame is given its maximum height.
        If m_DGPage.ActiveColNoteFrameIsZeroHeight Then
            m_DGPage.ActiveColSetMaxNoteFrameHeight()
        End If

        ' With validate on, the active column's notes are validated after placement.
        If validate Then
            ' Now if there are translator notes added after the explicit notes, set those
            ' anchors at this point.
            m_DGPage.ValidateNotesActiveCol(True)
        End If

    End Sub

    ''====================================================================================================
    ''     Name: HarvestFigureInformation
    '' Purpose: Returns string of figure name, grid, and filename for every figure in document
    '' Inputs: none
    '' Outputs: none
    '' Date: 1/14/2022
    '====================================================================================================
    Public Function HarvestFigureInformation() As String Implements Interfaces.IDocInterface.HarvestFigureInformation
        Return m_CommonDoc.HarvestFigureInformation()
    End Function

    ''' <summary>
    ''' Creates NoteFrame only when it does not exist. An existing style keeps its settings.
    ''' </summary>
    Private Sub SetupObjectStyles()
        Dim ObjectStyle1 As ObjectStyle
        Dim objGN As ObjectStyle = Nothing
        Dim margianalOffeset As Double() = New Double(3) {}

        For x = 1 To m_IdDoc.ObjectStyles.Count
            ObjectStyle1 = m_IdDoc.ObjectStyles.IDItem(x)
            Select Case ObjectStyle1.Name
                Case "NoteFrame"
                    objGN = ObjectStyle1
            End Select
        Next

        ' create the object style for the footnotes in the diglot secondary language.  Doesn't require "herit parent
        ' object style" turned on.

        margianalOffeset(1) = UnitUtilities.ConvertUnits(4, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
        margianalOffeset(3) = UnitUtilities.ConvertUnits(4, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)

        ' If the object style doesn't exist, create it.
        If objGN Is Nothing Then
            ' NoteFrame is created only when it is missing.
            ObjectStyle1 = CreateNewObjectStyle("NoteFrame", m_IdDoc)
            IDUtilities.MySetTextWrapType(ObjectStyle1, "idBoundingBoxTextWrap")
            ObjectStyle1.EnableTextWrapAndOthers = True
            ObjectStyle1.TextFramePreferences.TextColumnCount = 1
            ObjectStyle1.TextFramePreferences.VerticalJustification = idVerticalJustification.idBottomAlign
            ObjectStyle1.TextFramePreferences.UseFixedColumnWidth = False
            ' The bottom inset is set only when the preferences do not use the default.
            If Not m_DocPrefsDGPrimary.NoteFrameBottomInsetSpacingDefault Then
                ' Inset order is {top, left, bottom, right}. Only the bottom comes from
                ' preferences.
                ObjectStyle1.TextFramePreferences.InsetSpacing = New Object() {0, 0, m_DocPrefsDGPrimary.NoteFrameBottomInsetSpacing, 0}
            End If
        End If
    End Sub

    ''====================================================================================================
    ''    Name: ValidatePages
    '' Purpose: Validate notes starting on page and continue until end of chapter
    '' Inputs: If more than one page is validated, startPage is the starting point
    ''         if only one page is validated, that page is startpage
    ''   Note: Validation includes:
    ''           Force note flow amongst frames to correct notes
    ''           Set notes to follow immediately after previous note with no blank lines between
    ''           Rebuild check marks in text (which have been destroyed by user edits)
    '' Outputs: none
    '' Date: 6/17/2015
    '' Modified: 8/25/2015: Move rebuild gutter rule to separate function
    '' Modified: 9/1/2016: Add test if ReLink needed on both primary and secondary.
    '' Modified: 11/18/2021 add parameter onePageOnly
    '' Modified: 12/18/2021 Do not rebuild gutter rule in the validate
    ''====================================================================================================
    Private Function ValidatePages(startPage As Page, onePageOnly As Boolean) As Boolean

        Dim success As Boolean
        success = PerformPageFunction(startPage, onePageOnly, Localizer.Str("Validating note frames"), True,
            Function(idPage As Page) ValidateOnePage(onePageOnly, idPage))
        ' A failed validation beeps once, after the walk stops.
        If Not success Then
            UI.Beep()
        End If
        Return success
    End Function

    Private Function ValidateOnePage(onePageOnly As Boolean, idPage As Page) As Boolean
        ' After one Yes, the global flag makes later pages swap without asking for the rest of the
        ' run. No leaves the page as it is, and Cancel ends the walk.
        If m_DGPage.ColsAreSwapped Then
            If PAGlobal.FixSwappedDiglotColumns Then
                m_DGPage.SwapLRPageColPositions(True)
            Else
                ' The user chooses Yes to swap, No to leave the page, or Cancel to stop.
                Dim result As DialogResult = MessageBox.Show(Localizer.Str("This page has swapped its left or right position causing the columns to appear reversed. Would you like Publishing Assistant to fix this problem for you? "),
                                                             Localizer.Str("Publishing Assistant"), MessageBoxButtons.YesNoCancel,
                                                             MessageBoxIcon.Question)
                If result = DialogResult.Cancel Then
                    Return False ' get out of this loop, as dialog was canceled early.
                End If
                If result = DialogResult.Yes Then
                    ' fixes for every time in this Publishing Assistant run.
                    PAGlobal.FixSwappedDiglotColumns = True
                    m_DGPage.SwapLRPageColPositions(True)
                End If
            End If
        End If

        ' Validate to make sure the notes doesn't have problems on every page.
        If Not ValidateOverflows(m_DGPage) Then
            ' A page whose primary text overflows with no next frame stops the walk.
            Return False
        End If
        ' The note result is returned only after the gutter and header steps have run.
        Dim ValidateNotesActiveColResult As Boolean = m_DGPage.ValidatePage(True, False)

        ' only rebuild the gutter rule for just one page.  If more than one page is being validated
        ' a separate function will be used to handle it.
        m_DGPage.AdjustGutterRule(onePageOnly AndAlso PAGlobal.AppSettings.UpdateGutterRuleOnValidate)
        ' Gutter and header rebuilding here apply only to a single-page validation.
        If onePageOnly AndAlso PAGlobal.AppSettings.UpdateHeaderOnValidate Then
            m_DGPage.UpdateHeaderFooter()
        End If

        ' A header or footer mismatch stops the walk at this page.
        If PAGlobal.AppSettings.ValidateHeadersWithPage Then
            Dim localizedMsg As String = ""
            If Not m_DGPage.ValidateHeaderFooter(localizedMsg) Then
                MessageBox.Show(String.Format(Localizer.Str("Header and/or footer information or location is incorrect on page {0}."), idPage.Name) &
                                localizedMsg, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
        End If

        ValidateOnePage = ValidateNotesActiveColResult
    End Function

    ''====================================================================================================
    ''    Name: RebuildGutterRules
    '' Purpose: Delete all the gutter rules, then laying down new gutter rules on every page in chapter
    ''  Inputs: If more than one page processed, startPage is the starting point
    ''          if only one page is validated, that page is startpage
    '' Outputs: none
    '' Date: 8/25/2015
    ''====================================================================================================
    Private Function RebuildGutterRules(startPage As Page, onePageOnly As Boolean) As Boolean
        ' Rebuild the gutter rule based on the action passed
        Return PerformPageFunction(startPage, onePageOnly, Localizer.Str("Rebuilding Gutter Rules"), True,
        Function(idPage As Page) As Boolean
            m_DGPage.AdjustGutterRule(True)
            Return True
        End Function)
    End Function

    Public Sub RebuildMarginalVerses(startPage As Page, onePageOnly As Boolean) Implements Interfaces.IDocInterface.RebuildMarginalVerses
        m_CommonDoc.RebuildMarginalVerses(startPage, onePageOnly)
    End Sub

    ''' <summary>
    ''' Header and footer are updated first, then the gutter rule with False.
    ''' </summary>
    Private Function UpdateHeaders(startPage As Page, onePageOnly As Boolean, withProgressBar As Boolean) As Boolean

        Return PerformPageFunction(startPage, onePageOnly, Localizer.Str("Updating Headers"), withProgressBar,
            Function(idPage As Page) As Boolean
                m_DGPage.UpdateHeaderFooter()
                m_DGPage.AdjustGutterRule(False)
                Return True
            End Function)
    End Function

    Public Sub ShowLibraryManager() Implements Interfaces.IDocInterface.ShowLibraryManager
        ' Diglots have no library, so this always throws.
        Throw New System.NotImplementedException("Invalid library request for a diglot.")
    End Sub

    ''' <summary>
    ''' Notes are cached per column. Without appending, a non-empty cache is returned without
    ''' reading the file, and an empty one is reloaded. Appending always rereads and merges.
    ''' </summary>
    Private Function GetExternalNotes(docName As String, appendToCollection As Boolean, activeCol As ClsDGPage.DGCols) As Dictionary(Of String, String)
        Dim filename As String, contents As String, NoteStrings() As String

        ' The primary notes file is found under ImportPath, named as Create Documents writes it (docName_notes.txt).
        If activeCol = ClsDGPage.DGCols.DGPrimary Then
            filename = IO.Path.Combine(m_JobPrimary.ImportPath, docName & "_notes.txt")
            If Not m_ExternalNotesDGPrimary Is Nothing AndAlso Not appendToCollection Then
                If m_ExternalNotesDGPrimary.Any() Then
                    Return m_ExternalNotesDGPrimary
                End If
            End If
        Else
            ' The secondary notes file is found under ImportPathDiglot, of the same name.
            filename = IO.Path.Combine(m_JobPrimary.ImportPathDiglot, docName & "_notes.txt")
            If Not m_ExternalNotesDGSecondary Is Nothing AndAlso Not appendToCollection Then
                If m_ExternalNotesDGSecondary.Any() Then
                    Return m_ExternalNotesDGSecondary
                End If
            End If
        End If

        ' The notes file is read as UTF-16.
        contents = IO.File.ReadAllText(filename, System.Text.Encoding.Unicode)
        ' The file is UTF-16 text with one note per CRLF-separated line.
        NoteStrings = Split(contents, vbCrLf)

        ' When appending, notes are merged into the existing collection for that column.
        If appendToCollection Then
            ' appending fills existing collection which is returned
            If activeCol = ClsDGPage.DGCols.DGPrimary Then
                m_ExternalNotesDGPrimary = DictionaryUtilities.UnionDictionary(m_ExternalNotesDGPrimary, DictionaryUtilities.NoteArrayToDictionary(NoteStrings, docName))
            Else
                m_ExternalNotesDGSecondary = DictionaryUtilities.UnionDictionary(m_ExternalNotesDGSecondary, DictionaryUtilities.NoteArrayToDictionary(NoteStrings, docName))
            End If
        Else
            ' directly into module dictionary
            If activeCol = ClsDGPage.DGCols.DGPrimary Then
                m_ExternalNotesDGPrimary = DictionaryUtilities.NoteArrayToDictionary(NoteStrings, docName)
            Else
                m_ExternalNotesDGSecondary = DictionaryUtilities.NoteArrayToDictionary(NoteStrings, docName)
            End If
        End If

        If activeCol = ClsDGPage.DGCols.DGPrimary Then
            Return m_ExternalNotesDGPrimary
        Else
            Return m_ExternalNotesDGSecondary
        End If
    End Function

    ''' <summary>
    ''' Returns the page's "body" frame. If there is none, it first tries to move the previous
    ''' frame's next threaded frame onto this page, then falls back to overriding the master frame.
    ''' Baseline settings are applied only to frames obtained this way.
    ''' </summary>
    Private Function CreateDiglotPrimaryFrame(ByVal pg As Page, Optional ByVal previousDiglotPrimaryFrame As IDTextFrame = Nothing) As IDTextFrame

        Dim tf As IDTextFrame = GetFrameByLabel("body", pg, False)

        If IsNothing(tf) Then

            ' Sometimes, the text doesn't all fit on one page.  So it is moved to the next page.  We think
            ' that because there is already a body-diglotPrimary frame after the one on this page.
            If Not IsNothing(previousDiglotPrimaryFrame) Then
                If Not IsNothing(previousDiglotPrimaryFrame.NextTextFrame) Then
                    ' This just moves the next frame, BUT, it is placed in the upper left hand corner of the document,
                    ' rather than where it is supposed to be.  This is because IDME IGNORES the margin positions when
                    ' creating the next frame.
                    previousDiglotPrimaryFrame.IDNextTextFrame(False).Move(pg)
                    ' The moved frame is put back on the master frame's bounds.
                    tf = GetFrameByLabel("body", pg, False)

                    ' so move it to its correct position.
                    tf.GeometricBounds = FindMasterPageFrame(pg, "body", m_DocPrefsDGPrimary.RequiresIDME, m_DocPrefsDGPrimary.RTLPageBinding, False).GeometricBounds
                End If
            End If

            ' Nope, need to create it.
            If IsNothing(tf) Then
                ' A frame overridden from the master starts unthreaded, so it is linked to the
                ' previous frame where one is known.
                Dim primaryMasterTextFrame As IDTextFrame = FindMasterPageFrame(pg, "body", m_DocPrefsDGPrimary.RequiresIDME, m_DocPrefsDGPrimary.RTLPageBinding, False)
                tf = primaryMasterTextFrame.IDOverride(pg)
                IDBugFixUtilities.FixOverrideMasterPageItemBug(primaryMasterTextFrame, tf, pg)

                ' Needed for InDesign 2017.1.  For no reason, ID isn't linking the text frames
                ' when we load the secondary primary text.  It has to be using an undocumented path.
                If Not IsNothing(previousDiglotPrimaryFrame) Then
                    tf.PreviousTextFrame = previousDiglotPrimaryFrame
                Else
                    If pg.Name <> m_IdDoc.Pages.IDFirst().Name Then
                        ' try to find the body-diglotPrimary frame on the previous page and then link to it.
                        Dim prevPage As Page = m_IdDoc.Pages.IDPrevious(pg)
                        Dim prevDiglotPrimaryFrame As IDTextFrame = GetFrameByLabel("body", prevPage, False)
                        tf.PreviousTextFrame = prevDiglotPrimaryFrame
                    End If
                End If
            End If
            tf.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset
            tf.TextFramePreferences.MinimumFirstBaselineOffset = m_FirstBaselineOffset_Primary
        End If

        Return tf
    End Function

    ''' <summary>
    ''' Same as the primary case, without the move step. An existing frame is returned unchanged.
    ''' </summary>
    Private Function CreateDiglotSecondaryFrame(pg As Page, Optional previousDiglotSecondaryFrame As IDTextFrame = Nothing) As IDTextFrame

        Dim secondaryBodyFrame As IDTextFrame = GetFrameByLabel("body_DiglotSecondaryText", pg, True)

        ' Nope, need to create it.
        If IsNothing(secondaryBodyFrame) Then

            Dim secondaryMasterDiglotPrimaryFrame As IDTextFrame = FindMasterPageFrame(pg, "body_DiglotSecondaryText", m_DocPrefsDGPrimary.RequiresIDME,
                                                                                       m_DocPrefsDGPrimary.RTLPageBinding, False)
            secondaryBodyFrame = secondaryMasterDiglotPrimaryFrame.IDOverride(pg)
            IDBugFixUtilities.FixOverrideMasterPageItemBug(secondaryMasterDiglotPrimaryFrame, secondaryBodyFrame, pg)

            ' Needed for InDesign 2017.1.  For no reason, ID isn't linking the text frames
            ' when we load the secondary primary text.  It has to be using an undocumented path.
            If Not IsNothing(previousDiglotSecondaryFrame) Then
                secondaryBodyFrame.PreviousTextFrame = previousDiglotSecondaryFrame
            Else
                If pg.Name <> m_IdDoc.Pages.IDFirst().Name Then
                    Dim prevPage As Page = m_IdDoc.Pages.IDPrevious(pg)
                    Dim prevdiglotPrimaryFrame As IDTextFrame = GetFrameByLabel("body_DiglotSecondaryText", prevPage, True)
                    secondaryBodyFrame.PreviousTextFrame = prevdiglotPrimaryFrame
                End If
            End If
            secondaryBodyFrame.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset
            secondaryBodyFrame.TextFramePreferences.MinimumFirstBaselineOffset = m_FirstBaselineOffset_Secondary
        End If

        Return secondaryBodyFrame
    End Function

    ''' <summary>
    ''' Computed once per document object. The value is cached while it is non-zero. Offset =
    ''' leading of the header style in document units, and height = offset + 1 pt; for example, 12
    ''' pt leading gives 13 pt. For a header source other than these three, both stay 0.
    ''' </summary>
    Private Sub CalcHeaderFrameHeight()
        If m_HeaderFrameheight = 0.0 Then
            Dim paraStylePrimary As ParagraphStyle = m_IdDoc.ParagraphStyles.IDItem("head")
            Dim paraStyleSecondary As ParagraphStyle
            ' head_Diglot is required even when only head is used. Its absence aborts with an
            ' InvalidPADataException.
            Try
                paraStyleSecondary = m_IdDoc.ParagraphStyles.IDItem("head_Diglot")
            Catch ex As Runtime.InteropServices.COMException
                Throw New InvalidPADataException(
                    "This operation is being aborted because the style named ""head_Diglot"" is missing.  Does your your finalChanges have a problem?",
                    Localizer.Str(
                        "This operation is being aborted because the style named ""head_Diglot"" is missing.  Does your your finalChanges have a problem?"))
            End Try
            ' With the primary source, the header height follows the primary "head" leading.
            If m_DocPrefsDGPrimary.DiglotRunningHeaderSource = DiglotRunningHeaderSources.PrimaryText Then
                m_HeaderFirstBaselineOffset = UnitUtilities.ConvertUnits(IDUtilities.ParaLeading(paraStylePrimary), MeasuringUnits.MuPoints,
                                                                         MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                m_HeaderFrameheight = m_HeaderFirstBaselineOffset + UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits,
                                                                                               2, m_IdDoc)
            ElseIf m_DocPrefsDGPrimary.DiglotRunningHeaderSource = DiglotRunningHeaderSources.SecondaryText Then
                m_HeaderFirstBaselineOffset = UnitUtilities.ConvertUnits(IDUtilities.ParaLeading(paraStyleSecondary), MeasuringUnits.MuPoints,
                                                                         MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                m_HeaderFrameheight = m_HeaderFirstBaselineOffset + UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits,
                                                                                               2, m_IdDoc)
            ElseIf m_DocPrefsDGPrimary.DiglotRunningHeaderSource = DiglotRunningHeaderSources.TextInPageOutsideColumn Then
                ' The larger of the two header leadings decides the header height.
                m_HeaderFirstBaselineOffset = UnitUtilities.ConvertUnits(
                    If(IDUtilities.ParaLeading(paraStylePrimary) > IDUtilities.ParaLeading(paraStyleSecondary),
                       IDUtilities.ParaLeading(paraStylePrimary), IDUtilities.ParaLeading(paraStyleSecondary)), MeasuringUnits.MuPoints,
                       MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                m_HeaderFrameheight = m_HeaderFirstBaselineOffset + UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits,
                                                                                               2, m_IdDoc)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the page's existing header frame if there is one. Otherwise it builds a new one
    ''' sitting just above the top margin.
    ''' </summary>
    Private Function CreateHeaderFrame(pg As Page) As IDTextFrame
        Dim headerFrame As IDTextFrame
        Dim Bounds As Double()

        headerFrame = GetFrameByLabel("headerRef", pg, True)
        If Not IsNothing(headerFrame) Then
            Return headerFrame
        End If

        headerFrame = pg.TextFrames.IDAdd()
        SetStoryDirection(headerFrame, m_DocPrefsDGPrimary)

        Bounds = Module1.DoubleArray(headerFrame.GeometricBounds)

        CalcHeaderFrameHeight()

        ' Top = page top + top margin - header height - space below. For example, 0 + 54 - 13 - 6
        ' = 35, with the bottom at 48, leaving 6 clear of the margin.
        Bounds(0) = pg.IDBounds()(0) + m_DocPrefsDGPrimary.TopMargin - m_HeaderFrameheight - m_DocPrefsDGPrimary.HeaderSpaceBelow
        ' The header's bottom edge is its top plus the computed height.
        Bounds(2) = Bounds(0) + m_HeaderFrameheight
        headerFrame.TextFramePreferences.VerticalJustification = idVerticalJustification.idTopAlign
        IDUtilities.MySetTextWrapType(headerFrame, "idNone")
        ' Left and right edges follow the page margins, adjusted for right-to-left binding.
        AdjustGbLeftRightMargins(pg, Bounds, (m_DocPrefsDGPrimary.RequiresIDME AndAlso m_DocPrefsDGPrimary.RTLPageBinding))
        headerFrame.TextFramePreferences.MinimumFirstBaselineOffset = m_HeaderFirstBaselineOffset
        headerFrame.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset
        headerFrame.GeometricBounds = Bounds

        ' The label carries the page name, for example "headerRef12".
        headerFrame.Label = "headerRef" & pg.Name

        headerFrame.TextFramePreferences.TextColumnCount = 1
        ApplyObjectStyleToObject(m_IdDoc, headerFrame, "ReferenceHeaderFrame", False, False, False)

        ' The larger-leading source still uses the primary "head" style.
        If m_DocPrefsDGPrimary.DiglotRunningHeaderSource = DiglotRunningHeaderSources.SecondaryText Then
            headerFrame.ParentStory.AppliedParagraphStyle = m_IdDoc.ParagraphStyles.Item("head_Diglot")
        Else
            headerFrame.ParentStory.AppliedParagraphStyle = m_IdDoc.ParagraphStyles.Item("head")
        End If

        CreateHeaderFrame = headerFrame
    End Function

    ''' <summary>
    ''' Returns an existing footer frame, or builds one in one of three positions: below the bottom
    ''' margin when the footer has content, on the margin for a special first page, or as a
    ''' near-empty strip.
    ''' </summary>
    Private Function CreateFooterFrame(pg As Page) As IDTextFrame
        Dim firstPage As Boolean
        Dim footerFrame As IDTextFrame
        Dim Bounds As Double()
        Dim Leading As Double = Nothing
        Dim paraStyleScripture As ParagraphStyle
        Dim textWrapOffset As Double() = Nothing

        footerFrame = GetFrameByLabel("footer", pg, True)
        If Not IsNothing(footerFrame) Then
            Return footerFrame
        End If
        ' For scripture books a later page also counts as a first page. This applies when its
        ' "intro" frame starts at the top margin, within one body line, and continues from an
        ' earlier frame.
        If pg.Name = m_CommonDoc.IdDoc.Pages.IDFirst().Name Then
            firstPage = True
        Else
            ' Fix for PA-878.  Ignore first page for picture books. Draw directly on top of picture rectangle if there is one.
            ' I don't like the fact that this goes through all this work for the first page of all books, but this is what
            ' we have to do as we are not passing information about which page we are processing through this entire process.
            If PAUtilities.DocIsScriptureBook(m_CommonDoc.DocName) Then
                Dim FrameIntro As IDTextFrame = GetFrameByLabel("intro", pg, True)
                If Not IsNothing(FrameIntro) Then
                    firstPage = MathUtilities.DoubleEquals(FrameIntro.IDGeometricBounds(0),
                                                                       pg.MarginPreferences.IDTop(), m_CommonDoc.DocPrefs.BodyLineSize) AndAlso Not (IsNothing(FrameIntro.PreviousTextFrame))
                    If PtxUtils.ErrorUtils.IsFirstTime() Then
                        Trace.Fail("clsDGDocument 820")
                    End If
                Else
                    firstPage = False
                End If
            Else
                firstPage = False
            End If
        End If

        footerFrame = pg.TextFrames.IDAdd()
        SetStoryDirection(footerFrame, m_DocPrefsDGPrimary)
        ' A secondary page-number source requires the foot_Diglot style and throws without it.
        If m_DocPrefsDGPrimary.DiglotPgNumSource = DiglotRunningHeaderSources.SecondaryText Then
            paraStyleScripture = IDUtilities.IDItemOrNothing(m_IdDoc.ParagraphStyles, "foot_Diglot")
            If IsNothing(paraStyleScripture) Then
                Throw New InvalidPADataException(
                    "Your diglot text is missing the ""foot"" style. Create it again with a current version of Publishing Assistant.",
                    Localizer.Str("Your diglot text is missing the ""foot"" style. Create it again with a current version of Publishing Assistant."))
            End If
        Else
            ' A job without footers has no "foot" style yet: it is made as the program's footer frames make it
            paraStyleScripture = IDUtilities.EnsureParagraphStyleExists("foot", m_IdDoc, "head")
        End If

        ' The footer's leading in document units sets its height.
        Leading = UnitUtilities.ConvertUnits(IDUtilities.ParaLeading(paraStyleScripture), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)

        Bounds = Module1.DoubleArray(footerFrame.GeometricBounds)
        CalcHeaderFrameHeight()
        ' A footer with content sits below the bottom margin.
        If m_DocPrefsDGPrimary.FooterNotEmpty Then
            ' For example, with page bottom 792, bottom margin 54, leading 12 and space 6, the
            ' bottom is 792-54+18 = 756 and the top is 756-12-1 = 743.
            Bounds(2) = pg.IDBounds()(2) - m_DocPrefsDGPrimary.BottomMargin + (Leading + m_DocPrefsDGPrimary.HeaderSpaceBelow)
            Bounds(0) = Bounds(2) - Leading - UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
            If m_DocPrefsDGPrimary.CJKLayout <> 0 Then
                ' In CJK (Chinese, Japanese, Korean), it is overriden on the master pages.
                ' We must set it vertical to Horizontal, so when flowing into the text frame,
                ' every thing normalized to horizontal.
                IDO.SetStoryOrientation(footerFrame.ParentStory.StoryPreferences, idHorizontalOrVertical.idHorizontal)
            End If
            ' When Place command is used this is turned into vertical, which messes the layout
            ' because "Force Width" is used. This value is read in UpdateFooterFrame to reset
            ' the value back to vertical.
            footerFrame.TextFramePreferences.VerticalJustification = idVerticalJustification.idTopAlign
            ' The frame gets content only when the preferences ask for a page number.
            If m_DocPrefsDGPrimary.FooterContainsPageNumber Then
                footerFrame.Contents = ChrW(24)
            End If
        Else
            ' The special first-page footer sits on the bottom margin, one header height tall,
            ' bottom aligned.
            If firstPage AndAlso m_DocPrefsDGPrimary.NeedSpecialFirstPageFooterPageNumbers Then
                Bounds(2) = pg.IDBounds()(2) - m_DocPrefsDGPrimary.BottomMargin
                Bounds(0) = Bounds(2) - m_HeaderFrameheight
                ' In CStylesBook, the footer is place during insert reference number. This requires the top margin to be adjusted
                footerFrame.TextFramePreferences.VerticalJustification = idVerticalJustification.idBottomAlign
                textWrapOffset = IDUtilities.MyTextWrapOffset(footerFrame.TextWrapPreferences.TextWrapOffset)
                ' The top wrap offset is half the header spacing, for example 6 gives 3. It is
                ' applied after the bounds below.
                textWrapOffset(0) = m_DocPrefsDGPrimary.HeaderSpaceBelow / 2
            Else
                ' A 0.1 pt leading gives a strip 1.1 pt high whose bottom is 5 x 1.1 = 5.5 pt
                ' below the bottom margin. For example, 792-54+5.5 = 743.5, with the top at 742.4.
                Leading = UnitUtilities.ConvertUnits(0.1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_CommonDoc.IdDoc)
                Bounds(2) = pg.IDBounds()(2) - m_CommonDoc.DocPrefs.BottomMargin +
                                           (5 * (Leading + UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)))
                Bounds(0) = Bounds(2) - Leading - UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints,
                                                                                                        MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
            End If
        End If

        ' Bounding-box wrap, and sent behind the body frames.
        IDUtilities.MySetTextWrapType(footerFrame, "idBoundingBoxTextWrap")   ' InDesign.idTextWrapType.idBoundingBoxTextWrap
        footerFrame.SendToBack()

        'adjust the columns positions with 
        AdjustGbLeftRightMargins(pg, Bounds, (m_DocPrefsDGPrimary.RequiresIDME AndAlso m_DocPrefsDGPrimary.RTLPageBinding))
        footerFrame.TextFramePreferences.MinimumFirstBaselineOffset = m_HeaderFirstBaselineOffset
        footerFrame.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset
        ' Bounds are applied after the left and right edges are adjusted and the baseline is set.
        footerFrame.GeometricBounds = Bounds
        If Not IsNothing(textWrapOffset) Then
            footerFrame.TextWrapPreferences.TextWrapOffset = textWrapOffset
        End If
        ' The label carries the page name so each page's footer can be found.
        footerFrame.Label = "footer" & pg.Name

        footerFrame.TextFramePreferences.TextColumnCount = 1
        ApplyObjectStyleToObject(m_IdDoc, footerFrame, "ReferenceHeaderFrame", False, False, False)
        footerFrame.ParentStory.AppliedParagraphStyle = paraStyleScripture

        CreateFooterFrame = footerFrame
    End Function

    ''' <summary>
    ''' Creates only the note frames whose ByRef argument is Nothing and hands the new frames back.
    ''' It requires both body frames on the page, because their left and right edges are copied.
    ''' </summary>
    Private Sub CreateNoteFrames(pg As Page, Optional ByRef tfPrimary As IDTextFrame = Nothing, Optional ByRef tfSecondary As IDTextFrame = Nothing)
        Dim newTextFrame As IDTextFrame
        Dim bounds As Double()
        Dim bodyFrame As IDTextFrame
        Dim rtlPageOffset As Double = 0.0

        ' With right-to-left binding on script versions below 4, right-hand pages are offset by
        ' the page's own left edge.
        If m_DocPrefsDGPrimary.RequiresIDME AndAlso m_DocPrefsDGPrimary.RTLPageBinding AndAlso (CInt(IDUtilities.IDScriptVersion) < 4) Then
            ' For Adobe InDesign CC2015.0 and below (ScriptVersion < 4007141) add right tab page start.
            ' Can be removed when CC 2015.0 is deprecated (needs to be removed in FixForTextFramesOnPageBug also).
            If pg.Side = idPageSideOptions.idRightHand Then
                rtlPageOffset = pg.IDBounds()(1)
            End If
        End If

        ' The primary note frame is created only when it is missing.
        If tfPrimary Is Nothing Then
            newTextFrame = pg.TextFrames.IDAdd()
            SetStoryDirection(newTextFrame, m_DocPrefsDGPrimary)
            bounds = newTextFrame.IDGeometricBounds()
            ' Starts as a hairline strip just below the bottom margin: top = page bottom - margin
            ' + 0.1 pica, height 0.001 pica. For example, 792-54+1.2 = 739.2, 0.012 pt high.
            bounds(0) = pg.IDBounds()(2) - pg.MarginPreferences.IDBottom() +
                        UnitUtilities.ConvertUnits(0.1, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
            bounds(2) = bounds(0) + UnitUtilities.ConvertUnits(0.001, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
            bodyFrame = GetFrameByLabel("body", pg, False)
            ' Left and right edges come from the primary body frame on this page.
            bounds(1) = rtlPageOffset + bodyFrame.IDGeometricBounds(1)
            bounds(3) = rtlPageOffset + bodyFrame.IDGeometricBounds(3)
            newTextFrame.GeometricBounds = bounds
            ' A zero minimum offset lets note text start at the frame's top edge.
            newTextFrame.TextFramePreferences.MinimumFirstBaselineOffset = 0    ' can start at the very edge of page
            ' The label carries the page name so each page's note frame can be found.
            newTextFrame.Label = "noteDGPrimary" & pg.Name
            ApplyObjectStyleToObject(m_IdDoc, newTextFrame, "NoteFrame", True, False, False)
            newTextFrame.SendToBack()

            SetupOMA(newTextFrame, m_DocPrefsDGPrimary, m_IdDoc)

            tfPrimary = newTextFrame
        End If

        ' The secondary note frame is created only when it is missing.
        If tfSecondary Is Nothing Then
            newTextFrame = pg.TextFrames.IDAdd()
            SetStoryDirection(newTextFrame, m_DocPrefsDGSecondary)
            bounds = newTextFrame.IDGeometricBounds()
            bounds(0) = pg.IDBounds()(2) - pg.MarginPreferences.IDBottom() +
                        UnitUtilities.ConvertUnits(0.1, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
            bounds(2) = bounds(0) + UnitUtilities.ConvertUnits(0.001, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
            bodyFrame = GetFrameByLabel("body_DiglotSecondaryText", pg, True)
            ' Left and right edges come from the secondary body frame on this page.
            bounds(1) = rtlPageOffset + bodyFrame.IDGeometricBounds(1)
            bounds(3) = rtlPageOffset + bodyFrame.IDGeometricBounds(3)
            newTextFrame.GeometricBounds = bounds
            newTextFrame.TextFramePreferences.MinimumFirstBaselineOffset = 0    ' can start at the very edge of page
            ' The label carries the page name so each page's note frame can be found.
            newTextFrame.Label = "noteDGSecondary" & pg.Name
            ApplyObjectStyleToObject(m_IdDoc, newTextFrame, "NoteFrame", True, False, False)
            newTextFrame.SendToBack()

            SetupOMA(newTextFrame, m_DocPrefsDGSecondary, m_IdDoc)

            tfSecondary = newTextFrame
        End If
    End Sub

    ''' <summary>
    ''' Must run before styles are loaded and before the master pages are built. The master-page
    ''' code reads m_FirstBaselineOffset_Primary and m_FirstBaselineOffset_Secondary, which are set
    ''' here from the two body line sizes.
    ''' </summary>
    Private Sub SetupDocumentPreferences()
        With m_IdDoc.ViewPreferences
            ' By default InDesign sets the ruler to show inches.  We want units to be points.
            ' So, rather that changing this one by one, we just set the
            ' preferences and it updates both.  This assumes that the team
            ' doesn't wish to use the ruler.
            .RulerOrigin = 1380143215 'InDesign.idRulerOrigin.idPageOrigin
        End With

        ' Some scripts flow horizontal, some vertical.
        If m_DocPrefsDGPrimary.CJKLayout <> 0 Then
            ' CJK layouts set the story orientation and run the column direction across it.
            IDO.SetStoryOrientation(m_IdDoc.StoryPreferences, m_DocPrefsDGPrimary.CJKLayout)
            m_IdDoc.CJKGridPreferences.ShowAllLayoutGrids = False
            If m_DocPrefsDGPrimary.CJKLayout = idHorizontalOrVertical.idHorizontal Then
                m_IdDoc.MarginPreferences.ColumnDirection = idHorizontalOrVertical.idVertical
            Else
                m_IdDoc.MarginPreferences.ColumnDirection = idHorizontalOrVertical.idHorizontal
            End If
            ' in the absence of anything better, default to left to right for document binding direction.
            m_IdDoc.DocumentPreferences.PageBinding = idPageBindingOptions.idLeftToRightBinding
        End If

        ' If IDME is required, check that page binding is correct.
        If m_DocPrefsDGPrimary.RequiresIDME Then
            If Not m_DocPrefsDGPrimary.RTLPageBinding AndAlso CInt(PAGlobal.IDVersion.IDRelease) < 3 Then
                MsgBox(Localizer.Str("This version of InDesign requires that you manually set the page binding to Left to Right") & vbCrLf &
                       Localizer.Str("1. Click on InDesign's File Menu") & vbCrLf &
                       Localizer.Str("2. Click on Document Setup...") & vbCrLf &
                       Localizer.Str("3. Click on left Binding icon to set Left to Right") & vbCrLf &
                       Localizer.Str("4. Click on OK button to close the Document Setup dialog") & vbCrLf &
                       Localizer.Str("5. Finally Click on Yes button on this dialog to continue"), MsgBoxStyle.YesNo)
            End If
        End If

        ' These are application-wide tagged-text import preferences, not document ones. They
        ' affect every later placement, including the two stories placed in PlaceFiles.
        With PAGlobal.IDApp.TaggedTextImportPreferences
            .StyleConflict = idStyleConflict.idTagFileDefinition
            .StyleConflict = 1413903460  'idTagFileDefinition
            .UseTypographersQuotes = False
            .RemoveTextFormatting = False
        End With

        With m_IdDoc.DocumentPreferences
            .PageOrientation = idPageOrientation.idPortrait
            .PageHeight = m_DocPrefsDGPrimary.PageHeight
            .PageWidth = m_DocPrefsDGPrimary.PageWidth
            .FacingPages = True
            ' The document starts with one page. Pages are added while text is flowed.
            .PagesPerDocument = 1
            ' PageBinding is set only when the script version is above 3.
            If CInt(IDUtilities.IDScriptVersion) > 3 Then  'CS3
                If m_DocPrefsDGPrimary.RTLPageBinding Then
                    .PageBinding = idPageBindingOptions.idRightToLeftBinding
                Else
                    .PageBinding = idPageBindingOptions.idLeftToRightBinding
                End If
            End If
        End With

        ' CC 2015.3 fix for PA-958: Automatic page number fixes in CC 2015.2 messed up DG book column layouts.
        '     Same fix put into CStylesSBForm.LS_EnableLayoutAdjustment(Nothing, Nothing)
        If CInt(IDUtilities.IDScriptVersion) < 12 Then
            IDO.SetEnableLayoutAdjustment(m_IdDoc, True)
        End If

        ' HighlightCustomSpacing is switched on in every case except two. It stays off when the
        ' primary job's ppNRComposer starts with "Adobe World". It also stays off when the
        ' secondary job's composer does and the release is below 4. A missing JobSpecs counts as
        ' not using that composer.
        If (m_JobPrimary.JobSpecs Is Nothing OrElse Not m_JobPrimary.JobSpecs.GetValue("ppNRComposer").StartsWith("Adobe World")) AndAlso
           ((m_JobSecondary.JobSpecs Is Nothing OrElse Not m_JobSecondary.JobSpecs.GetValue("ppNRComposer").StartsWith("Adobe World")) OrElse
           CInt(PAGlobal.IDVersion.IDRelease) >= 4) Then
            ' Use a specific line spacing fix in CC 2019 unless specified that the para composer setting is world composer
            m_IdDoc.TextPreferences.HighlightCustomSpacing = True
        End If

        With m_IdDoc.TextDefaults
            .AppliedFont = AdobeFont(PAGlobal.IDApp, m_DocPrefsDGPrimary.DefaultFontName)
            ' The default font size is stored in document units and converted to points.
            .PointSize = UnitUtilities.ConvertUnits(m_DocPrefsDGPrimary.DefaultFontSize, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, 2, m_IdDoc)
        End With

        With m_IdDoc.MarginPreferences
            .ColumnGutter = m_DocPrefsDGPrimary.ColumnGutter
            .ColumnCount = 1
            .Bottom = m_DocPrefsDGPrimary.BottomMargin
            .Left = m_DocPrefsDGPrimary.InsideMargin
            .Right = m_DocPrefsDGPrimary.OutsideMargin
            .Top = m_DocPrefsDGPrimary.TopMargin
        End With

        ' Setup the baseline grid.
        If (m_DocPrefsDGPrimary.BodyLineSize >= m_DocPrefsDGSecondary.BodyLineSize AndAlso
            m_DocPrefsDGPrimary.BodyLineSize / m_DocPrefsDGSecondary.BodyLineSize <= 1.1) OrElse
            (m_DocPrefsDGPrimary.BodyLineSize < m_DocPrefsDGSecondary.BodyLineSize AndAlso
            m_DocPrefsDGSecondary.BodyLineSize / m_DocPrefsDGPrimary.BodyLineSize <= 1.1) Then
            ' the two primary and secondary line sizes are within 10%
            m_FirstBaselineOffset_Primary = 0
            m_FirstBaselineOffset_Secondary = 0

            ' Both line sizes are within 10% of each other, so neither column needs a minimum
            ' first-baseline offset. For example, 12 and 13 gives 13/12 = 1.08, which is at most
            ' 1.1. The grid then follows the primary line size.
            m_IdDoc.GridPreferences.BaselineStart = m_DocPrefsDGPrimary.TopMargin + m_DocPrefsDGPrimary.BodyLineSize
            m_IdDoc.GridPreferences.BaselineDivision = m_DocPrefsDGPrimary.BodyLineSize
        ElseIf m_DocPrefsDGPrimary.BodyLineSize > m_DocPrefsDGSecondary.BodyLineSize Then
            ' The primary lines are taller by more than 10%. Giving the secondary column a minimum
            ' first-baseline offset of the primary line size puts its first baseline as deep as
            ' the primary's first line, so both columns start on the same baseline.
            m_FirstBaselineOffset_Primary = 0
            m_FirstBaselineOffset_Secondary = m_DocPrefsDGPrimary.BodyLineSize

            m_IdDoc.GridPreferences.BaselineStart = m_DocPrefsDGPrimary.TopMargin + m_DocPrefsDGPrimary.BodyLineSize
            m_IdDoc.GridPreferences.BaselineDivision = m_DocPrefsDGPrimary.BodyLineSize
        ElseIf m_DocPrefsDGPrimary.BodyLineSize < m_DocPrefsDGSecondary.BodyLineSize Then
            ' Mirror of the case above. For example, primary 12 and secondary 14 gives 14/12 =
            ' 1.17. The primary frame gets a minimum offset of 14, and the grid starts at top
            ' margin + 14 with 14-unit divisions.
            m_FirstBaselineOffset_Primary = m_DocPrefsDGSecondary.BodyLineSize
            m_FirstBaselineOffset_Secondary = 0

            m_IdDoc.GridPreferences.BaselineStart = m_DocPrefsDGPrimary.TopMargin + m_DocPrefsDGSecondary.BodyLineSize
            m_IdDoc.GridPreferences.BaselineDivision = m_DocPrefsDGSecondary.BodyLineSize
        End If

        With m_IdDoc.TextFramePreferences
            ' Needed for InDesign 2017.1 Baseline Grid fix. First Baseline setting was changed to Leading for everything but asian documents by default.
            ' so first baseline offset is set to leading.  But this needs to be reset
            ' for asian documents when we need it.
            .FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset
            .MinimumFirstBaselineOffset = m_FirstBaselineOffset_Primary 'just in case somebody touches it.
        End With


        ' Placed text must be embedded rather than linked. PlaceFiles deletes and rewrites the
        ' source .txt files each time a document is created.
        If m_IdDoc.TextPreferences.LinkTextFilesWhenImporting Then
            m_IdDoc.TextPreferences.LinkTextFilesWhenImporting = False
        End If

        ' Applies only when the breaking-change flag is set and the script version is at least 16.
        If m_DocPrefsDGPrimary.BreakingChangeValue(BreakingChangesEnum.Honour2023Indents) AndAlso
            CInt(IDUtilities.IDScriptVersion) >= 16 Then
            m_IdDoc.TextPreferences.HonourTextIndentsWithTextWrap = False
        End If

        ' Vertical justification and text-wrap justification are switched together, and abutting
        ' is turned off while justifying.
        If m_DocPrefsDGPrimary.VerticalJustify Then
            ' For the body frames
            m_IdDoc.TextFramePreferences.VerticalJustification = idVerticalJustification.idJustifyAlign
            m_IdDoc.TextFramePreferences.VerticalThreshold = 0    ' no limit (normal is 10%)
            m_IdDoc.TextPreferences.JustifyTextWraps = True
            m_IdDoc.TextPreferences.AbutTextToTextWrap = False
        Else
            ' For the body frames
            m_IdDoc.TextFramePreferences.VerticalJustification = idVerticalJustification.idTopAlign
            m_IdDoc.TextPreferences.JustifyTextWraps = False
            m_IdDoc.TextPreferences.AbutTextToTextWrap = True
        End If
    End Sub

    ''' <summary>
    ''' The first master spread must have exactly two pages, or an exception is thrown. On both
    ''' pages the primary column sits on the physical left and the secondary on the right.
    ''' </summary>
    Private Sub SetupMasterPages()
        Dim mp1 As MasterSpread
        Dim mp As Page
        Dim x As Integer
        Dim tf As TextFrame
        Dim newBounds As Double()

        Dim diglotSecondaryProjectColWidth As Double
        Dim pageOffset As Double
        Dim cp As Double() = Nothing

        mp1 = m_IdDoc.MasterSpreads.IDFirst()
        ' A first master spread without exactly two pages aborts the build.
        If mp1.Pages.Count <> 2 Then
            Throw New InvalidPADataException(
                "The first master spread of this document does not have two pages. You could check ObjectStylesMasterDoc.indd to see if it has a problem.",
                Localizer.Str("The first master spread of this document does not have two pages. You could check ObjectStylesMasterDoc.indd to see if it has a problem."))
        End If
        For x = 1 To 2
            mp = m_IdDoc.MasterSpreads.IDFirst().Pages.IDItem(x)

            ' Clears the page and computes the widths before any frame is added.
            InitMasterPage(mp, x, diglotSecondaryProjectColWidth, cp, False)

            ' Now add the two text Frames
            tf = mp.TextFrames.Add()
            newBounds = tf.IDGeometricBounds()
            newBounds(0) = mp.MarginPreferences.IDTop()
            newBounds(2) = mp.IDBounds()(2) - mp.MarginPreferences.IDBottom()

            ' On the left page the margin's Right value is the outer margin. With the numbers
            ' above, primary = 36..201, secondary = 432-54-165 = 213..378, leaving the 12 gutter
            ' between them.
            If mp.Side = idPageSideOptions.idLeftHand Then
                ' Body on the left hand page.
                newBounds(1) = mp.MarginPreferences.IDRight()

                ' For script versions below 2, cp(1) is held in points, so it is converted back to
                ' document units here.
                If CInt(IDUtilities.IDScriptVersion) < 2 Then
                    newBounds(3) = UnitUtilities.ConvertUnits(cp(1), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 1, m_IdDoc) +
                           m_DocPrefsDGPrimary.OutsideMargin
                Else
                    newBounds(3) = cp(1) + m_DocPrefsDGPrimary.OutsideMargin
                End If
            Else  ' page is right hand or single sided.
                ' On the right page the primary starts at the inner margin, for example 54..219.
                ' The secondary ends at the outer margin, 231..396.
                newBounds(1) = pageOffset + mp.MarginPreferences.IDLeft()

                If CInt(IDUtilities.IDScriptVersion) < 2 Then
                    newBounds(3) = pageOffset + UnitUtilities.ConvertUnits(cp(1), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 1, m_IdDoc) +
                           m_DocPrefsDGPrimary.InsideMargin
                Else
                    newBounds(3) = pageOffset + cp(1) + m_DocPrefsDGPrimary.InsideMargin
                End If
            End If
            ' This label is the one every later lookup of the primary frame uses.
            tf.Label = "body"
            tf.GeometricBounds = newBounds
            tf.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset
            tf.TextFramePreferences.MinimumFirstBaselineOffset = m_FirstBaselineOffset_Primary
            ApplyObjectStyleToObject(m_IdDoc, tf, "BodyFrame", False, False, False)

            tf = mp.TextFrames.Add()
            newBounds = tf.IDGeometricBounds()
            newBounds(0) = mp.MarginPreferences.IDTop()
            newBounds(2) = mp.IDBounds()(2) - mp.MarginPreferences.IDBottom()
            ' The secondary frame is placed against the inner margin on left pages and the outer
            ' margin on right pages.
            If mp.Side = idPageSideOptions.idLeftHand Then
                ' the reference text frame is on the confirmed "Left" hand page
                newBounds(1) = mp.IDBounds()(3) - mp.MarginPreferences.IDLeft() - diglotSecondaryProjectColWidth
                newBounds(3) = mp.IDBounds()(3) - mp.MarginPreferences.IDLeft()
            Else
                newBounds(1) = pageOffset + mp.IDBounds()(3) - mp.IDBounds()(1) - mp.MarginPreferences.IDRight() - diglotSecondaryProjectColWidth
                newBounds(3) = pageOffset + mp.IDBounds()(3) - mp.IDBounds()(1) - mp.MarginPreferences.IDRight()
            End If
            ' This label is the one every later lookup of the secondary frame uses.
            tf.Label = "body_DiglotSecondaryText"
            tf.GeometricBounds = newBounds
            tf.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset
            tf.TextFramePreferences.MinimumFirstBaselineOffset = m_FirstBaselineOffset_Secondary
            ApplyObjectStyleToObject(m_IdDoc, tf, "BodyFrameSecondary", False, False, False)
        Next

        ' Apply the master spread (A-Master) to that page
        m_IdDoc.Pages.IDFirst().AppliedMaster = mp1
    End Sub

    ''' <summary>
    ''' Prepares one master page. It clears old frames, sets margins, works out the secondary column
    ''' width, and returns in cp the primary column width (cp(1)). diglotSecondaryProjectColWidth is
    ''' ByRef, so in mirrored mode page 2 reuses the width computed for page 1.
    ''' </summary>
    Private Sub InitMasterPage(mp As Page, mpPgNum As Integer, ByRef diglotSecondaryProjectColWidth As Double, ByRef cp As Double(), mirroredMasters As Boolean)
        Dim x As Integer
        Dim percent As Double

        ' Walks backwards so deleting a frame does not shift the indexes still to be visited.
        ' Labels are matched by prefix, ignoring case.
        For x = mp.TextFrames.Count To 1 Step -1
            Dim tf As IDTextFrame = mp.TextFrames.IDItem(x)
            ' Kill all the body/omah/pgnum text frames that are left over from the master page.
            If tf.Label.StartsWith("body", StringComparison.OrdinalIgnoreCase) OrElse
                    tf.Label.StartsWith("pgnum", StringComparison.OrdinalIgnoreCase) Then
                tf.Delete()
            End If
        Next

        ' the only other thing we have to mess with at this point is the
        ' margin preferences.  Here we set the same as AutoText starts,
        ' because we will be flowing the text onto it.
        mp.MarginPreferences.ColumnCount = 1

        If m_DocPrefsDGPrimary.CJKLayout <> 0 Then
            mp.MarginPreferences.ColumnDirection = m_DocPrefsDGPrimary.CJKLayout
        End If

        mp.MarginPreferences.Bottom = m_DocPrefsDGPrimary.BottomMargin
        mp.MarginPreferences.Left = m_DocPrefsDGPrimary.InsideMargin
        mp.MarginPreferences.Right = m_DocPrefsDGPrimary.OutsideMargin
        mp.MarginPreferences.Top = m_DocPrefsDGPrimary.TopMargin

        ' override the secondary project width if necessary.
        If (mirroredMasters AndAlso mpPgNum = 1) OrElse Not mirroredMasters Then
            ' A blank value, "0" or any value containing "%" is a share of the live width minus
            ' the gutter. Anything else is read as millimetres.
            If Trim(m_DocPrefsDGPrimary.DiglotSecondaryProjectColWidth) = "0" OrElse Trim(m_DocPrefsDGPrimary.DiglotSecondaryProjectColWidth) = "" OrElse
                InStr(m_DocPrefsDGPrimary.DiglotSecondaryProjectColWidth, "%") > 0 Then
                percent = ParseUtilities.ParseDoublePercent(m_DocPrefsDGPrimary.DiglotSecondaryProjectColWidth)
                ' A parsed share of 0 means an even split. For example, with a 432 width, margins
                ' 54 and 36 and a 12 gutter: (432-54-36-12) x 50% = 165.
                If percent = 0 Then
                    percent = 50
                End If
                ' IDGeometricBounds start with top, left, bottom, right.
                diglotSecondaryProjectColWidth = (mp.IDBounds()(3) - mp.IDBounds()(1) - m_DocPrefsDGPrimary.InsideMargin -
                                               m_DocPrefsDGPrimary.OutsideMargin - m_DocPrefsDGPrimary.ColumnGutter) * (percent / 100.0)
            Else
                ' already must be an absolute number.
                diglotSecondaryProjectColWidth = UnitUtilities.ConvertStringValueToUnits(m_DocPrefsDGPrimary.DiglotSecondaryProjectColWidth,
                                                                                        MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits,
                                                                                        1, m_IdDoc)
            End If
        End If

        ' Setup the column positions
        cp = mp.MarginPreferences.IDColumnsPositions()
        'column 1 is the primary, column 2 is the diglot
        If CInt(IDUtilities.IDScriptVersion) < 2 Then
            cp(1) = UnitUtilities.ConvertUnits(mp.IDBounds()(3) - mp.IDBounds()(1) - m_DocPrefsDGPrimary.InsideMargin -
                                              m_DocPrefsDGPrimary.OutsideMargin - diglotSecondaryProjectColWidth - m_DocPrefsDGPrimary.ColumnGutter,
                                               MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, 1, m_IdDoc)
        Else
            ' Primary width = live width - secondary width - gutter. With the numbers above,
            ' 432-54-36-165-12 = 165.
            cp(1) = mp.IDBounds()(3) - mp.IDBounds()(1) - m_DocPrefsDGPrimary.InsideMargin -
                    m_DocPrefsDGPrimary.OutsideMargin - diglotSecondaryProjectColWidth - m_DocPrefsDGPrimary.ColumnGutter
        End If

        ' Only the non-mirrored layout writes the column positions into the margin preferences.
        If Not mirroredMasters Then
            mp.MarginPreferences.ColumnsPositions = cp
        End If
    End Sub

    ''' <summary>
    ''' Mirrored layout: the primary column is always on the outer edge. The master body frames on
    ''' the two pages are threaded to each other.
    ''' </summary>
    Private Sub SetupMasterPagesMirrored()
        Dim mp1 As MasterSpread
        Dim mp As Page
        Dim x As Integer
        Dim tf As IDTextFrame
        Dim newBounds As Double()
        Dim tfPrevPrimary As IDTextFrame = Nothing
        Dim tfPrevSecondary As IDTextFrame = Nothing

        Dim diglotSecondaryProjectColWidth As Double
        Dim pageOffset As Double
        Dim cp As Double() = Nothing

        mp1 = m_IdDoc.MasterSpreads.IDFirst()
        ' Both pages of the first master spread are built.
        For x = 1 To 2
            mp = m_IdDoc.MasterSpreads.IDFirst().Pages.IDItem(x)

            ' In mirrored mode the width is computed on page 1 only and reused on page 2.
            InitMasterPage(mp, x, diglotSecondaryProjectColWidth, cp, True)

            ' Now add the two text Frames
            tf = mp.TextFrames.IDAdd()
            newBounds = tf.IDGeometricBounds()
            newBounds(0) = mp.MarginPreferences.IDTop()
            newBounds(2) = mp.IDBounds()(2) - mp.MarginPreferences.IDBottom()
            If mp.Side = idPageSideOptions.idLeftHand Then
                ' Body on the left hand page
                newBounds(1) = mp.MarginPreferences.IDRight()
                If CInt(IDUtilities.IDScriptVersion) < 2 Then
                    newBounds(3) = UnitUtilities.ConvertUnits(cp(1), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 1, m_IdDoc) +
                           m_DocPrefsDGPrimary.OutsideMargin
                Else
                    newBounds(3) = cp(1) + m_DocPrefsDGPrimary.OutsideMargin
                End If
            Else  ' page is right hand or single sided.
                ' On the right page the primary is measured from the outer right margin, for
                ' example 396-165 = 231..396. The secondary moves to the inner side at 54..219.
                newBounds(3) = pageOffset + mp.IDBounds()(3) - mp.IDBounds()(1) - mp.MarginPreferences.IDRight()
                If CInt(IDUtilities.IDScriptVersion) < 2 Then
                    newBounds(1) = newBounds(3) - UnitUtilities.ConvertUnits(
                        cp(1), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 1, m_IdDoc)
                Else
                    newBounds(1) = newBounds(3) - cp(1)
                End If
            End If
            tf.Label = "body"
            tf.GeometricBounds = newBounds
            tf.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset
            tf.TextFramePreferences.MinimumFirstBaselineOffset = m_FirstBaselineOffset_Primary
            ApplyObjectStyleToObject(m_IdDoc, tf, "BodyFrame", False, False, False)
            ' Page 1's frames are kept so that page 2's frames can be linked after them.
            If x = 1 Then
                tfPrevPrimary = tf
            Else
                tfPrevPrimary.NextTextFrame = tf
            End If

            tf = mp.TextFrames.IDAdd()
            newBounds = tf.IDGeometricBounds()
            newBounds(0) = mp.MarginPreferences.IDTop()
            newBounds(2) = mp.IDBounds()(2) - mp.MarginPreferences.IDBottom()
            If mp.Side = idPageSideOptions.idLeftHand Then
                ' the reference text frame is on the confirmed "Left" hand page
                newBounds(1) = mp.IDBounds()(3) - mp.MarginPreferences.IDLeft() - diglotSecondaryProjectColWidth
                newBounds(3) = mp.IDBounds()(3) - mp.MarginPreferences.IDLeft()
            Else
                ' In mirrored mode the right page's secondary frame starts at the inner margin.
                newBounds(1) = mp.MarginPreferences.IDLeft() + pageOffset
                newBounds(3) = newBounds(1) + diglotSecondaryProjectColWidth
            End If
            tf.Label = "body_DiglotSecondaryText"
            tf.GeometricBounds = newBounds
            tf.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset
            tf.TextFramePreferences.MinimumFirstBaselineOffset = m_FirstBaselineOffset_Secondary
            ApplyObjectStyleToObject(m_IdDoc, tf, "BodyFrameSecondary", False, False, False)
            ' Page 1's secondary frame is kept so page 2's can be linked after it.
            If x = 1 Then
                tfPrevSecondary = tf
            Else
                tfPrevSecondary.NextTextFrame = tf
            End If
        Next

        ' Apply the master spread (A-Master) to that page
        m_IdDoc.Pages.IDFirst().AppliedMaster = mp1
    End Sub

    ''' <summary>
    ''' Walks the flowed pages from the first one. On each page it labels and creates missing body
    ''' frames, builds the gutter rule and breaks overflow loops. It adds a page while the last page
    ''' still overflows without a next frame. It stops when the last page fits, or when a page has
    ''' neither body frame.
    ''' </summary>
    Private Function SetupCreatedPages() As Boolean
        Dim pg As Page
        Dim x As Integer
        Dim btf As IDTextFrame
        Dim stf As IDTextFrame               ' secondary text frame
        Dim stryPriLen As Long
        Dim strySecLen As Long
        Dim bodyFrame As IDTextFrame = Nothing
        Dim prevDiglotSecondaryFrame As IDTextFrame = Nothing
        Dim progressByPage As Boolean

        ' first make sure that the text is assigned to the right places.  Remember that the previous pages could have
        ' already handled the next ones.  If so, we add them to the usePage collection.
        pg = m_IdDoc.Pages.IDFirst()

        ' The first page's two frames seed the threading and the story lengths used for progress.
        stf = GetFrameByLabel("body_DiglotSecondaryText", pg, True)
        btf = GetFrameByLabel("body", pg, False)
        ' Mirrored layouts report progress on a 0..1000 scale taken from story positions, because
        ' the page count keeps changing while text flows. Other layouts count pages.
        If m_DocPrefsDGPrimary.DiglotColumnLayout = DiglotColumnLayouts.PrimaryTextInOutsideColumn Then
            m_Doc.ProgressFormSetMax(1000, m_CommonDoc.DocName & ": " & Localizer.Str("Adding Header/Note frames to each page"))
            stryPriLen = btf.ParentStory.Length
            strySecLen = stf.ParentStory.Length
            progressByPage = False
        Else
            progressByPage = True
            m_Doc.ProgressFormSetMax(m_IdDoc.Pages.Count, m_CommonDoc.DocName & ": " & Localizer.Str("Adding Header/Note frames to each page"))
        End If

        ' x counts pages for the page-based progress.
        x = 1
        Do While True
            PAGlobal.CheckCancel()
            ' Finds this page's body frames, adopting unlabelled frames as primary.
            LabelBodyFrames(pg, bodyFrame, prevDiglotSecondaryFrame)

            ' If no more text frames, we are done with this precess.
            If IsNothing(bodyFrame) AndAlso IsNothing(prevDiglotSecondaryFrame) Then
                ' all done
                ' we have to delete any blank pages that were acidentally inserted during processing.
                While pg.Name <> m_IdDoc.Pages.IDLast().Name
                    ' A page with neither body frame means the text has ended. That page and every
                    ' page after it are deleted.
                    Dim delPage As Page = pg
                    pg = m_IdDoc.Pages.IDNext(pg)
                    delPage.Delete()
                End While
                ' The last page is deleted too, so no page beyond the text remains.
                pg.Delete()
                Exit Do
            End If

            ' Add the text frames.
            If IsNothing(bodyFrame) Then
                ' A missing frame is created and threaded after the last frame known for that
                ' column.
                btf = CreateDiglotPrimaryFrame(pg, btf)
            End If
            If IsNothing(prevDiglotSecondaryFrame) Then
                stf = CreateDiglotSecondaryFrame(pg, stf)
            Else
                stf = prevDiglotSecondaryFrame
            End If

            ' A fresh page object per page keeps the event handlers bound to this page.
            m_DGPage = New ClsDGPage
            m_DGPage.Init(pg, m_IdDoc, m_DocPrefsDGPrimary, m_ScrDGPrimary, m_AdjustmentProps, m_Doc, m_JobPrimary, m_CommonDoc, m_DocPrefsDGSecondary)

            ' handles gutter rule
            m_DGPage.AdjustGutterRule(True)

            ' Both body frames are checked for an empty overflowing state before the next page is
            ' examined.
            HandlePotentialInfiniteOverFlow(GetFrameByLabel("body", pg, False))
            HandlePotentialInfiniteOverFlow(stf)

            ' Pages are added only from the last page.
            If pg.Name = m_IdDoc.Pages.IDLast().Name Then
                ' Pages are added only from the last page, and only while its text has no next
                ' frame to go to. The ByRef arguments make btf and stf the new page's frames for
                ' the next pass.
                If m_DGPage.OverflowsWithoutNextLink Then
                    ' need to add another page here.
                    ' We set previousTextFrame to the end of the two stories in the previous page so that the next pages
                    ' overrides will come after this last text scroll.  This and making the new page at the end
                    ' of the document will ensure th te the body text
                    ' flows correctly.
                    btf = GetFrameByLabel("body", pg, False)
                    ' The new page's frames are threaded after the last frames on this page.
                    AddPage(btf, stf)
                    MySetActivePage(pg)
                Else
                    Exit Do
                End If
            End If

            ' Moves to the next page before updating progress.
            pg = m_IdDoc.Pages.IDNext(pg)
            If progressByPage Then
                m_Doc.ProgressFormSetValue(x, False)
            Else
                ' In mirrored mode progress follows the secondary frame held in stf.
                UpdateProgressBar_ErrorMasked(pg, stf, stryPriLen, strySecLen)
            End If
            x += 1
        Loop

        PAGlobal.CheckCancel()
        SetupCreatedPages = True
    End Function

    ''' <summary>
    ''' Shows how much of each story has been laid out, scaled to 1000, and displays the smaller of
    ''' the two. For example, primary 4500 of 9000 gives 500 and secondary 3000 of 10000 gives 300,
    ''' so 300 is shown. A frame with no characters counts as 1000.
    ''' </summary>
    Private Sub UpdateProgressBar_ErrorMasked(pg As Page, previousDiglotSecondaryFrame As IDTextFrame, stryPriLen As Long, strySecLen As Long)
        Dim tf As IDTextFrame = GetFrameByLabel("body", pg, False)
        ' The 1000 here is the full scale of the progress bar set in SetupCreatedPages.
        Dim progressBarPri As Double = 1000.0              ' Scale factor.
        If tf.Characters.Count > 0 Then
            Dim curPri As Long = tf.Characters.IDLast().Index
            progressBarPri = (1000 * curPri) / stryPriLen
        End If
        ' The 1000 here is the full scale for the secondary story.
        Dim progressBarSec As Double = 1000.0              ' Scale factor.
        If previousDiglotSecondaryFrame.Characters.Count > 0 Then
            Dim curSec As Long = previousDiglotSecondaryFrame.Characters.IDLast().Index
            progressBarSec = (1000 * curSec) / strySecLen
        End If
        ' Progress follows whichever story lags behind.
        m_Doc.ProgressFormSetValue(Convert.ToInt16(Math.Min(progressBarPri, progressBarSec)), False)
    End Sub

    ''' <summary>
    ''' Guards against a layout that never ends. The frame is handled only when it is empty yet
    ''' reports overflow. Other frames return at once.
    ''' </summary>
    Private Sub HandlePotentialInfiniteOverFlow(tf As IDTextFrame)
        If tf.IDContents() = "" AndAlso tf.Overflows Then
            ' What happens with the text flow if you turn on the para composer is that the InDesign doesn't follow its own rules
            ' in that it tries to fit the paragrah into a column it just can't fit. If the next page had to be added, then the 
            ' system will delete the paragraph in the column, causing it to loop around forever. The only way that we can tell
            ' that this happened is that the (post placement) textframe is empty and the frame has its overflow property set to
            ' true.

            ' This should be the empty frame.
            Debug.Assert(tf.Contents = "")

            ' find the textframe that it didn't place its paragraphs into, if any.
            Do While True
                ' Walks back to the nearest frame that holds text, stopping at the first page.
                ' That frame's story contains the paragraph that would not fit.
                If Len(tf.Contents) > 0 OrElse IDUtilities.MyParentPage(tf).Name = m_IdDoc.Pages.IDFirst().Name Then
                    Exit Do
                End If
                ' We cannot rely on tf.NextTextFrame. When A-Master spreads are used, this doesn't always work
                ' in InDesign 2017 and 2016
                tf = tf.IDPreviousTextFrame(False)
            Loop

            ' Now tf contains a paragraph that is too large for the column, resulting in the loop.
            Dim tfStory As Story = tf.ParentStory
            ' A blank story leaves nothing to fix.
            If String.IsNullOrWhiteSpace(tfStory.IDContents()) Then
                Return
            End If

            ' The paragraphs may be a combination of shared columns and, most likely, the paragraph style changes on a small point size.
            ' To get the missing text to display, either turn off the paragraph composer, or edit a style at a small point size first,
            ' or manually reduce the point size of the para that doesn't fit.
            Dim startPara As Paragraph
            ' If even that frame is empty, the search starts at the story's first paragraph.
            ' Otherwise it starts at the frame's last paragraph.
            If tf.IDContents() = "" Then
                startPara = tfStory.Paragraphs.IDFirst()
            Else
                startPara = tf.Paragraphs.IDLast()
            End If
            Dim endLine As Line
            ' Finds the first non-blank paragraph whose last line lies in no frame, meaning the
            ' text is hidden in overset.
            Do While True
                endLine = startPara.Lines.IDLast()
                If endLine.IDParentTextFrames().Count = 0 AndAlso Not String.IsNullOrWhiteSpace(startPara.IDContents()) Then
                    Exit Do
                End If
                startPara = tfStory.Paragraphs.IDNext(startPara)
            Loop
            ' Keeps reducing the size until the paragraph's last line is placed in a frame.
            Do While True
                ' Shrinks the paragraph by 0.5 pt per pass until its last line lands in a frame,
                ' for example 10, 9.5, 9.0. Once the size is 0.75 pt or less, an
                ' InvalidPADataException names the style and the text instead.
                If startPara.IDPointSize() > 0.75 Then
                    startPara.PointSize = startPara.IDPointSize() - 0.5
                    ' In CS6 and CC, the above will fix the problem, as the lowerlimit is 5 (not 7)
                    If endLine.IDParentTextFrames().Count > 0 Then
                        ' fix it and tell the users we made a change.
                        If Not PAGlobal.IgnoreProblems Then
                            ' The notice is shown only when problems are not being ignored. The
                            ' size reduction itself is kept either way.
                            System.Windows.Forms.Application.DoEvents()
                            MessageBox.Show(Localizer.Str("Reduced the pointsize of following paragraph to keep it visible:") & vbCrLf & vbCrLf &
                                            startPara.IDContents(), Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK,
                                            MessageBoxIcon.Information)
                        End If
                        Exit Do
                    End If
                Else
                    Dim message As String = String.Format("The following paragraph doesn't fit in the column. Try adjusting the style (""{0}"") or hyphenation or column widths.  The contents of the paragraph are: ""{1}"".",
                             startPara.IDAppliedParagraphStyle().Name, startPara.IDContents().Trim())
                    Dim localizedMessage As String = String.Format(Localizer.Str("The following paragraph doesn't fit in the column. Try adjusting the style (""{0}"") or hyphenation or column widths.  The contents of the paragraph are: ""{1}""."),
                             startPara.IDAppliedParagraphStyle().Name, startPara.IDContents().Trim())
                    Throw New InvalidPADataException(message, localizedMessage)
                End If
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Returns the page's primary and secondary body frames, or Nothing for each one absent. An
    ''' unlabelled frame on the page is adopted as a primary "body" frame. If several frames carry a
    ''' label, the last one found wins.
    ''' </summary>
    Private Sub LabelBodyFrames(pg As Page, ByRef priBody As IDTextFrame, ByRef secBody As IDTextFrame)
        Dim x As Integer
        Dim NumColumnsAvail As Integer
        Dim tf As IDTextFrame

        ' Both outputs start as Nothing, so an absent frame is reported as Nothing.
        priBody = Nothing
        secBody = Nothing
        NumColumnsAvail = pg.MarginPreferences.ColumnCount
        For x = 1 To pg.TextFrames.Count
            tf = pg.TextFrames.IDItem(x)
            ' A dragged-in frame still has a built-in style whose name starts with "[", such as
            ' [None]. It gets BodyFrame, fixed column width and the document's vertical
            ' justification.
            If Len(tf.Label) = 0 Then
                ' Fixes bug PA-412, so that items dragged in after being created, can be used as part of the diglot primary
                If tf.AppliedObjectStyle.Name.StartsWith("[") Then
                    ApplyObjectStyleToObject(m_IdDoc, tf, "BodyFrame", False, False, False)
                End If
                ' An adopted frame is labelled "body" so it is treated as primary.
                tf.Label = "body"
                ' Use set flag to figure out this frame is eligable and make one eligable if it is empty.
                If Not tf.TextFramePreferences.UseFixedColumnWidth Then
                    tf.TextFramePreferences.UseFixedColumnWidth = True
                End If
                If m_DocPrefsDGPrimary.VerticalJustify Then
                    If tf.TextFramePreferences.VerticalJustification <> idVerticalJustification.idJustifyAlign Then
                        tf.TextFramePreferences.VerticalJustification = idVerticalJustification.idJustifyAlign
                    End If
                Else
                    If tf.TextFramePreferences.VerticalJustification <> idVerticalJustification.idTopAlign Then
                        tf.TextFramePreferences.VerticalJustification = idVerticalJustification.idTopAlign
                    End If
                End If
                NumColumnsAvail = NumColumnsAvail - 1
            End If
            ' Frames labelled "body" become the primary; "body_DiglotSecondaryText" the secondary.
            If tf.Label = "body" Then
                priBody = tf
            ElseIf tf.Label = "body_DiglotSecondaryText" Then
                secBody = tf
                ' A secondary frame with no object style gets BodyFrameSecondary.
                If IsNothing(tf.AppliedObjectStyle) Then
                    Trace.Fail("Why is there no object style and no label?")
                    ApplyObjectStyleToObject(m_IdDoc, tf, "BodyFrameSecondary", False, False, False)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Joins each intro file to its body file and places the primary, then the secondary, on the
    ''' first page. It returns False only for COM error code 2 during placement. Other COM errors
    ''' are rethrown.
    ''' </summary>
    Private Function PlaceFiles(introDGPrimary As String, bodyDGPrimary As String, introDGSecondary As String, bodyDGSecondary As String) As Boolean

        Dim firstPage As Page
        Dim lastPage As Page
        Dim textFramePrimaryDiglot As IDTextFrame = Nothing
        Dim textFrameSecondaryDiglot As IDTextFrame = Nothing
        Dim Story As Story
        Dim overlapAdd As Double()
        Dim totalFiles As Integer
        Dim destPrimary As String
        Dim destSecondary As String

        m_Doc.ProgressFormSetMax(2, m_CommonDoc.DocName & ": " & Localizer.Str("Flowing the body text into the document:"))
        m_Doc.ProgressFormSetValue(1, False)

        ' The primary file is written to <ImportPath>\<doc>.txt.
        destPrimary = IO.Path.Combine(m_JobPrimary.ImportPath, m_DocName & ".txt")
        ' Any earlier output is removed before the concatenated file is written. IO.File.Delete
        ' does nothing when the file does not exist.
        IO.File.Delete(destPrimary)

        ' No separator is added after ImportPath. An ImportPath of ...\Import gives
        ' ...\ImportDiglot\<doc>.txt.
        destSecondary = m_JobPrimary.ImportPath & "Diglot\" & m_DocName & ".txt"
        IO.File.Delete(destSecondary)

        ' Each output file is the intro file followed by the body file.
        TaggedTextUtilities.ConcatTaggedTextFiles(introDGPrimary, bodyDGPrimary, destPrimary)
        TaggedTextUtilities.ConcatTaggedTextFiles(introDGSecondary, bodyDGSecondary, destSecondary)

        firstPage = m_IdDoc.Pages.IDFirst()

        lastPage = firstPage
        ' The mirrored layout places into overridden master frames; the other layout places at the
        ' first page's margins.
        If m_DocPrefsDGPrimary.DiglotColumnLayout = DiglotColumnLayouts.PrimaryTextInOutsideColumn Then
            ' Get the primary text frame(s).
            For x = firstPage.IDMasterPageItems().Count To 1 Step -1
                ' In the mirrored layout the first page's master frames are overridden so that
                ' text can be placed into them. The master frames are threaded across the spread.
                Dim masterPrimary As Object = firstPage.IDMasterPageItems().Item(x)
                If IDO.Label(masterPrimary) = "body" Then
                    textFramePrimaryDiglot = New IDTextFrame(IDO.Override(masterPrimary, firstPage), False)
                    IDBugFixUtilities.FixOverrideMasterPageItemBug(masterPrimary, textFramePrimaryDiglot, firstPage)
                ElseIf IDO.Label(masterPrimary) = "body_DiglotSecondaryText" Then
                    textFrameSecondaryDiglot = New IDTextFrame(IDO.Override(masterPrimary, firstPage), False)
                    IDBugFixUtilities.FixOverrideMasterPageItemBug(masterPrimary, textFrameSecondaryDiglot, firstPage)
                End If
            Next

            ' A COM error code 2 here makes the method return False; other COM errors are
            ' rethrown.
            Try
                Story = MyTextFramePlace(textFramePrimaryDiglot, destPrimary)
            Catch comex As Runtime.InteropServices.COMException
                If comex.ErrorCode = 2 Then  '(0x80004002 (E_NOINTERFACE))
                    Return False
                Else
                    Throw
                End If
            End Try

            ' InDesign 2019 messed up since they no longer complete text load immediately now.
            If PAGlobal.IDVersion.IDRelease = IDReleases.CC2019 Then
                ' The code above waits until the page 1 get the loaded primary text and then continue.
                System.Threading.Thread.Sleep(2500)
                ' The wait applies only when placement has already added pages. The loop then
                ' polls every 500 ms until the primary frame stops overflowing.
                If m_IdDoc.Pages.Count > 1 Then
                    ' Wait until TextFramePrimaryDiglot no longer overflows. Until this setting happens, the above code may not
                    ' have enough text content to fill out page 1 and add page 2 etc.
                    While textFramePrimaryDiglot.Overflows
                        ' Wait only 500 ms instead.
                        System.Threading.Thread.Sleep(500)
                    End While
                End If
            End If

            ' The placed story is labelled "<doc>_body". The secondary story below gets the same
            ' label.
            If TypeOf Story Is Story Then
                Story.Label = m_DocName & "_body"
            Else
                If PtxUtils.ErrorUtils.IsFirstTime() Then
                    Trace.Fail("ClsDGDocument 1667")
                End If
            End If

            SetStoryDirection(textFramePrimaryDiglot, m_DocPrefsDGPrimary)
            SetDefaultParaDirection(m_IdDoc, m_DocPrefsDGPrimary)

            ' In the mirrored layout the secondary frame gets the same first-baseline settings as
            ' the secondary master frame.
            textFrameSecondaryDiglot.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset
            textFrameSecondaryDiglot.TextFramePreferences.MinimumFirstBaselineOffset = m_FirstBaselineOffset_Secondary

        Else
            ' Place by using the margins for the first page.
            overlapAdd = {firstPage.MarginPreferences.IDLeft(), firstPage.MarginPreferences.IDTop()}

            Try
                ' The primary text is placed at the first page's left and top margins.
                Story = MyPagePlace(firstPage, destPrimary, overlapAdd, Nothing, False, True)
            Catch comex As Runtime.InteropServices.COMException
                If comex.ErrorCode = 2 Then  '(0x80004002 (E_NOINTERFACE))
                    Return False
                Else
                    Throw
                End If
            End Try

            If TypeOf Story Is Story Then
                Story.Label = m_DocName & "_body"
            Else
                If PtxUtils.ErrorUtils.IsFirstTime() Then
                    Trace.Fail("ClsDGDocument 1689")
                End If
            End If
            ' In the non-mirrored layout the first text frame of the first page is taken to be the
            ' frame just placed.
            textFramePrimaryDiglot = firstPage.TextFrames.IDFirst()

            SetStoryDirection(textFramePrimaryDiglot, m_DocPrefsDGPrimary)
            SetDefaultParaDirection(m_IdDoc, m_DocPrefsDGPrimary)

            ' In the non-mirrored layout the secondary frame comes from the master, threaded to
            ' nothing on the first page.
            textFrameSecondaryDiglot = CreateDiglotSecondaryFrame(firstPage)

        End If

        ' Remembers the page count so the wait below runs only if placing the secondary text added
        ' pages.
        totalFiles = m_IdDoc.Pages.Count
        ' A COM error code 2 here makes the method return False; other COM errors are rethrown.
        Try
            Story = MyTextFramePlace(textFrameSecondaryDiglot, destSecondary)
        Catch comex As Runtime.InteropServices.COMException
            If comex.ErrorCode = 2 Then  '(0x80004002 (E_NOINTERFACE))
                Return False
            Else
                Throw
            End If
        End Try
        ' As mentioned above, InDesign 2019 no longer finished flowing in small files immediately.
        If PAGlobal.IDVersion.IDRelease = IDReleases.CC2019 Then
            System.Threading.Thread.Sleep(2500)
            ' The wait runs only when placing the secondary text added pages.
            If m_IdDoc.Pages.Count > totalFiles Then
                ' Secondary text frame did directly cause a new page to be added.
                ' Wait until textFrameSecondaryDiglot no longer overflows. Until this setting happens, the above code may not
                ' have enough text content to fill out page 1 and add page 2 etc.
                While textFrameSecondaryDiglot.Overflows
                    ' Wait only 500 ms instead.
                    System.Threading.Thread.Sleep(500)
                End While
            End If
        End If
        ' The secondary story is labelled "<doc>_body" like the primary.
        If TypeOf Story Is Story Then
            Story.Label = m_DocName & "_body"
        Else
            If PtxUtils.ErrorUtils.IsFirstTime() Then
                Trace.Fail("ClsDGDocument 1719")
            End If
        End If

        PAGlobal.CheckCancel()

        m_Doc.ProgressFormSetValue(2, False)

        PAGlobal.CheckCancel()

        ' turn off page change function so that we don't get call backs when setting the active page
        MySetActivePage(lastPage)

        ' Final progress message
        m_Doc.ProgressFormSetValue(5, False)

        ' The first page is made active again once placing ends.
        MySetActivePage(lastPage)

        PAGlobal.CheckCancel()
        Return True
    End Function

    ''' <summary>
    ''' Warns and fails when primary text overflows with no next frame to receive it.
    ''' </summary>
    Private Function ValidateOverflows(dgPage As ClsDGPage) As Boolean
        Dim success As Boolean = False

        If dgPage.OverflowsWithoutNextLink() Then
            MsgBox(Localizer.Str("It appears that some of the primary body text on this page does not fit and has not been flowed onto the next page."))
        Else
            success = True
        End If
        Return success
    End Function

    ''' <summary>
    ''' ClsDGPage asks for frames and pages through events, because creating them needs this class's
    ''' document and preferences.
    ''' </summary>
    Private Sub m_DGPage_CreateMissingNoteFrames(pg As Page, ByRef tfPrimary As IDTextFrame, ByRef tfSecondary As IDTextFrame) Handles m_DGPage.CreateMissingNoteFrames
        CreateNoteFrames(pg, tfPrimary, tfSecondary)
    End Sub

    Private Sub m_DGPage_GetExternalNotes(docName As String, appendToCollection As Boolean, ByRef externalNotes As Dictionary(Of String, String), activeCol As ClsDGPage.DGCols) Handles m_DGPage.GetExternalNotes
        externalNotes = GetExternalNotes(docName, appendToCollection, activeCol)
    End Sub

    Private Sub m_DGPage_NeedToAddPage(previousTextFramePrimary As IDTextFrame, previousTextFrameSecondary As IDTextFrame) Handles m_DGPage.NeedToAddPage
        AddPage(previousTextFramePrimary, previousTextFrameSecondary)
    End Sub

    Private Sub m_DGPage_CreateMissingHeaderFrame(pg As Page, ByRef tf As IDTextFrame) Handles m_DGPage.CreateMissingHeaderFrame
        tf = CreateHeaderFrame(pg)
    End Sub

    Private Sub m_DGPage_CreateMissingFooterFrame(pg As Page, ByRef tf As IDTextFrame) Handles m_DGPage.CreateMissingFooterFrame
        tf = CreateFooterFrame(pg)
    End Sub

    ''' <summary>
    ''' The gutter rule is drawn only when ColumnGutterRule is set. A negative ruleTop means the top
    ''' margin. The rule runs down to the bottom margin.
    ''' </summary>
    Private Shared Sub CreateGutterRule(pg As Page, iddoc As Document, docPrefs As ClsDocPreferences, Optional ruleTop As Double = -1)
        Dim bounds As Double()
        Dim LeftSpace As Double
        Dim RightSpace As Double
        Dim GutterRule As GraphicLine

        ' A negative ruleTop means the rule starts at the top margin.
        If ruleTop < 0 Then
            ruleTop = pg.MarginPreferences.IDTop()
        End If
        ' see if we need to add a gutter rule
        If docPrefs.ColumnGutterRule Then
            ' need to add a gutter rule
            GutterRule = pg.GraphicLines.Add()
            bounds = GutterRule.IDGeometricBounds()
            bounds(0) = ruleTop
            bounds(2) = pg.IDBounds()(2) - pg.MarginPreferences.IDBottom()
            ' Left pages and spanning layouts have the primary on the left. Otherwise the
            ' secondary is on the left.
            If pg.Side = idPageSideOptions.idLeftHand OrElse docPrefs.DiglotColumnLayout = DiglotColumnLayouts.PrimaryTextInLeftColumn Then
                LeftSpace = IDUtilities.GetFrameByLabel("body", pg, False).IDGeometricBounds(3)
                RightSpace = IDUtilities.GetFrameByLabel("body_DiglotSecondaryText", pg, True).IDGeometricBounds(1)
            Else
                LeftSpace = IDUtilities.GetFrameByLabel("body_DiglotSecondaryText", pg, True).IDGeometricBounds(3)
                RightSpace = IDUtilities.GetFrameByLabel("body", pg, False).IDGeometricBounds(1)
            End If
            ' The rule sits midway between the columns; for example, edges at 201 and 213 give
            ' 207.
            bounds(1) = LeftSpace + (RightSpace - LeftSpace) / 2
            bounds(3) = bounds(1)
            GutterRule.GeometricBounds = bounds
            ' The style is given its black 0.5 pt stroke only when the apply call returns True.
            If ApplyObjectStyleToObject(iddoc, GutterRule, "GutterRule", True, False, False) Then
                iddoc.ObjectStyles.IDItem("GutterRule").StrokeColor = iddoc.Swatches.Item("Black")
                iddoc.ObjectStyles.IDItem("GutterRule").StrokeWeight = 0.5
                iddoc.ObjectStyles.IDItem("GutterRule").EnableStroke = True
            End If
            GutterRule.Label = "gutter"
            GutterRule.SendToBack()
        End If
    End Sub

    ''' <summary>
    ''' Adjusts a page, its gutter rule and, optionally, its headers. When a successful page does
    ''' not overflow, the empty pages after it are deleted.
    ''' </summary>
    Private Function DoAdjustPage(page As Page, dgPage As ClsDGPage, handleHeaders As Boolean, doNotShrink As Boolean) As Boolean
        Dim success As Boolean = True

        ' The page is adjusted first; the gutter rule and headers follow.
        success = dgPage.AdjustPage(doNotShrink)
        dgPage.AdjustGutterRule(True)
        If handleHeaders Then
            dgPage.UpdateHeaderFooter()
        End If

        ' only do these things if we are not on the last page.
        If success AndAlso (page.Id <> m_CommonDoc.IdDoc.Pages.IDLast().Id) Then
            ' Trailing empty pages are removed only when this page does not push text onward.
            If Not dgPage.Overflows Then
                While page.Id <> m_CommonDoc.IdDoc.Pages.IDLast().Id
                    Dim nextPage As Page = m_CommonDoc.IdDoc.Pages.IDNext(page)
                    Dim empty As New ClsDGPage()
                    empty.Init(nextPage, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps,
                               m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)

                    PAGlobal.CheckCancel()
                    If empty.PageIsEmpty Then
                        ' if the page doesn't overflow and the next page has less than 80 chars
                        ' then just delete it.
                        nextPage.Delete()
                    Else
                        Exit While
                    End If
                End While
            End If
        End If

        ' An empty page is deleted only when it is the last page and not the first, so the
        ' document never loses its only page. m_DGPage then points at the previous page.
        If dgPage.PageIsEmpty Then
            ' if the page doesn't overflow and the next page has less than 80 chars
            ' then just delete it.
            If page.Id <> m_CommonDoc.IdDoc.Pages.IDFirst().Id AndAlso page.Id = m_CommonDoc.IdDoc.Pages.IDLast().Id Then
                Dim del As Page = page
                page = m_CommonDoc.IdDoc.Pages.IDPrevious(page)
                del.Delete()
                m_DGPage.Init(page, m_CommonDoc.IdDoc, m_CommonDoc.DocPrefs, m_CommonDoc.ScrText, m_CommonDoc.AdjustmentProps, m_CommonDoc.Doc, m_CommonDoc.Job, m_CommonDoc, Nothing)
                PAGlobal.CheckCancel()
            End If
        End If

        Return success
    End Function

    ''' <summary>
    ''' Passes the same ByRef totals to every page from the first to the last.
    ''' </summary>
    Private Sub DiglotWhiteSpaceReport(ByRef totalBodyPrimary As Double, ByRef totalFootnotePrimary As Double, ByRef extraBodySpacePrimary As Double, ByRef footNoteSpacePrimary As Double,
                                     ByRef totalBodySecondary As Double, ByRef totalFootnoteSecondary As Double, ByRef extraBodySpaceSecondary As Double, ByRef footNoteSpaceSecondary As Double)
        Dim pg As Page

        m_DGPage = New ClsDGPage
        pg = m_IdDoc.Pages.IDFirst()
        ' only reset to start on the first page processed
        ' and only set the text frame columns once as this accounts for the
        ' extra spacing should there be any.
        PAGlobal.ProgressCancel = False
        ' The walk starts at the first page, so the maximum equals the page count.
        m_Doc.ProgressFormSetMax(m_IdDoc.Pages.Count - (ParseUtilities.PageValue(pg) - ParseUtilities.PageValue(m_IdDoc.Pages.IDFirst())),
                               m_CommonDoc.DocName & ": " & Localizer.Str("Generating Diglot White Space Report"))
        Do
            m_DGPage.Init(pg, m_IdDoc, m_DocPrefsDGPrimary, m_ScrDGPrimary, m_AdjustmentProps, m_Doc, m_JobPrimary, m_CommonDoc,
                          m_DocPrefsDGSecondary)

            ' Each page's white space is added through the same ByRef totals.
            m_DGPage.CalculateWhiteSpace(totalBodyPrimary, totalFootnotePrimary, extraBodySpacePrimary, footNoteSpacePrimary,
                                         totalBodySecondary, totalFootnoteSecondary, extraBodySpaceSecondary, footNoteSpaceSecondary)

            PAGlobal.CheckCancel()
            If pg.Name = m_IdDoc.Pages.IDLast().Name Then
                Exit Do
            End If
            pg = m_IdDoc.Pages.IDNext(pg)
            m_Doc.ProgressFormSetValue(ParseUtilities.PageValue(pg) - ParseUtilities.PageValue(m_IdDoc.Pages.IDFirst()), False)
            PAGlobal.CheckCancel()
        Loop
    End Sub

    ''' <summary>
    ''' Runs the action for one page, or for each page to the end. A fresh ClsDGPage per page is
    ''' assigned to m_DGPage, which the actions read. Processing stops at the first False.
    ''' </summary>
    Private Function PerformPageFunction(startPage As Page, onePageOnly As Boolean, actionName As String, withProgressBar As Boolean, action As Func(Of Page, Boolean)) As Boolean
        Dim page As Page

        page = startPage
        m_DGPage = New ClsDGPage
        ' only reset to start on the first page processed
        m_DGPage.Init(page, m_IdDoc, m_DocPrefsDGPrimary, m_ScrDGPrimary, m_AdjustmentProps, m_Doc, m_JobPrimary, m_CommonDoc,
                      m_DocPrefsDGSecondary)
        PAGlobal.ProgressCancel = False
        If withProgressBar Then
            ' Maximum = last page value - start value; for example, pages 3 to 10 give 7.
            m_Doc.ProgressFormSetMax(ParseUtilities.PageValue(m_IdDoc.Pages.IDLast()) - ParseUtilities.PageValue(startPage),
                                     m_CommonDoc.DocName & ": " & actionName)
        End If

        ' Single-page mode returns the action's result directly, with no page walk.
        If onePageOnly Then
            Return action.Invoke(page)
        End If

        Do
            PAGlobal.CheckCancel()
            If Not action.Invoke(page) Then
                Return False
            End If

            ' A successful action on the last page ends the walk with True.
            If page.Id = m_IdDoc.Pages.IDLast().Id Then
                Return True
            End If

            page = m_IdDoc.Pages.IDNext(page)

            m_DGPage = New ClsDGPage()
            m_DGPage.Init(page, m_IdDoc, m_DocPrefsDGPrimary, m_ScrDGPrimary, m_AdjustmentProps, m_Doc, m_JobPrimary, m_CommonDoc,
                          m_DocPrefsDGSecondary)

            ' Each page is made active before its progress is updated.
            MySetActivePage(page)
            If withProgressBar Then
                m_Doc.ProgressFormSetValue(ParseUtilities.PageValue(page) - ParseUtilities.PageValue(startPage), False)
            End If

            PAGlobal.CheckCancel()
        Loop
    End Function

    Private Sub SaveCaptionEdits() Implements Interfaces.IDocInterface.SaveCaptionEdits
        ' not used here
    End Sub

#Region "IDocInterface a-j"
    Private Sub MoveNote(tf As IDTextFrame, idSel As InsertionPoint) Implements Interfaces.IDocInterface.MoveNote
    End Sub

    Private Sub SplitNotesFrame(tf As IDTextFrame, unSplit As Boolean) Implements Interfaces.IDocInterface.SplitNotesFrame
    End Sub

    ''' <summary>
    ''' Appending is not supported for diglots, so this always reports False.
    ''' </summary>
    Private Function Append(docName As String) As Boolean Implements Interfaces.IDocInterface.Append
        Return False
    End Function

    Private Sub ApplyDefaultMasterToAllPages() Implements Interfaces.IDocInterface.ApplyDefaultMasterToAllPages
        ' not applicable here
    End Sub

    Private Sub WhiteSpaceReport(ByRef totalBodyPrimary As Double, ByRef totalFootnotePrimary As Double, ByRef extraBodySpacePrimary As Double, ByRef footNoteSpacePrimary As Double,
                                     ByRef totalBodySecondary As Double, ByRef totalFootnoteSecondary As Double, ByRef extraBodySpaceSecondary As Double, ByRef footNoteSpaceSecondary As Double) Implements Interfaces.IDocInterface.WhiteSpaceReport
        DiglotWhiteSpaceReport(totalBodyPrimary, totalFootnotePrimary, extraBodySpacePrimary, footNoteSpacePrimary, totalBodySecondary, totalFootnoteSecondary, extraBodySpaceSecondary, footNoteSpaceSecondary)
    End Sub

    Private Sub Init(idDoc As Document, docPreferences As Interfaces.IDocPreferences, scrText As Paratext.Data.ScrText,
                     adjustmentProperties As AdjustmentProperties, doc As Interfaces.IDocument, idBook As Book, job As Job) Implements Interfaces.IDocInterface.Init
        ' Reorders job and idBook for the private Init. DirectCast throws if other implementations
        ' of the interfaces are passed.
        Init(idDoc, DirectCast(docPreferences, ClsDocPreferences), scrText, adjustmentProperties, DirectCast(doc, ClsDocument), job, idBook)
    End Sub

    Private Function IDocInterface_AdjustPage(startPage As Page, onePageOnly As Boolean, handleHeaders As Boolean, resetPagesFirst As Boolean, doNotShrink As Boolean) As Boolean Implements Interfaces.IDocInterface.AdjustPage
        Return AdjustPage(startPage, onePageOnly, handleHeaders, resetPagesFirst, doNotShrink)
    End Function

    Private Function AdjustText(adjustType As AdjustTextTypes, oneLineOnly As Boolean) As Boolean Implements Interfaces.IDocInterface.AdjustText
        Return m_CommonDoc.AdjustText(adjustType, oneLineOnly)
    End Function

    Private Function IDocInterface_Create(docName As String) As Boolean Implements Interfaces.IDocInterface.Create
        Return Create(docName)
    End Function

    Private Sub AddPage(adjAfterInsert As Boolean, useLibraryContent As Boolean) Implements Interfaces.IDocInterface.AddPage
        ' Both flags are ignored. A page is always appended at the end, threaded after the
        ' previous page's frames.
        AddPage()
    End Sub

    Private Sub CloseDoc() Implements Interfaces.IDocInterface.Close
        ' nothing to close here
    End Sub

    Private Sub IDocInterface_SaveNoteEdits(pg As Page, allPages As Boolean, totalDocs As Integer, currentDoc As Integer) Implements Interfaces.IDocInterface.SaveNoteEdits
        SaveNoteEdits(pg, allPages, totalDocs, currentDoc)
    End Sub

    Private Sub InsertIllustrations(startPage As Page) Implements Interfaces.IDocInterface.InsertIllustrations
        ' not here
    End Sub

    Private Sub PlaceNotesOnPages(startPage As Page, onePageOnly As Boolean, validate As Boolean) Implements Interfaces.IDocInterface.PlaceNotesOnPages
        DgPlaceNotesOnPages(startPage, onePageOnly, validate)
    End Sub

    Private Sub IDocInterface_SetupObjectStyles() Implements Interfaces.IDocInterface.SetupObjectStyles
        SetupObjectStyles()
    End Sub

    Private Function ValidatePages(startPage As Page, onePageOnly As Boolean, validateColumns As Boolean) As Boolean Implements Interfaces.IDocInterface.ValidatePages
        Return ValidatePages(startPage, onePageOnly)
    End Function

    Private Function IDocInterface_RebuildGutterRules(startPage As Page, onePageOnly As Boolean) As Boolean Implements Interfaces.IDocInterface.RebuildGutterRules
        Return RebuildGutterRules(startPage, onePageOnly)
    End Function

    Private Function IDocInterface_UpdateHeaders(startPage As Page, onePageOnly As Boolean, withProgressBar As Boolean) As Boolean Implements Interfaces.IDocInterface.UpdateHeaders
        Return UpdateHeaders(startPage, onePageOnly, withProgressBar)
    End Function
#End Region

End Class
End Namespace
