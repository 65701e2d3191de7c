' Lays out one page of a sidebar-style InDesign document. InitSbClass builds the state the other
' methods share: a ClsSBFrame for each frame the SBPageDefinition describes (creating missing
' ones), the body frame among them, and a mapping of frames glued to existing frames. AdjustPage
' then resizes the body frame step by step, calling AdjustAllFrames after each change to refit the
' note frames, until the notes fit and validate. Other members split a note frame across a spread
' by bracketing each page's part of the shared story with page-name markers, undo that split, and
' place figures, captions and manual sidebars as groups.
Option Explicit On

Imports PtxUtils
Imports ParatextData
Imports SILUBS.PublishingSolution
Imports System.IO
Imports Paratext.Data
Imports InDesign
Imports Newtonsoft.Json.Linq
Imports ParatextData.Versifier
Imports ParatextData.Data_Types
Imports SILUBS.SharedScrUtils
Imports SIL.Scripture
Imports NetLoc
Imports PtxUtils.ErrorUtils
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Utilities
Imports PublishingAssistant.Utilities.IDUtilities
Imports PublishingAssistant.Utilities.UnitUtilities
Imports PublishingAssistant.Utilities.MathUtilities
Imports PublishingAssistant.Utilities.TaggedTextUtilities
Imports PublishingAssistant.PAGlobal


