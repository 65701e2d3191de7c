Option Explicit On
Imports System.Text.RegularExpressions
Imports PublishingAssistant
Imports PublishingAssistant.Extensions
Imports SIL.Scripture
Imports PtxUtils
Imports Paratext.Data
Imports NetLoc

Namespace PublishingAssistant
''' <summary>
''' Class for Book Builder page
''' </summary>
''' <remarks></remarks>
Partial Public Class ClsBBPage
    Inherits ClsPageBase

    ' The page's frames, sorted by InitFrames.
    Private m_BodyFrames As New List(Of IDTextFrame)
    Private m_BodyUnderIntro As IDTextFrame
    Private m_NoteFrame As IDTextFrame
    Private m_ColumnBalanceFrame As IDTextFrame
    Private m_GutterRules As New List(Of InDesign.GraphicLine)
    Private m_FigImages As New List(Of Object)
    Private m_InlineFigs As New Dictionary(Of String, Figure)
    ' The notes whose callers stand in the body frames, as the notes were last placed.
    Private m_NotesReferencedInBodyFrames As New List(Of NoteInfo)
    Private NeedToRecalculateGutterRule As Boolean
    ' The page's margins in ruler units (mirrored on left-hand pages).
    Private m_PgTop, m_PgBottom, m_PgLeft, m_PgRight As Double
    Private m_Scr As ScrText
    Private m_ParentDoc As ClsDocument
    Private m_CommonDoc As ClsCommonDocumentProcedures
    Private testRonsHypothesis As Boolean

    ''' <summary>The body text overflows this page: previousTextFrame is the last body frame to thread from, or existingPage the page to fill.</summary>
    Public Event NeedToAddPage(previousTextFrame As IDTextFrame, existingPage As InDesign.Page)
    Public Event CreateMissingNoteFrame(pg As InDesign.Page, ByRef noteFrame As IDTextFrame)
    Public Event CreateMissingHeaderFrame(pg As InDesign.Page, ByRef headerFrame As IDTextFrame)
    Public Event CreateMissingFooterFrame(pg As InDesign.Page, ByRef footerFrame As IDTextFrame)
    Public Event GetExternalNotes(docName As String, appendToCollection As Boolean, ByRef externalNotes As Dictionary(Of String, String))

    Public Overrides ReadOnly Property BodyFrames As List(Of IDTextFrame)
        Get
            Return m_BodyFrames
        End Get
    End Property

    ''' <summary>
    ''' Goes through all text frames on the page and assigns them to
    ''' our 'shortcut' variables
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitFrames()
        Dim idx As Integer
        Dim tf As IDTextFrame
        Dim bodyUnderIntro As Boolean

        bodyUnderIntro = False
        m_BodyFrames = New List(Of IDTextFrame)()
        m_FigImages = New List(Of Object)()
        m_NoteFrame = Nothing
        headerFrame = Nothing
        footerFrame = Nothing
        M_IntroFrame = Nothing
        m_ColumnBalanceFrame = Nothing
        m_BodyUnderIntro = Nothing

        m_GutterRules = New List(Of InDesign.GraphicLine)()

        Dim frames = New List(Of IDTextFrame)()
        ' Walks from the last item to the first so that frames deleted inside the loop (empty
        ' notes, "pgnum" frames) do not shift the indexes still to be visited.
        For idx = m_Pg.AllPageItems.Count To 1 Step -1
            Dim useAsOne = True
            tf = New IDTextFrame(m_Pg.AllPageItems.Item(idx), True)
            If tf.IsValid Then
                Dim maxBodyFrames As Integer
                If tf.Label.ToLowerInvariant().StartsWith("body") Then
                    If InStr(tf.Label, "UnderIntro") > 0 Then
                        ' A second "UnderIntro" frame, or one deleted as too small, makes SetFrame
                        ' return False, and it is then not added to the body frames either.
                        useAsOne = SetFrame(m_BodyUnderIntro, tf, frames)
                        bodyUnderIntro = True
                    End If
                    If useAsOne Then
                        ' With an "UnderIntro" body frame present, twice the column count is
                        ' allowed; for example, 2 columns allow 4 body frames. The flag is set
                        ' only once that frame is reached, so frames met earlier in the reverse
                        ' walk are held to the single count. Extras go to the problem list.
                        maxBodyFrames = CInt(IIf(bodyUnderIntro, m_DocPrefs.NumberOfColumns * 2, m_DocPrefs.NumberOfColumns))

                        If m_BodyFrames.Count >= maxBodyFrames Then
                            frames.Add(tf)
                        Else
                            m_BodyFrames.Add(tf)
                        End If
                    End If
                ElseIf tf.Label.ToLowerInvariant().StartsWith("intro") Then
                    SetFrame(M_IntroFrame, tf, frames)
                ElseIf tf.Label.ToLowerInvariant().StartsWith("note") Then

                    ' Code handles any notes frames that may be on the page. 
                    ' If it is an empty frame with no content, we delete it.   
                    ' If it has content we are adding it to "frames" just in case they are overlapping.
                    Dim deleted = False
                    ' Of two note frames, an empty one is deleted: either the one already held is
                    ' replaced, or the new one is dropped. When both have text, SetFrame puts the
                    ' new one on the problem list.
                    If m_NoteFrame IsNot Nothing Then
                        If m_NoteFrame.Contents = "" Then
                            m_NoteFrame.Delete()
                            m_NoteFrame = Nothing
                        Else
                            If tf.Contents = "" Then
                                tf.Delete()
                                deleted = True
                            End If
                        End If
                    End If
                    If Not deleted Then
                        SetFrame(m_NoteFrame, tf, frames)
                    End If
                ElseIf tf.Label.ToLowerInvariant().StartsWith("header") Then
                    SetFrame(headerFrame, tf, frames)
                ElseIf tf.Label.ToLowerInvariant().StartsWith("footer") Then
                    SetFrame(footerFrame, tf, frames)
                ElseIf tf.Label.ToLowerInvariant().StartsWith("pgnum") Then
                    tf.Delete()
                ElseIf tf.Label.ToLowerInvariant().StartsWith("columnbalance") Then
                    SetFrame(m_ColumnBalanceFrame, tf, frames)
                End If
            End If
        Next

        If Not IsNothing(footerFrame) Then
            If m_BodyFrames.Count > 0 Then
                ' Index 2 of the bounds is the bottom edge. A footer whose bottom lies more than
                ' the minimum frame height above the first body frame's bottom is treated as a
                ' problem frame.
                If footerFrame.GeometricBounds(2) < ((m_BodyFrames.First.GeometricBounds(2) - m_ParentDoc(m_Pg))) Then
                    frames.Add(footerFrame)
                End If
            End If
        End If
        If frames.Count > 0 Then
            'no footers or headers or the other not body frames on the page are allowed
            If frames.Count = 1 Then
                tf = frames(0)
                ' A lone duplicate header is settled by keeping whichever of the two has text. If
                ' both or neither have text, it stays a problem. headerFrame is set here, since a
                ' header reaches the list only when one is already held.
                If tf.Label.StartsWith("header", StringComparison.OrdinalIgnoreCase) Then
                    If tf.IDContents() <> "" AndAlso headerFrame.IDContents() = "" Then
                        headerFrame.Delete()
                        headerFrame = tf
                        frames.RemoveAt(0)
                    ElseIf tf.IDContents() = "" AndAlso headerFrame.IDContents() <> "" Then
                        tf.Delete()
                        frames.RemoveAt(0)
                    End If

                End If
            End If
            If frames.Count > 0 Then
                Utilities.IDUtilities.MySetActivePage(m_Pg)
                Application.DoEvents()
                Dim bd1 As String
                Dim bd2 As String
                bd1 = String.Format(Localizer.Str("It appears that the frames on page ""{0}"" are corrupted in a way that makes it impossible for " _
                                                + "Publishing Assistant to process the page."), m_Pg.Name) & vbCrLf & vbCrLf _
                    & Localizer.Str("Would you like Publishing Assistant to attempt to remove and rebuild the frames on this page?")

                bd2 = String.Format("It appears that the frames on page ""{0}"" are corrupted in a way that makes it impossible for " _
                                  & "Publishing Assistant to process the page.", m_Pg.Name) & vbCrLf & vbCrLf _
                    & "Would you like Publishing Assistant to attempt to remove and rebuild the frames on this page?"

                ' Both the untranslated and the localized text are passed. Cancel stops processing
                ' quietly. No carries on with the page as it is and fails only if a spare body
                ' frame remains.
                Dim res = UI.TestableMessageBox(bd2, bd1, Localizer.Str("Publishing Assistant"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If res = DialogResult.Cancel Then Throw New QuietPACancel("The user elected not to rebuild the frames on the page.", Nothing)
                If res = DialogResult.Yes Then
                    Dim isFirstPage = (m_ParentDoc.IdDoc.Pages.FirstItem().Id = m_Pg.Id)
                    For x = m_Pg.AllPageItems.Count To 1 Step -1
                        ' Deleting one item can also remove items nested in it, so the collection
                        ' can shrink by more than one per pass. Indexes past the new count are
                        ' skipped instead of failing.
                        If x > m_Pg.AllPageItems.Count Then Continue For
                        ' On the first page of the document, items labelled "body" or "intro"
                        ' (case-sensitive here) are kept. Everything else, and everything on other
                        ' pages, is removed before the page is rebuilt.
                        If (Not isFirstPage OrElse Not ((m_Pg.AllPageItems(x).Label.StartsWith("body") OrElse m_Pg.AllPageItems(x).Label.StartsWith("intro")))) Then
                            m_Pg.AllPageItems(x).delete()
                        End If
                    Next
                    RaiseEvent NeedToAddPage(Nothing, m_Pg)
                    ' The page is scanned again from scratch after NeedToAddPage rebuilds it. That
                    ' call does all the remaining work, so nothing after it may run.
                    InitFrames()
                    Return
                End If
                For Each tf2 As IDTextFrame In frames
                    If tf2.Label.ToLowerInvariant().StartsWith("body") Then
                        Throw New InvalidPADataException(String.Format("Page {0} has too many body frames.", m_Pg.Name), String.Format(Localizer.Str("Page {0} has too many body frames."), m_Pg.Name))
                    End If
                Next
            End If
        End If

        ' Find all the picture objects in the graphics collection whose label (or the label of the group they are in)
        ' starts with "fig".
        Dim f As Integer
        For f = m_Pg.AllGraphics.Count To 1 Step -1
            If Utilities.IDUtilities.IsPicture(m_Pg.AllGraphics(f)) Then

                Try
                    Dim graphicsParent As Object = m_Pg.AllGraphics(f)
                    ' Climbs from the graphic through its parents, checking each enclosing group
                    ' in turn until a "fig" label is found. A graphic with no enclosing group
                    ' reaches the document and is never collected.
                    Do
                        graphicsParent = IDO.Parent(graphicsParent)
                        If TypeOf graphicsParent Is InDesign.Group Then
                            ' BB files are generally not set up correctly because of the crazy way the font-less
                            ' characters are stored. This section sets the label of the pictures if they are the children
                            ' of groups and the label of the group starts with fig.

                            ' Only do this if the graphic doesn't have a label yet
                            If IDO.Label(m_Pg.AllGraphics(f)).Length = 0 Then
                                Dim g As InDesign.Group = CType(graphicsParent, InDesign.Group)
                                Dim figLabel As String = ""
                                ' If several rectangles or text frames in the group start with
                                ' "fig" (case-sensitive), the last one found gives the label.
                                For Each piGroup In g.AllPageItems.IDToList
                                    If TypeOf piGroup Is InDesign.Rectangle Then
                                        Dim groupRect As InDesign.Rectangle = CType(piGroup, InDesign.Rectangle)
                                        Dim nRectName As String = groupRect.Name
                                        If Utilities.StringUtilities.Left(nRectName, 3) = "fig" Then
                                            figLabel = nRectName
                                        End If
                                    ElseIf TypeOf piGroup Is InDesign.TextFrame Then
                                        Dim groupTextFrame As InDesign.TextFrame = CType(piGroup, InDesign.TextFrame)
                                        Dim nFrameName As String = groupTextFrame.Label
                                        If Utilities.StringUtilities.Left(nFrameName, 3) = "fig" Then
                                            figLabel = nFrameName
                                        End If
                                    End If
                                Next
                                If figLabel.Length > 0 Then
                                    IDO.SetLabel(m_Pg.AllGraphics(f), figLabel)
                                End If
                            End If

                            ' If the graphic (or group) has a label which starts with "fig", add it to the figure list
                            If LCase(Utilities.StringUtilities.Left(IDO.Label(m_Pg.AllGraphics(f)), 3)) = "fig" Then
                                ' BEP issue 4441: Avoid duplicate labels in the same document/section.
                                If ImageExistsOnPage(IDO.Label(m_Pg.AllGraphics(f))) Then
                                    Throw New InvalidPADataException(
                                                        String.Format("Page {0} contains a figure with a duplicate label ({1}). You could " _
                                                           & "try deleting it and updating the page again.", m_Pg.Name, IDO.Label(m_Pg.AllGraphics(f))),
                                                        String.Format(Localizer.Str("Page {0} contains a figure with a duplicate label ({1}). You could " _
                                                           & "try deleting it and updating the page again."), m_Pg.Name, IDO.Label(m_Pg.AllGraphics(f)))
                                                )
                                Else
                                    ' The label test above is case-insensitive, unlike the group
                                    ' search. Only a label not already on the page is added.
                                    m_FigImages.Add(m_Pg.AllGraphics(f))
                                    Exit Do    ' We found it - go to the next graphic
                                End If
                            End If

                        ElseIf TypeOf graphicsParent Is InDesign.Document Then
                            Exit Do
                        End If
                    Loop

                Catch ex As PAException
                    ' Errors of this program's own type are passed on. Any other failure while
                    ' inspecting a graphic only skips that graphic.
                    Throw
                Catch ex As Exception
                    ' We do not want to try to make the group
                End Try

            End If
        Next
        ' BEP issue 3610: Add gutter rule to our collection
        For f = 1 To m_Pg.GraphicLines.Count
            ' Exact, case-sensitive match on "gutter".
            If m_Pg.GraphicLines(f).label = "gutter" Then
                m_GutterRules.Add(CType(m_Pg.GraphicLines(f), InDesign.GraphicLine))
            End If
        Next

        For i As Integer = 1 To m_Pg.Groups.Count
            ApplyObjectStylesForPic(CType(m_Pg.Groups(i), InDesign.Group), Nothing)
        Next

        If m_BodyFrames.Count < 1 Then
            Throw New InvalidPADataException(String.Format("There are no body frames on page {0}. You may need to create this document again.", m_Pg.Name), String.Format(Localizer.Str("There are no body frames on page {0}. You may need to create this document again."), m_Pg.Name))
        End If

        If m_DocPrefs.NumberOfColumns > 1 AndAlso m_BodyFrames.Count < 2 Then
            Throw New InvalidPADataException(String.Format("There are not enough body frames on page {0}. You may need to create this document again.", m_Pg.Name), String.Format(Localizer.Str("There are not enough body frames on page {0}. You may need to create this document again."), m_Pg.Name))
        End If

        ' The fifth label character is the one after "body". With [body2, body1], the first frame
        ' is moved to the end, giving [body1, body2]. Only the first two frames are compared.
        If m_BodyFrames.Count > 1 Then
            'see if the frames on the page are ordered correctly 
            If Mid(m_BodyFrames.First.Label, 5, 1) > Mid(m_BodyFrames.Item(1).Label, 5, 1) Then
                'sort of a kluge, but it was easier to unthread and requeue them on the fly than move all the
                'system around elsewhere
                Dim bd1 As IDTextFrame = m_BodyFrames.First()
                m_BodyFrames.RemoveAt(0)
                m_BodyFrames.Add(bd1)
            End If
        End If

        ' With two columns, the first body frame must thread directly into the second. Anything
        ' else stops the page.
        If m_BodyFrames.Count = 2 AndAlso m_DocPrefs.NumberOfColumns = 2 Then
            Dim secondFrame = m_BodyFrames.First().IDNextTextFrame(True)
            If Not secondFrame.IsValid OrElse secondFrame.Id <> m_BodyFrames.Last.Id Then
                Throw New InvalidPADataException(
                            String.Format("The body frames on page {0} are not threaded properly. You might be able to rethread them. " _
                                & "If not, then delete the page or create the document again.", m_Pg.Name),
                            String.Format(Localizer.Str("The body frames on page {0} are not threaded properly. You might be able to rethread them. " _
                                & "If not, then delete the page or create the document again."), m_Pg.Name)
                            )
            End If
        End If

        ' Missing note, header and footer frames are left to the event handlers to create.
        If m_NoteFrame Is Nothing Then
            RaiseEvent CreateMissingNoteFrame(m_Pg, m_NoteFrame)
        End If

        If headerFrame Is Nothing Then
            RaiseEvent CreateMissingHeaderFrame(m_Pg, headerFrame)
        End If
        If footerFrame Is Nothing Then
            RaiseEvent CreateMissingFooterFrame(m_Pg, footerFrame)
        End If
    End Sub
    ' Set a frame and return whether or not it succeeded.
    ' It sets the frame if it is nothing.  If it is not it adds the frame to the problem list
    ' and returns false
    Private Function SetFrame(ByRef toFrame As IDTextFrame, fromFrame As IDTextFrame, ByVal problemFrames As List(Of IDTextFrame)) As Boolean
        If toFrame IsNot Nothing Then
            problemFrames.Add(fromFrame)
            Return False
        Else
            ' A frame that DetectCorruptedFrame deleted leaves the target as Nothing and returns
            ' False.
            toFrame = DetectCorruptedFrame(fromFrame)
            Return Not IsNothing(toFrame)
        End If

    End Function

    Private Function DetectCorruptedFrame(ByVal tf As IDTextFrame) As IDTextFrame
        ' Horizon 3.06.1.45. If Pub doc was not locked, then there were cases when the value of tf.GeometricBounds was -Not- within page limits.
        ' See whether this frame is locked at some nonsense like a height of 1mm.
        Dim tb As Object = tf.SafeGeometricBounds

        ' Bounds of Nothing are reported as a frame anchored in overflow text and stop the page.
        If tb Is Nothing Then
            Throw New InvalidPADataException(
                        String.Format("There is a textFrame on page {0} that is anchored in the overflow. " _
                        & "You could try deleting this page or creating the document again.", m_Pg.Name),
                        String.Format(Localizer.Str("There is a textFrame on page {0} that is anchored in the overflow. " _
                        & "You could try deleting this page or creating the document again."), m_Pg.Name)
                    )
        End If

        ' The tiny addend keeps a frame whose height equals the minimum, give or take
        ' floating-point rounding, from counting as too small.
        Dim y As Double = tb(2) - tb(0) + 0.000000000001

        ' Get smallest textframe (in pts) to be legitimate. This test is for zero-size textFrames.
        If y < m_ParentDoc(m_Pg) Then
            ' Grows the frame upward and keeps its bottom. With a minimum of 12 and a top of 100
            ' and bottom of 100.5, the new top is 88.5.
            y = m_ParentDoc(m_Pg)
            ' Grow textframe to some legit minimum size.
            tb(0) = tb(2) - y

            tf.GeometricBounds = tb
            tb = tf.GeometricBounds ' Confirm that min size took effect.
            y = tb(2) - tb(0) + 0.000000000001
            ' If the frame did not take the new bounds, an empty one is deleted and Nothing is
            ' returned, so SetFrame reports failure. One with text keeps its small height.
            If y < m_ParentDoc(m_Pg) Then
                If tf.Contents = "" Then
                    Trace.TraceInformation("~~~ Frame {0} on page {1} seems to be locked at a very small height." _
                                           & " It is empty and will be deleted.", _
                                           tf.Label, m_Pg.Name)
                    tf.Delete()
                    tf = Nothing
                Else
                    Trace.TraceInformation("~~~ Frame {0} on page {1} seems to be locked at a very small height." _
                                           & " It has data and will be left as is.", _
                                           tf.Label, m_Pg.Name)
                End If
            End If
        End If
        Return tf
    End Function

    Public ReadOnly Property Contents As String
        Get
            Dim str As String = ""
            ' The empty string is the separator, so the body frame texts are joined end to end.
            str = String.Join(str, BodyFrames.Select(Function(b) b.IDContents()))
            Return str
        End Get
    End Property

    ''' <summary>
    ''' True only for the first intro frame in its thread that also sits at the top margin.
    ''' M_IntroFrame must not be Nothing.
    ''' </summary>
    Private ReadOnly Property IntroFrameFirstAtTop As Boolean
        Get
            ' we will only ever set the introFrameAtTop for the first 
            Return IntroFrameAtTop AndAlso IsNothing(M_IntroFrame.PreviousTextFrame)
        End Get
    End Property

    Private ReadOnly Property IntroFrameAtTop As Boolean
        Get
            ' The intro frame's top counts as at the margin when it is within one body line size
            ' of it.
            Return (Utilities.MathUtilities.DoubleEquals(M_IntroFrame.IDGeometricBounds(0),
                                            m_Pg.MarginPreferences.IDTop, m_DocPrefs.BodyLineSize))
        End Get
    End Property
    ''' <summary>
    ''' Balance the columns
    ''' </summary>
    ''' <param name="tryShrinkFirst"></param>
    ''' <param name="suppressError">Suppress this parameter if you don't want the
    ''' column balancer to call the PA messages dialog if the columns won't balance.</param>
    ''' <returns>True if it has balanced the columns, otherwise false.</returns>
    ''' <remarks></remarks>
    Public Function BalanceColumns(tryShrinkFirst As Boolean, Optional suppressError As Boolean = False) As Boolean
        Dim balanced As Boolean = True

        ' Pages holding only tables, and front-matter documents, count as balanced without being
        ' touched.
        If PageIsEmptyExceptForTables() OrElse DocIsFrontMatter(m_IdDoc.Name) Then
            Return True
        End If
        ' Balancing is skipped when automatic balancing is off, or on the last page while text
        ' still overflows. Either way True is returned.
        If PAGlobal.AppSettings.AutoColumnBalance AndAlso Not (m_Pg.Name = m_IdDoc.Pages.LastItem.Name AndAlso Me.Overflows()) Then
            If NoteFrameIsNotPageWide(m_DocPrefs) Then
                ' Only the last page gets a column-balance frame, created here if missing.
                If m_Pg.Name = m_IdDoc.Pages.LastItem.Name AndAlso m_ColumnBalanceFrame Is Nothing Then CreateColBalanceFrame()

                ' In this section, we need to split the balancer into two pieces. One which balances the first column and
                ' One which balances the 2nd column without touching the note objects whose col1 <= the x value of the bottom of the balanced col1
                ' and -then- moving the note if necessary.

                ' First Adjust for the weird factors that are associated with notes or graphics that straddle the col1/col2 gap.
                If m_Pg.Name = m_IdDoc.Pages.LastItem.Name AndAlso m_ColumnBalanceFrame IsNot Nothing AndAlso m_ColumnBalanceFrame.GeometricBounds(0) < m_NoteFrame.GeometricBounds(0) Then
                    ' This doc only has one column followed by another full-width frame. So col1=col2
                    Dim col2balanceSuccess As Boolean = False
                    Dim col1 As PAColumn = Nothing, col1c As PAColumn = Nothing, col2 As PAColumn = Nothing, col2c As PAColumn = Nothing
                    Dim col1WasAdjusted As Boolean = False, col2WasAdjusted As Boolean = False
                    ' When we balance the columns, we are actually, handling everything -after- the note, and everything  before the note 
                    ' separately.
                    balanced = BalanceColsWithoutChangingNotes(tryShrinkFirst, col2balanceSuccess, col1, col1c, col2, col2c, col1WasAdjusted, col2WasAdjusted)
                Else
                    ' Needs at least two body frames.
                    Dim notePoints = m_NoteFrame.IDGeometricBounds()
                    Dim bodyPoints = m_BodyFrames.First().IDGeometricBounds()
                    Dim bodyPoints2 = m_BodyFrames(1).IDGeometricBounds()
                    Dim intersectsCol1 = Utilities.GeometryUtilities.GbIntersection(notePoints, bodyPoints) IsNot Nothing
                    Dim intersectsCol2 = Utilities.GeometryUtilities.GbIntersection(notePoints, bodyPoints2) IsNot Nothing
                    ' When the note frame overlaps either column, each column is balanced on its
                    ' own. The two calls are joined with And, not AndAlso, so the second column is
                    ' still tried when the first fails.
                    If intersectsCol1 OrElse intersectsCol2 Then
                        ' see if col 1 can be balanced.
                        ' The function tries to keep two balance functions which go on concurrently from changing anything they have
                        ' in common.
                        Dim col1BalanceSuccess As Boolean = BalanceOneColWithoutChangingNotes(tryShrinkFirst, m_BodyFrames.First, Nothing, intersectsCol1) _
                                                          And BalanceOneColWithoutChangingNotes(tryShrinkFirst, m_BodyFrames.Item(1), Nothing, intersectsCol2)
                        balanced = col1BalanceSuccess
                    Else
                        Dim col2balanceSuccess As Boolean = False
                        Dim col1 As PAColumn = Nothing, col1c As PAColumn = Nothing, col2 As PAColumn = Nothing, col2c As PAColumn = Nothing
                        Dim col1WasAdjusted As Boolean = False, col2WasAdjusted As Boolean = False
                        ' When we balance the columns, we are actually, handling everything -after- the note, and everything  before the note 
                        ' separately.
                        balanced = BalanceColsWithoutChangingNotes(tryShrinkFirst, col2balanceSuccess, col1, col1c, col2, col2c, col1WasAdjusted, col2WasAdjusted)
                    End If
                End If
            Else
                ' The normal balancing procedure is ok.
                Dim col2balanceSuccess As Boolean = False
                Dim col1 As PAColumn = Nothing, col1c As PAColumn = Nothing, col2 As PAColumn = Nothing, col2c As PAColumn = Nothing
                Dim col1WasAdjusted As Boolean = False, col2WasAdjusted As Boolean = False
                ' When we balance the columns, we are actually, handling everything -after- the note, and everything  before the note 
                ' separately.
                balanced = BalanceColsWithoutChangingNotes(tryShrinkFirst, col2balanceSuccess, col1, col1c, col2, col2c, col1WasAdjusted, col2WasAdjusted)
            End If

            ' Runs after every balancing path, before the result is reported.
            WaitForPageToSettle()

            If Not balanced AndAlso Not suppressError Then Utilities.IDUtilities.TellUserColsAreNotBalanced(m_IdDoc, m_Pg)
        End If
        Return balanced

    End Function

    Public Overrides Sub Init(pg As InDesign.Page, iddoc As InDesign.Document, ByVal docPrefs As ClsDocPreferences, _
                              scr As ScrText, adjustmentProps As AdjustmentProperties, parentDoc As ClsDocument,
                              job As Job, ByVal commonDoc_ As ClsCommonDocumentProcedures, Optional ByVal docprefs_Secondary As ClsDocPreferences = Nothing)

        m_Job = job
        m_IdDoc = iddoc
        m_Pg = pg
        m_DocPrefs = docPrefs
        m_AdjustmentProps = adjustmentProps
        m_Scr = scr
        m_ParentDoc = parentDoc

        needToRecalculateGutterRule = False
        ' The fields are set first because InitFrames reads the page, the preferences and the
        ' parent document.
        ResetRuler() 'set the ruler from the frame
        InitFrames()

        ' Page bounds are top, left, bottom, right.
        m_PgTop = m_Pg.Bounds(0) + m_Pg.MarginPreferences.Top
        m_PgBottom = m_Pg.Bounds(2) - m_Pg.MarginPreferences.Bottom
        ' Margins are mirrored on left-hand pages. For page bounds 0 to 432 with a left margin of
        ' 36 and a right margin of 54, a right-hand page spans 36 to 378 and a left-hand page 54
        ' to 396.
        If m_Pg.Side = InDesign.idPageSideOptions.idLeftHand Then
            m_PgLeft = m_Pg.Bounds(1) + m_Pg.MarginPreferences.Right
            m_PgRight = m_Pg.Bounds(3) - m_Pg.MarginPreferences.Left
        Else
            m_PgLeft = m_Pg.Bounds(1) + m_Pg.MarginPreferences.Left
            m_PgRight = m_Pg.Bounds(3) - m_Pg.MarginPreferences.Right
        End If

        'the note color is different depending on whether this is a
        'cross-reference note or a linked note, it is part of this object and 
        'must be set here
        For i As Integer = 1 To m_IdDoc.Colors.Count
            Dim c As InDesign.Color = DirectCast(m_IdDoc.Colors.Item(i), InDesign.Color)
            ' Case-insensitive match, and the last matching colour wins. Without one the page
            ' cannot be processed.
            If LCase(c.Name) = "note error" Then
                m_ColorYellow = c
            End If
        Next
        If IsNothing(m_ColorYellow) Then
            Throw New InvalidPADataException(
                        String.Format("It looks like you have deleted the ""{0}"" color from this document. Close " _
                                      & "Publishing Assistant and open it again.", "Note Error"),
                        String.Format(Localizer.Str("It looks like you have deleted the ""{0}"" color from this document. Close " _
                                      & "Publishing Assistant and open it again."), "Note Error")
                    )
        End If
        m_CommonDoc = commonDoc_
    End Sub


End Class


End Namespace