Namespace PublishingAssistant
Public Class ClsSBPage
    Inherits ClsPageBase
    Implements Interfaces.ISBPage

    ''' <summary>
    ''' Page definition holding the frame definitions keyed by name, their display order, the
    ''' category definitions and the ManualSideBars switch. Frame creation, lookup and note
    ''' gathering all read it, so InitSbClass or the SBPageDefs setter must set it first.
    ''' </summary>
    Friend M_SBPageDefs As SBPageDefinition
    ''' <summary>
    ''' Maps a frame name to the definitions of frames glued to that existing frame's top or bottom.
    ''' SetupGluedToExistingMapping rebuilds it, and InitSbClass hands it to each ClsSBFrame.
    ''' </summary>
    Private m_GluedToExistingMappings As Dictionary(Of String, List(Of SBFrameProperties))
    ''' <summary>
    ''' Supplies the Job and the Gatherer1 used for header/footer text and hidden chapters. Init and
    ''' InitSbClass set it, casting from the interface type.
    ''' </summary>
    Friend M_CommonDoc As ClsCommonDocumentProcedures
    Private M_Scr As ScrText
    ''' <summary>
    ''' Sidebar document that owns this page. It supplies the external notes, the used-items
    ''' library, and DoSbAddPage when a split needs a second page.
    ''' </summary>
    Friend M_ParentSbDoc As ClsSBDocument
    ' The page's frames as the sidebar layout defines them; m_SBBodyFrame is the body among them.
    Private m_Frames As New List(Of ClsSBFrame)
    Private m_SBBodyFrame As ClsSBFrame
    ''' <summary>
    ''' Frames whose label starts with "body" in any letter case, gathered by InitFrames. BodyFrames
    ''' exposes this list and TableCellOverflows checks it.
    ''' </summary>
    Private m_BodyFrames As List(Of IDTextFrame)
    ''' <summary>
    ''' Notes found in the body frame by the most recent gather. AdjustAnyFramesGluedToExistingBody
    ''' reuses this cached list instead of gathering again, so it must run after a
    ''' GatherNotesInBodyFrame call.
    ''' </summary>
    Private m_InlineNotes As List(Of NoteInfo)
    Private m_AdjProps As AdjustmentProperties
    ''' <summary>
    ''' True when this object is a temporary view of the previous page. It is passed to each
    ''' ClsSBFrame and stops ValidateAllFrames from moving the selection.
    ''' </summary>
    Private m_CreateAsPrevPage As Boolean
    ''' <summary>
    ''' FindSbFrames raises these events when no "headerref" or "footer" frame exists. A handler may
    ''' create the frame and return it through the ByRef argument, which is then stored in
    ''' headerFrame or FooterFrame.
    ''' </summary>
    Public Event CreateMissingHeaderFrame(ByVal idPage As InDesign.Page, ByRef oHeaderFrame As IDTextFrame)
    Public Event CreateMissingFooterFrame(ByVal idPage As InDesign.Page, ByRef oFooterFrame As IDTextFrame)

    ''' <summary>
    ''' Starts with an empty body-frame list so BodyFrames is not Nothing before any Init call.
    ''' </summary>
    Public Sub New()
        m_BodyFrames = New List(Of IDTextFrame)
    End Sub

    Public Shared Function YYYFactory() As ClsSBPage
        Return New ClsSBPage()
    End Function

    ''' <summary>
    ''' Sets the page, document, preferences and shared procedures and gathers the body frames. It
    ''' does not set the page definition or create ClsSBFrame objects, so the sidebar layout methods
    ''' need InitSbClass instead. parentDoc, job and the secondary preferences are not stored here.
    ''' </summary>
    Public Overloads Overrides Sub Init(ByVal pg As InDesign.Page, ByVal idDoc As InDesign.Document,
                              ByVal docPreferences As ClsDocPreferences, ByVal scrText As ScrText,
                              ByVal adjustmentProps As AdjustmentProperties, ByVal parentDoc As ClsDocument,
                              ByVal job As Job, ByVal commonDocValue As ClsCommonDocumentProcedures,
                              Optional ByVal docPreferencesSecondary As ClsDocPreferences = Nothing)
        m_Pg = pg
        m_IdDoc = idDoc
        m_DocPrefs = docPreferences
        M_Scr = scrText
        m_AdjProps = adjustmentProps
        M_CommonDoc = commonDocValue
        InitFrames()
    End Sub

    Public Overloads Overrides Sub Init(ByVal pg As InDesign.Page, ByVal idDoc As InDesign.Document,
                                        ByVal docPreferences As Interfaces.IDocPreferences, ByVal scrText As ScrText, ByVal adjustmentProperties As AdjustmentProperties, ByVal parentDoc As Interfaces.IDocument, ByVal job As Job, ByVal commonDocValue As Interfaces.ICommonDocumentProcedures, Optional ByVal docPreferencesSecondary As Interfaces.IDocPreferences = Nothing) Implements Interfaces.ISBPage.Init

        ' Each interface argument is DirectCast to its concrete class. An implementation other
        ' than those classes raises InvalidCastException, while Nothing passes through unchanged.
        Init(pg, idDoc, DirectCast(docPreferences, ClsDocPreferences), scrText, adjustmentProperties, DirectCast(parentDoc, ClsDocument), job, DirectCast(commonDocValue, ClsCommonDocumentProcedures), DirectCast(docPreferencesSecondary, ClsDocPreferences))
    End Sub

#Region "Properties"
    Public Property SBPageDefs() As SBPageDefinition Implements Interfaces.ISBPage.SBPageDefs
        Get
            Return M_SBPageDefs
        End Get
        Set(ByVal Value As SBPageDefinition)
            M_SBPageDefs = Value
        End Set
    End Property

    Overrides Public ReadOnly Property BodyFrames As List(Of IDTextFrame) Implements Interfaces.ISBPage.BodyFrames
        Get
            Return m_BodyFrames
        End Get
    End Property

    Public Property CommonDoc As Interfaces.ICommonDocumentProcedures Implements Interfaces.ISBPage.CommonDoc
        Get
            Return M_CommonDoc
        End Get
        Set(ByVal Value As Interfaces.ICommonDocumentProcedures)
            ' The setter casts to ClsCommonDocumentProcedures, so any other implementation of the
            ' interface fails the cast.
            M_CommonDoc = DirectCast(Value, ClsCommonDocumentProcedures)
        End Set
    End Property

    Public Property Scr As ScrText Implements Interfaces.ISBPage.Scr
        Get
            Return M_Scr
        End Get
        Set(ByVal Value As ScrText)
            M_Scr = Value
        End Set
    End Property


    Public Property ParentSbDoc() As Interfaces.ISBDocument Implements Interfaces.ISBPage.ParentSbDoc
        Get
            Return M_ParentSbDoc
        End Get
        Set(ByVal Value As Interfaces.ISBDocument)
            M_ParentSbDoc = DirectCast(Value, ClsSBDocument)
        End Set
    End Property
#End Region

    Public Overrides Sub AdjustGutterRule(Optional ByVal alwaysAdjust As Boolean = False)
    End Sub

    Public Overrides Sub SaveNoteEdits()
    End Sub

    Public Overrides Function PlaceNotes(ByVal resetValidationStatus As Boolean, ByVal validate As Boolean) As Boolean
    End Function

    Public Overrides Sub SetMaxNoteFrameHeight(Optional ByVal noteframe As IDTextFrame = Nothing)
    End Sub

    Public Overrides Function ValidateNotes(Optional ByVal showStatus As Boolean = False, Optional ByVal doNotValidatePics As Boolean = False) As Tuple(Of Boolean, List(Of String))
    End Function

    Public Overrides Function ValidateColumnBalance(Optional ByVal showStatus As Boolean = False) As Boolean
    End Function

    Public Overrides Function IntroFrameHasOverflowed() As Boolean
    End Function

    Public Overrides Function OverflowsWithoutNextLink() As Boolean
    End Function

    Public Overrides Function ImageCaptionOverflows() As Boolean
    End Function

    Public Overrides Function TableCellOverflows() As Boolean
        ' Only the gathered body frames are checked, not the note frames.
        Return IDUtilities.TableCellOverflows(m_BodyFrames)
    End Function


    Public Overrides Sub UpdateHeaderFooter()
        UpdateSBHeader()
    End Sub

    ''' <summary>
    ''' Builds a figure group in three steps: place the image in a rectangle, place its caption
    ''' frame below it, then group both. Each failure shows a message and returns Nothing. A caption
    ''' failure also deletes the rectangle already placed, so no lone image is left behind.
    ''' </summary>
    Public Function AddFigToPage(ByVal mii As ManualInsertionItem) As Group
        Dim img As Object = Nothing
        Dim fig As Figure = ClsSBDocument.FigureOf(mii)
        If IsNothing(fig.FilePath) Then
            MsgBox(String.Format(Localizer.Str("Missing image file {0}."), fig.ParatextFileName), MsgBoxStyle.Critical)
            Return Nothing
        End If

        Dim rec As InDesign.Rectangle = PlaceImage(fig, img)
        If rec Is Nothing Then
            MsgBox(String.Format(Localizer.Str("Problem placing image file: {0}."), fig.FilePath), MsgBoxStyle.Critical)
            Return Nothing
        End If
        rec.Name = fig.LinkID

        Dim tf As IDTextFrame = PlaceCaption(fig, rec)
        If tf Is Nothing Then
            MsgBox(String.Format(Localizer.Str("Problem placing caption for image file {0}."), fig.ParatextFileName), MsgBoxStyle.Critical)
            rec.Delete()
            Return Nothing
        End If

        Dim grp As Group = m_Pg.Groups.IDAdd(rec, tf.GetBackingTextFrame())
        ' img is the placed graphic returned through PlaceImage's ByRef argument. Its bounds, not
        ' the rectangle's, give the size written to the label.
        Dim imgGb() As Double = IDO.GeometricBounds(img)
        SetImageGroupStyle(grp, "ImageGroup", m_IdDoc)
        IDUtilities.MySetTextWrapType(grp, "idBoundingBoxTextWrap")
        ' The label format is "width|height|Percentage|100|100|True". Width is right minus left
        ' and height is bottom minus top, both converted from points to millimetres. For example,
        ' a 144 by 72 point image gives 50.8 and 25.4 mm.
        grp.Label = ConvertUnits(imgGb(3) - imgGb(1), MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters, 1, m_IdDoc).ToString() & "|" & ConvertUnits(imgGb(2) - imgGb(0), MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters, 2, m_IdDoc).ToString() & "|Percentage|100|100|True"

        ' The group is named after the figure's file name without its folders.
        grp.Name = IO.Path.GetFileName(fig.ParatextFileName)
        Return grp
    End Function

    ''' <summary>
    ''' Full set-up for sidebar layout, and the order matters. Body frames are gathered, the
    ''' glue-to-existing mapping is built, missing frames are created, then FindSbFrames rebuilds
    ''' m_Frames from the page and each frame receives the mapping. With createAsEmptyPage the
    ''' method stops after clearing m_Frames and leaves m_SBBodyFrame unset, so body-dependent
    ''' members must not be called on such a page.
    ''' </summary>
    Public Sub InitSbClass(ByVal idDoc As Document, ByVal pageValue As InDesign.Page, ByVal docPreferences As Object,
                           ByVal sbPageDefinitions As SBPageDefinition, ByVal adjProperties As AdjustmentProperties,
                           ByVal scrText As ScrText, ByVal parentDoc As Interfaces.ISBDocument, ByVal commonDocValue As Interfaces.ICommonDocumentProcedures,
                           Optional ByVal createAsPrevPage As Boolean = False, Optional ByVal createAsEmptyPage As Boolean = False) Implements Interfaces.ISBPage.InitSbClass

        M_ParentSbDoc = DirectCast(parentDoc, ClsSBDocument)
        M_Scr = scrText
        m_IdDoc = idDoc
        m_Pg = pageValue
        m_DocPrefs = DirectCast(docPreferences, ClsDocPreferences)
        M_SBPageDefs = sbPageDefinitions
        m_AdjProps = adjProperties
        m_CreateAsPrevPage = createAsPrevPage
        M_CommonDoc = DirectCast(commonDocValue, ClsCommonDocumentProcedures)
        ' Gives each call a fresh mapping. SetupGluedToExistingMapping replaces it again below, so
        ' this assignment only matters when the method exits early for an empty page.
        m_GluedToExistingMappings = New Dictionary(Of String, List(Of SBFrameProperties))

        If createAsEmptyPage Then
            m_Frames = New List(Of ClsSBFrame)
            Exit Sub
        End If

        InitFrames()

        ' Glue to Existing Mapping clean up requirement for latest scripture change.
        ' Creating dictionary mapping for Glue to Existing frames
        'For every frame, there is a possibility of more than one glue to existing frames, so storing list of SBFrameProperties as dictionary value
        SetupGluedToExistingMapping()
        ' CreateMissingFrames fills m_Frames only with the frames it creates. FindSbFrames then
        ' replaces the list with wrappers for every defined frame, so the final m_Frames follows
        ' FrameDefs order.
        CreateMissingFrames()
        FindSbFrames()

        For Each sbf As ClsSBFrame In m_Frames
            sbf.SetupFramesGluedToMeAsExistingFrame(m_GluedToExistingMappings)
        Next    'sbf
        ' Brings the header frame in front of the frames just created.
        If headerFrame IsNot Nothing Then headerFrame.BringToFront()
    End Sub

    Public ReadOnly Property BodyFrame As IDTextFrame Implements Interfaces.ISBPage.BodyFrame
        Get
            ' Valid only after InitSbClass has found a body frame. On an empty page m_SBBodyFrame
            ' is Nothing and this raises NullReferenceException.
            Return m_SBBodyFrame.InDesignTextFrame
        End Get
    End Property

    ''' <summary>
    ''' Scans the frame definitions one by one, comparing SbfName without regard to case, so "Body"
    ''' finds "body". Returns Nothing when no definition matches; the dictionary keys are not used
    ''' for the lookup.
    ''' </summary>
    Default Public ReadOnly Property FrameDef(ByVal name As String) As SBFrameProperties Implements Interfaces.ISBPage.Item
        Get
            For Each de As SBFrameProperties In M_SBPageDefs.FrameDefs.Values
                If de.SbfName.Equals(name, StringComparison.OrdinalIgnoreCase) Then Return de
            Next  'de
            Return Nothing
        End Get
    End Property

    Private Sub InitFrames()
        m_BodyFrames = New List(Of IDTextFrame)

        ' AllPageItems is 1-based, so the loop runs from 1 to Count. Items that do not wrap into a
        ' valid text frame fail IsValid and are skipped.
        Dim nMax As Integer = m_Pg.AllPageItems.Count
        'Gather body text frames on the page
        For n As Integer = 1 To nMax
            Dim idtf As New IDTextFrame(m_Pg.AllPageItems.Item(n))
            If Not idtf.IsValid Then
                Continue For
            End If
            ' The label prefix test ignores case, so "body", "Body2" and "BODYx" all count as body
            ' frames.
            If idtf.Label.ToLowerInvariant.StartsWith("body") Then
                m_BodyFrames.Add(idtf)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Walks the definitions in FrameDisplayOrder and creates a text frame only where no frame with
    ''' that label is on the page; "sbar" is skipped when sidebars are manual. A newly created body
    ''' frame is threaded after the previous page's body so text flows in, and its columns are
    ''' refreshed after the link.
    ''' </summary>
    Private Sub CreateMissingFrames()
        m_Frames = New List(Of ClsSBFrame)

        ' Each name in FrameDisplayOrder must be a key of FrameDefs; otherwise the dictionary
        ' lookup raises KeyNotFoundException.
        For Each de As SBFrameProperties In (From x As String In M_SBPageDefs.FrameDisplayOrder Select M_SBPageDefs.FrameDefs(x))
            If de.SbfName = "sbar" AndAlso M_SBPageDefs.ManualSideBars Then Continue For
            If IDUtilities.GetFrameByLabel(de.SbfName, m_Pg, False) IsNot Nothing Then Continue For
            Dim idtf As IDTextFrame = m_Pg.TextFrames.IDAdd()
            SetStoryDirection(idtf, m_DocPrefs)

            Dim sbf As New ClsSBFrame()
            sbf.Init(m_IdDoc, m_Pg, m_DocPrefs, idtf, de, M_SBPageDefs.CategoryDefs, Me, m_AdjProps, M_Scr, m_CreateAsPrevPage, M_CommonDoc.Job)
            ' InitializeFrame puts the new frame at its initial position before the object style
            ' and the SetupOMA call are applied.
            sbf.InitializeFrame()
            m_Frames.Add(sbf)

            If LCase(sbf.Name) = "body" Then
                m_SBBodyFrame = sbf
                LinkFrameToPreviousPage(idtf, "body")
                m_SBBodyFrame.RefreshTextColumns()
            End If
            sbf.AssignObjectStyle(sbf.Name, M_SBPageDefs.FrameDefs)
            SetupOMA(idtf, m_DocPrefs, m_IdDoc)
        Next 'de
    End Sub

    ''' <summary>
    ''' Refreshes all frames on page. Returns true if ended normally. Does not set unused frames to smallest size.
    ''' </summary>
    ''' <param name="externalNotes"></param>
    ''' <param name="skipIfBodyHasNotChanged"></param>
    ''' <param name="resetValidationStatus"></param>
    Public Function RefreshAllFrames(externalNotes As Dictionary(Of String, String), skipIfBodyHasNotChanged As Boolean, resetValidationStatus As Boolean) As Boolean Implements Interfaces.ISBPage.RefreshAllFrames
        Dim Cs As String = ""
        ' The body's notes are gathered once and shared by all frames; the body frame itself is
        ' skipped. The fourth PlaceNotes argument is the negation of skipIfBodyHasNotChanged.
        ' Validation errors go into a local string that is then discarded, and the function
        ' returns True on every path that does not throw.
        m_InlineNotes = GatherNotesInBodyFrame()
        For Each fr In m_Frames
            If LCase(fr.Name) = "body" Then Continue For
            fr.PlaceNotes(m_InlineNotes, externalNotes, resetValidationStatus, Not skipIfBodyHasNotChanged)
        Next
        ValidateAllFrames(Cs, False, False)
        m_SBBodyFrame.InDesignTextFrame.Select()
        Return True
    End Function

    Public Sub RefreshNoteFrame(ByVal tf As IDTextFrame, ByVal externalNotes As Dictionary(Of String, String), ByVal resetValidationStatus As Boolean)
        m_InlineNotes = GatherNotesInBodyFrame()
        ' The frame is matched by exact, case-sensitive label. When no frame in m_Frames has that
        ' label, the frame is treated as a manual sidebar built from its definition and fed only
        ' the hidden notes inside it, together with the document's external notes.
        If (From sbf As ClsSBFrame In m_Frames Where sbf.Name = tf.Label).Any Then
            Dim sbFrame As ClsSBFrame = (From sbf As ClsSBFrame In m_Frames Where sbf.Name = tf.Label).First
            sbFrame.PlaceNotes(m_InlineNotes, externalNotes, resetValidationStatus, False)
            sbFrame.ValidateFrameNotes(True, m_InlineNotes)
        Else
            Dim sbFrame As ClsSBFrame = GetManualSidebarFrame(tf)
            If sbFrame Is Nothing Then Exit Sub
            Dim listOfNotes = GetNotesInCustomSidebarFrame(tf, m_IdDoc)
            ' Nothing is placed when the manual sidebar holds no hidden notes.
            If Not listOfNotes.Any Then Exit Sub
            sbFrame.PlaceNotes(listOfNotes, M_ParentSbDoc.GetExternalNotes, resetValidationStatus, False)
        End If
    End Sub

    ''' <summary>
    ''' Builds a throwaway ClsSBFrame around an existing frame whose label equals a definition name,
    ''' compared case-sensitively. Returns Nothing when the page definition is unset or nothing
    ''' matches. The wrapper is not added to m_Frames.
    ''' </summary>
    Private Function GetManualSidebarFrame(ByVal tf As IDTextFrame) As ClsSBFrame
        If M_SBPageDefs IsNot Nothing Then
            For Each de As SBFrameProperties In M_SBPageDefs.FrameDefs.Values
                If de.SbfName = tf.Label Then
                    Dim sbFrame As ClsSBFrame = New ClsSBFrame()
                    sbFrame.Init(m_IdDoc, m_Pg, m_DocPrefs, tf, de, M_SBPageDefs.CategoryDefs, Me, m_AdjProps, M_Scr, False, M_CommonDoc.Job)
                    Return sbFrame
                End If
            Next          'de
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' This collects the notes in a manual sidebar frame by their hidden note ids. Type and id come
    ''' from the part after the first underscore.
    ''' </summary>
    Private Function GetNotesInCustomSidebarFrame(ByVal tf As IDTextFrame, ByVal iddoc As Document) As List(Of NoteInfo)
        Dim listOfNote As New List(Of NoteInfo)
        For Each tsr As TextMetadata In TextMetadataUtilities.ExtractTextMetadata(tf.ParentStory, "HiddenNote", New BreakingChanges(m_DocPrefs))
            Dim notetype As String
            Dim noteid As String
            Dim t As Integer
            Dim NoteObj As NoteInfo
            Try
                ' Data without an underscore splits into one element, so parts(1) raises
                ' IndexOutOfRangeException; that note is reported, traced and skipped. For "a_b_c"
                ' only "b" is parsed, and the stored NoteId is the whole trimmed Data, not the
                ' parsed id.
                Dim parts() As String = tsr.Data.Split("_"c)
                notetype = GetNoteType(parts(1))
                noteid = GetNoteId(parts(1))
            Catch ex As Exception When TypeOf ex Is IndexOutOfRangeException OrElse TypeOf ex Is ArgumentOutOfRangeException
                MessageBox.Show(String.Format(Localizer.Str("Invalid NoteId found in sidebar frame: {0}."), tsr.Data), Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Trace.TraceInformation(String.Format("~~~ Invalid NoteId found in sidebar frame: {0}.", tsr.Data))
                Continue For
            End Try
            t = CInt(noteid)
            NoteObj = New NoteInfo()
            NoteObj.NoteId = tsr.Data.Trim
            NoteObj.NoteType = notetype
            NoteObj.NoteText = tsr
            listOfNote.Add(NoteObj)
        Next 'tsr
        Return listOfNote
    End Function

    ''' <summary>
    ''' Runs one fitting pass. Note frames are moved off the body, the body's notes are gathered
    ''' afresh, and every frame, the body included, runs AdjustFrame; frames glued to an existing
    ''' body are adjusted just before the body's turn. A failing frame does not stop the pass, but
    ''' the result is False if any frame failed. Finally each non-body frame moves to its glue
    ''' point.
    ''' </summary>
    Private Function AdjustAllFrames(externalNotes As Dictionary(Of String, String)) As Boolean
        Dim success As Boolean = True
        MoveFramesOffOfBody()
        CheckCancel()

        m_InlineNotes = GatherNotesInBodyFrame()
        For Each fr As ClsSBFrame In m_Frames
            If fr.Name = "body" Then AdjustAnyFramesGluedToExistingBody(externalNotes)
            If Not fr.AdjustFrame(m_InlineNotes, externalNotes) Then success = False
            CheckCancel()
        Next
        For Each fr In m_Frames
            If LCase(fr.Name) <> "body" Then fr.MoveToGluePoint()
            CheckCancel()
        Next

        m_SBBodyFrame.InDesignTextFrame.Select()
        Return success
    End Function

    ''' <summary>
    ''' Gluing to the frame below or growing up pushes the frames above. Gluing to the page bottom or
    ''' growing down pushes the frames below. Any other combination pushes nothing.
    ''' </summary>
    Private Sub PushFramesAwayFromBody()
        ' The glue-below or grow-up branch is tested first. A body that grows up but is glued to
        ' the page bottom therefore pushes the frames above it, not below.
        If m_SBBodyFrame.GlueToPosition = GluePositionTypes.GpGlueToFrameBelow OrElse _
                        m_SBBodyFrame.GrowDirection = GrowDirectionTypes.GdUp Then
            m_SBBodyFrame.PushAwayAboveFrames()
        ElseIf m_SBBodyFrame.GlueToPosition = GluePositionTypes.GpGlueToPageBottom OrElse _
                    m_SBBodyFrame.GrowDirection = GrowDirectionTypes.GdDown Then
            m_SBBodyFrame.PushAwayBelowFrames()
        End If
    End Sub

    Public Sub ResetPageToDefaults() Implements Interfaces.ISBPage.ResetPageToDefaults
        ' Resets each frame in m_Frames. On a page created as empty the list is empty, so nothing
        ' happens.
        For Each sbf As ClsSBFrame In m_Frames
            sbf.ResetFrameToDefaults()
        Next 'sbf
    End Sub

    Private Function FramesAreBalanced() As Boolean
        ' With auto column balancing off, every page counts as balanced. Otherwise every frame
        ' must report ColsAreBalanced, and an empty list yields True.
        If Not PAGlobal.AppSettings.AutoColumnBalance Then Return True
        Return m_Frames.All(Function(sbf As ClsSBFrame) sbf.ColsAreBalanced)
    End Function

    Private Function BalanceFrames() As Boolean
        If Not PAGlobal.AppSettings.AutoColumnBalance Then Return True

        Dim success As Boolean = True

        ' Every frame is balanced even after an earlier one fails, so one bad frame does not leave
        ' the later frames unbalanced.
        For Each fr As ClsSBFrame In m_Frames
            CheckCancel()
            If Not fr.BalanceCols Then success = False
        Next 'fr

        Return success
    End Function

    ''' <summary>
    ''' Records only definitions glued to an existing frame's top or bottom, grouped by their
    ''' GlueToFrame name. For example, if "fn" and "xr" both glue to "body", the result holds "body"
    ''' → [fn, xr] in FrameDefs value order. Removing the key and adding it back leaves the same
    ''' list under it.
    ''' </summary>
    Private Sub SetupGluedToExistingMapping()
        m_GluedToExistingMappings = New Dictionary(Of String, List(Of SBFrameProperties))
        For Each frameDef As SBFrameProperties In M_SBPageDefs.FrameDefs.Values
            If frameDef.GluePosition <> GluePositionTypes.GpGlueToExistingFrameBottom AndAlso _
                frameDef.GluePosition <> GluePositionTypes.GpGlueToExistingFrameTop Then Continue For
            Dim listOfSBFrames As List(Of SBFrameProperties)
            If m_GluedToExistingMappings.Keys.Contains(frameDef.GlueToFrame) Then
                listOfSBFrames = m_GluedToExistingMappings(frameDef.GlueToFrame)
                m_GluedToExistingMappings.Remove(frameDef.GlueToFrame)
            Else
                listOfSBFrames = New List(Of SBFrameProperties)
            End If
            listOfSBFrames.Add(frameDef)
            m_GluedToExistingMappings.Add(frameDef.GlueToFrame, listOfSBFrames)
        Next
    End Sub

    ''' <summary>
    ''' Shrinks each note frame to its last baseline so the body starts with the most room.
    ''' </summary>
    Private Sub SetAllNoteFramesToSmallestSize()
        For Each frame In m_Frames
            If LCase(frame.Name) <> "body" Then frame.ReduceFrameHeightToLastBaseline()
            CheckCancel()
        Next
    End Sub

    ''' <summary>
    ''' Fits the page in phases. Note frames are shrunk and the body is fitted; if the notes still
    ''' do not fit, the body is halved until they do. A near-empty body gets a three-line fallback.
    ''' A fitting body is then grown toward its neighbour until growth stops, and a failing body is
    ''' cut one line at a time. The page is finished by trimming, balancing columns, validating and
    ''' updating the header. bodyFrameBalanceColsSuccess reports the last body column balance.
    ''' </summary>
    Public Function AdjustPage(ByVal externalNotes As Dictionary(Of String, String), ByRef bodyFrameBalanceColsSuccess As Boolean, ByVal useLibraryContent As Boolean, Optional ByVal nestedCall As Boolean = False) As Boolean Implements Interfaces.ISBPage.AdjustPage
        Dim success As Boolean
        Dim oldState As Object = Nothing
        Dim smallestSize As Boolean = False

        ' Check for split frames. If a page to left contains split frames, make sure its validation errors are
        ' corrected before letting this page adjust.
        If m_Pg.Side = idPageSideOptions.idRightHand AndAlso PageContainsSplitFrames() Then
            ' The previous page is loaded with createAsPrevPage True so that validating it does
            ' not move the selection. InitSbClass on that page also creates any frames it lacks.
            Dim prevsbpage As New ClsSBPage
            prevsbpage.InitSbClass(m_IdDoc, m_IdDoc.Pages.IDPrevious(m_Pg), m_DocPrefs, M_SBPageDefs, m_AdjProps, M_Scr, M_ParentSbDoc, M_CommonDoc, True)
            ' Only warn if there are errors in the left page.  If there are errors and this page is adjusted,
            ' items may not be included in frames that are split across the pages (esb versus sbar).
            With prevsbpage
                If Not .ValidateAllFrames("", False, False) Then
                    MessageBox.Show(Localizer.Str("The previous page contains validation errors and it shares split note frames with the current page. Please resolve the previous page issues before adjusting this page."), Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    Return False
                End If
            End With
        End If

        ' Starts True when auto-balancing is off or the body is not a balanced frame, so no
        ' balancing failure is reported in those cases. Otherwise the BalanceCols calls below set
        ' it.
        bodyFrameBalanceColsSuccess = Not PAGlobal.AppSettings.AutoColumnBalance OrElse Not m_SBBodyFrame.ThisFrameGetsBalanced

        SetAllNoteFramesToSmallestSize()    'This ensures there is the largest possible amount of room for the body text
        PushFramesAwayFromBody()
        ' First fit at the body's current size, after the note frames have been shrunk.
        success = AdjustAllFrames(externalNotes)
        ' Only when the body reports no references is it grown to its closest grow-to frame,
        ' balanced and fitted again.
        If success AndAlso Not m_SBBodyFrame.ContainsReferences Then
            PushFramesAwayFromBody()
            m_SBBodyFrame.ExpandToClosestGrowToFrame()

            bodyFrameBalanceColsSuccess = m_SBBodyFrame.BalanceCols
            CheckCancel()
            success = AdjustAllFrames(externalNotes)
            ' Less than one body line of room left means the body cannot usefully grow. For
            ' example, with 12 pt lines a 10 pt gap sets smallestSize, which skips the shrinking
            ' and growing phases.
            If success AndAlso m_SBBodyFrame.DistanceToClosestGrowToFrame <= m_DocPrefs.BodyLineSize Then smallestSize = True
        End If
        CheckCancel()

        If Not smallestSize Then
            PushFramesAwayFromBody()
            m_SBBodyFrame.ReduceFrameHeightToLastBaseline()

            bodyFrameBalanceColsSuccess = m_SBBodyFrame.BalanceCols()

            m_SBBodyFrame.ReduceFrameHeightToLastBaseline()
            CheckCancel()
            If m_SBBodyFrame.GrowDirection = GrowDirectionTypes.GdUp Then m_SBBodyFrame.MoveToGluePoint()
            success = AdjustAllFrames(externalNotes)
            CheckCancel()
            ' Halving loop: each pass halves the body, trims it to its last baseline, resets the
            ' last column set and refits. It ends when a fit succeeds or BodyCannotBeCut. For
            ' example, a 480 pt body tries about 240 pt, then 120 pt, each trimmed to a baseline.
            Do Until success OrElse BodyCannotBeCut()
                CheckCancel()
                m_SBBodyFrame.ReduceFrameByHalf()

                m_SBBodyFrame.ReduceFrameHeightToLastBaseline()

                m_SBBodyFrame.ResetLastColumnSetToInitialValues()
                If m_SBBodyFrame.GrowDirection = GrowDirectionTypes.GdUp Then m_SBBodyFrame.MoveToGluePoint()

                CheckCancel()
                PushFramesAwayFromBody()
                If AdjustAllFrames(externalNotes) Then success = True
                CheckCancel()
            Loop
        End If

        ' A fitting but empty body gets one more chance. It is made three lines taller and then
        ' refitted at roughly three, two and one lines above its starting size (with 12 pt lines:
        ' +36, +24 and +12 pt), stopping at the first fit. If none fits, the page fails.
        If success AndAlso BodyCannotBeCut() AndAlso PageIsEmpty() Then
            m_SBBodyFrame.ChangeFrameHeightByAmount(m_DocPrefs.BodyLineSize * 3)
            m_SBBodyFrame.ResetLastColumnSetToInitialValues()

            For i As Integer = 1 To 3
                CheckCancel()

                PushFramesAwayFromBody()
                m_SBBodyFrame.ReduceFrameHeightToLastBaselineIfLessThanOneLineBlankSpaceRemains(m_DocPrefs.BodyLineSize)

                If AdjustAllFrames(externalNotes) Then
                    smallestSize = True
                    Exit For
                End If
                CheckCancel()

                ' The body shrinks by one line only between tries, not after the third.
                If i < 3 Then
                    m_SBBodyFrame.ChangeFrameHeightByAmount(-m_DocPrefs.BodyLineSize)
                    m_SBBodyFrame.ResetLastColumnSetToInitialValues()
                End If
            Next

            If Not smallestSize Then Return False       'there is a problem -- not enough space even for smallest body
        End If

        CheckCancel()

        ' Growing phase: the body fits but may be smaller than the space allows. Each pass grows
        ' it toward its closest grow-to frame until a fit fails, CannotIncreaseBody becomes True,
        ' or one of the exits below finds that a pass changed nothing.
        If Not smallestSize AndAlso success Then
            PushFramesAwayFromBody()

            Do Until Not success OrElse CannotIncreaseBody()
                CheckCancel()
                ' Bounds at the start of the pass. The top (index 0) or the bottom (index 2) is
                ' compared later to detect a pass that moved nothing.
                Dim bodyGb() As Double = Module1.DoubleArray(m_SBBodyFrame.InDesignTextFrame.GeometricBounds)

                ' Gaps under three body lines are closed in one step. Larger gaps use the partial
                ' expansion, and when that returns False no more growth is possible. For example,
                ' with 12 pt lines a 30 pt gap is closed at once, while a 100 pt gap is approached
                ' in steps.
                If m_SBBodyFrame.DistanceToClosestGrowToFrame < m_DocPrefs.BodyLineSize * 3 Then
                    m_SBBodyFrame.ExpandToClosestGrowToFrame()
                ElseIf Not m_SBBodyFrame.ExpandTowardClosestGrowToFrameBy50Percent Then
                    Exit Do
                End If
                Dim bodyGbAfter As Double() = Module1.DoubleArray(m_SBBodyFrame.InDesignTextFrame.GeometricBounds)
                ' A frame at full size is trimmed back to its last baseline, and so is the body on
                ' the document's last page once it no longer overflows, so empty space is not
                ' kept.
                If m_SBBodyFrame.ExpandedToMax OrElse (m_IdDoc.Pages.IDLast.Name = m_Pg.Name AndAlso Not m_SBBodyFrame.Overflows) Then
                    m_SBBodyFrame.ReduceFrameHeightToLastBaseline()
                End If
                m_SBBodyFrame.ResetLastColumnSetToInitialValues()
                CheckCancel()

                ' On the last page with all text placed, the body is sized by
                ' LastPageBalanceColumns instead of growing further. If that and validation both
                ' succeed, the page is done. A body threaded onward from the last page is reported
                ' as invalid data.
                If m_IdDoc.Pages.IDLast.Name = m_Pg.Name AndAlso Not m_SBBodyFrame.Overflows Then
                    If Not IsNothing(m_SBBodyFrame.InDesignTextFrame.NextTextFrame) Then Throw New InvalidPADataException("The last page cannot be balanced because the body frame is threaded to another frame.", Localizer.Str("The last page cannot be balanced because the body frame is threaded to another frame."))
                    If LastPageBalanceColumns() AndAlso ValidateAllFrames("", False, False) Then
                        smallestSize = True
                        success = smallestSize
                        Exit Do    '11/13/14
                    End If
                End If

                ' Frames glued to the body's edges must follow its new size before the body's
                ' columns are balanced and trimmed.
                AdjustAnyFramesGluedToExistingBody(externalNotes)
                bodyFrameBalanceColsSuccess = m_SBBodyFrame.BalanceCols()
                m_SBBodyFrame.ReduceFrameHeightToLastBaseline()

                CheckCancel()

                ' When growing up, the glue point fixes the bottom, so progress shows in the top
                ' edge. If the top has not moved since the start of the pass, the body gets a full
                ' expansion and a trim. If the top still has not moved, the loop ends.
                If m_SBBodyFrame.GrowDirection = GrowDirectionTypes.GdUp Then
                    m_SBBodyFrame.MoveToGluePoint()
                    If PrettyDarnClose(bodyGb(0), m_SBBodyFrame.InDesignTextFrame.IDGeometricBounds(0)) Then
                        m_SBBodyFrame.ExpandToClosestGrowToFrame()
                        m_SBBodyFrame.ResetLastColumnSetToInitialValues()
                        CheckCancel()
                        m_SBBodyFrame.ReduceFrameHeightToLastBaselineIfLessThanOneLineBlankSpaceRemains(m_DocPrefs.BodyLineSize)
                        m_SBBodyFrame.MoveToGluePoint()
                        CheckCancel()
                        If success AndAlso PrettyDarnClose(bodyGb(0), m_SBBodyFrame.InDesignTextFrame.IDGeometricBounds(0)) Then
                            Exit Do
                        End If
                    End If
                ElseIf PrettyDarnClose(bodyGb(2), m_SBBodyFrame.InDesignTextFrame.IDGeometricBounds(2)) AndAlso _
                    PrettyDarnClose(GbHeight(bodyGbAfter), GbHeight(m_SBBodyFrame.InDesignTextFrame.IDGeometricBounds)) Then
                    ' For other grow directions, progress shows in the bottom edge. When neither
                    ' the bottom nor the post-expansion height changed, the body re-expands by the
                    ' height difference, closes the gap, rebalances and trims. The loop ends if
                    ' the bottom is still unchanged.
                    m_SBBodyFrame.ExpandTowardClosestGrowToFrameByAmount(GbHeight(bodyGbAfter) - GbHeight(m_SBBodyFrame.InDesignTextFrame.IDGeometricBounds))
                    m_SBBodyFrame.ExpandToClosestGrowToFrame()
                    m_SBBodyFrame.ResetLastColumnSetToInitialValues()
                    bodyFrameBalanceColsSuccess = m_SBBodyFrame.BalanceCols()
                    CheckCancel()
                    m_SBBodyFrame.ReduceFrameHeightToLastBaselineIfLessThanOneLineBlankSpaceRemains(m_DocPrefs.BodyLineSize)
                    If success AndAlso PrettyDarnClose(bodyGb(2), m_SBBodyFrame.InDesignTextFrame.IDGeometricBounds(2)) Then
                        Exit Do
                    End If
                End If

                ' Bounds before the fit. On failure they are stored in oldState, whose only role
                ' is to switch on the shrinking phase below.
                Dim bodyGbBeforeAdjusting = m_SBBodyFrame.InDesignTextFrame.GeometricBounds
                CheckCancel()
                If AdjustAllFrames(externalNotes) Then
                    success = True
                    PushFramesAwayFromBody()
                Else
                    oldState = bodyGbBeforeAdjusting
                    success = False
                End If
                CheckCancel()
                Dim bodyAdjustedGb = m_SBBodyFrame.InDesignTextFrame.GeometricBounds

                ' Check if bottom of body frame is escaping glue to below. This can happen if first or last note frame gets moved from prev to current or current to prev page
                If success AndAlso GbHeight(bodyGbAfter) > GbHeight(m_SBBodyFrame.InDesignTextFrame.IDGeometricBounds) Then
                    ' If the body lost more than a quarter line since expanding (3 pt with 12 pt
                    ' lines), it re-expands by the difference. If it then cannot grow at all, the
                    ' post-fit bounds are restored and the loop ends.
                    If Not DoubleEquals(GbHeight(bodyGbAfter), GbHeight(m_SBBodyFrame.InDesignTextFrame.IDGeometricBounds), m_DocPrefs.BodyLineSize / 4) Then
                        m_SBBodyFrame.ExpandTowardClosestGrowToFrameByAmount(GbHeight(bodyGbAfter) - GbHeight(m_SBBodyFrame.InDesignTextFrame.IDGeometricBounds))
                        m_SBBodyFrame.ResetLastColumnSetToInitialValues()
                        m_SBBodyFrame.ReduceFrameHeightToLastBaselineIfLessThanOneLineBlankSpaceRemains(m_DocPrefs.BodyLineSize)
                        If CannotIncreaseBody() Then
                            m_SBBodyFrame.InDesignTextFrame.GeometricBounds = bodyAdjustedGb
                            Exit Do
                        End If
                    End If
                End If

                CheckCancel()
            Loop
        End If

        CheckCancel()

        ' Shrinking phase after a failed growth step. On each pass the body loses one body line
        ' and is trimmed, its glued frames and columns follow, and the notes are refitted. The
        ' phase ends when a fit succeeds or the body cannot be cut.
        If Not smallestSize AndAlso Not success AndAlso oldState IsNot Nothing Then
            Do Until smallestSize OrElse BodyCannotBeCut()
                CheckCancel()

                m_SBBodyFrame.ChangeFrameHeightByAmount(-m_DocPrefs.BodyLineSize)
                m_SBBodyFrame.ResetLastColumnSetToInitialValues()
                m_SBBodyFrame.ReduceFrameHeightToLastBaseline()
                AdjustAnyFramesGluedToExistingBody(externalNotes)
                bodyFrameBalanceColsSuccess = m_SBBodyFrame.BalanceCols()
                CheckCancel()
                m_SBBodyFrame.ReduceFrameHeightToLastBaseline()
                If m_SBBodyFrame.GrowDirection = GrowDirectionTypes.GdUp Then m_SBBodyFrame.MoveToGluePoint()
                PushFramesAwayFromBody()
                CheckCancel()
                smallestSize = AdjustAllFrames(externalNotes)
                CheckCancel()
            Loop
        End If
        ' A successful fit that never set smallestSize is accepted as final.
        If Not smallestSize AndAlso success Then smallestSize = success

        CheckCancel()

        ' Finishing: trim, balance and trim the body, then move it and every frame to their glue
        ' points. A refit runs only if validation then fails. The header is updated from the
        ' settled body.
        If smallestSize Then
            m_SBBodyFrame.ReduceFrameHeightToLastBaseline()
            GetAroundCS5KeepWithNextBug()
            bodyFrameBalanceColsSuccess = m_SBBodyFrame.BalanceCols()
            CheckCancel()
            m_SBBodyFrame.ReduceFrameHeightToLastBaseline()
            m_SBBodyFrame.MoveToGluePoint()
            For Each fr As ClsSBFrame In m_Frames
                fr.MoveToGluePoint()
                CheckCancel()
            Next 'fr
            If Not ValidateAllFrames("", False, False) Then smallestSize = AdjustAllFrames(externalNotes)
            UpdateSBHeader()
        End If

        CheckCancel()

        ' Balances all frames' columns. A page already balanced is just validated. Otherwise the
        ' frames are balanced and validated, and if errors remain, the whole adjustment is rerun
        ' and the frames are balanced once more.
        If smallestSize Then
            Dim errorString As String = ""
            If FramesAreBalanced() Then
                smallestSize = ValidateAllFrames(errorString, False, False)
            ElseIf BalanceFrames() Then
                If ValidateAllFrames(errorString, False, False) Then
                    smallestSize = True
                Else
                    CheckCancel()
                    ' The inner run differs only in nestedCall, which stops it from recording
                    ' ignored problems itself.
                    smallestSize = AdjustPage(externalNotes, bodyFrameBalanceColsSuccess, useLibraryContent, True)
                    If smallestSize Then
                        CheckCancel()
                        BalanceFrames()
                        smallestSize = ValidateAllFrames(errorString, False, False)
                    End If
                End If
            Else
                ValidateAllFrames(errorString, False, False)
            End If
        End If

        CheckCancel()

        ' Problems are recorded only by the outermost call and only when IgnoreProblems is set, so
        ' a nested rerun does not log them twice.
        If Not bodyFrameBalanceColsSuccess AndAlso
            IgnoreProblems AndAlso Not nestedCall Then
            RecordIgnoredProblem(m_IdDoc.Name, m_Pg, Localizer.Str("Failed to balance columns in body frame on page: " & m_Pg.Name))
        End If

        If Not smallestSize AndAlso IgnoreProblems AndAlso Not nestedCall Then
            RecordIgnoredProblem(m_IdDoc.Name, m_Pg, Localizer.Str("Adjust failed on page: " & m_Pg.Name))
        End If

        ' A body left with no text means all of it was pushed on. The frames return to their
        ' initial positions and the page reports failure, whatever the earlier phases returned.
        If PageIsEmpty() Then
            MsgBox(Localizer.Str("There appears to be a problem on this page causing all text to be pushed to the next page. Check the paragraph style's 'Keep Options' to see if too many consecutive paragraphs have 'Keep with Next' set or perhaps the 'Start Paragraph' is set to 'On Next Page'.") & vbCrLf & vbCrLf &
                   Localizer.Str("Or there may to be too much note material on this page to fit. If so you will need to resolve this problem manually. Perhaps splitting one or more note frames across the spread may help. "), MsgBoxStyle.Critical)
            ResetAllFrameLocations()
            Return False
        End If
        ' And does not short-circuit, so when useLibraryContent is set the library check and its
        ' dialogs run even when smallestSize is False.
        Return smallestSize And (Not useLibraryContent OrElse Not WarnIfAvailableLibItemsOnPage())
    End Function

    ''' <summary>
    ''' Takes the last hidden chapter marker in the body and collects available library items whose
    ''' reference is at or before that chapter's last verse, skipping items marked NoWarning. Each
    ''' item is selected and, outside test mode, offered in a dialog. Returns True when the user
    ''' placed an item or left one unresolved, so the caller treats the page as unfinished.
    ''' </summary>
    Public Function WarnIfAvailableLibItemsOnPage() As Boolean
        Dim success As Boolean = True
        'See if any hidden chapters are on this page
        If M_ParentSbDoc(False) Is Nothing AndAlso M_ParentSbDoc.UsedItemsLibrary(False) Is Nothing Then Return False
        Dim HiddenChaptersInBody As New List(Of String)
        M_CommonDoc.Gatherer1.GatherHiddenChaptersInFrame(HiddenChaptersInBody, BodyFrame, True, m_DocPrefs)
        If HiddenChaptersInBody.Count > 0 Then
            ' Only the last chapter marker counts, because items up to its final verse belong on
            ' or before this page.
            Dim bodyHiddenChapter As HiddenChapter = New HiddenChapter(HiddenChaptersInBody.Last.ToString, BodyFrame.ParentPage.Name)

            Dim Pic1 As New SortedDictionary(Of String, Asset)
            For Each rv In M_ParentSbDoc(False).Assets.IDToList
                Dim pa As Asset = DirectCast(rv, Asset)
                Dim rf As VerseRef
                Try
                    ' An item whose reference cannot be parsed aborts the whole check with a
                    ' message naming that item.
                    rf = ReferenceUtilities.HiddenChapterToVerseRef(pa.ReferenceGet, M_CommonDoc.ScrText.Settings.Versification)
                Catch ex As InvalidPADataException
                    Dim name = pa.Name
                    Dim description = pa.Description
                    Dim msgMinusLocalizations As String = String.Format("The available item with name=""{0}"" and description=""{1}"" does not have a valid reference. Remove it from your available items library.", name, description)
                    Dim msgLocalized As String = String.Format(Localizer.Str("The available item with name=""{0}"" and description=""{1}"" does not have a valid reference. Remove it from your available items library."), name, description)
                    Throw New InvalidPADataException(msgMinusLocalizations, msgLocalized)
                End Try
                If rf.BBBCCCVVVS <= bodyHiddenChapter.LastVerseRef(M_CommonDoc.ScrText.Settings.Versification).BBBCCCVVVS Then
                    If pa.StatusGet = Extensions.IDExtensionsForSBAssets.AssetStatusTypes.NoWarning Then Continue For
                    ' Keys must be unique, so a clash appends "1": three items with key k become
                    ' k, k1 and k11. The sorted dictionary then visits them in key string order.
                    Dim key As String = rf.BBBCCCVVVS
                    While Pic1.ContainsKey(key)
                        key &= "1"
                    End While
                    Pic1.Add(key, pa)
                End If
            Next

            If Pic1.Count > 0 Then
                For Each kvp In Pic1
                    Dim pa = kvp.Value
                    pa.Select()
                    ' Test mode skips the dialog, marks every item NotUsing and moves it to the
                    ' used-items library.
                    If UI.TestMode Then
                        pa.StatusSet(Extensions.IDExtensionsForSBAssets.AssetStatusTypes.NotUsing)
                        M_ParentSbDoc.UpdateAssetDescription(MoveAsset(pa, M_ParentSbDoc(False), M_ParentSbDoc.UsedItemsLibrary(False)))
                    Else
                        Dim dlg As New FrmLibraryItemsMsgBox(pa)
                        Select Case dlg.ShowDialog(My.Forms.FrmPublishingAssistant)
                            ' Yes places the item on this page at the top margin and moves it to
                            ' the used library; the page then needs adjusting again.
                            Case DialogResult.Yes
                                Trace.TraceInformation("~~~ Place Item on Page.")
                                m_Pg.Select()
                                M_ParentSbDoc.UpdateAssetDescription(MoveAsset(PlaceAssetOnPage(pa), M_ParentSbDoc(False), M_ParentSbDoc.UsedItemsLibrary(False)))
                                success = False
                            ' Other answers are handled according to the status the dialog left on
                            ' the item.
                            Case Else
                                If pa.StatusGet = Extensions.IDExtensionsForSBAssets.AssetStatusTypes.NotUsing Then
                                    Trace.TraceInformation("~~~ Not Using Item.")
                                    M_ParentSbDoc.UpdateAssetDescription(MoveAsset(pa, M_ParentSbDoc(False), M_ParentSbDoc.UsedItemsLibrary(False)))
                                ElseIf pa.StatusGet = Extensions.IDExtensionsForSBAssets.AssetStatusTypes.NoWarning Then
                                    Trace.TraceInformation("~~~ Don't Warn Again.")
                                    M_ParentSbDoc.UpdateAssetDescription(pa)    'sets status to don't warn again
                                ElseIf pa.StatusGet = Extensions.IDExtensionsForSBAssets.AssetStatusTypes.NoStatus Then
                                    Trace.TraceInformation("~~~ OK.")
                                    pa.Select()
                                    success = False
                                End If
                        End Select
                    End If
                Next
            End If
        Else
            Return False    'not an error
        End If
        Return Not success
    End Function

    ''' <summary>
    ''' The placed group is moved onto the page, then its top-left corner is set to the first text
    ''' margin horizontally and the top margin vertically. gb holds x then y for Move.
    ''' </summary>
    Private Function PlaceAssetOnPage(sbAsset As Asset) As Group
        Dim grpobj = sbAsset.PlaceAsset(M_CommonDoc.IdDoc)
        Dim grp = DirectCast(IDO.FirstItem(grpobj), Group)
        grp.Move(m_Pg)

        'Move to first available margin
        Dim gb(1) As Double
        Dim arr = grp.IDGeometricBounds
        AdjustGbLeftRightMargins(m_Pg, arr, M_CommonDoc.DocPrefs.RTL)
        gb(0) = arr(1)
        gb(1) = m_Pg.MarginPreferences.IDTop
        grp.Move(gb)
        Return grp
    End Function

    ''' <summary>
    ''' Requires m_InlineNotes from an earlier gather and a frame in m_Frames for each mapped
    ''' definition; otherwise First raises InvalidOperationException. The "body" key is matched
    ''' case-sensitively.
    ''' </summary>
    Private Sub AdjustAnyFramesGluedToExistingBody(externalNotes As Dictionary(Of String, String))
        If m_GluedToExistingMappings.Keys.Contains("body") Then
            For Each fProp In m_GluedToExistingMappings("body")
                Dim frame = (From s In m_Frames Where s.Name = fProp.SbfName).First
                frame.AdjustFrame(m_InlineNotes, externalNotes)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns each frame to its initial position; AdjustPage uses this after an adjustment leaves
    ''' the page empty.
    ''' </summary>
    Private Sub ResetAllFrameLocations()
        For Each sbf As ClsSBFrame In m_Frames
            sbf.InitializeFrame()
        Next 'sbf

    End Sub

    ''' <summary>
    ''' Any threaded frame counts as split, except those whose Name starts with "body" and unnamed
    ''' ones. This test uses Name, while the other lookups use labels.
    ''' </summary>
    Private Function PageContainsSplitFrames() As Boolean
        Dim nMax As Integer = m_Pg.TextFrames.Count
        For n As Integer = 1 To nMax
            Dim tf As IDTextFrame = m_Pg.TextFrames.IDItem(n)
            If tf.Name.StartsWith("body") OrElse tf.Name = "" Then
                Continue For
            End If
            If tf.NextTextFrame IsNot Nothing OrElse tf.PreviousTextFrame IsNot Nothing Then Return True
        Next 'n
        Return False
    End Function

    ''' <summary>
    ''' Halves the body until its text overflows, then grows it one body line at a time until it
    ''' fits, before balancing columns. For example, a 400 pt frame with 150 pt of text halves to
    ''' 200, then 100 (overflow), then grows in 12 pt steps to 160.
    ''' </summary>
    Private Function LastPageBalanceColumns() As Boolean
        While Not m_SBBodyFrame.Overflows
            CutSBFrameByHalf(m_SBBodyFrame)
        End While
        While m_SBBodyFrame.Overflows
            m_SBBodyFrame.ChangeFrameHeightByAmount(m_DocPrefs.BodyLineSize)
        End While
        Return m_SBBodyFrame.BalanceCols()
    End Function

    ''' <summary>
    ''' Height from InDesign bounds ordered top, left, bottom, right; for example {72, 36, 500, 400}
    ''' gives 428.
    ''' </summary>
    Private Shared Function GbHeight(ByVal gb() As Double) As Double
        Return gb(2) - gb(0)
    End Function

    Private Sub GetAroundCS5KeepWithNextBug()
    End Sub

    Public Function BodyFrameOverflows() As Boolean
        Return m_SBBodyFrame.Overflows
    End Function

    Public Function PageName() As String Implements Interfaces.ISBPage.PageName
        Return m_Pg.Name
    End Function

    Public Shadows ReadOnly Property Page() As InDesign.Page Implements Interfaces.ISBPage.Page
        Get
            Return m_Pg
        End Get
    End Property

    Public Function PageIsEmpty() As Boolean
        Return m_SBBodyFrame.IsEmpty()
    End Function

    ''' <summary>
    ''' True when a downward-growing body already extends below the bottom margin, or when
    ''' DoubleEquals, given BodyLineSize as its third argument, treats the gap to the closest
    ''' grow-to frame as no gap.
    ''' </summary>
    Private Function CannotIncreaseBody() As Boolean
        Dim bodyGrow As Double = m_SBBodyFrame.DistanceToClosestGrowToFrame
        Dim bodyGb() As Double = m_SBBodyFrame.InDesignTextFrame.IDGeometricBounds
        Dim bottomMargin As Double = m_Pg.IDBounds(2) - m_Pg.MarginPreferences.IDBottom
        ' The bottom margin position is the page bottom minus the margin, for example 792 − 54 =
        ' 738.
        Return (m_SBBodyFrame.GrowDirection = GrowDirectionTypes.GdDown AndAlso bodyGb(2) > bottomMargin) OrElse DoubleEquals(bodyGb(2) + bodyGrow, bodyGb(2), m_DocPrefs.BodyLineSize)
    End Function

    Private Function BodyCannotBeCut() As Boolean
        ' A body with fewer lines than columns plus one cannot be halved further. With 2 columns,
        ' 2 lines stop the cutting while 3 lines allow it.
        Return m_SBBodyFrame.InDesignTextFrame.Lines.Count < m_SBBodyFrame.InDesignTextFrame.TextFramePreferences.TextColumnCount + 1
    End Function

    ''' <summary>
    ''' Keeps the edge the frame grows from: a frame growing up has its top moved down, otherwise
    ''' the bottom moves up. For example, top 100 and bottom 500 give a half of 200, so growing up
    ''' yields top 300, otherwise bottom 300.
    ''' </summary>
    Private Sub CutSBFrameByHalf(ByVal sbFrame As ClsSBFrame)
        Dim gb() As Double = IDUtilities.MyGetGeometricBounds(sbFrame.InDesignTextFrame)
        Dim halfHeight As Double = (gb(2) - gb(0)) / 2

        If sbFrame.GrowDirection = GrowDirectionTypes.GdUp Then
            gb(0) += halfHeight
        Else
            gb(2) -= halfHeight
        End If
        IDUtilities.MySetGeometricBounds(sbFrame.InDesignTextFrame, gb)
    End Sub

    ''' <summary>
    ''' Checks every non-body frame's notes against the body's notes. It then reports body notes
    ''' whose IDs are keys of the external notes as missing from the page, and checks each frame's
    ''' balance. Errors accumulate in errorList, and each check runs even after one fails. Header
    ''' update and header validation are optional.
    ''' </summary>
    Public Function ValidateAllFrames(ByRef errorList As String, ByVal updateHeader As Boolean, ByVal validateHeader As Boolean) As Boolean Implements Interfaces.ISBPage.ValidateAllFrames

        Dim success As Boolean = True
        Dim Notes As List(Of NoteInfo) = GatherNotesInBodyFrame()
        For Each fr As ClsSBFrame In m_Frames
            CheckCancel()
            If LCase(fr.Name) <> "body" Then
                If Not fr.ValidateFrameNotes(True, Notes, errorList) Then success = False
            End If
        Next 'fr

        Dim ExternalNotes As Dictionary(Of String, String) = M_ParentSbDoc.GetExternalNotes()
        CheckCancel()

        If Not IsNothing(M_ParentSbDoc(False)) Then
            ' When M_ParentSbDoc(False) is not Nothing, notes of type "esb" are dropped before the
            ' missing-note check.
            Notes.RemoveAll(Function(x) x.NoteType = "esb")
        End If

        Dim str As String = ""
        For Each n As NoteInfo In Notes
            If ExternalNotes.ContainsKey(n.NoteId) Then str &= vbCrLf & vbTab & ExternalNotes(n.NoteId)
        Next
        If str.Length > 0 Then
            errorList &= String.Format(Localizer.Str("The body frame contains {0} note(s) that are missing from the page note frames:"), Notes.Count) & str & vbCrLf
            success = False
        End If

        For Each f As ClsSBFrame In m_Frames
            CheckCancel()
            If Not f.ValidateFrameBalance(True, errorList) Then success = False
        Next f

        If updateHeader Then UpdateHeaderFooter()

        Dim headerFooterStatus As String = ""
        If validateHeader AndAlso Not ValidateHeaderFooter(headerFooterStatus) Then
            errorList &= String.Format(Localizer.Str("Header/Footer is incorrect on page {0}."), m_Pg.Name) & headerFooterStatus
            success = False
        End If

        ' A page created as the previous page leaves the selection alone, so the caller's page
        ' stays selected.
        If Not m_CreateAsPrevPage Then m_SBBodyFrame.InDesignTextFrame.Select()

        Return success
    End Function

    ''' <summary>
    ''' Matches the frame name exactly and case-sensitively, returning Nothing when absent. The
    ''' note-frame shrink, expand and reset methods turn that Nothing into False.
    ''' </summary>
    Public Function GetSBFrame(ByVal label As String) As ClsSBFrame
        Return (From sbf As ClsSBFrame In m_Frames Where sbf.Name = label).FirstOrDefault
    End Function

    Private Sub MoveFramesOffOfBody()     'Not applicable to SB
        ' Each non-body frame is moved clear of the body frame before a fitting pass.
        For Each tf As ClsSBFrame In m_Frames
            If LCase(tf.Name) <> "body" Then tf.MoveOffFrame(m_SBBodyFrame.InDesignTextFrame)
            CheckCancel()
        Next 'tf
    End Sub

    Public Function ShrinkBody() As Boolean Implements Interfaces.ISBPage.ShrinkBody
        Return m_SBBodyFrame.ShrinkAllParas()
    End Function

    Public Function ShrinkNoteFrame(ByVal tf As IDTextFrame) As Boolean Implements Interfaces.ISBPage.ShrinkNoteFrame
        Dim sbf As ClsSBFrame = GetSBFrame(tf.Label)
        If Not IsNothing(sbf) Then Return sbf.ShrinkAllParas

        Return False
    End Function

    Public Function ExpandBody() As Boolean Implements Interfaces.ISBPage.ExpandBody
        Return m_SBBodyFrame.ExpandAllParas
    End Function

    Public Function ExpandNoteFrame(ByVal tf As IDTextFrame) As Boolean Implements Interfaces.ISBPage.ExpandNoteFrame
        Dim sbf As ClsSBFrame = GetSBFrame(tf.Label)
        If Not IsNothing(sbf) Then Return sbf.ExpandAllParas

        Return False
    End Function

    Public Function ResetNoteFrame(ByVal tf As IDTextFrame) As Boolean Implements Interfaces.ISBPage.ResetNoteFrame
        Dim sbf As ClsSBFrame = GetSBFrame(tf.Label)
        If Not IsNothing(sbf) Then Return sbf.ResetAllParas

        Return False
    End Function

    Public Function ResetBody() As Boolean Implements Interfaces.ISBPage.ResetBody
        Return m_SBBodyFrame.ResetAllParas
    End Function

    ''' <summary>
    ''' Header and footer text come from the body frame alone. On the document's first page the
    ''' header is always blank. The footer there becomes a centred page number when that preference
    ''' is set, otherwise blank when first-page numbers are off, otherwise it keeps the computed
    ''' text.
    ''' </summary>
    Private Sub PageHeaderFooterStrings(ByRef headerString As String, ByRef footerString As String)
        Dim bodyFrameList As New List(Of IDTextFrame)
        bodyFrameList.Add(BodyFrame)
        headerString = M_CommonDoc.Gatherer1.CalculateHeaderFooterDataForFrames(True, m_Pg, bodyFrameList, Nothing, m_DocPrefs, New OperationOptions())
        footerString = M_CommonDoc.Gatherer1.CalculateHeaderFooterDataForFrames(False, m_Pg, bodyFrameList, Nothing, m_DocPrefs, New OperationOptions())
        Dim firstPage As Boolean = m_Pg.Name = m_IdDoc.Pages.IDFirst.Name

        If firstPage Then
            If m_DocPrefs.NeedSpecialFirstPageFooterPageNumbers Then
                footerString = M_CommonDoc.Gatherer1.CalculateCenteredPageNumberForFrames(m_Pg.Name)
            ElseIf m_DocPrefs.ShowPageNumberFirstPage = False Then
                footerString = ""
            End If
            headerString = ""
        End If

    End Sub

    ''' <summary>
    ''' Makes sure the "headFootRefText" character style exists before placing text. A missing
    ''' header or footer frame is tolerated and reported through Trace.Fail only when IsFirstTime.
    ''' </summary>
    Public Sub UpdateSBHeader() Implements Interfaces.ISBPage.UpdateSBHeader
        EnsureCharacterStyleExists("headFootRefText", m_IdDoc, "head")
        Dim headerString As String = ""
        Dim footerString As String = ""

        PageHeaderFooterStrings(headerString, footerString)

        If headerFrame Is Nothing Then
            If IsFirstTime() Then Trace.Fail("Expected header frame.")
        Else
            MapAndPlaceHeaderFooter(M_CommonDoc.Job, headerFrame, headerString, True, m_Pg, "")
        End If
        If FooterFrame Is Nothing Then
            If IsFirstTime() Then Trace.Fail("Expected footer frame.")
        Else
            MapAndPlaceHeaderFooter(M_CommonDoc.Job, FooterFrame, footerString, False, m_Pg, "")
        End If
    End Sub

    ''' <summary>
    ''' Fails with empty details when either frame is missing. Otherwise each frame's mapped text
    ''' must match the freshly computed string, and the first mismatch fills details.
    ''' </summary>
    Public Overrides Function ValidateHeaderFooter(ByRef details As String) As Boolean

        Dim headerString As String = ""
        Dim footerString As String = ""

        PageHeaderFooterStrings(headerString, footerString)

        If headerFrame Is Nothing OrElse FooterFrame Is Nothing Then
            details = ""
            Return False
        End If

        If Not CheckMappedHeaderFooter(m_Pg, headerFrame, M_CommonDoc.Job, headerString, True, details) Then Return False
        If Not CheckMappedHeaderFooter(m_Pg, FooterFrame, M_CommonDoc.Job, footerString, False, details) Then Return False

        Return True
    End Function

#Region "Splitting Notes Frames"

    ''' <summary>
    ''' Rebuilds m_Frames with one wrapper per definition in FrameDefs value order, skipping "sbar"
    ''' when sidebars are manual. Glue and grow are set up in a second loop, after every wrapper
    ''' exists. The header and footer are then found or requested through the events, and any
    ''' "pgnum" frame is deleted.
    ''' </summary>
    Private Sub FindSbFrames()
        m_Frames = New List(Of ClsSBFrame)
        For Each de As SBFrameProperties In M_SBPageDefs.FrameDefs.Values
            If M_SBPageDefs.ManualSideBars AndAlso de.SbfName = "sbar" Then Continue For
            Dim tf As IDTextFrame = GetFrameByLabel(de.SbfName, m_Pg)
            Dim sbf As New ClsSBFrame
            sbf.Init(m_IdDoc, m_Pg, m_DocPrefs, tf, de, M_SBPageDefs.CategoryDefs, Me, m_AdjProps, M_Scr, m_CreateAsPrevPage, M_CommonDoc.Job)
            m_Frames.Add(sbf)
            If LCase(sbf.Name) = "body" Then
                m_SBBodyFrame = sbf
            End If
        Next        'de

        For Each sbf As ClsSBFrame In m_Frames
            sbf.SetupGlueAndGrow()
        Next 'sbf

        headerFrame = GetFrameByLabel("headerref", m_Pg)
        If headerFrame Is Nothing Then
            RaiseEvent CreateMissingHeaderFrame(m_Pg, headerFrame)
        End If

        FooterFrame = GetFrameByLabel("footer", m_Pg)
        If FooterFrame Is Nothing Then
            RaiseEvent CreateMissingFooterFrame(m_Pg, FooterFrame)

        End If

        'REMOVE LEGACY PG NUM FRAMES if they exist
        Dim dropPgNumFrame As IDTextFrame = GetFrameByLabel("pgnum", m_Pg)
        If dropPgNumFrame IsNot Nothing Then dropPgNumFrame.Delete()

    End Sub

    ''' <summary>
    ''' Threads this page's frame after the previous page's frame with the same label. On the first
    ''' page, or when the previous page lacks that frame, nothing is linked.
    ''' </summary>
    Private Sub LinkFrameToPreviousPage(ByVal tf As IDTextFrame, ByVal name As String)
        If m_Pg.Name <> m_IdDoc.Pages.IDFirst.Name Then
            Dim prevPg As InDesign.Page = m_IdDoc.Pages.IDPrevious(m_Pg)
            Dim prevTf As IDTextFrame = GetFrameByLabel(name, prevPg)
            If Not IsNothing(prevTf) Then tf.PreviousTextFrame = prevTf
        End If
    End Sub

    ''' <summary>
    ''' The SFM names of every frame definition are joined with "|" and split back into an array, so
    ''' "f", "x" and "esb" give {"f","x","esb"}. With no names at all the split yields a single
    ''' empty string. The array and the body frame go to GatherNotesInObject.
    ''' </summary>
    Private Function GatherNotesInBodyFrame() As List(Of NoteInfo)
        Dim s As String = ""
        For Each de As SBFrameProperties In M_SBPageDefs.FrameDefs.Values
            For Each sfm As SBSfm In de.SbfSfms
                If s = "" Then
                    s = sfm.SFMName
                Else
                    s &= "|" & sfm.SFMName
                End If
            Next 'sfm
        Next 'de
        Return GatherNotesInObject(m_SBBodyFrame.InDesignTextFrame, m_IdDoc, m_DocPrefs, s.Split("|"c))
    End Function

    ''' <summary>
    ''' Halves the sidebar group's height by moving its bottom to the vertical midpoint, so top 100
    ''' and bottom 300 give a bottom of 200. A new frame with those bounds is parked on the
    ''' pasteboard and threaded right after the sidebar, keeping any existing next link. It is then
    ''' styled like the sidebar and fitted to its content.
    ''' </summary>
    Private Sub SplitManualSidebarFrame(ByVal sbar As IDTextFrame)
        Dim tf As IDTextFrame = m_Pg.TextFrames.IDAdd()
        Dim grp As Group = DirectCast(sbar.Parent, Group)

        Dim arr() As Double = grp.IDGeometricBounds
        arr(2) = (arr(0) + arr(2)) / 2
        grp.GeometricBounds = arr
        tf.GeometricBounds = arr

        MoveFrameToPasteboard(tf)

        If sbar.NextTextFrame IsNot Nothing Then tf.NextTextFrame = sbar.NextTextFrame
        sbar.NextTextFrame = tf

        tf.AppliedObjectStyle = sbar.AppliedObjectStyle
        tf.Fit(idFitOptions.idFrameToContent)
    End Sub

    ''' <summary>
    ''' Moves the frame sideways by one page width less the outer margin: left on a left-hand page,
    ''' right on a right-hand page. For example, a 432 pt wide page with 36 pt margins moves it 396
    ''' pt.
    ''' </summary>
    Private Sub MoveFrameToPasteboard(ByVal tf As IDTextFrame)
        Dim distToMove As Double = m_Pg.IDBounds(3) - m_Pg.IDBounds(1)
        If m_Pg.Side = idPageSideOptions.idLeftHand Then
            tf.Move(New Double() {-distToMove + m_Pg.MarginPreferences.IDLeft, 0})
        Else
            tf.Move(New Double() {distToMove - m_Pg.MarginPreferences.IDRight, 0})
        End If
    End Sub

    ''' <summary>
    ''' Extends a note frame onto the other page of its spread. A single-page spread gets a new
    ''' page, and this page then counts as the first. The first page's frame threads into the
    ''' opposite frame; otherwise the opposite frame threads into this one. Both stories are first
    ''' bracketed with page-name markers so UnSplitNoteFrames can separate their text later.
    ''' </summary>
    Public Sub SplitNotesFrame(ByVal tf As IDTextFrame)
        ' A frame already threaded in either direction is refused.
        If tf.PreviousTextFrame IsNot Nothing OrElse tf.NextTextFrame IsNot Nothing Then
            MsgBox(Localizer.Str("This frame has already been extended"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If M_SBPageDefs.ManualSideBars AndAlso tf.Label = "sbar" Then
            SplitManualSidebarFrame(tf)
            Exit Sub
        End If
        Dim firstPagePlacement As Boolean = False
        Dim sp As InDesign.Spread = m_Pg.IDParent
        Dim oppositePg As InDesign.Page
        If sp.Pages.Count = 1 Then
            firstPagePlacement = True
            Dim pageAdded As Boolean = False
            oppositePg = M_ParentSbDoc.DoSbAddPage(pageAdded, False, True)
        Else
            ' Pages are compared by Index: when this page is the spread's first, the second page
            ' is the opposite one.
            If sp.Pages.IDItem(1).Index = m_Pg.Index Then
                firstPagePlacement = True
                oppositePg = sp.Pages.IDItem(2)
            Else
                oppositePg = sp.Pages.IDItem(1)
            End If
        End If

        Dim oppositTf As IDTextFrame = GetFrameByLabel(tf.Label, oppositePg)
        ' The opposite page must hold a frame with the same label.
        If IsNothing(oppositTf) Then Throw New InvalidPADataException("There is no corresponding note frame on the other side of this spread.", Localizer.Str("There is no corresponding note frame on the other side of this spread."))

        ' Each flag is True when that frame's story is empty or whitespace only.
        Dim toBeSwitchedToAnchoredIsNotEmpty As Boolean = String.IsNullOrWhiteSpace(tf.ParentStory.IDContents)
        Dim backIsEmpty As Boolean = String.IsNullOrWhiteSpace(oppositTf.ParentStory.IDContents)

        BracketNotes(tf, m_Pg)
        BracketNotes(oppositTf, oppositePg)


        ' The frame that comes first in the thread must end with a paragraph return, so the text
        ' that continues from the other frame starts a new paragraph.
        If firstPagePlacement Then
            If tf.ParentStory.IDContents.EndsWith(vbCr) = False Then tf.ParentStory.InsertionPoints.IDLast.Contents = vbCr
        Else
            If oppositTf.ParentStory.IDContents.EndsWith(vbCr) = False Then oppositTf.ParentStory.InsertionPoints.IDLast.Contents = vbCr
        End If

        ' Sets up page and frame wrappers for the opposite page. InitSbClass on that page also
        ' creates any frames it lacks.
        Dim tfObj = New ClsSBPage()
        Dim oppTfObj = New ClsSBFrame()

        If firstPagePlacement Then
            tf.NextTextFrame = oppositTf
            tfObj.InitSbClass(m_IdDoc, oppositePg, m_DocPrefs, M_SBPageDefs, m_AdjProps, M_Scr, M_ParentSbDoc, M_CommonDoc, False, False)

            oppTfObj.Init(m_IdDoc, oppositePg, m_DocPrefs, oppositTf, M_SBPageDefs.FrameDefs(tf.Label), M_SBPageDefs.CategoryDefs, tfObj, m_AdjProps, M_Scr, m_CreateAsPrevPage, M_CommonDoc.Job)
        Else

            tf.PreviousTextFrame = oppositTf
            tfObj.InitSbClass(m_IdDoc, oppositePg, m_DocPrefs, M_SBPageDefs, m_AdjProps, M_Scr, M_ParentSbDoc, M_CommonDoc, False, False)


            oppTfObj.Init(m_IdDoc, oppositePg, m_DocPrefs, oppositTf, M_SBPageDefs.FrameDefs(tf.Label), M_SBPageDefs.CategoryDefs, tfObj, m_AdjProps, M_Scr, m_CreateAsPrevPage, M_CommonDoc.Job)

        End If

        ' A filled frame passes its object style to an empty opposite frame, or to the opposite
        ' frame when this is the first page. An empty frame takes the style of a filled opposite
        ' frame. Two filled frames split from the second page, or two empty frames, keep their own
        ' styles.
        If Not toBeSwitchedToAnchoredIsNotEmpty And backIsEmpty Then
            IDUtilities.ApplyObjectStyleToObject(m_IdDoc, oppositTf, tf.AppliedObjectStyle)
        ElseIf toBeSwitchedToAnchoredIsNotEmpty = False And firstPagePlacement = True Then
            IDUtilities.ApplyObjectStyleToObject(m_IdDoc, oppositTf, tf.AppliedObjectStyle)
        ElseIf toBeSwitchedToAnchoredIsNotEmpty AndAlso backIsEmpty = False Then
            IDUtilities.ApplyObjectStyleToObject(m_IdDoc, tf, oppositTf.AppliedObjectStyle)
        End If

    End Sub

    ''' <summary>
    ''' Returns the text between NotesStart and NotesEnd character styles so they can be deleted.
    ''' </summary>
    ''' <param name="tf"></param>
    ''' <param name="pg"></param>
    ''' <returns></returns>
    Private Function GetNotesTextForPage(ByVal tf As IDTextFrame, ByVal pg As InDesign.Page) As InDesign.Text
        ' Looks in the story for the page name in the NotesStart and NotesEnd styles. A start
        ' marker alone gives the text from it to the frame's last range. An end marker alone gives
        ' the frame's first range up to it. No markers gives the whole frame text, and any other
        ' combination spans the first start to the first end.
        Dim str As String = pg.Name
        Dim colStr As List(Of Object) = IDUtilities.MyInDesignSearch(tf.ParentStory, str, "NotesStart", "", m_IdDoc)
        Dim colEnd As List(Of Object) = IDUtilities.MyInDesignSearch(tf.ParentStory, str, "NotesEnd", "", m_IdDoc)
        If colStr.Count = 1 AndAlso colEnd.Count = 0 Then
            Return tf.ParentStory.Texts.IDItemByRange(colStr.First, tf.TextStyleRanges.LastItem).First
        ElseIf colStr.Count = 0 AndAlso colEnd.Count = 1 Then
            Return tf.ParentStory.Texts.IDItemByRange(tf.TextStyleRanges.FirstItem, colEnd.First).First
        ElseIf colStr.Count = 0 AndAlso colEnd.Count = 0 Then
            Return tf.ParentStory.Texts.IDItemByRange(tf.TextStyleRanges.FirstItem, tf.TextStyleRanges.LastItem).First
        Else
            Return tf.ParentStory.Texts.IDItemByRange(colStr.First, colEnd.First).First
        End If
    End Function

    ''' <summary>
    ''' Gives each of the two frames its own copy of the whole story, then deletes the other page's
    ''' part from each. The story is copied to a temporary frame, the original is cleared, both
    ''' frames are unthreaded, and the copy is duplicated back into both. The markers are then
    ''' removed and a blank trailing or leading line is tidied.
    ''' </summary>
    Public Sub UnSplitNoteFrames(ByVal tf As IDTextFrame)
        Dim topTF As IDTextFrame = tf
        ' Walks back to the first frame of the thread. If its parent group is a used sidebar
        ' asset, the user is told to delete the extended frame instead.
        Do While topTF.PreviousTextFrame IsNot Nothing
            topTF = topTF.IDPreviousTextFrame
        Loop
        Dim gr As Group = TryCast(topTF.Parent, Group)
        If gr IsNot Nothing Then
            Dim usedAsset = M_ParentSbDoc.UsedItemsLibrary(False).AssetGet(gr.Name)
            If usedAsset.TypeGet = Extensions.IDExtensionsForSBAssets.AssetTypes.Sidebar Then
                MessageBox.Show(Localizer.Str("Manual sidebars do not need special un-splitting. Just delete the extended frame"), Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Return
            End If
        End If


        Dim sp As InDesign.Spread = m_Pg.IDParent

        If tf.PreviousTextFrame Is Nothing AndAlso tf.NextTextFrame Is Nothing Then
            MsgBox(Localizer.Str("This frame has not been extended."), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' A single-page spread means the frame is threaded across spreads, which this method does
        ' not undo, so an error asks the user to unlink the frames.
        If sp.Pages.Count = 1 Then
            Dim msgMinusLocalizations As String = String.Format("The ""{0}"" frame on page {1} has been threaded to a frame on another page. You need to unlink them.", tf.Label, m_Pg.Name)
            Dim msgLocalized As String = String.Format(Localizer.Str("The ""{0}"" frame on page {1} has been threaded to a frame on another page. You need to unlink them."), tf.Label, m_Pg.Name)
            Throw New InvalidPADataException(msgMinusLocalizations, msgLocalized)
        End If

        Dim oppositePg As InDesign.Page
        If sp.Pages.IDItem(1).Index = m_Pg.Index Then
            oppositePg = sp.Pages.IDItem(2)
        Else
            oppositePg = sp.Pages.IDItem(1)
        End If

        Dim oppositTf As IDTextFrame = GetFrameByLabel(tf.Label, oppositePg)

        Dim newTf As IDTextFrame = m_Pg.TextFrames.IDAdd
        tf.ParentStory.Duplicate(idLocationOptions.idAtEnd, newTf.ParentStory) 'copy original frame's story contents to new temporary frame
        tf.ParentStory.Contents = "" 'delete story contents of original frame
        tf.PreviousTextFrame = idNothingEnum.idNothing
        tf.NextTextFrame = idNothingEnum.idNothing
        oppositTf.PreviousTextFrame = idNothingEnum.idNothing
        oppositTf.NextTextFrame = idNothingEnum.idNothing
        newTf.ParentStory.Duplicate(idLocationOptions.idAfter, tf.ParentStory) 'copy new frame story contents back to original temporary frame
        newTf.ParentStory.Duplicate(idLocationOptions.idAfter, oppositTf.ParentStory)

        ' The note text for the page may not start at the beginning of story.
        Dim txtToBeDeleted = GetNotesTextForPage(tf, oppositePg)
        ' Removes the opposite page's bracketed text from this frame.
        txtToBeDeleted.Delete()

        Dim txtToBeRetained = GetNotesTextForPage(oppositTf, m_Pg)
        ' Removes this page's text from the opposite frame, but only when some was found.
        If txtToBeRetained.Characters.Count > 0 Then txtToBeRetained.Delete()

        newTf.Delete()

        RemoveNoteMarker(tf, "NotesStart")
        RemoveNoteMarker(tf, "NotesEnd")
        RemoveNoteMarker(oppositTf, "NotesStart")
        RemoveNoteMarker(oppositTf, "NotesEnd")

        ' After marker removal, a whitespace-only last line in this frame and first line in the
        ' opposite frame are dropped. If the opposite frame holds only that line, it is emptied
        ' instead and its first insertion point takes its paragraph style's font.
        If String.IsNullOrWhiteSpace(tf.Lines.IDLast.IDContents) Then tf.Lines.IDLast.Delete()
        If String.IsNullOrWhiteSpace(oppositTf.Lines.IDFirst.IDContents) Then
            If oppositTf.Lines.Count > 1 Then
                oppositTf.Lines.IDFirst.Delete()
            Else
                oppositTf.Contents = ""
                oppositTf.InsertionPoints.IDFirst.AppliedFont = oppositTf.InsertionPoints.IDFirst.IDAppliedParagraphStyle.AppliedFont
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes every range in the given character style throughout the story, removing the
    ''' page-name markers that BracketNotes added.
    ''' </summary>
    Private Sub RemoveNoteMarker(ByVal oppositePageTf As IDTextFrame, ByVal style As String)
        For Each tsr As TextStyleRange In IDUtilities.MyInDesignSearchForTextStyleRanges(oppositePageTf.ParentStory, style, m_IdDoc)
            tsr.Delete()
        Next  'st
    End Sub

    ''' <summary>
    ''' Creates the NotesStart and NotesEnd character styles on first use: 0.1 pt, zero leading and
    ''' no fill, so the markers take almost no room and do not print. It then writes the page name
    ''' at the first insertion point styled NotesStart and at the last styled NotesEnd, which is
    ''' what GetNotesTextForPage searches for.
    ''' </summary>
    Public Sub BracketNotes(ByVal o As Object, ByVal pg As InDesign.Page) Implements Interfaces.ISBPage.BracketNotes
        Dim csSStart As InDesign.CharacterStyle = IDUtilities.IDItemOrNothing(m_IdDoc.CharacterStyles, "NotesStart")
        If csSStart Is Nothing Then
            csSStart = m_IdDoc.CharacterStyles.Add()
            csSStart.Name = "NotesStart"
            csSStart.Leading = 0
            csSStart.PointSize = 0.1
            csSStart.FillColor = "None"
        End If

        Dim csSEnd As InDesign.CharacterStyle = IDUtilities.IDItemOrNothing(m_IdDoc.CharacterStyles, "NotesEnd")
        If csSEnd Is Nothing Then
            csSEnd = m_IdDoc.CharacterStyles.Add()
            csSEnd.Name = "NotesEnd"
            csSEnd.Leading = 0
            csSEnd.PointSize = 0.1
            csSEnd.FillColor = "None"
        End If

        Dim ipts As InDesign.InsertionPoints = Nothing

        If TypeOf o Is IDTextFrame Then
            ipts = DirectCast(o, IDTextFrame).ParentStory.InsertionPoints
        ElseIf TypeOf o Is InDesign.Story Then
            ipts = DirectCast(o, InDesign.Story).InsertionPoints
        ElseIf TypeOf o Is InDesign.Text Then
            ipts = DirectCast(o, InDesign.Text).InsertionPoints
        End If

        Dim iptStart As InDesign.InsertionPoint
        Dim iptEnd As InDesign.InsertionPoint
        ' Anything that is not a frame, story or text is cast to InDesign.Objects; a value of
        ' another kind raises InvalidCastException.
        If IsNothing(ipts) Then
            Dim objs As InDesign.Objects = DirectCast(o, InDesign.Objects)
            iptStart = objs.IDFirst
            iptEnd = objs.IDLast
        Else
            iptStart = ipts.IDFirst
            iptEnd = ipts.IDLast
        End If

        Dim ipt As InDesign.InsertionPoint = iptStart
        ipt.Contents = pg.Name & ipt.IDContents
        ipt.ApplyCharacterStyle(csSStart)


        ipt = iptEnd
        ipt.Contents = ipt.IDContents & pg.Name
        ipt.ApplyCharacterStyle(csSEnd)

        Dim tf As IDTextFrame = IDUtilities.MyParentTextFrame(iptStart)
        ' Waits for the frame to settle only when the start insertion point lies in a text frame.
        If Not IsNothing(tf) Then WaitForFrameToSettle(tf)

    End Sub

    ''' <summary>
    ''' Selects the whole note around the insertion point in the labelled frame, then looks for its
    ''' ID text in the noteText style in the body frame. A note not called in this page's body
    ''' raises an error; otherwise noteid receives the first body match.
    ''' </summary>
    Public Function SelectEntireNote(ByVal tf As IDTextFrame, ByVal idSel As InDesign.InsertionPoint, ByRef noteid As Object, ByRef noteidtext As String) As InDesign.Text Implements Interfaces.ISBPage.SelectEntireNote
        Dim sbf As ClsSBFrame = GetSBFrame(tf.Label)
        Dim selectedText As InDesign.Text = sbf.SelectEntireNote(idSel, noteidtext)
        Dim foundobjs As List(Of Object) = IDUtilities.MyInDesignSearch(m_SBBodyFrame.InDesignTextFrame, noteidtext, "noteText", "", m_IdDoc)
        If foundobjs.Count = 0 Then
            Throw New InvalidPADataException("This note should be on another page. Trying placing the notes on this page.", Localizer.Str("This note should be on another page. Trying placing the notes on this page."))
        End If
        noteid = foundobjs.First
        Return selectedText
    End Function

#End Region

#Region "Manual Insertion of Items"

    ''' <summary>
    ''' Creates a rectangle at the top margin, between the margins, and sets its width. Figures not
    ''' sized "col" get the full text width; "col" figures get a width derived below. The image is
    ''' placed, scaled proportionally to that width, and the rectangle is fitted to it with
    ''' ImageToCaptionSpace added below. The placed graphic is returned through img.
    ''' </summary>
    Private Function PlaceImage(ByVal f As Figure, ByRef img As Object) As InDesign.Rectangle
        Dim placedImage As Object = Nothing
        Dim rec As InDesign.Rectangle
        Dim tf As IDTextFrame
        Dim w As Double
        Dim gb() As Double
        Dim left As Double

        If IsNothing(f.FilePath) Then Return Nothing

        rec = m_Pg.Rectangles.Add()
        gb = rec.IDGeometricBounds

        gb(0) = m_Pg.MarginPreferences.IDTop
        ' One pica converted to points makes the rectangle 12 pt tall to start; the fit later sets
        ' its real height.
        gb(2) = gb(0) + ConvertUnits(1, MeasuringUnits.MuPicas, MeasuringUnits.MuPoints, 2, m_IdDoc)
        AdjustGbLeftRightMargins(m_Pg, gb, m_DocPrefs.RTL)


        ' For "col" figures with an "sbar" definition, the width comes from the definition's right
        ' bound relative to the text width, then is halved, after subtracting the gutter when
        ' there are several columns. Without one, the width is the body's fixed column width,
        ' halved for a single-column body; a 360 pt single-column body gives 180 pt.
        If f.Size = "col" Then
            If IsNothing(f.FigTextObject) Then
                If M_SBPageDefs.FrameDefs.Keys.Contains("sbar") Then
                    Dim de As SBFrameProperties = M_SBPageDefs.FrameDefs("sbar")
                    w = m_Pg.IDBounds(3) - m_Pg.IDBounds(1)

                    w -= m_Pg.MarginPreferences.IDLeft + m_Pg.MarginPreferences.IDRight
                    w = ConvertStringValueToUnits(de.SbfGeometricBounds(3), IDUnitsToMeasuringUnits(m_IdDoc.ViewPreferences.HorizontalMeasurementUnits), w)
                    If de.SbfCols > 1 Then
                        w = (w - ConvertStringValueToUnits(de.Gutter, IDUnitsToMeasuringUnits(m_IdDoc.ViewPreferences.HorizontalMeasurementUnits), w)) / 2
                    Else
                        w = w / 2
                    End If
                Else
                    tf = GetFrameByLabel("body", m_IdDoc.Pages.IDFirst, True) 'Inner CS5
                    w = tf.TextFramePreferences.IDTextColumnFixedWidth
                    If tf.TextFramePreferences.TextColumnCount = 1 Then w /= 2
                End If
            Else
                tf = IDUtilities.MyParentTextFrame(f.FigTextObject)
                If tf Is Nothing Then tf = GetFrameByLabel("body", m_IdDoc.Pages.IDFirst, True) 'Inner CS5
                w = tf.TextFramePreferences.IDTextColumnFixedWidth
                If tf.TextFramePreferences.TextColumnCount = 1 Then w /= 2
            End If
        Else
            ' Page width less both margins; the sign flip makes left-minus-right positive. For
            ' example, 432 − 36 − 36 = 360.
            w = m_Pg.IDBounds(1) - m_Pg.IDBounds(3)
            If w < 0 Then w = w * -1
            w = w - m_Pg.MarginPreferences.IDLeft - m_Pg.MarginPreferences.IDRight
        End If

        gb(3) = gb(1) + w
        rec.GeometricBounds = gb
        rec.Label = ""

        IDUtilities.ApplyObjectStyleToObject(m_IdDoc, rec, "ImageRectangle")

        ' The PDF crop preference is application-wide and stays changed after this placement.
        If LCase(Utilities.StringUtilities.Right(f.ParatextFileName, 3)) = "pdf" Then 'crop PDF file image to CropBox rather than MediaBox
            If PAGlobal.IDApp.PDFPlacePreferences.PDFCrop <> idPDFCrop.idCropPDF Then PAGlobal.IDApp.PDFPlacePreferences.PDFCrop = idPDFCrop.idCropPDF
        End If

        Try
            placedImage = IDUtilities.MyRectanglePlace(rec, f.FilePath)
        Catch ex As System.Runtime.InteropServices.COMException
            ' On that code the empty rectangle is deleted and Nothing is returned, which
            ' AddFigToPage reports; any other COM error is rethrown.
            If ex.ErrorCode <> 2 Then Throw 'Ignore error if no file available 
            rec.Delete()
            Return Nothing
        End Try

        ' The graphic is labelled "fig" plus the figure's LinkID; PlaceCaption gives the caption
        ' frame the same label.
        IDO.SetLabel(placedImage, "fig" & f.LinkID)
        gb = IDO.GeometricBounds(placedImage)
        gb(0) = rec.IDGeometricBounds(0)
        gb(2) = rec.IDGeometricBounds(2)
        gb(1) = rec.IDGeometricBounds(1)
        gb(3) = gb(1) + w

        IDO.SetGeometricBounds(placedImage, gb)
        ' The vertical scale is copied from the horizontal one so the image keeps its proportions
        ' after being set to width w.
        IDO.SetVerticalScale(placedImage, IDO.HorizontalScale(placedImage))

        IDUtilities.MySetTextWrapType(placedImage, "idBoundingBoxTextWrap")

        ' left holds the rectangle's top coordinate (index 0) and pins the top after fitting. The
        ' bottom becomes top plus fitted height plus ImageToCaptionSpace; for example, top 36,
        ' height 200 and space 6 give a bottom of 242.
        left = rec.IDGeometricBounds(0)
        rec.Fit(idFitOptions.idFrameToContent)
        gb = Module1.DoubleArray(rec.GeometricBounds)
        gb(2) = left + (gb(2) - gb(0)) + m_DocPrefs.ImageToCaptionSpace
        gb(0) = left
        rec.GeometricBounds = gb

        ' The graphic's top is reset to the same coordinate so it sits flush with the rectangle.
        gb = IDO.GeometricBounds(placedImage)
        gb(2) = left + (gb(2) - gb(0))
        gb(0) = left
        IDO.SetGeometricBounds(placedImage, gb)

        IDUtilities.ApplyObjectStyleToObject(m_IdDoc, placedImage, "Image")

        img = placedImage
        Return rec
    End Function

    ''' <summary>
    ''' The caption frame starts at the image's bottom, one body line tall and as wide as the image.
    ''' CreateAndPlaceFigCaptionFile then fills it, and on failure the frame is deleted. Afterwards
    ''' its left and right edges are reset to the image's and it is labelled like the image.
    ''' </summary>
    Private Function PlaceCaption(ByVal f As Figure, ByVal recImage As InDesign.Rectangle) As IDTextFrame
        Dim tfCaption As IDTextFrame = m_Pg.TextFrames.IDAdd()
        Call SetStoryDirection(tfCaption, m_DocPrefs)

        Dim gb As Double() = Module1.DoubleArray(tfCaption.GeometricBounds)

        gb(0) = recImage.IDGeometricBounds(2)
        AdjustGbLeftRightMargins(m_Pg, gb, m_DocPrefs.RTL)
        ' On a right-hand page where the margins give a point on the page but the image's left
        ' lies before the page's left bound, the image left is offset by the page's left bound.
        ' For example, page left 432 and image left 36 give 468.
        If m_Pg.Side = idPageSideOptions.idRightHand AndAlso gb(1) >= m_Pg.IDBounds(1) AndAlso recImage.IDGeometricBounds(1) < m_Pg.IDBounds(1) Then 'SB
            gb(1) = recImage.IDGeometricBounds(1) + m_Pg.IDBounds(1)
        Else
            gb(1) = recImage.IDGeometricBounds(1)
        End If

        gb(3) = gb(1) + (recImage.IDGeometricBounds(3) - recImage.IDGeometricBounds(1))
        gb(2) = gb(0) + m_DocPrefs.BodyLineSize
        tfCaption.GeometricBounds = gb

        If m_IdDoc.ObjectStyles.Item("ImageCaption").AppliedParagraphStyle Is Nothing OrElse m_IdDoc.ObjectStyles.Item("ImageCaption").IDAppliedParagraphStyle.Index = m_IdDoc.ParagraphStyles.IDFirst.Index Then
            'Need to initialize the Paragraph Styles if ImageCaption and sbsu no longer have this; otherwise we get an object reference error when implementing the layout.
            'caption is the name of the default paragraph style which is anchored within a character style wrapper which has the same name as the character style used for Scripture cross-references. This char style takes the default embedded language (e.g. for TH this is Tahoma; for LG it is Gentium).
            'fixed CS5 bug: Inline or Above Text objects do not retain their object style attributes unless their anchoring paragraph style has the same name as their object style.
            'The GR object style is not used for TH and is not tied to the caption paragraph style;
            'Caption Paragraph style is fine; we just don't Apply Scripture Text Style (i.e. we don't nest the cross-reference char style) but rather revert to the default identifier char style for cap.
            m_IdDoc.ObjectStyles.Item("ImageCaption").AppliedParagraphStyle = m_IdDoc.ParagraphStyles("caption")
            m_IdDoc.ObjectStyles.Item("ImageCaption").EnableParagraphStyle = True
        End If

        If Not CreateAndPlaceFigCaptionFile(M_CommonDoc.Job, tfCaption, f, m_IdDoc, m_DocPrefs, m_Pg) Then
            tfCaption.Delete()
            Return Nothing
        End If

        gb = Module1.DoubleArray(tfCaption.GeometricBounds)
        gb(1) = recImage.IDGeometricBounds(1)
        gb(3) = recImage.IDGeometricBounds(3)
        tfCaption.GeometricBounds = gb
        tfCaption.Label = "fig" & f.LinkID

        Return tfCaption
    End Function


    ''' <summary>
    ''' Replaces any "sbar" frame on the page with a new one built from the given definition, places
    ''' the single note in it and shrinks the frame to fit. The frame is grouped with a hidden frame
    ''' placed at its top-left, and the group is named with the note ID.
    ''' </summary>
    Private Function CreateEsbNoteFrame(esbNote As NoteInfo, esbDef As SBFrameProperties, externalNotes As Dictionary(Of String, String)) As Group
        Dim sbtf As IDTextFrame = GetFrameByLabel("sbar", m_Pg, False)
        If sbtf IsNot Nothing Then sbtf.Delete()
        sbtf = m_Pg.TextFrames.IDAdd()

        SetStoryDirection(sbtf, m_DocPrefs)

        Dim sbf As New ClsSBFrame
        sbf.Init(m_IdDoc, m_Pg, m_DocPrefs, sbtf, esbDef, M_SBPageDefs.CategoryDefs, Me, m_AdjProps, M_Scr, m_CreateAsPrevPage, M_CommonDoc.Job)
        sbf.InitializeFrame()

        sbf.AssignObjectStyle(sbf.Name, M_SBPageDefs.FrameDefs)

        Dim listOfNotes As New List(Of NoteInfo)
        listOfNotes.Add(esbNote)

        IDUtilities.MySetTextWrapType(sbtf, "idBoundingBoxTextWrap")
        sbf.PlaceNotes(listOfNotes, externalNotes, True, True)

        SetupOMA(sbtf, m_DocPrefs, m_IdDoc)

        'Shrink to fit after placing notes
        sbf.AdjustSize(True)

        Dim bckgrdTextFr As IDTextFrame = m_Pg.TextFrames.IDAdd()
        Dim gbNoteFrame As Double() = sbtf.IDGeometricBounds()

        Dim gbBackFrame As Double() = bckgrdTextFr.IDGeometricBounds()

        ' The hidden frame keeps its own size but moves to the note frame's top-left: {0,0,50,80}
        ' with a note top-left of 100,40 becomes {100,40,150,120}. Bottom and right are computed
        ' before top and left are overwritten.
        gbBackFrame(2) = gbNoteFrame(0) + gbBackFrame(2) - gbBackFrame(0)
        gbBackFrame(3) = gbNoteFrame(1) + gbBackFrame(3) - gbBackFrame(1)
        gbBackFrame(0) = gbNoteFrame(0)
        gbBackFrame(1) = gbNoteFrame(1)

        bckgrdTextFr.GeometricBounds = gbBackFrame
        bckgrdTextFr.Visible = False

        Dim grp As InDesign.Group = m_Pg.Groups.IDAdd(sbtf.GetBackingTextFrame, bckgrdTextFr.GetBackingTextFrame)
        grp.Name = esbNote.NoteId
        Return grp
    End Function

    Public Function AddManualSidebarToPage(ByVal mii As ManualInsertionItem, externalNotes As Dictionary(Of String, String)) As Group
        Dim esbNote As NoteInfo = mii.NoteItem
        ' Requires an "sbar" definition; otherwise the FrameDefs lookup raises
        ' KeyNotFoundException.
        Dim sbdef As SBFrameProperties = M_SBPageDefs.FrameDefs("sbar")
        Dim grp As Group = CreateEsbNoteFrame(esbNote, sbdef, externalNotes)

        Return grp
    End Function

#End Region

End Class
End Namespace
