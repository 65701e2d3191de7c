' Drives one layout frame on an InDesign page. It sets the frame's position from bounds strings,
' fills note frames with tagged text built from inline and external notes, and then moves and
' resizes frames so each stays glued to a page edge or another frame and grows toward neighbouring
' frames without overflowing. Init must run first to wire in the document, page, properties and
' helpers. InitializeFrame then fixes the geometry, and SetupGlueAndGrow and
' SetupFramesGluedToMeAsExistingFrame resolve sibling frames through the parent page. AdjustFrame
' is the main entry: it places notes, adjusts dependent frames, moves to the glue point, resizes
' and validates overflow. Frames call into each other recursively and share state only through the
' InDesign frame geometry they read and write.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports InDesign
Imports PtxUtils
Imports PublishingAssistant
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Interfaces
Imports PublishingAssistant.JobSpecs
Imports PublishingAssistant.Utilities

Namespace PublishingAssistant

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>
    '''   Class associated with each frame in Scripture Bldr
    ''' </summary>
    ''' <remarks></remarks>
    ''' -------------------------------------------------------------------------------------------
    Partial Public Class ClsSBFrame
        Implements ISBFrame

        'Any sfm included in the SBFrame will belong to this category
        Private Const FIRST_SFM_MARKER_STRING As String = "_first"
        ''' <summary>
        ''' Appended to a generated paragraph style name when a note is the first of its
        ''' type-and-category pair in the text. InheritIfNotExists strips it again to find the style
        ''' to duplicate.
        ''' </summary>
        Private Const FIRST_CAT_MARKER_STRING As String = "_firstcat"

        ''' <summary>
        ''' Frame name from the properties. It also becomes the InDesign label, the object style
        ''' looked up in Init, and the prefix of the frame-specific styles created for notes. The
        ''' literal "body" turns off note handling in many members.
        ''' </summary>
        Public Name As String
        Private m_IdDoc As Document
        Private m_Pg As Page
        Private m_Tf As IDTextFrame
        Private m_DocPrefs As ClsDocPreferences
        Protected m_FProps As SBFrameProperties
        Protected m_SBCategoryDefs As HashSet(Of SBCategory)
        ''' <summary>
        ''' Path of the temporary tagged-text file. CreateNotePlaceFile rewrites it on each call,
        ''' and PlaceNotes places it into the frame or into a throwaway frame.
        ''' </summary>
        Private m_NotesPlaceFile As String
        ''' <summary>
        ''' Sibling frame this one is glued to. SetupGlueAndGrow resolves it from the configured
        ''' name, and it stays Nothing when no name is set. The glue positions relative to a frame
        ''' need it to be resolved.
        ''' </summary>
        Private m_GlueToFrame As ClsSBFrame
        ''' <summary>
        ''' Nothing until SetupGlueAndGrow builds it. The GrowToFrames property triggers that
        ''' lazily, but several members loop over this field directly, so SetupGlueAndGrow must have
        ''' run before them.
        ''' </summary>
        Private m_GrowToFrames As List(Of ClsSBFrame)
        ''' <summary>
        ''' Holds the object style whose name equals the frame name. PlaceNotes reapplies it when no
        ''' category styling is needed.
        ''' </summary>
        Private m_ObjectStyle As ObjectStyle 'InDesign Frame Style (used as template)

        ''' <summary>
        ''' Cached leading in points; 0 means not computed yet. DefaultLeadingInRulerUnits keeps
        ''' retrying until the story has text and a non-zero value comes back.
        ''' </summary>
        Private m_DefaultLeadingInPoints As Double = 0.0
        Private m_AdjProps As AdjustmentProperties

        ''' <summary>
        ''' Helper that wraps the InDesign frame for column refreshes, balancing and paragraph
        ''' shrink or expand. It receives this object so it can call back.
        ''' </summary>
        Private m_TextFrame As PATextFrame
        Private m_Scr As Paratext.Data.ScrText
        ''' <summary>
        ''' Page width inside the margins, set by InitializeFrame. It is the reference size for
        ''' horizontal string-to-unit conversions and is 0 before that call.
        ''' </summary>
        Private m_PgWidth As Double
        ''' <summary>
        ''' Page height between the margins, set by InitializeFrame. It is the reference size for
        ''' vertical conversions of bounds, glue spacing and grow-to spacing.
        ''' </summary>
        Private m_PgHeight As Double
        Private m_Job As Job
        ' The page the frame is on, which holds the page definitions and the document's procedures.
        Private ParentSbPage As ClsSBPage
        ''' <summary>
        ''' Frames whose glue position is relative to this frame as an existing frame. They are
        ''' moved back to their glue points after every size change here, so they follow this frame.
        ''' </summary>
        Private m_FramesGluedToMeAsExistingFrame As New List(Of ClsSBFrame)
        ''' <summary>
        ''' Set only when this frame glues to an existing frame's top or bottom. The distance
        ''' calculations then measure from that frame's far edge instead of its near edge, because
        ''' the two frames overlap.
        ''' </summary>
        Private m_NameOfExistingFrameIAmGluedTo As String = ""
        ''' <summary>
        ''' When active, it replaces the FinalChanges mapping and rewrites the whole generated note
        ''' text at once.
        ''' </summary>
        Private pythonNoteProcessor As PythonNoteProcessor

        ''' <summary>
        ''' Stores the collaborators and builds the PATextFrame helper and the note processor. It
        ''' changes no geometry. Every other member reads these fields, so this call comes first.
        ''' </summary>
        Public Sub Init(ByVal iddoc_ As Document, ByVal pg_ As Page, ByVal docPrefs_ As ClsDocPreferences,
                        ByVal tf_ As IDTextFrame, ByVal fProps_ As SBFrameProperties,
                        ByVal sbCategoryDefs As HashSet(Of SBCategory),
                        ByVal parentSbPage_ As ClsSBPage, ByVal adjProps As AdjustmentProperties,
                        ByVal scr As Paratext.Data.ScrText, ByVal createAsPrevPage As Boolean, ByVal job As Job)
            m_Scr = scr
            m_IdDoc = iddoc_
            m_Pg = pg_
            m_Tf = tf_
            m_DocPrefs = docPrefs_
            m_FProps = fProps_
            m_SBCategoryDefs = sbCategoryDefs
            Name = m_FProps.SbfName
            ' Returns Nothing when the document has no object style named after the frame.
            ' AssignObjectStyle can create one later.
            m_ObjectStyle = IDUtilities.IDItemOrNothing(m_IdDoc.ObjectStyles, Name)

            ParentSbPage = parentSbPage_
            m_AdjProps = adjProps
            m_Job = job

            ' Passes this object so the helper can reach sibling frames and the frame's own
            ' settings.
            m_TextFrame = New PATextFrame(m_Tf, m_AdjProps, iddoc_, docPrefs_, parentSbPage_, createAsPrevPage, Me)
            pythonNoteProcessor = New PythonNoteProcessor(m_Job, m_FProps.SbfName)
        End Sub

        ''' <summary>
        ''' Sets the frame's label, bounds and column setup from the string values in the
        ''' properties, measured against the page's margin box. It must run before any sizing member
        ''' because it fills m_PgWidth and m_PgHeight.
        ''' </summary>
        Public Sub InitializeFrame()
            ' Horizontal and vertical units are read separately so each bounds string converts in
            ' the ruler units of its own axis.
            Dim id As MeasuringUnits = UnitUtilities.IDUnitsToMeasuringUnits(m_IdDoc.ViewPreferences.HorizontalMeasurementUnits)

            Dim id2 As MeasuringUnits = UnitUtilities.IDUnitsToMeasuringUnits(m_IdDoc.ViewPreferences.VerticalMeasurementUnits)

            ' The label is how frames are found later by name, for example "sbar" in
            ' ManualSidebarFrameOnPage and "footer" in DistanceToTopOfFooterFrame.
            m_Tf.Label = Name

            ' Any page that is not right-hand counts as a left page, including single-sided pages.
            Dim bLeftPage As Boolean = Not (m_Pg.Side = idPageSideOptions.idRightHand)

            ' Right bound less right margin, minus left bound plus left margin. The next line
            ' negates a negative result, so only the magnitude is kept.
            m_PgWidth = m_Pg.IDBounds()(3) - m_Pg.MarginPreferences.IDRight() - (m_Pg.IDBounds()(1) + m_Pg.MarginPreferences.IDLeft())
            If m_PgWidth < 0 Then m_PgWidth *= -1

            Dim marginTop As Double = m_Pg.MarginPreferences.IDTop()

            ' Bottom bound less bottom margin less top margin. This is the margin-box height when
            ' the page's top bound is zero, for example 800 − 40 − 50 = 710.
            m_PgHeight = m_Pg.IDBounds()(2) - m_Pg.MarginPreferences.IDBottom() - marginTop

            'Geometric bounds list sequence: Y-top, X-left, Y-bottom, X-right
            Dim gb() As Double = m_Tf.IDGeometricBounds

            ' Vertical edges are offsets from the top margin. With a top margin of 36 and a bounds
            ' value of 10 in points, the top lands at 46.
            gb(0) = marginTop + UnitUtilities.ConvertStringValueToUnits(m_FProps.SbfGeometricBounds(0), id2, m_PgHeight)
            gb(2) = marginTop + UnitUtilities.ConvertStringValueToUnits(m_FProps.SbfGeometricBounds(2), id2, m_PgHeight)

            If bLeftPage Then
                If ParentSbPage.M_SBPageDefs.MirroredPages Then
                    ' On a mirrored left page both edges are measured back from the page's right
                    ' bound less the left margin, and the property's right edge feeds the frame's
                    ' left edge. With right bound 600, margin 50 and property edges 0 and 100, the
                    ' frame spans 450 to 550.
                    gb(1) = m_Pg.IDBounds()(3) - m_Pg.MarginPreferences.IDLeft() - UnitUtilities.ConvertStringValueToUnits(m_FProps.SbfGeometricBounds(3), id, m_PgWidth)
                    gb(3) = m_Pg.IDBounds()(3) - m_Pg.MarginPreferences.IDLeft() - UnitUtilities.ConvertStringValueToUnits(m_FProps.SbfGeometricBounds(1), id, m_PgWidth)
                Else
                    ' On a non-mirrored left page the offsets start from the right margin value
                    ' instead of the left.
                    gb(1) = m_Pg.MarginPreferences.IDRight() + UnitUtilities.ConvertStringValueToUnits(m_FProps.SbfGeometricBounds(1), id, m_PgWidth)
                    gb(3) = m_Pg.MarginPreferences.IDRight() + UnitUtilities.ConvertStringValueToUnits(m_FProps.SbfGeometricBounds(3), id, m_PgWidth)
                End If
            Else
                If ParentSbPage.M_SBPageDefs.MirroredPages Then
                    gb(1) = m_Pg.MarginPreferences.IDLeft() + UnitUtilities.ConvertStringValueToUnits(m_FProps.SbfGeometricBounds(1), id, m_PgWidth)
                    gb(3) = m_Pg.MarginPreferences.IDLeft() + UnitUtilities.ConvertStringValueToUnits(m_FProps.SbfGeometricBounds(3), id, m_PgWidth)
                Else
                    gb(1) = m_Pg.MarginPreferences.IDLeft() + UnitUtilities.ConvertStringValueToUnits(m_FProps.SbfGeometricBounds(1), id, m_PgWidth)
                    gb(3) = m_Pg.MarginPreferences.IDLeft() + UnitUtilities.ConvertStringValueToUnits(m_FProps.SbfGeometricBounds(3), id, m_PgWidth)
                End If
            End If
            ' DoEvents runs the Windows message loop before and after the bounds change so the UI
            ' keeps up while InDesign applies it.
            System.Windows.Forms.Application.DoEvents()
            m_Tf.GeometricBounds = gb
            System.Windows.Forms.Application.DoEvents()

            ' Column count and gutter are touched only for more than one column; a single-column
            ' frame keeps its existing settings.
            If m_FProps.SbfCols > 1 Then
                m_Tf.TextFramePreferences.TextColumnCount = m_FProps.SbfCols
                m_Tf.TextFramePreferences.TextColumnGutter = _
                    UnitUtilities.ConvertStringValueToUnits(m_FProps.Gutter, id, m_PgWidth)
                ' Multi-column frames other than "body" (compared in any letter case) get
                ' bounding-box text wrap.
                If LCase(Name) <> "body" Then _
                    IDUtilities.MySetTextWrapType(m_Tf, "idBoundingBoxTextWrap")
            End If
        End Sub

        ''' <summary>
        ''' Lazy access: the first read calls SetupGlueAndGrow when the list has not been built yet.
        ''' </summary>
        Private ReadOnly Property GrowToFrames() As List(Of ClsSBFrame)
            Get
                If m_GrowToFrames Is Nothing Then
                    SetupGlueAndGrow()
                End If
                Return m_GrowToFrames
            End Get
        End Property

        Public ReadOnly Property ThisFrameGetsBalanced() As Boolean Implements ISBFrame.ThisFrameGetsBalanced
            Get
                Return m_FProps.SbfBalanceColumns
            End Get
        End Property

        Private ReadOnly Property TextFrame() As PATextFrame
            Get
                Return m_TextFrame
            End Get
        End Property

        Public ReadOnly Property InDesignTextFrame() As IDTextFrame
            Get
                Return m_Tf
            End Get
        End Property

        Public ReadOnly Property GlueToPosition() As GluePositionTypes
            Get
                Return m_FProps.GluePosition
            End Get
        End Property

        Public ReadOnly Property GrowDirection() As GrowDirectionTypes
            Get
                'This either returns up or down
                Return m_FProps.GrowDirection
            End Get
        End Property

        ''' <summary>
        ''' Default indexer: Me(frameName) gives the configured spacing before the named grow-to
        ''' frame, in vertical ruler units. The sizing code uses it as Me(ctl.Name).
        ''' </summary>
        Public Default ReadOnly Property GrowToFrameSpace(ByVal frameName As String) As Double
            Get
                Return UnitUtilities.ConvertStringValueToUnits(m_FProps.GrowToFrameSpace(frameName), _
                                                               UnitUtilities.IDUnitsToMeasuringUnits(m_IdDoc.ViewPreferences.VerticalMeasurementUnits), _
                                                               m_PgHeight)
            End Get
        End Property

        ''' <summary>
        ''' Gap to keep from the glue target, converted from its string form against the page
        ''' height.
        ''' </summary>
        Private ReadOnly Property GlueToFrameSpace() As Double
            Get
                Return UnitUtilities.ConvertStringValueToUnits(m_FProps.GlueToFrameSpace,
                                                               UnitUtilities.IDUnitsToMeasuringUnits(m_IdDoc.ViewPreferences.VerticalMeasurementUnits),
                                                               m_PgHeight)
            End Get
        End Property

        ''' <summary>
        ''' Waits for the frame to settle, then follows the thread to its last frame and returns
        ''' that frame's overflow flag. For "body", or for split notes that have a next frame, this
        ''' frame's own flag is used.
        ''' </summary>
        Public ReadOnly Property Overflows() As Boolean
            Get
                Dim tfLast As IDTextFrame

                IDUtilities.WaitForFrameToSettle(m_Tf)

                tfLast = m_Tf
                If Name <> "body" Then
                    If NotesWereSplit(m_Tf) AndAlso tfLast.NextTextFrame IsNot Nothing Then
                    Else
                        Do Until tfLast.NextTextFrame Is Nothing
                            tfLast = tfLast.IDNextTextFrame()
                        Loop
                    End If
                End If
                Return tfLast.Overflows
            End Get
        End Property

        Private ReadOnly Property Top() As Double
            Get
                Return m_Tf.IDGeometricBounds(0)
            End Get
        End Property

        Private ReadOnly Property Bottom() As Double
            Get
                Return m_Tf.IDGeometricBounds(2)
            End Get
        End Property

        ''' <summary>
        ''' Computed lazily and only once the story has text. An empty story yields 0, which
        ''' FixPotentialNoBreakProblem treats as nothing to do. The result is converted from points
        ''' to ruler units.
        ''' </summary>
        Public ReadOnly Property DefaultLeadingInRulerUnits() As Double Implements ISBFrame.DefaultLeadingInRulerUnits
            Get
                If m_DefaultLeadingInPoints = 0.0 AndAlso m_Tf.ParentStory.Length > 0 Then _
                    m_DefaultLeadingInPoints = FrameDefaultLeadingInPoints()

                Return UnitUtilities.ConvertUnits(m_DefaultLeadingInPoints,
                                                  MeasuringUnits.MuPoints,
                                                  MeasuringUnits.MuRulerUnits,
                                                  2, m_IdDoc)
            End Get
        End Property

        Public Function ContainsReferences() As Boolean
            ' True when any text in the frame carries the "hiddenChapter" style.
            Return IDUtilities.MyInDesignSearchForTextStyleRanges(InDesignTextFrame, "hiddenChapter", m_IdDoc).Count > 0
        End Function

        ''' <summary>
        ''' A threaded frame counts as split only when its story holds both NotesStart and NotesEnd
        ''' styled ranges. An unthreaded frame is never split. UserManuallySplitFrame covers
        ''' threaded frames without the markers.
        ''' </summary>
        Private Function NotesWereSplit(ByVal tf As IDTextFrame) As Boolean
            If tf.PreviousTextFrame Is Nothing AndAlso tf.NextTextFrame Is Nothing Then _
                Return False

            Dim lStartRanges As List(Of InDesign.TextStyleRange) = IDUtilities.MyInDesignSearchForTextStyleRanges(tf.ParentStory, "NotesStart", m_IdDoc)
            Dim lEndRanges As List(Of InDesign.TextStyleRange) = IDUtilities.MyInDesignSearchForTextStyleRanges(tf.ParentStory, "NotesEnd", m_IdDoc)

            Return (lStartRanges.Count > 0 AndAlso lEndRanges.Count > 0)
        End Function

        ''' <summary>
        ''' Adds an anchored frame at ip whose paragraph rule draws a line at the top of the notes.
        ''' It does nothing unless RuleAbove is set in the properties.
        ''' </summary>
        Private Sub CreateAnchoredRuleAtFrameTop(ByVal ip As InsertionPoint)
            Dim props As ParagraphStyle
            Dim notesframerule As ParagraphStyle
            Dim parastylename As String = ""
            Dim tf As IDTextFrame
            Dim gb() As Double = Nothing

            If m_FProps.SbfRuleAbove = False Then Exit Sub

            ' A frame shorter than one line has no room to anchor into, so it is first grown to
            ' one leading plus its top and bottom insets.
            If IDUtilities.UsableFrameHeight(m_Tf) < DefaultLeadingInRulerUnits Then
                gb = m_Tf.IDGeometricBounds
                gb(2) = gb(0) + DefaultLeadingInRulerUnits + IDUtilities.InSetSpacingTop(m_Tf) + IDUtilities.InSetSpacingBottom(m_Tf)
                IDUtilities.MySetGeometricBounds(m_Tf, gb)
            End If

            tf = ip.TextFrames.IDAdd()

            ' When the new anchored frame overflows even after this frame is refit, it has already
            ' been deleted and no rule is drawn.
            If FixPossibleNoteFrameOverflow(tf) = False Then Exit Sub

            Try
                ' Uses one style per frame, named "<frame>_note frame rule". It is duplicated from
                ' "note frame rule" only on first use, so later edits to it are kept.
                parastylename = Name & "_note frame rule"
                notesframerule = IDUtilities.IDItemOrNothing(m_IdDoc.ParagraphStyles, parastylename)
                If notesframerule Is Nothing Then
                    props = m_IdDoc.ParagraphStyles.IDItem("note frame rule")
                    notesframerule = props.Duplicate
                    notesframerule.Name = parastylename
                    ' A template that draws its rule below is turned into a rule above across the
                    ' column width. The weight is given in millimetres and converted to points,
                    ' with 0.5 pt when blank; 0.35 mm becomes about 0.99 pt.
                    If notesframerule.RuleBelow Then
                        notesframerule.RuleBelow = False
                        notesframerule.RuleAbove = True
                        notesframerule.RuleAboveWidth = idRuleWidth.idColumnWidth
                        notesframerule.RuleAboveLineWeight = If(m_FProps.RuleWeight = "",
                                                                0.5,
                                                                UnitUtilities.ConvertStringValueToUnits(m_FProps.RuleWeight,
                                                                                                        MeasuringUnits.MuMillimeters,
                                                                                                        MeasuringUnits.MuPoints))
                        ' Uses the solid stroke by its internal name and skips it when the
                        ' document lacks it.
                        Dim stSolid As StrokeStyle = IDUtilities.IDItemOrNothing(m_IdDoc.StrokeStyles, "$ID/Solid")
                        If stSolid IsNot Nothing Then notesframerule.RuleAboveType = stSolid
                    End If
                    ' Zero leading and a 0.1 pt size keep the rule paragraph from adding visible
                    ' height.
                    notesframerule.Leading = 0
                    notesframerule.PointSize = 0.1
                End If

                'Set its Paragraph Style
                tf.ParentStory.AppliedParagraphStyle = notesframerule

                'Set its attributes
                With tf.AnchoredObjectSettings
                    ' Custom position, top-left anchor, relative to the text frame, so the rule
                    ' sits at the frame's top edge.
                    .AnchoredPosition = idAnchorPosition.idCustomPosition
                    .AnchorPoint = idAnchorPoint.idTopLeftAnchor
                    .VerticalAlignment = idVerticalAlignment.idTopAlign
                    .VerticalReferencePoint = idVerticallyRelativeTo.idTextFrame
                    .HorizontalReferencePoint = idAnchoredRelativeTo.idTextFrame
                End With

                'Resize the frame
                Dim ruleBounds() As Double = m_Tf.IDGeometricBounds
                ' The rule frame copies this frame's bounds but is only 0.1 pt tall.
                ruleBounds(2) = ruleBounds(0) + UnitUtilities.ConvertUnits(0.1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                tf.GeometricBounds = ruleBounds
                ' Reapplies the enlarged bounds set above, if any, after the anchored frame was
                ' added.
                If gb IsNot Nothing Then m_Tf.GeometricBounds = gb
                ' A single space gives the rule frame a paragraph for its style to act on.
                tf.Contents = " "

                tf.Recompose()
            Catch ex As System.Runtime.InteropServices.COMException
                ' The half-made anchored frame is removed on any COM error. Error code 30614 is
                ' swallowed and others are rethrown.
                tf.Delete()
                If ex.ErrorCode <> 30614 Then Throw
            End Try
        End Sub

        ''' <summary>
        ''' Returns True when tf is not in overflow, either at once or after one MyFitFrame on this
        ''' frame. Otherwise it deletes tf and returns False, so the caller must not use tf
        ''' afterwards.
        ''' </summary>
        Private Function FixPossibleNoteFrameOverflow(ByVal tf As IDTextFrame) As Boolean
            If tf.InOverflow = False Then Return True

            MyFitFrame()
            If tf.InOverflow = False Then Return True

            tf.Delete()
            Return False
        End Function

        ''' <summary>
        ''' Filters by note type and keeps input order. It returns an empty list when nothing
        ''' matches.
        ''' </summary>
        Private Shared Function GetNotes(ByVal notes As List(Of NoteInfo), ByVal notetype As String) As List(Of NoteInfo)
            Dim ret As New List(Of NoteInfo)
            For Each note As NoteInfo In notes
                If note.NoteType = notetype Then
                    ret.Add(note)
                End If
            Next
            Return ret
        End Function

        ''' <summary>
        ''' Rebuilds this note frame's contents. It renumbers page-scoped notes, writes the
        ''' tagged-text file, and places it either into the whole story or, for notes split across
        ''' the pages of a spread, into this page's slice only. It then adds the anchored rule and
        ''' applies category or frame styles. A frame named "body" in any case returns right after
        ''' the optional fill reset.
        ''' </summary>
        Public Sub PlaceNotes(ByVal inlineNotes As List(Of NoteInfo),
                              ByVal externalNotes As Dictionary(Of String, String),
                              ByVal resetValidationStatus As Boolean,
                              Optional ByVal forcePlace As Boolean = False)
            ' With resetValidationStatus set, a fill that differs from the object style's, such as
            ' an error colour, is restored first.
            If resetValidationStatus AndAlso (IDO.Name(m_Tf.FillColor) <> IDO.Name(m_Tf.AppliedObjectStyle.FillColor)) Then _
                m_Tf.FillColor = m_Tf.AppliedObjectStyle.FillColor

            Dim bCatFound As Boolean = False

            If LCase(Name) = "body" Then _
                Exit Sub

            ' Per-page renumbering applies only to note types this frame holds. If RenumberNotes
            ' returns False, PlaceNotes stops before any file is written.
            If m_DocPrefs.FnoteRenumberingOptions = NoteRenumberingOptions.Page Then
                If m_FProps.SbfSfms.Any(Function(sfm) sfm.SFMName = "f") Then
                    Dim footNotes As List(Of NoteInfo) = GetNotes(inlineNotes, "f")
                    If footNotes.Any Then
                        If Not ParentSbPage.M_CommonDoc.RenumberNotes("f", externalNotes, m_Scr, footNotes, m_DocPrefs.HideFnoteCallee, Name) Then _
                                Exit Sub
                    End If
                End If
            End If

            If m_DocPrefs.EFnoteRenumberingOptions = NoteRenumberingOptions.Page Then
                If m_FProps.SbfSfms.Any(Function(sfm) sfm.SFMName = "ef") Then
                    Dim eNotes As List(Of NoteInfo) = GetNotes(inlineNotes, "ef")
                    If eNotes.Any Then
                        If Not ParentSbPage.M_CommonDoc.RenumberNotes("ef", externalNotes, m_Scr, eNotes, m_DocPrefs.HideFnoteCallee, Name) Then _
                           Exit Sub
                    End If
                End If
            End If

            If m_DocPrefs.XrefRenumberingOptions = NoteRenumberingOptions.Page Then
                If m_FProps.SbfSfms.Any(Function(sfm) sfm.SFMName = "x") Then
                    Dim crossRefs As List(Of NoteInfo) = GetNotes(inlineNotes, "x")
                    If crossRefs.Any Then
                        If Not ParentSbPage.M_CommonDoc.RenumberNotes("x", externalNotes, m_Scr, crossRefs, m_DocPrefs.HideXrefCallee, Name) Then _
                            Exit Sub
                    End If
                End If
            End If

            ' Static locals in an instance method persist per frame object between calls. An
            ' unchanged body hash and note-file hash on a non-empty frame skips re-placing
            ' identical notes.
            Static lastBodyHash As Integer = 0
            Static lastPlaceFileHash As Integer = 0
            Dim bodyHash As Integer = 0
            ' With forcePlace the body contents are not hashed and bodyHash stays 0, so only the
            ' note-file hash can differ between two forced calls.
            If forcePlace = False Then bodyHash = ParentSbPage.BodyFrame.Contents.GetHashCode

            Dim placeFileHash As Integer = 0
            ' CreateNotePlaceFile returns False when no note belongs to this frame, which leads to
            ' the clearing branch below.
            If CreateNotePlaceFile(inlineNotes, externalNotes, bCatFound, placeFileHash) Then
                'Check if we have processed this note stream before
                If bodyHash = lastBodyHash AndAlso placeFileHash = lastPlaceFileHash AndAlso
                    placeFileHash <> 0 AndAlso Not String.IsNullOrWhiteSpace(m_TextFrame.IdTextFrame().IDContents) Then
                    Exit Sub
                End If
                lastBodyHash = bodyHash
                lastPlaceFileHash = placeFileHash

                Try
                    Dim ip As InsertionPoint

                    ' A frame threaded to others without the NotesStart and NotesEnd markers
                    ' cannot be placed into. The user is told to unlink it.
                    If UserManuallySplitFrame(m_Tf) Then
                        Throw New InvalidPADataException(String.Format("The ""{0}"" frame on page {1} is threaded to other frames, but it lacks the ""NotesStart"" and ""NotesEnd"" styles. You need to unlink the frame before you can place the notes.", m_Tf.Label, IDUtilities.MyParentPage(m_Tf).Name),
                                                         String.Format(NetLoc.Localizer.Str("The ""{0}"" frame on page {1} is threaded to other frames, but it lacks the ""NotesStart"" and ""NotesEnd"" styles. You need to unlink the frame before you can place the notes."), m_Tf.Label, IDUtilities.MyParentPage(m_Tf).Name))
                    ElseIf NotesWereSplit(m_Tf) Then
                        ' Split notes: this page's slice, markers included, is cleared before the
                        ' new notes are inserted.
                        Dim t As InDesign.Text = GetNotesTextReferencedOnThisPage()
                        Dim ipForPrevious As InsertionPoint
                        Dim ipForNext As InsertionPoint = Nothing
                        t.Contents = ""
                        Dim paraStyleOurs As InDesign.ParagraphStyle = Nothing
                        Dim paraStyleNext As InDesign.ParagraphStyle = Nothing

                        ' No previous frame means this is the first frame of the split, so notes
                        ' go at the story start and their style may need to match the following
                        ' page.
                        If m_Tf.PreviousTextFrame Is Nothing Then
                            Dim t2 As InDesign.Text = GetNotesTextReferencedOnOppositePage()
                            ' Page names must parse as integers here. The opposite page is the
                            ' next page number.
                            Dim sOpposite As String = CStr(CInt(m_Pg.Name) + 1)
                            ' The opposite slice's contents are compared with its page name
                            ' written twice; for page "12" that is "1313". On a match, a throwaway
                            ' frame is placed with the note file to read its first paragraph style
                            ' and is then deleted.
                            If CStr(t2.Contents) = sOpposite & sOpposite Then
                                'Then the note on the previous page was not split
                                'Store the para style for the notes frame
                                Dim tf As IDTextFrame = m_Pg.TextFrames.IDAdd
                                IDUtilities.MyTextFramePlace(tf, m_NotesPlaceFile)
                                paraStyleNext = tf.ParentStory.Paragraphs.IDFirst().IDAppliedParagraphStyle
                                tf.Delete()
                            End If

                            'Where the notes should be placed
                            ipForPrevious = m_Tf.ParentStory.InsertionPoints.IDFirst

                        Else
                            ' A previous frame exists, so this frame continues the split and the
                            ' opposite page is the preceding page number.
                            Dim t2 As InDesign.Text = GetNotesTextReferencedOnOppositePage()
                            Dim sOpposite As String = CStr(CInt(m_Pg.Name) - 1)

                            If CStr(t2.Contents) = sOpposite & sOpposite Then
                                'Then the note on the previous page was not split
                                'Store the para style for the notes frame
                                Dim tf As IDTextFrame = m_Pg.TextFrames.IDAdd
                                IDUtilities.MyTextFramePlace(tf, m_NotesPlaceFile)
                                paraStyleOurs = tf.ParentStory.Paragraphs.IDFirst().IDAppliedParagraphStyle
                                tf.Delete()

                                'The trailing paragraph mark is removed so that the placed notes can replace it
                                If m_Tf.ParentStory.IDContents().EndsWith(vbCr) Then
                                    m_Tf.ParentStory.Characters.IDLast.Delete()
                                End If
                            End If

                            ' Without a trailing paragraph mark, notes are appended at the story
                            ' end. When no style was captured, a line break is added first and the
                            ' insertion point steps back before it.
                            If Not m_Tf.ParentStory.IDContents().EndsWith(vbCr) Then
                                'Append where next frame is split off from dest frame
                                ipForPrevious = m_Tf.ParentStory.InsertionPoints.IDLast

                                If paraStyleOurs Is Nothing Then
                                    ipForPrevious.Contents = CStr(ipForPrevious.Contents) & vbCrLf
                                    ipForPrevious = m_Tf.ParentStory.InsertionPoints.IDLast
                                    ipForPrevious = m_Tf.ParentStory.InsertionPoints.IDPrevious(ipForPrevious)
                                End If
                            Else
                                ipForPrevious = m_Tf.ParentStory.InsertionPoints.IDLast
                            End If

                            ' The point just before the placement is kept so the first placed
                            ' character can be found afterwards with IDNext.
                            ipForNext = m_Tf.ParentStory.InsertionPoints.IDPrevious(ipForPrevious)
                        End If

                        ' Places the note file at the chosen point.
                        ipForPrevious.Place(m_NotesPlaceFile, False)

                        ' Restores the captured paragraph style on the first or last paragraph so
                        ' it matches the style of the notes on the neighbouring page.
                        If paraStyleOurs IsNot Nothing Then
                            m_Tf.ParentStory.Paragraphs.IDFirst.ApplyParagraphStyle(paraStyleOurs, True)
                        End If

                        If paraStyleNext IsNot Nothing Then
                            m_Tf.ParentStory.Paragraphs.IDLast.ApplyParagraphStyle(paraStyleNext, True)
                        End If

                        Dim firstItemIp As InsertionPoint
                        Dim lastItemIp As InsertionPoint
                        ' Range of the placed notes. For the first frame it runs from the story
                        ' start to the placement point; for the continuing frame, from just after
                        ' ipForNext to the story end.
                        If m_Tf.PreviousTextFrame Is Nothing Then
                            firstItemIp = m_Tf.ParentStory.InsertionPoints.IDFirst()
                            lastItemIp = ipForPrevious
                        Else
                            firstItemIp = m_Tf.ParentStory.InsertionPoints.IDNext(ipForNext)
                            lastItemIp = m_Tf.ParentStory.InsertionPoints.IDLast
                        End If

                        ' The rule anchors at the start of the notes for the first frame and at
                        ' the end for the continuing frame.
                        ip = If(m_Tf.PreviousTextFrame Is Nothing, firstItemIp, lastItemIp)

                        Dim r As Object = m_Tf.ParentStory.InsertionPoints.ItemByRange(firstItemIp, lastItemIp)
                        ' Hands the placed range and this page to the parent page's BracketNotes.
                        ParentSbPage.BracketNotes(r, m_Pg)
                    Else
                        ' Unsplit frame: the whole story is replaced by the placed file, and the
                        ' rule anchors at its first insertion point.
                        m_Tf.ParentStory.Contents = ""
                        IDUtilities.MyTextFramePlace(m_Tf, m_NotesPlaceFile)
                        ip = m_Tf.InsertionPoints.IDFirst
                    End If

                    ' Runs before and again after the rule and styles are applied, since both
                    ' steps change how lines compose.
                    FixPotentialNoBreakProblem()

                    'Next, a small, 0.0 (unless there is a set off line in the document as there should be) line height rule is added
                    'anchored just above where the notes start that the last paragraph of most notes will anchor to. This allows
                    'the top of the rule to be adjusted. This rule is unique per frame type/copy of the same frame.
                    CreateAnchoredRuleAtFrameTop(ip)

                    'Apply category para and char styles
                    If bCatFound Then
                        ' Category pass when any note had a defined category. Otherwise the
                        ' frame's own object style is applied if a different one is in place.
                        HandleCategories()
                    ElseIf m_Tf.AppliedObjectStyle.Name <> m_ObjectStyle.Name Then
                        IDUtilities.ApplyObjectStyleToObject(m_IdDoc, m_Tf, m_ObjectStyle, False, False, False)
                    End If

                    FixPotentialNoBreakProblem()
                Catch ex As System.Runtime.InteropServices.COMException
                    ' COM error code 2 is ignored and other COM errors are rethrown.
                    If ex.ErrorCode <> 2 Then Throw
                End Try
            Else
                ' No notes for this frame. An unthreaded frame is emptied and reset to the
                ' document's first object style; a threaded frame has only this page's slice
                ' cleared and re-bracketed.
                If m_Tf.PreviousTextFrame Is Nothing AndAlso m_Tf.NextTextFrame Is Nothing Then
                    m_Tf.ParentStory.Contents = ""
                    If m_Tf.AppliedObjectStyle.Name <> m_IdDoc.ObjectStyles.IDFirst().Name Then
                        IDUtilities.ApplyObjectStyleToObject(m_IdDoc, m_Tf, m_IdDoc.ObjectStyles.IDFirst, True, False, False)
                    End If
                Else
                    Dim t As InDesign.Text = GetNotesTextReferencedOnThisPage()
                    t.Contents = ""
                    ParentSbPage.BracketNotes(t, m_Pg)
                End If
            End If

            'This code resets the drop cap information that may have
            'been corrupted during the placement of the footnotes
            m_TextFrame.Init()

        End Sub

        Public Function SelectEntireNote(ByVal idsel As InDesign.InsertionPoint, ByRef noteid As String) As InDesign.Text
            ' Delegates to the helper, passing the document name without its ".indd" extension.
            Return m_TextFrame.SelectEntireNote(idsel, noteid, StringUtilities.EnsureNotEndsWith(m_IdDoc.Name, ".indd"))
        End Function

        ''' <summary>
        ''' Scans "cat" styled ranges. For each trimmed category name that is defined with
        ''' UseCategorySettings, it places the category image and applies an image object style,
        ''' then applies the matching frame object style. When several categories match, the frame
        ''' style of the last matching range is the one left applied.
        ''' </summary>
        Private Sub HandleCategories()
            Dim lCharStyleRanges As List(Of TextStyleRange) = IDUtilities.MyInDesignSearchForTextStyleRanges(m_Tf.ParentStory, "cat", m_IdDoc)

            For Each tsr As TextStyleRange In lCharStyleRanges
                'This is categorized text.
                'Check to see if it is the handled here. If so, apply the category objectstyle and category paragraph and character styles to
                'the text frame and text of the category. Categories that are not handled here should be simply left alone
                If m_SBCategoryDefs.Any(Function(cd) cd.Name = tsr.IDContents.Trim) Then
                    Dim cat As SBCategory = m_SBCategoryDefs.First(Function(sb) sb.Name = tsr.IDContents.Trim)
                    If cat.UseCategorySettings = False Then Continue For

                    Select Case cat.CategoryImageType
                        Case SBCategoryImageTypes.None
                        Case Else
                            If IO.File.Exists(cat.ImageFileName) Then
                                Dim firstChar As InDesign.Character = tsr.Characters.IDFirst
                                ' Places the image at the category run's first character. The
                                ' parent of the first placed item is cast to the rectangle that
                                ' holds it.
                                Dim r As InDesign.Rectangle = CType(IDO.Parent(IDO.FirstItem(firstChar.Place(cat.ImageFileName, False))), InDesign.Rectangle)

                                Const sImageObjStyleSuffix As String = "_image"
                                ' One image style per frame and category; frame "sbar" with
                                ' category "map" gives "sbar_catmap_image".
                                Dim imageObjStyleName As String = Name & "_cat" & cat.Name & sImageObjStyleSuffix
                                Dim imageObjStyle As ObjectStyle = IDUtilities.IDItemOrNothing(m_IdDoc.ObjectStyles, imageObjStyleName)
                                ' The style is configured only when it is missing or has anchored
                                ' options off, so user edits to an enabled style survive later
                                ' runs.
                                If imageObjStyle Is Nothing OrElse imageObjStyle.EnableAnchoredObjectOptions = False Then
                                    If imageObjStyle Is Nothing Then imageObjStyle = SBUtilities.CreateNewSBFrameObjectStyle(imageObjStyleName, m_IdDoc, True, Nothing, m_DocPrefs)
                                    With imageObjStyle.AnchoredObjectSettings
                                        Select Case cat.CategoryImageType
                                            Case SBCategoryImageTypes.Inline
                                                'image is aligned centered with the first line of body text
                                                .AnchoredPosition = idAnchorPosition.idInlinePosition
                                                .HorizontalAlignment = idHorizontalAlignment.idLeftAlign
                                            Case SBCategoryImageTypes.AboveNote
                                                'image frame has top or bottom align with baseline depending on object style settings
                                                .AnchoredPosition = idAnchorPosition.idAboveLine
                                            Case SBCategoryImageTypes.Frame
                                                'image moves with text frame with the same category and right below it
                                                .AnchoredPosition = idAnchorPosition.idCustomPosition
                                                .HorizontalReferencePoint = idAnchoredRelativeTo.idTextFrame
                                                .AnchorPoint = idAnchorPoint.idTopLeftAnchor
                                                .VerticalAlignment = idVerticalAlignment.idTopAlign
                                                .VerticalReferencePoint = idVerticallyRelativeTo.idTextFrame
                                            Case SBCategoryImageTypes.Page
                                                'image on the same line as the referenced containing text
                                                .AnchoredPosition = idAnchorPosition.idCustomPosition
                                                .HorizontalReferencePoint = idAnchoredRelativeTo.idAnchorLocation
                                                .AnchorPoint = idAnchorPoint.idTopLeftAnchor
                                                .VerticalAlignment = idVerticalAlignment.idTopAlign
                                                .VerticalReferencePoint = idVerticallyRelativeTo.idAnchorLocation
                                        End Select
                                    End With
                                    imageObjStyle.EnableAnchoredObjectOptions = True
                                End If
                                IDUtilities.ApplyObjectStyleToObject(m_IdDoc, r, imageObjStyle, False, False, False)
                            End If
                    End Select

                    Dim frameStyleName As String
                    ' Only "sbar" gets a per-category frame style such as "sbar_catmap_frame".
                    ' Other frames use their own name.
                    If Name = "sbar" Then
                        frameStyleName = Name & "_cat" & cat.Name & "_frame"
                    Else
                        frameStyleName = Name
                    End If

                    If m_Tf.AppliedObjectStyle.Name <> frameStyleName Then
                        Dim toApply As ObjectStyle = IDUtilities.IDItemOrNothing(m_IdDoc.ObjectStyles, frameStyleName)
                        ' A missing style is derived from the frame's own style through BasedOn,
                        ' or created fresh when that style does not exist either.
                        If toApply Is Nothing Then
                            'If we do not have an object style for this one already then create it based on the frame's own
                            'object style, or else create a new one
                            toApply = IDUtilities.IDItemOrNothing(m_IdDoc.ObjectStyles, Name)
                            If toApply IsNot Nothing Then
                                Dim newOs As ObjectStyle = m_IdDoc.ObjectStyles.Add
                                newOs.BasedOn = toApply
                                newOs.Name = frameStyleName
                                toApply = newOs
                            Else
                                toApply = SBUtilities.CreateNewSBFrameObjectStyle(frameStyleName, m_IdDoc, True, Nothing, m_DocPrefs)
                            End If
                        End If

                        IDUtilities.ApplyObjectStyleToObject(m_IdDoc, m_Tf, toApply, False, False, False)

                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Resolves the glue and grow-to names through the parent page once. A grow-to name with no
        ''' frame raises a message box and is skipped, so the list can be shorter than the
        ''' configuration.
        ''' </summary>
        Public Sub SetupGlueAndGrow() 'This specific call has been added to resolve the glitch when a user enters a custom sublayout for the first time
            If m_FProps.GlueToFrame IsNot Nothing AndAlso m_FProps.GlueToFrame <> "" Then
                If m_GlueToFrame Is Nothing Then m_GlueToFrame = ParentSbPage.GetSBFrame(m_FProps.GlueToFrame)
            End If

            If m_FProps.GrowToFrames IsNot Nothing Then
                If m_GrowToFrames Is Nothing Then
                    m_GrowToFrames = New List(Of ClsSBFrame)
                    For Each gtf As SBGrowToFrameItem In m_FProps.GrowToFrames
                        Dim f = ParentSbPage.GetSBFrame(gtf.GrowToFrameName)
                        If IsNothing(f) Then
                            MsgBox(String.Format(NetLoc.Localizer.Str("The frame named ""{0}"" specifies ""{1}"" as its grow to frame however ""{1}"" is missing. Please verify the Custom Page Layout for this job."), Name, gtf.GrowToFrameName))
                        Else
                            m_GrowToFrames.Add(f)
                        End If
                        PAGlobal.CheckCancel()
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the list of frames glued to this one as an existing frame from a map keyed by
        ''' frame name. It shares that list with the helper and records this frame's own
        ''' existing-frame glue target.
        ''' </summary>
        Public Sub SetupFramesGluedToMeAsExistingFrame(ByVal gluedToExistingMappings As Dictionary(Of String, List(Of SBFrameProperties)))
            m_FramesGluedToMeAsExistingFrame = New List(Of ClsSBFrame)
            If gluedToExistingMappings.Keys.Contains(Name) Then
                Dim gluedToMe As List(Of SBFrameProperties) = gluedToExistingMappings(Name)
                For Each f As SBFrameProperties In gluedToMe
                    Dim sbFrameGluedToMeAsExistingFrame = ParentSbPage.GetSBFrame(f.SbfName)
                    m_FramesGluedToMeAsExistingFrame.Add(sbFrameGluedToMeAsExistingFrame)
                Next
            End If
            m_TextFrame.SetFramesGluedToMeAsExisting(m_FramesGluedToMeAsExistingFrame.Select(Function(f) CType(f, ISBFrame)).ToList)
            ' Only the two existing-frame glue positions set the name, which switches
            ' DistanceToClosestGrowToFrame and AdjustSize to measure from that frame's far edge.
            If m_FProps.GluePosition = GluePositionTypes.GpGlueToExistingFrameTop OrElse
                m_FProps.GluePosition = GluePositionTypes.GpGlueToExistingFrameBottom Then
                m_NameOfExistingFrameIAmGluedTo = m_FProps.GlueToFrame
            End If
        End Sub

        ''' <summary>
        ''' Counts as balanced when auto-balancing is off or this frame is not balanced. An
        ''' overflowing non-body frame counts as unbalanced.
        ''' </summary>
        Public Function ColsAreBalanced() As Boolean
            If Not PAGlobal.AppSettings.AutoColumnBalance Then Return True

            If Not ThisFrameGetsBalanced Then Return True

            If Name <> "body" Then
                If m_Tf.Overflows Then Return False
            End If

            Return m_TextFrame.ColumnsAreBalanced()
        End Function

        ''' <summary>
        ''' Same guards as ColsAreBalanced. It waits for the frame to settle so the overflow check
        ''' reflects current composition.
        ''' </summary>
        Public Function BalanceCols() As Boolean
            If Not PAGlobal.AppSettings.AutoColumnBalance Then Return True

            If Not ThisFrameGetsBalanced Then Return True

            'Must not try to balance when the text in this frame is overflowing
            IDUtilities.WaitForFrameToSettle(m_Tf)
            If Name <> "body" Then
                If m_Tf.Overflows Then Return False
            End If
            Return m_TextFrame.BalanceCols(New OperationOptions())
        End Function

        Private Function AdjustGlueToFrame(ByVal inlineNotes As List(Of NoteInfo),
                                           ByVal externalNotes As Dictionary(Of String, String)) As Boolean
            ' Recurses into the glued-to frame, which may in turn adjust its own glue target, so a
            ' chain of glued frames is adjusted from its far end.
            Return m_GlueToFrame.AdjustFrame(inlineNotes, externalNotes)
        End Function

        Private Sub AdjustSizeGrowToFrames()
            ' Each grow-to frame is resized in its own grow direction.
            For Each gf As ClsSBFrame In m_GrowToFrames
                gf.AdjustSize(gf.GrowDirection = GrowDirectionTypes.GdDown)
            Next gf
        End Sub

        Private Sub AdjustAllGluedToMeAsExisting(ByVal inlineNotes As List(Of NoteInfo),
                                                 ByVal externalNotes As Dictionary(Of String, String))
            For Each gf As ClsSBFrame In m_FramesGluedToMeAsExistingFrame
                gf.AdjustFrame(inlineNotes, externalNotes)
            Next gf
        End Sub

        ''' <summary>
        ''' Re-places notes (forced) for non-body frames, then adjusts frames glued to this one. It
        ''' glues this frame by position, recursing into the glue target for frame-relative
        ''' positions, resizes it, adjusts dependents again and resizes grow-to frames. Returns
        ''' False when the glue chain failed or overflow remains.
        ''' </summary>
        Public Function AdjustFrame(ByVal inlineNotes As List(Of NoteInfo),
                                    ByVal externalNotes As Dictionary(Of String, String)) As Boolean
            Dim ok As Boolean = True

            If Name <> "body" Then
                PlaceNotes(inlineNotes, externalNotes, False, True)
            End If
            IDUtilities.WaitForFrameToSettle(m_Tf)

            ' Dependents are adjusted before and again after this frame moves so they follow its
            ' new position.
            AdjustAllGluedToMeAsExisting(inlineNotes, externalNotes)

            Select Case m_FProps.GluePosition
                Case GluePositionTypes.GpGlueToFrameAbove
                    If Not AdjustGlueToFrame(inlineNotes, externalNotes) Then ok = False
                    MoveToGluePoint()
                    AdjustSize(True)
                    AdjustAllGluedToMeAsExisting(inlineNotes, externalNotes)
                    AdjustSizeGrowToFrames()

                Case GluePositionTypes.GpGlueToPageTop
                    MoveToGluePoint()
                    AdjustSize(True)
                    AdjustAllGluedToMeAsExisting(inlineNotes, externalNotes)
                    AdjustSizeGrowToFrames()

                Case GluePositionTypes.GpGlueToFrameBelow
                    If Not AdjustGlueToFrame(inlineNotes, externalNotes) Then ok = False
                    MoveToGluePoint()
                    AdjustSize(False)
                    AdjustAllGluedToMeAsExisting(inlineNotes, externalNotes)
                    AdjustSizeGrowToFrames()

                Case GluePositionTypes.GpGlueToPageBottom
                    MoveToGluePoint()
                    AdjustSize(False)
                    AdjustAllGluedToMeAsExisting(inlineNotes, externalNotes)
                    AdjustSizeGrowToFrames()

                ' Existing-frame glue only moves and resizes this frame; the target and grow-to
                ' frames are left untouched.
                Case GluePositionTypes.GpGlueToExistingFrameTop
                    MoveToGluePoint()
                    AdjustSize(True)

                Case GluePositionTypes.GpGlueToExistingFrameBottom
                    MoveToGluePoint()
                    AdjustSize(False)

            End Select
            If ok Then
                ' Passing True also sets the error fill on an overflowing frame.
                ok = ValidateOverflows(True)
            Else
                ok = False
            End If
            Return ok
        End Function

        Public ReadOnly Property ExpandedToMax() As Boolean
            Get
                ' True when less than one line of space is left before the nearest grow-to limit.
                Return DistanceToClosestGrowToFrame() < DefaultLeadingInRulerUnits
            End Get
        End Property

        ''' <summary>
        ''' Moves the growing edge to the nearest limit. The distance is negative for upward growth,
        ''' so adding it raises the top; a top at 300 with a limit at 250 gives −50 and a top at
        ''' 250.
        ''' </summary>
        Public Sub ExpandToClosestGrowToFrame()
            Dim gb() As Double = IDUtilities.MyGetGeometricBounds(InDesignTextFrame)
            Dim dDistance As Double = DistanceToClosestGrowToFrame()

            If Not MathUtilities.PrettyDarnClose(dDistance, 0) Then
                If GrowDirection = GrowDirectionTypes.GdDown Then
                    gb(2) += dDistance
                Else
                    gb(0) += dDistance
                End If

            End If
            IDUtilities.MySetGeometricBounds(InDesignTextFrame, gb)
            m_TextFrame.RefreshTextColumns()
        End Sub

        ''' <summary>
        ''' The sign of the distance decides the edge: a positive distance moves the bottom down by
        ''' amount, otherwise the top moves up by amount.
        ''' </summary>
        Public Sub ExpandTowardClosestGrowToFrameByAmount(amount As Double)
            Dim gb() As Double = IDUtilities.MyGetGeometricBounds(InDesignTextFrame)
            Dim dDistance As Double = DistanceToClosestGrowToFrame()
            If dDistance > 0 Then
                gb(2) += amount
            Else
                gb(0) -= amount
            End If
            IDUtilities.MySetGeometricBounds(InDesignTextFrame, gb)
            m_TextFrame.RefreshTextColumns()
        End Sub

        ''' <summary>
        ''' The step is half the distance, capped at half the frame height. With height 40, distance
        ''' 100 and leading 12, the step is min(20, 50) = 20; since 20 &lt; 24 and 24 &lt; 100, the
        ''' bottom grows by two lines, 24. A step under one body line becomes the whole distance, or
        ''' the method returns False when the whole distance is under one line.
        ''' </summary>
        Public Function ExpandTowardClosestGrowToFrameBy50Percent() As Boolean
            Dim gb() As Double = IDUtilities.MyGetGeometricBounds(InDesignTextFrame)
            Dim dDistance As Double = DistanceToClosestGrowToFrame()
            Dim dEighth As Double = dDistance / 2
            Dim dHalfHight, dAmt As Double
            If dEighth > 0 Then
                dHalfHight = (gb(2) - gb(0)) / 2
                dAmt = Math.Min(dHalfHight, dEighth)
            Else
                ' The upward case works with negative values: half the height is negated and
                ' Math.Max picks the smaller move.
                dHalfHight = (gb(2) - gb(0)) / -2
                dAmt = Math.Max(dHalfHight, dEighth)
            End If
            If dAmt > 0 Then
                If dAmt < m_DocPrefs.BodyLineSize Then
                    If dDistance < m_DocPrefs.BodyLineSize Then Return False
                    dAmt = dDistance
                End If
            ElseIf dAmt < 0 Then
                If -dAmt < m_DocPrefs.BodyLineSize Then
                    If -dDistance < m_DocPrefs.BodyLineSize Then Return False
                    dAmt = dDistance
                End If
            End If
            If dAmt > 0 Then
                If dAmt < DefaultLeadingInRulerUnits * 2 AndAlso DefaultLeadingInRulerUnits * 2 < dDistance Then
                    gb(2) += DefaultLeadingInRulerUnits * 2
                Else
                    gb(2) += dAmt
                End If
            Else
                If dAmt < -DefaultLeadingInRulerUnits * 2 AndAlso -DefaultLeadingInRulerUnits * 2 > dDistance Then
                    gb(0) += -DefaultLeadingInRulerUnits * 2
                Else
                    gb(0) += dAmt
                End If
            End If
            IDUtilities.MySetGeometricBounds(InDesignTextFrame, gb)
            m_TextFrame.RefreshTextColumns()
            Return True
        End Function

        ''' <summary>
        ''' Passes through to the helper so callers can refresh columns without reaching the helper
        ''' itself.
        ''' </summary>
        Public Sub RefreshTextColumns()
            m_TextFrame.RefreshTextColumns()
        End Sub

        Private Function ManualSidebarFrameOnPage() As InDesign.Group
            ' Returns the first group on the page whose last text frame is labelled "sbar", or
            ' Nothing. Indexing is 1-based.
            Dim t As Int32 = m_Pg.Groups.Count
            For index = 1 To t
                Dim gr As InDesign.Group = m_Pg.Groups.IDItem(CType(index, Object))
                If gr.TextFrames.Count > 0 AndAlso gr.TextFrames.IDLast.Label = "sbar" Then
                    Return gr
                End If
            Next
            Return Nothing
        End Function

        Private Function ObjectIsAtTop(obj As Object) As Boolean
            ' At top means within one body line of the page top plus the top margin.
            Return MathUtilities.DoubleEquals(IDO.GeometricBounds(obj)(0), m_Pg.IDBounds()(0) + CDbl(m_Pg.MarginPreferences.Top), m_DocPrefs.BodyLineSize)
        End Function

        Private Function ObjectIsAtBottom(obj As Object) As Boolean
            ' At bottom means close to the page bottom less the bottom margin.
            Return MathUtilities.PrettyDarnClose(IDO.GeometricBounds(obj)(2), m_Pg.IDBounds()(2) - CDbl(m_Pg.MarginPreferences.Bottom))
        End Function

        ''' <summary>
        ''' Body frame only. When a manual "sbar" group and the body share the top (or bottom) of
        ''' the page, the body's top is placed below the group (or its bottom above it) with a gap:
        ''' the glue space, else the first grow-to spacing, else 4 pt.
        ''' </summary>
        Private Sub MoveBodyGluePointIfManualSidebarAndBothBodyAndSbarAreAtTopOrBottomOfPage()
            If Name <> "body" Then Return

            Dim objSbar As InDesign.Group = ManualSidebarFrameOnPage()
            Dim bounds() As Double = IDUtilities.MyGetGeometricBounds(InDesignTextFrame)
            Dim height As Double = bounds(2) - bounds(0)

            'Sbar frames.
            'If manual sidebar (not created by scripture bldr but rather selected, grouped and given an sbar label) is over the body text then the body textframe
            'must shrink from the top to accomodate the sbar frame. It should display the remaining text under the sBar frame.
            If objSbar IsNot Nothing AndAlso ObjectIsAtTop(objSbar) AndAlso ObjectIsAtTop(InDesignTextFrame) Then
                Dim dGluePoint As Double = 0
                If GlueToFrameSpace > 0 Then
                    dGluePoint = GlueToFrameSpace
                ElseIf m_FProps.GrowToFrames.Count > 0 Then
                    dGluePoint = UnitUtilities.ConvertUnits(m_FProps.GrowToFrameSpaceInPoints(m_FProps.GrowToFrames.First().GrowToFrameName),
                                                MeasuringUnits.MuPoints,
                                                MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                End If
                If MathUtilities.PrettyDarnClose(dGluePoint, 0) Then
                    dGluePoint = UnitUtilities.ConvertUnits(4, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                End If

                bounds(0) = objSbar.IDGeometricBounds()(2) + dGluePoint
                ' If the body would end above the group, it first gets a 3 pt height at its new
                ' top. It is then extended by its old height or by the distance to its grow-to
                ' limit, whichever is smaller.
                If bounds(2) <= objSbar.IDGeometricBounds()(2) Then
                    'Body would end above the sbar: give it a minimal height first, then extend it
                    bounds(2) = bounds(0) + UnitUtilities.ConvertUnits(3, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                    IDUtilities.MySetGeometricBounds(InDesignTextFrame, bounds)
                    Dim dDistanceToClosestGrowToFrame As Double = DistanceToClosestGrowToFrame()
                    If height > dDistanceToClosestGrowToFrame Then
                        bounds(2) = bounds(0) + dDistanceToClosestGrowToFrame
                    Else
                        bounds(2) = bounds(0) + height
                    End If
                End If
                IDUtilities.MySetGeometricBounds(InDesignTextFrame, bounds)
            ElseIf objSbar IsNot Nothing AndAlso ObjectIsAtBottom(objSbar) AndAlso ObjectIsAtBottom(InDesignTextFrame) Then
                Dim dGluePoint As Double = 0
                If GlueToFrameSpace > 0 Then
                    dGluePoint = GlueToFrameSpace
                ElseIf m_FProps.GrowToFrames.Count > 0 Then
                    dGluePoint = UnitUtilities.ConvertUnits(m_FProps.GrowToFrameSpaceInPoints(m_FProps.GrowToFrames.First().GrowToFrameName),
                                                MeasuringUnits.MuPoints,
                                                MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                End If
                If MathUtilities.PrettyDarnClose(dGluePoint, 0) Then
                    dGluePoint = UnitUtilities.ConvertUnits(4, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                End If

                bounds(2) = objSbar.IDGeometricBounds()(0) - dGluePoint
                ' Mirror case at the bottom: a body that would start below the group gets a 3 pt
                ' height above the gap, then the smaller of its old height and the grow-to
                ' distance.
                If bounds(0) >= objSbar.IDGeometricBounds()(0) Then
                    'Body would start below the sbar: give it a minimal height first, then extend it
                    bounds(0) = bounds(2) - UnitUtilities.ConvertUnits(3, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                    IDUtilities.MySetGeometricBounds(InDesignTextFrame, bounds)
                    Dim dDistanceToClosestGrowToFrame As Double = DistanceToClosestGrowToFrame()
                    If height > dDistanceToClosestGrowToFrame Then
                        bounds(0) = bounds(2) - dDistanceToClosestGrowToFrame
                    Else
                        bounds(0) = bounds(2) - height
                    End If
                End If
                IDUtilities.MySetGeometricBounds(InDesignTextFrame, bounds)
            End If
        End Sub

        ''' <summary>
        ''' For non-body frames glued to the page bottom while an "sbar" group also sits at the
        ''' bottom. The frame keeps its height, its bottom moves to one gap above the group, and
        ''' frames above are pushed away. Returns True so MoveToGluePoint stops there.
        ''' </summary>
        Private Function MoveMyGluePointIfBothManualSidebarAndIAreAtBottomOfPage() As Boolean
            If Name = "body" Then Return False

            Dim objSbar As InDesign.Group = ManualSidebarFrameOnPage()
            If objSbar IsNot Nothing AndAlso ObjectIsAtBottom(objSbar) AndAlso GlueToPosition = GluePositionTypes.GpGlueToPageBottom Then
                Dim bounds() As Double = IDUtilities.MyGetGeometricBounds(InDesignTextFrame)

                'We need to keep our height but change our glue point to
                'next to the sbar
                Dim height As Double = bounds(2) - bounds(0)
                Dim dGluePoint As Double = 0
                If GlueToFrameSpace > 0 Then
                    dGluePoint = GlueToFrameSpace
                ElseIf m_FProps.GrowToFrames.Count > 0 Then
                    dGluePoint = UnitUtilities.ConvertUnits(m_FProps.GrowToFrameSpaceInPoints(m_FProps.GrowToFrames.First().GrowToFrameName),
                                                MeasuringUnits.MuPoints,
                                                MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                End If
                If MathUtilities.PrettyDarnClose(dGluePoint, 0) Then
                    dGluePoint = UnitUtilities.ConvertUnits(4, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                End If

                bounds(2) = objSbar.IDGeometricBounds()(0) - dGluePoint

                'Restore our height and move our top by glue distance to sbar
                bounds(0) = bounds(2) - height
                IDUtilities.MySetGeometricBounds(InDesignTextFrame, bounds)

                PushAwayAboveFrames()

                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Halves the height from the growing edge. A frame from 100 to 200 that grows up becomes
        ''' 150 to 200; one that grows down becomes 100 to 150.
        ''' </summary>
        Public Sub ReduceFrameByHalf()
            Dim bounds() As Double = IDUtilities.MyGetGeometricBounds(InDesignTextFrame)
            Dim height As Double = (bounds(2) - bounds(0)) / 2

            If GrowDirection = GrowDirectionTypes.GdUp Then
                bounds(0) += height
            Else
                bounds(2) -= height
            End If
            IDUtilities.MySetGeometricBounds(InDesignTextFrame, bounds)
            m_TextFrame.RefreshTextColumns()
        End Sub

        ''' <summary>
        ''' Gap between this frame and its glue target for the current position; positive means free
        ''' space. Page top is compared with the raw top-margin value. An unhandled position throws.
        ''' </summary>
        Private Function DistanceToClosestGlueToFrame() As Double
            Select Case GlueToPosition
                Case GluePositionTypes.GpGlueToFrameAbove
                    Return Top - m_GlueToFrame.InDesignTextFrame.IDGeometricBounds(2)

                Case GluePositionTypes.GpGlueToPageTop
                    Return Top - CDbl(m_Pg.MarginPreferences.Top)

                Case GluePositionTypes.GpGlueToFrameBelow
                    Return m_GlueToFrame.InDesignTextFrame.IDGeometricBounds(0) - Bottom

                Case GluePositionTypes.GpGlueToPageBottom
                    Return m_Pg.IDBounds()(2) - CDbl(m_Pg.MarginPreferences.Bottom) - Bottom

                Case GluePositionTypes.GpGlueToExistingFrameTop
                    Return Top - m_GlueToFrame.InDesignTextFrame.IDGeometricBounds(0)

                Case GluePositionTypes.GpGlueToExistingFrameBottom
                    Return m_GlueToFrame.InDesignTextFrame.IDGeometricBounds(2) - Bottom
            End Select

            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' Signed distance from the growing edge to the nearest limit. Growing down: bottom 500
        ''' with a grow-to frame whose top is 560 and spacing 12 gives pos 548 and a result of 48.
        ''' Without grow-to frames the limit is the bottom margin line. A running dDistance of 0
        ''' means "none yet", so the first limit always replaces it.
        ''' </summary>
        Public Function DistanceToClosestGrowToFrame() As Double
            If GrowDirection = GrowDirectionTypes.GdDown Then
                Dim dDistance As Double = 0
                If GrowToFrames.Count = 0 Then Return m_Pg.IDBounds()(2) - CDbl(m_Pg.MarginPreferences.Bottom) - Bottom
                For Each ctl As ClsSBFrame In GrowToFrames
                    Dim pos As Double = ctl.InDesignTextFrame.IDGeometricBounds(0)
                    ' An empty grow-to frame still using the document's first object style limits
                    ' growth only at its bottom, so this frame may cover it.
                    If ctl.IsEmpty AndAlso ctl.InDesignTextFrame.AppliedObjectStyle.Name = m_IdDoc.ObjectStyles.IDFirst.Name Then
                        dDistance = ctl.Bottom
                        pos = dDistance
                    ElseIf ctl.Name = m_NameOfExistingFrameIAmGluedTo Then
                        ' The frame this one is glued to as existing overlaps it, so its bottom
                        ' less the spacing is the limit.
                        pos = ctl.Bottom - Me(ctl.Name)
                    Else
                        pos -= Me(ctl.Name)
                    End If

                    If pos < dDistance OrElse dDistance = 0 Then dDistance = pos 'Make sure this grow to frame is the closest found thus far
                    PAGlobal.CheckCancel()
                Next
                ' On the document's first page, when the footer does not carry the page number,
                ' the footer frame's top is used if it is closer. DistanceToTopOfFooterFrame
                ' returns −1 when there is no footer.
                If m_IdDoc.Pages.IDFirst().Name = m_Pg.Name AndAlso Not m_DocPrefs.FooterContainsPageNumber Then
                    Dim dFooterDistance = DistanceToTopOfFooterFrame()
                    If dFooterDistance <> -1 AndAlso dFooterDistance < dDistance - Bottom Then
                        Return dFooterDistance
                    End If
                End If
                Return dDistance - Bottom
            Else
                Dim dDistance As Double = 0
                ' Growing up: the limit is the highest bottom-plus-spacing among grow-to frames.
                ' The result is usually negative because the limit lies above the top.
                If GrowToFrames.Count = 0 Then Return CDbl(m_Pg.MarginPreferences.Top) - Top

                For Each ctl As ClsSBFrame In GrowToFrames
                    Dim pos As Double = ctl.InDesignTextFrame.IDGeometricBounds(2)
                    ' Empty grow-to frames keep their raw bottom; the existing glue target uses
                    ' its top plus spacing.
                    If Not ctl.IsEmpty Then
                        pos += Me(ctl.Name)
                    ElseIf ctl.Name = m_NameOfExistingFrameIAmGluedTo Then
                        pos = ctl.Top + Me(ctl.Name)
                    End If
                    If pos > dDistance OrElse dDistance = 0 Then dDistance = pos 'Make sure this grow to frame is the closest found thus far
                    PAGlobal.CheckCancel()
                Next
                Return dDistance - Top
            End If
        End Function

        ''' <summary>
        ''' Changes the frame height by adding amt to the bottom of the frame.
        ''' </summary>
        ''' <param name="amt"></param>
        ''' <remarks></remarks>
        Public Sub ChangeFrameHeightByAmount(amt As Double)
            ' A negative amt shrinks the frame. Unlike MoveBottom, no minimum height is enforced.
            Dim ds() As Double = InDesignTextFrame.IDGeometricBounds()
            ds(2) += amt
            InDesignTextFrame.GeometricBounds = ds
            m_TextFrame.RefreshTextColumns()
        End Sub

        ''' <summary>
        ''' An empty frame drops to minimum height. Otherwise the bottom is set to the lowest
        ''' baseline plus descent, bottom inset, stroke weight and 0.5 pt; baseline 220, descent 3,
        ''' inset 2 and stroke 0.5 give about 226. It does nothing when the lowest line sits within
        ''' a quarter line of the top.
        ''' </summary>
        Public Sub ReduceFrameHeightToLastBaseline()
            Dim dFrameStrokeWeight As Double = IDUtilities.FrameStrokeWeight(m_Tf)

            Dim bounds() As Double = IDUtilities.MyGetGeometricBounds(m_Tf)
            If LowestLine() Is Nothing Then
                SetHeightToMinimum()
            Else
                If Not (IDUtilities.GetBaseline(CType(LowestLine(), Object)) - bounds(0) + IDUtilities.InSetSpacingTop(m_Tf) < DefaultLeadingInRulerUnits / 4) Then
                    Dim newBottom As Double = IDUtilities.GetBaseline(CType(LowestLine(), Object)) + CDbl(LowestLine().Descent) + IDUtilities.InSetSpacingBottom(m_Tf) + dFrameStrokeWeight + UnitUtilities.ConvertUnits(0.5, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)

                    bounds(2) = newBottom

                    IDUtilities.MySetGeometricBounds(m_Tf, bounds)
                End If
            End If

            IDUtilities.WaitForFrameToSettle(m_Tf)

            m_TextFrame.RefreshTextColumns()
        End Sub

        ''' <summary>
        ''' Picks the highest-valued baseline among the last lines of the frame's columns. Returns
        ''' Nothing when no column's last line has a baseline above 0.
        ''' </summary>
        Private Function LowestLine() As InDesign.Line
            Dim line As InDesign.Line = Nothing
            Dim maxBaseline As Double = 0
            For Each c As InDesign.TextColumn In m_Tf.TextColumns.IDToList
                If IDUtilities.GetBaseline(CType(c.Lines.LastItem(), Object)) > maxBaseline Then
                    maxBaseline = IDUtilities.GetBaseline(CType(c.Lines.LastItem(), Object))
                    line = c.Lines.IDLast()
                End If
            Next
            Return line
        End Function

        ''' <summary>
        ''' Shrinks only when no more than one line of blank space lies below the lowest baseline.
        ''' </summary>
        Public Sub ReduceFrameHeightToLastBaselineIfLessThanOneLineBlankSpaceRemains(ByVal leading As Double)
            Dim bounds() As Double = IDUtilities.MyGetGeometricBounds(m_Tf)
            Dim dLowestLineOldBaseline As Double = IDUtilities.GetBaseline(CType(LowestLine(), Object))
            If bounds(2) - dLowestLineOldBaseline - IDUtilities.InSetSpacingTop(m_Tf) <= leading Then
                If dLowestLineOldBaseline - bounds(0) + IDUtilities.InSetSpacingTop(m_Tf) < leading Then
                    Return 'blank so we are staying there
                Else
                    ReduceFrameHeightToLastBaseline() 'otherwise shrink this frame back up
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns −1 when the page has no "footer" labelled frame; otherwise the signed gap from
        ''' this frame's bottom to the footer's top.
        ''' </summary>
        Private Function DistanceToTopOfFooterFrame() As Double
            Dim tfFooterFrame As IDTextFrame = IDUtilities.GetFrameByLabel("footer", m_Pg, True)
            If tfFooterFrame Is Nothing Then Return -1
            Return tfFooterFrame.IDGeometricBounds(0) - Bottom
        End Function

        ''' <summary>
        ''' Note frames check the whole story's length, so text in a threaded neighbour counts. Body
        ''' checks only its own contents and treats whitespace as empty.
        ''' </summary>
        Public Function IsEmpty() As Boolean
            If Name <> "body" Then
                Return Len(m_Tf.ParentStory.Contents) = 0
            Else
                Return String.IsNullOrWhiteSpace(m_Tf.IDContents)
            End If
        End Function

        ''' <summary>
        ''' Resets to the document's first object style, then makes the frame 3 pt tall from its
        ''' current top.
        ''' </summary>
        Private Sub SetHeightToMinimum()
            IDUtilities.ApplyObjectStyleToObject(m_IdDoc, m_Tf, m_IdDoc.ObjectStyles.IDFirst, True, False, False)
            Dim bounds() As Double = IDUtilities.MyGetGeometricBounds(m_Tf)

            bounds(2) = bounds(0) + UnitUtilities.ConvertUnits(3, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
            IDUtilities.MySetGeometricBounds(m_Tf, bounds)
            System.Windows.Forms.Application.DoEvents()
            m_TextFrame.RefreshTextColumns()
        End Sub

        ''' <summary>
        ''' Body frames always pass. Overflow is checked without status changes, then notes are
        ''' validated either way so all missing ids are collected. The fill is updated only when
        ''' showStatus is set. Matched notes are removed from the caller's inlineNotes list.
        ''' </summary>
        Public Function ValidateFrameNotes(ByVal showStatus As Boolean, ByVal inlineNotes As List(Of NoteInfo), Optional ByRef problemList As String = Nothing) As Boolean
            If Name.Equals("body", StringComparison.OrdinalIgnoreCase) Then Return True

            ' False is passed as showStatus, so no fill change or overflow message happens here.
            Const dontCheckForOverflows As Boolean = False
            Dim ok As Boolean = ValidateOverflows(dontCheckForOverflows, problemList)
            If ok Then
                ok = ValidateNotes(inlineNotes, problemList)
            Else
                'Accumulate the error report for multiple missing notes even if the frame is in overflow
                ValidateNotes(inlineNotes, problemList)
            End If

            If showStatus Then SetNoteFrameErrorStatus(Not ok)
            Return ok AndAlso Overflows = False

        End Function


        ''' <summary>
        ''' Fails at once on overflow, without a balance message. Otherwise it reports unbalanced
        ''' columns and marks non-body frames red when showStatus is set.
        ''' </summary>
        Public Function ValidateFrameBalance(ByVal showStatus As Boolean, Optional ByRef problemList As String = Nothing) As Boolean
            Const dontShowStatus As Boolean = False
            Dim sErrorList As String = ""

            If (ValidateOverflows(dontShowStatus, sErrorList) = False) Then Return False

            Dim colsAreBalanced As Boolean = Me.ColsAreBalanced()
            If (colsAreBalanced = False) Then
                If showStatus AndAlso (colsAreBalanced = False) AndAlso Not Name.Equals("body", StringComparison.OrdinalIgnoreCase) Then
                    SetNoteFrameErrorStatus(True)
                End If

                ' Appending to a Nothing problemList still yields the message, since string
                ' concatenation treats Nothing as empty.
                problemList &= String.Format(NetLoc.Localizer.Str("The columns in frame ""{0}"" are not balanced."), Name) & vbCrLf
            End If
            Return colsAreBalanced
        End Function

        ''' <summary>
        ''' With showStatus, the fill reflects the overflow state and, when a list is supplied, a
        ''' line reports how many paragraphs did not fit.
        ''' </summary>
        Private Function ValidateOverflows(ByVal showStatus As Boolean, Optional ByRef problemList As String = Nothing) As Boolean
            If Name.Equals("body", StringComparison.OrdinalIgnoreCase) Then Return True

            If showStatus Then
                SetNoteFrameErrorStatus(Overflows)
                If problemList IsNot Nothing Then
                    If Overflows Then
                        problemList &= String.Format(NetLoc.Localizer.Str("Frame {0} has {1} paragraphs missing."), Name, CalcNumOfMissingParas()) & vbCrLf
                    End If
                End If
            End If

            Return Not Overflows
        End Function

        ''' <summary>
        ''' Each note id found in the frame must match a remaining inline note. Matches are removed
        ''' from the caller's list, so an id appearing twice in the frame is reported as missing the
        ''' second time.
        ''' </summary>
        Private Function ValidateNotes(ByVal inlineNotes As List(Of NoteInfo), Optional ByRef problemList As String = Nothing) As Boolean
            Dim ok As Boolean = True
            For Each noteId As String In GatherNoteIDsInFrame()
                ' A leading character with this code is dropped before the id is compared.
                If noteId(0) = ChrW(65532) Then
                    noteId = noteId.Substring(1)
                End If
                If inlineNotes.Any(Function(x) x.NoteId = noteId) Then
                    inlineNotes.RemoveAll(Function(x) x.NoteId = noteId)
                Else
                    ok = False
                    If problemList IsNot Nothing Then
                        problemList &= String.Format(NetLoc.Localizer.Str("NoteId ""{0}"" found in note frame ""{1}"" but this note does not exist in the body frame."), noteId, Name) & vbCrLf
                    End If
                End If
            Next
            Return ok
        End Function

        Private Function UserManuallySplitFrame(ByVal tf As IDTextFrame) As Boolean
            ' Threaded but without the split markers, which PlaceNotes rejects.
            Return NotesWereSplit(tf) = False AndAlso (tf.PreviousTextFrame IsNot Nothing OrElse tf.NextTextFrame IsNot Nothing)
        End Function

        ''' <summary>
        ''' Finds this page's name styled NotesStart and styled NotesEnd in the story and returns
        ''' the text from one to the other. Anything other than exactly one of each counts as
        ''' corruption and throws.
        ''' </summary>
        Private Function GetThisFramesParentStoryNotesTextForPage(pg As Page) As InDesign.Text
            Dim pageInstancesOfBeginningText As List(Of Object) = IDUtilities.MyInDesignSearch(TextFrame.IdTextFrame.ParentStory, pg.Name, "NotesStart", "", m_IdDoc, False, False, False)
            Dim pageInstancesOfEndText As List(Of Object) = IDUtilities.MyInDesignSearch(TextFrame.IdTextFrame.ParentStory, pg.Name, "NotesEnd", "", m_IdDoc, False, False, False)
            If pageInstancesOfBeginningText.Count = 1 AndAlso pageInstancesOfEndText.Count = 1 Then
                Return TextFrame.IdTextFrame.ParentStory.Texts.IDItemByRange(pageInstancesOfBeginningText.First, pageInstancesOfEndText.First).First
            Else
                Throw New InvalidPADataException(String.Format("The {0} note frame on page {1} appears to be a corrupted split notes frame. Try unsplitting the frame and retry the operation.", Name, m_Pg.Name),
                                                 String.Format(NetLoc.Localizer.Str("The {0} note frame on page {1} appears to be a corrupted split notes frame. Try unsplitting the frame and retry the operation."), Name, m_Pg.Name))
            End If
        End Function

        ''' <summary>
        ''' Returns the text from the first style range of this frame to the last of its neighbour,
        ''' looking only one frame forward or back. Returns Nothing when either frame is empty.
        ''' </summary>
        Private Function GetAllVisibleNotesInLinkedFrames(ByVal tf As IDTextFrame) As InDesign.Text
            If tf.IDContents = "" Then Return Nothing

            Dim oStartRange As Object
            Dim oEndRange As Object
            If tf.NextTextFrame IsNot Nothing Then
                If tf.IDNextTextFrame.IDContents = "" Then Return Nothing

                oStartRange = tf.TextStyleRanges.FirstItem
                oEndRange = tf.IDNextTextFrame.TextStyleRanges.LastItem
            Else
                If tf.IDPreviousTextFrame.IDContents = "" Then Return Nothing

                oStartRange = tf.IDPreviousTextFrame.TextStyleRanges.FirstItem

                oEndRange = tf.TextStyleRanges.LastItem
            End If

            Dim t As InDesign.Text = m_Tf.ParentStory.Texts.IDItemByRange(oStartRange, oEndRange).First
            Return t
        End Function

        ''' <summary>
        ''' Chooses the text that belongs to this page: the marked slice for split notes, both
        ''' linked frames for a manual thread, or the frame's own text.
        ''' </summary>
        Private Function GetNotesTextReferencedOnThisPage() As InDesign.Text
            If NotesWereSplit(m_Tf) Then
                Return GetThisFramesParentStoryNotesTextForPage(m_Pg)

            ElseIf UserManuallySplitFrame(m_Tf) Then
                'The notes were threaded over linked frames by the user, so all the text
                'of the linked frames is taken together
                Return GetAllVisibleNotesInLinkedFrames(m_Tf)
            End If
            Return CType(m_Tf.Texts.FirstItem, InDesign.Text)
        End Function

        Private Function GetNotesTextReferencedOnOppositePage() As InDesign.Text
            ' The opposite page is the other end of the spread: its last page when this is the
            ' first, otherwise its first.
            Dim notesSpread As InDesign.Spread = CType(m_Pg.Parent, InDesign.Spread)
            Dim opposite As InDesign.Page

            If notesSpread.Pages.IDFirst().Index = m_Pg.Index Then 'This frame is on the first page of the notes spread
                opposite = notesSpread.Pages.IDLast()
            Else
                opposite = notesSpread.Pages.IDFirst()
            End If

            Return GetThisFramesParentStoryNotesTextForPage(opposite)
        End Function

        ''' <summary>
        ''' Collects noteId-styled runs from this page's notes. A run that spans paragraphs is split
        ''' at carriage returns and empty pieces are dropped.
        ''' </summary>
        Private Function GatherNoteIDsInFrame() As List(Of String)
            Dim returnValue As New List(Of String)

            Dim t As Object = GetNotesTextReferencedOnThisPage()
            If IsNothing(t) Then Return returnValue

            Dim lNoteIdTextStyleRanges As List(Of TextStyleRange) = IDUtilities.MyInDesignSearchForTextStyleRanges(t, "noteId", m_IdDoc)
            For Each nid As TextStyleRange In lNoteIdTextStyleRanges
                If nid.IDContents.Contains(vbCr) Then
                    Dim ids As String() = nid.IDContents.Split(CChar(vbCr))
                    For Each id As String In ids
                        If id.Length > 0 Then returnValue.Add(id)
                    Next
                Else
                    returnValue.Add(nid.IDContents)
                End If
            Next nid

            Return returnValue
        End Function

        Private Function CalcNumOfMissingParas() As Integer
            Dim curStyRange As InDesign.Story = m_Tf.ParentStory
            ' Story paragraphs minus paragraphs shown in the frame; 12 in the story and 9 visible
            ' gives 3 missing.
            Return curStyRange.Paragraphs.Count - m_Tf.Paragraphs.Count
        End Function

        ''' <summary>
        ''' An error sets the "Note Error" swatch at 100% tint. Otherwise fill and tint are copied
        ''' from the object style when either differs, or a leftover error colour is cleared to
        ''' "None".
        ''' </summary>
        Private Sub SetNoteFrameErrorStatus(ByVal errorOccurred As Boolean)
            If errorOccurred Then
                If IDO.Name(m_Tf.FillColor) <> "Note Error" Then
                    m_Tf.FillColor = m_IdDoc.Swatches.Item("Note Error")
                End If
                If m_Tf.FillTint <> 100.0 Then m_Tf.FillTint = 100.0
            Else 'Attempt to keep the fill color in sync with the applied object style and if we succeed set the tint level as well
                If Not (m_Tf.AppliedObjectStyle.FillColor Is Nothing OrElse
                   IDO.Name(m_Tf.FillColor) = IDO.Name(m_Tf.AppliedObjectStyle.FillColor)) OrElse
                   m_Tf.FillTint <> m_Tf.AppliedObjectStyle.FillTint Then
                    m_Tf.FillColor = m_Tf.AppliedObjectStyle.FillColor
                    m_Tf.FillTint = m_Tf.AppliedObjectStyle.FillTint
                ElseIf IDO.Name(m_Tf.FillColor) = "Note Error" Then
                    m_Tf.FillColor = m_IdDoc.Swatches.Item("None")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Moves only the bottom and does nothing when it is already close. If the frame would be
        ''' inverted or under 3 pt tall, the top is pulled up to keep 3 pt, so a bottom moved to 101
        ''' on a frame topped at 100 leaves a top of about 98.
        ''' </summary>
        Private Sub MoveBottom(ByVal position As Double)
            Dim bounds() As Double = IDUtilities.MyGetGeometricBounds(m_Tf)
            If Not MathUtilities.PrettyDarnClose(bounds(2), position) Then
                bounds(2) = position

                If bounds(2) < bounds(0) + UnitUtilities.ConvertUnits(0.01, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc) Then _
                    bounds(0) = bounds(2) - UnitUtilities.ConvertUnits(0.01, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)

                If bounds(2) - bounds(0) < UnitUtilities.ConvertUnits(3, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc) Then _
                    bounds(0) = bounds(2) - UnitUtilities.ConvertUnits(3, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)

                System.Windows.Forms.Application.DoEvents()
                IDUtilities.MySetGeometricBounds(m_Tf, bounds)
                System.Windows.Forms.Application.DoEvents()

                m_TextFrame.RefreshTextColumns()
            End If
        End Sub

        ''' <summary>
        ''' Mirror of MoveBottom. A top moved too close to the bottom pushes the bottom down to keep
        ''' at least 3 pt of height.
        ''' </summary>
        Private Sub MoveTop(ByVal position As Double)
            Dim bounds() As Double = IDUtilities.MyGetGeometricBounds(m_Tf)
            If Not MathUtilities.PrettyDarnClose(bounds(0), position) Then
                bounds(0) = position

                If bounds(2) < bounds(0) + UnitUtilities.ConvertUnits(0.01, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc) Then _
                    bounds(2) = bounds(0) + UnitUtilities.ConvertUnits(0.01, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)

                If bounds(2) - bounds(0) < UnitUtilities.ConvertUnits(3, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc) Then _
                    bounds(2) = bounds(0) + UnitUtilities.ConvertUnits(3, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)

                System.Windows.Forms.Application.DoEvents()
                IDUtilities.MySetGeometricBounds(m_Tf, bounds)
                System.Windows.Forms.Application.DoEvents()

                m_TextFrame.RefreshTextColumns()
            End If
        End Sub

        ''' <summary>
        ''' Pushes the frames above upward recursively. Beyond 25 levels it throws, which ends
        ''' recursion caused by frames whose definitions refer to each other in a loop.
        ''' </summary>
        Private Sub PushUp(depth As Integer)
            If depth > 25 Then
                If ErrorUtils.IsFirstTime() Then Trace.Fail("clsSBFrame 1315")
                Throw New InvalidPADataException("There appears to be a problem with your frame definitions.", NetLoc.Localizer.Str("There appears to be a problem with your frame definitions."))
            End If

            ' Glued to the frame above: that frame is pushed first, then this frame re-glues under
            ' it.
            If GlueToPosition = GluePositionTypes.GpGlueToFrameAbove Then
                m_GlueToFrame.PushUp(depth + 1)
                MoveToGluePoint()
            ElseIf GlueToPosition = GluePositionTypes.GpGlueToPageTop Then
                MoveToGluePoint()
            ElseIf GrowDirection = GrowDirectionTypes.GdUp Then
                For Each gtf As ClsSBFrame In m_GrowToFrames
                    gtf.PushUp(depth + 1)
                    MoveToGrowToFrame()
                    PAGlobal.CheckCancel()
                Next gtf
            End If
        End Sub

        ''' <summary>
        ''' Mirror of PushUp for frames below, with the same depth limit.
        ''' </summary>
        Private Sub PushDown(depth As Integer)
            If depth > 25 Then
                If ErrorUtils.IsFirstTime() Then Trace.Fail("clsSBFrame 1335")
                Throw New InvalidPADataException("There appears to be a problem with your frame definitions.", NetLoc.Localizer.Str("There appears to be a problem with your frame definitions."))
            End If

            If GlueToPosition = GluePositionTypes.GpGlueToFrameBelow Then
                m_GlueToFrame.PushDown(depth + 1)
                MoveToGluePoint()
            ElseIf GlueToPosition = GluePositionTypes.GpGlueToPageBottom Then
                MoveToGluePoint()
            ElseIf GrowDirection = GrowDirectionTypes.GdDown Then
                For Each gtf As ClsSBFrame In m_GrowToFrames
                    gtf.PushDown(depth + 1)
                    PAGlobal.CheckCancel()
                Next gtf
                MoveToGrowToFrame()
            End If
        End Sub

        ''' <summary>
        ''' Only frames glued to a frame above or below react. If the other frame is this one's glue
        ''' target, this frame moves toward its grow-to frame; otherwise it re-glues. Returns
        ''' whether it moved.
        ''' </summary>
        Private Function MoveAwayFromAFrame(ByVal sbFrameToMoveAwayFrom As ClsSBFrame) As Boolean
            Dim bRet As Boolean = False
            If m_FProps.GluePosition = GluePositionTypes.GpGlueToFrameBelow OrElse
                m_FProps.GluePosition = GluePositionTypes.GpGlueToFrameAbove Then
                If sbFrameToMoveAwayFrom.Name = m_GlueToFrame.Name Then
                    bRet = MoveToGrowToFrame()
                Else
                    Return MoveToGluePoint()
                End If
            End If
            Return bRet
        End Function

        Public Sub MoveOffFrame(tfMoveOffOf As IDTextFrame)
            ' Re-glues only when the two frames' bounds intersect.
            If GeometryUtilities.GbIntersection(tfMoveOffOf.IDGeometricBounds, m_Tf.IDGeometricBounds) IsNot Nothing Then MoveToGluePoint()
        End Sub

        Public Sub PushAwayAboveFrames()
            If m_FProps.GluePosition = GluePositionTypes.GpGlueToFrameAbove Then
                ' Starts a fresh push chain at depth 0.
                m_GlueToFrame.PushUp(0)
            ElseIf GrowDirection = GrowDirectionTypes.GdUp Then
                For Each sbf As ClsSBFrame In m_GrowToFrames
                    sbf.PushUp(0) 'Solves the "push back" problem for multiple grow-to-frames
                    PAGlobal.CheckCancel()
                Next sbf
            End If
        End Sub

        Public Sub PushAwayBelowFrames()
            If m_FProps.GluePosition = GluePositionTypes.GpGlueToFrameBelow Then
                m_GlueToFrame.PushDown(0)
            ElseIf GrowDirection = GrowDirectionTypes.GdDown Then
                For Each sbf As ClsSBFrame In m_GrowToFrames
                    sbf.PushDown(0)
                    PAGlobal.CheckCancel()
                Next sbf
            End If
        End Sub

        ''' <summary>
        ''' Shifts the frame without resizing it next to its grow-to frame: the highest one when
        ''' glued upward, the lowest otherwise. With a grow-to frame whose bottom is 300, spacing 6
        ''' and a top at 250, the amount is 56, so the top moves to 306. Returns True when the shift
        ''' was more than negligible.
        ''' </summary>
        Private Function MoveToGrowToFrame() As Boolean
            Dim amount As Double
            Dim gtf As ClsSBFrame = Nothing
            Dim bFindHighest As Boolean = m_FProps.GluePosition = GluePositionTypes.GpGlueToFrameAbove OrElse
                                          m_FProps.GluePosition = GluePositionTypes.GpGlueToPageTop

            For Each gf As ClsSBFrame In m_GrowToFrames
                If gtf Is Nothing OrElse (bFindHighest AndAlso gf.Top < gtf.Top) OrElse (Not bFindHighest AndAlso gf.Bottom > gtf.Bottom) Then _
                    gtf = gf
                PAGlobal.CheckCancel()
            Next gf

            Dim bAmountIsZero As Boolean
            ' With no grow-to frame, the frame moves to the margin line in its grow direction.
            If gtf Is Nothing Then
                If GrowDirection = GrowDirectionTypes.GdDown Then
                    amount = m_Pg.IDBounds()(2) - CDbl(m_Pg.MarginPreferences.Bottom) - Bottom
                Else
                    amount = m_Pg.MarginPreferences.IDTop() - Top
                End If
            Else
                'There might be an existing frame grown to me as it's grow-to-frame.
                'It's possible that this frame hasn't been glued yet to the grow-to-frame.
                'Make sure that grown-to existing frame is properly glued before trying to
                'establish this frame's relationship with it.
                gtf.MoveAwayFromAFrame(Me)

                If gtf.IsEmpty Then
                    amount = If(bFindHighest, gtf.Bottom - Bottom, gtf.Top - Top)
                Else
                    amount = If(bFindHighest, gtf.Top - Bottom - Me(gtf.Name), gtf.Bottom - Top + Me(gtf.Name))
                End If
            End If
            MoveFrameVertical(amount)
            bAmountIsZero = MathUtilities.PrettyDarnClose(amount, 0)
            Return (Not bAmountIsZero)
        End Function

        ''' <summary>
        ''' Moves the frame to its glue position at its current height. The sidebar cases are
        ''' handled first and can end the call. Bounds are set only when they changed, the error
        ''' fill is refreshed, and grow-to frames glued to this one are re-glued in turn. Returns
        ''' whether this frame moved.
        ''' </summary>
        Public Function MoveToGluePoint() As Boolean
            MoveBodyGluePointIfManualSidebarAndBothBodyAndSbarAreAtTopOrBottomOfPage()

            If MoveMyGluePointIfBothManualSidebarAndIAreAtBottomOfPage() Then Return True

            Dim bMoved As Boolean = False
            Dim bounds() As Double = IDUtilities.MyGetGeometricBounds(m_Tf)
            Dim height As Double = bounds(2) - bounds(0)
            Dim dGluePoint As Double
            Dim objSbar As InDesign.Group = ManualSidebarFrameOnPage()

            Dim growToFrameSpace As Double = 0
            ' When the glue target lists this frame as a grow-to frame, its spacing competes with
            ' this frame's own glue space and the larger wins; 6 against 9 gives 9.
            If m_GlueToFrame IsNot Nothing AndAlso m_GlueToFrame.m_FProps.GrowToFrames.Any(Function(gtf) gtf.GrowToFrameName = Name) Then
                Dim gtfItem = m_GlueToFrame.m_FProps.GrowToFrames.First(Function(gtf) gtf.GrowToFrameName = Name)
                growToFrameSpace = UnitUtilities.ConvertStringValueToUnits(gtfItem.GrowToSpace, UnitUtilities.IDUnitsToMeasuringUnits(m_IdDoc.ViewPreferences.VerticalMeasurementUnits), m_PgHeight)
            End If

            Select Case m_FProps.GluePosition
                Case GluePositionTypes.GpGlueToFrameAbove
                    ' An empty target is measured from its own top with its own glue space, so
                    ' this frame effectively takes its place.
                    If m_GlueToFrame.IsEmpty Then
                        dGluePoint = m_GlueToFrame.GlueToFrameSpace
                    Else
                        dGluePoint = Math.Max(growToFrameSpace, GlueToFrameSpace)
                    End If
                    bounds(0) = If(m_GlueToFrame.IsEmpty, m_GlueToFrame.Top + dGluePoint, m_GlueToFrame.Bottom + dGluePoint)
                    bounds(2) = bounds(0) + height

                Case GluePositionTypes.GpGlueToPageTop
                    'Sbar frames.
                    'If manual sidebar (not created by scripture bldr but rather selected, grouped and given an sbar label) is over the body text then the body textframe
                    'must shrink from the top to accomodate the sbar frame. It should display the remaining text under the sBar frame.
                    If Name = "body" AndAlso objSbar IsNot Nothing AndAlso ObjectIsAtTop(objSbar) Then
                        'Do nothing in this case (the body frame glue point and sizing is already fixed in MoveBodyGluePointIfManualSidebarAndBothBodyAndSbarAreAtTopOrBottomOfPage)
                    Else
                        ' An empty frame sits exactly on the margin; a filled one is offset by its
                        ' glue space.
                        bounds(0) = If(IsEmpty(), m_Pg.MarginPreferences.IDTop(), m_Pg.MarginPreferences.IDTop() + GlueToFrameSpace)
                        bounds(2) = bounds(0) + height
                    End If

                Case GluePositionTypes.GpGlueToFrameBelow
                    If m_GlueToFrame.IsEmpty Then
                        dGluePoint = m_GlueToFrame.GlueToFrameSpace
                    Else
                        dGluePoint = Math.Max(growToFrameSpace, GlueToFrameSpace)
                    End If
                    bounds(2) = If(m_GlueToFrame.IsEmpty, m_GlueToFrame.Bottom - dGluePoint, m_GlueToFrame.Top - dGluePoint)
                    bounds(0) = bounds(2) - height

                Case GluePositionTypes.GpGlueToPageBottom
                    'Sbar frames.
                    'If manual sidebar (not created by scripture bldr but rather selected, grouped and given an sbar label) is under the body text then the body textframe
                    'must shrink from the bottom to accomodate the sbar frame.
                    If Name = "body" AndAlso objSbar IsNot Nothing AndAlso ObjectIsAtBottom(objSbar) Then
                        'Do nothing in this case (the body frame glue point and sizing is already fixed in MoveBodyGluePointIfManualSidebarAndBothBodyAndSbarAreAtTopOrBottomOfPage)
                    Else
                        ' On the document's first page, with a shown header page number and no
                        ' page number in the footer, the bottom aligns with the footer frame's
                        ' top.
                        If m_Pg.Name = m_IdDoc.Pages.IDFirst().Name AndAlso
                            Not m_DocPrefs.FooterContainsPageNumber AndAlso m_DocPrefs.HeaderPageNumberLocation.ToLowerInvariant <> "none" AndAlso m_DocPrefs.ShowPageNumberFirstPage Then
                            bounds(2) = ParentSbPage.FooterFrame.IDGeometricBounds(0)
                        Else
                            bounds(2) = If(IsEmpty(), m_Pg.IDBounds()(2) - CDbl(m_Pg.MarginPreferences.Bottom), m_Pg.IDBounds()(2) - CDbl(m_Pg.MarginPreferences.Bottom) - GlueToFrameSpace)
                        End If
                        bounds(0) = bounds(2) - height
                    End If

                Case GluePositionTypes.GpGlueToExistingFrameTop
                    If m_GlueToFrame.IsEmpty Then
                        dGluePoint = m_GlueToFrame.GlueToFrameSpace
                    Else
                        dGluePoint = Math.Max(growToFrameSpace, GlueToFrameSpace)
                    End If
                    bounds(0) = m_GlueToFrame.Top + dGluePoint
                    bounds(2) = bounds(0) + height


                Case GluePositionTypes.GpGlueToExistingFrameBottom
                    If m_GlueToFrame.IsEmpty Then
                        dGluePoint = m_GlueToFrame.GlueToFrameSpace
                    Else
                        dGluePoint = Math.Max(growToFrameSpace, GlueToFrameSpace)
                    End If
                    bounds(2) = m_GlueToFrame.Bottom - dGluePoint
                    bounds(0) = bounds(2) - height

            End Select

            System.Windows.Forms.Application.DoEvents()
            ' Skips the set when the computed bounds are already close, so bMoved reports only
            ' real moves.
            If Not GeometryUtilities.GbsArePrettyDarnClose(bounds, IDUtilities.MyGetGeometricBounds(m_Tf)) Then
                IDUtilities.MySetGeometricBounds(m_Tf, bounds)
                bMoved = True
            End If

            PAGlobal.CheckCancel()

            ' Passing True refreshes the error fill after every move.
            ValidateOverflows(True)

            For Each gtf As ClsSBFrame In m_GrowToFrames
                If gtf.m_GlueToFrame IsNot Nothing Then
                    'Frames glued to this one must follow it
                    If gtf.m_GlueToFrame.Name = Name Then
                        gtf.MoveToGluePoint()
                    End If
                End If
            Next gtf
            Return bMoved
        End Function

        ''' <summary>
        ''' Creates the named object style only when this frame has none and the document lacks one
        ''' by that name. It then applies the style by name and refreshes columns.
        ''' </summary>
        Public Sub AssignObjectStyle(ByVal objStyleName As String, ByVal frameProperties As Dictionary(Of String, SBFrameProperties))
            If IsNothing(m_ObjectStyle) AndAlso
                IsNothing(IDUtilities.ItemFromCollection_ErrorMasked(m_IdDoc.ObjectStyles, objStyleName)) Then _
                m_ObjectStyle = SBUtilities.CreateNewSBFrameObjectStyle(objStyleName, _
                                                                        m_IdDoc, _
                                                                        False, _
                                                                        frameProperties, _
                                                                        m_DocPrefs)

            IDUtilities.ApplyObjectStyleToObject(m_IdDoc, m_Tf, objStyleName, True, False, False)

            m_TextFrame.RefreshTextColumns()
        End Sub

        ''' <summary>
        ''' Sizes the frame toward its grow-to limit (growDown) or its glue limit. Body frames and
        ''' split frames with a next frame are skipped. A non-empty single-column frame that fits
        ''' with non-negative room is left alone. An empty story gets minimum height, a
        ''' non-overflowing one is fit, and an overflowing one grows in a loop.
        ''' </summary>
        Public Sub AdjustSize(ByVal growDown As Boolean)
            Dim iDistanceToClosestGrowToFrame As Double
            Dim growToFrame As ClsSBFrame = Nothing
            If Name.Equals("body", StringComparison.OrdinalIgnoreCase) Then Return
            If NotesWereSplit(m_Tf) AndAlso m_Tf.NextTextFrame IsNot Nothing Then
                Exit Sub
            End If
            If growDown Then
                iDistanceToClosestGrowToFrame = DistanceToClosestGrowToFrame()
            Else
                iDistanceToClosestGrowToFrame = DistanceToClosestGlueToFrame()
            End If
            If Not IsEmpty() AndAlso m_Tf.TextFramePreferences.TextColumnCount = 1 _
                 AndAlso FrameFitIsOK() AndAlso iDistanceToClosestGrowToFrame >= 0 Then Exit Sub

            If Len(m_Tf.ParentStory.Contents) = 0 Then
                SetHeightToMinimum()
                MoveToGluePoint()
            ElseIf m_Tf.Overflows = False Then
                MyFitFrame()
                MoveToGluePoint()
            Else
                Do
                    If growDown Then
                        ' The limit starts at the bottom margin line and is lowered by each
                        ' grow-to frame: an empty one at its bottom less its glue space, the
                        ' existing glue target at its bottom less spacing, others at their top
                        ' less spacing.
                        Dim dDistanceToPageBottom As Double = m_Pg.IDBounds()(2) - m_Pg.MarginPreferences.IDBottom()
                        For Each sbf As ClsSBFrame In m_GrowToFrames
                            Dim distanceToGrowToFrame As Double
                            If sbf.IsEmpty Then
                                distanceToGrowToFrame = sbf.Bottom - sbf.GlueToFrameSpace
                            Else
                                If sbf.Name = m_NameOfExistingFrameIAmGluedTo Then
                                    distanceToGrowToFrame = sbf.Bottom - Me(sbf.Name)
                                Else
                                    distanceToGrowToFrame = sbf.Top - Me(sbf.Name)
                                End If
                            End If
                            If distanceToGrowToFrame < dDistanceToPageBottom Then
                                growToFrame = sbf
                                dDistanceToPageBottom = distanceToGrowToFrame
                            End If
                            PAGlobal.CheckCancel()
                        Next sbf
                        MoveBottom(dDistanceToPageBottom)
                    Else
                        Dim dDistanceToPageTop As Double = m_Pg.MarginPreferences.IDTop()
                        For Each t As ClsSBFrame In m_GrowToFrames
                            ' Growing up, grow-to frames glued to this one are first moved to
                            ' their own grow-to frames so their positions are current.
                            If t.m_GlueToFrame IsNot Nothing AndAlso t.m_GlueToFrame.Name = Name Then t.MoveToGrowToFrame()
                            Dim distanceToGrowToFrame As Double
                            If t.IsEmpty Then
                                distanceToGrowToFrame = t.Top + t.GlueToFrameSpace
                            Else
                                If t.Name = m_NameOfExistingFrameIAmGluedTo Then
                                    distanceToGrowToFrame = t.Top + Me(t.Name)
                                Else
                                    distanceToGrowToFrame = t.Bottom + Me(t.Name)
                                End If
                            End If
                            If distanceToGrowToFrame > dDistanceToPageTop Then
                                growToFrame = t
                                dDistanceToPageTop = distanceToGrowToFrame
                            End If
                            PAGlobal.CheckCancel()
                        Next t
                        MoveTop(dDistanceToPageTop)
                    End If
                    If m_Tf.Overflows = False Then
                        MyFitFrame()
                        MoveToGluePoint()
                        MoveToGLuePointAnyFramesGluedToMeAsExistingFrame()
                    End If
                    If m_Tf.Overflows = False Then Exit Do
                    ' Still overflowing: the frame that set the limit is asked to move away. The
                    ' loop ends when it does not move or no frame set the limit.
                    If growToFrame IsNot Nothing Then
                        If growToFrame.MoveAwayFromAFrame(Me) = False Then Exit Do
                    Else
                        Exit Do
                    End If
                    PAGlobal.CheckCancel()
                Loop
            End If

            ' A successful no-break fix changes line breaks, so sizing runs again recursively
            ' until the fix reports no change.
            If FixPotentialNoBreakProblem() Then
                IDUtilities.WaitForFrameToSettle(m_Tf)
                AdjustSize(growDown)
            Else
                IDUtilities.WaitForFrameToSettle(m_Tf)
                m_TextFrame.RefreshTextColumns()
            End If
        End Sub

        Private Sub MoveToGLuePointAnyFramesGluedToMeAsExistingFrame()
            For Each f As ClsSBFrame In m_FramesGluedToMeAsExistingFrame
                f.MoveToGluePoint()
            Next
        End Sub

        Public Sub ResetLastColumnSetToDefaultValues()
            TextFrame.ResetLastColumnSetToDefaultValues()
        End Sub

        Public Sub ResetLastColumnSetToInitialValues()
            TextFrame.ResetLastColumnSetToInitialValues()
        End Sub

        Public Sub ResetFrameToDefaults()
            TextFrame.ResetToDefaults()
        End Sub

        ''' <summary>
        ''' Fits the frame height to its text in stages. It shrinks to the last baseline, uses
        ''' InDesign's frame-to-content fit for one column, halves the height while text still fits,
        ''' then grows by halves until nothing overflows. Finally it trims spare height a line at a
        ''' time and adds lines back on overflow. Frames glued to this one are re-glued after every
        ''' change.
        ''' </summary>
        Private Sub MyFitFrame()
            MoveToGLuePointAnyFramesGluedToMeAsExistingFrame()
            Dim gb() As Double, iDistance As Double
            Dim halfHeight As Double, drs As Double

            If GrowDirection = GrowDirectionTypes.GdDown Then
                iDistance = DistanceToClosestGrowToFrame()
            Else
                iDistance = DistanceToClosestGlueToFrame()
            End If
            ' A negative or nearly zero distance counts as 0, so the growth steps below never aim
            ' past the limit.
            If iDistance < 0 Then iDistance = 0
            If MathUtilities.PrettyDarnClose(iDistance, 0) Then iDistance = 0
            If FrameFitIsOK() AndAlso iDistance >= 0 Then Exit Sub

            'Specifically must wait for the height property of the object to catch up with automatic fitting adjustment
            'before proceeding to check for overflows
            IDUtilities.WaitForFrameToSettle(m_Tf)

            If Overflows = False Then
                ReduceFrameHeightToLastBaseline()
                MoveToGLuePointAnyFramesGluedToMeAsExistingFrame()
                If FrameFitIsOK() AndAlso iDistance >= 0 Then Exit Sub
            End If

            If m_Tf.TextFramePreferences.TextColumnCount = 1 Then
                Dim curBounds() As Double = m_Tf.IDGeometricBounds()
                ' The content fit may also change the width, so the original left and right edges
                ' are put back.
                m_Tf.Fit(idFitOptions.idFrameToContent)
                Dim newBounds() As Double = m_Tf.IDGeometricBounds()
                If GeometryUtilities.GbsSidesArePrettyDarnClose(curBounds, newBounds) = False Then
                    newBounds(1) = curBounds(1)
                    newBounds(3) = curBounds(3)
                    m_Tf.GeometricBounds = newBounds
                End If

                MoveToGLuePointAnyFramesGluedToMeAsExistingFrame()
                If FrameFitIsOK() AndAlso iDistance >= 0 Then
                    m_TextFrame.RefreshTextColumns()
                    Exit Sub
                End If
            End If

            gb = IDUtilities.MyGetGeometricBounds(m_Tf)
            ' Halving keeps going while text fits and at least columns + 1 lines remain; bounds
            ' 100 to 300 with no insets become 100 to 200.
            Do Until m_Tf.Overflows OrElse m_Tf.Lines.Count < m_Tf.TextFramePreferences.TextColumnCount + 1
                halfHeight = (gb(2) - IDUtilities.InSetSpacingBottom(m_Tf) - gb(0)) / 2
                gb(2) = gb(0) + IDUtilities.InSetSpacingTop(m_Tf) + halfHeight
                IDUtilities.MySetGeometricBounds(m_Tf, gb)
                PAGlobal.CheckCancel()
                IDUtilities.WaitForFrameToSettle(m_Tf)
                MoveToGLuePointAnyFramesGluedToMeAsExistingFrame()
            Loop

            Do While m_Tf.Overflows
                ' Growth step is half the height, at least one line and at most the remaining
                ' distance; height 40, leading 12 and distance 30 give 20.
                drs = (gb(2) - gb(0)) / 2
                If drs < DefaultLeadingInRulerUnits Then _
                    drs = DefaultLeadingInRulerUnits
                If GrowDirection = GrowDirectionTypes.GdDown Then
                    iDistance = DistanceToClosestGrowToFrame()
                Else
                    iDistance = DistanceToClosestGlueToFrame()
                End If
                If drs > iDistance Then drs = iDistance
                gb(2) = gb(2) + drs

                ' The bottom is clamped at the margin line. If that leaves the frame inverted or
                ' within 3 pt of its top, 3 pt is added, and growing stops.
                If gb(2) >= m_Pg.IDBounds()(2) - m_Pg.MarginPreferences.IDBottom() Then
                    gb(2) = m_Pg.IDBounds()(2) - m_Pg.MarginPreferences.IDBottom()
                    If gb(2) < gb(0) OrElse MathUtilities.DoubleEquals(gb(0), gb(2), UnitUtilities.ConvertUnits(3, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)) Then _
                        gb(2) += UnitUtilities.ConvertUnits(3, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                    IDUtilities.MySetGeometricBounds(m_Tf, gb)
                    MoveToGLuePointAnyFramesGluedToMeAsExistingFrame()
                    Exit Do
                Else
                    IDUtilities.MySetGeometricBounds(m_Tf, gb)
                    MoveToGLuePointAnyFramesGluedToMeAsExistingFrame()
                    PAGlobal.CheckCancel()
                    ' Stops once the step equals the remaining distance, since nothing is left to
                    ' grow into.
                    If MathUtilities.PrettyDarnClose(drs, iDistance) Then Exit Do

                    IDUtilities.WaitForFrameToSettle(m_Tf)
                End If
            Loop

            If FramesGluedToMeAsExistingFrameAreEmpty() Then ReduceFrameHeightToLastBaselineIfLessThanOneLineBlankSpaceRemains(DefaultLeadingInRulerUnits)

            MoveToGLuePointAnyFramesGluedToMeAsExistingFrame()
            gb = IDUtilities.MyGetGeometricBounds(m_Tf)
            ' Trims only when more than one line plus insets plus 0.2 pica of height remains.
            If m_Tf.Overflows = False AndAlso gb(2) - DefaultLeadingInRulerUnits - gb(0) _
                - (IDUtilities.InSetSpacingTop(m_Tf) + IDUtilities.InSetSpacingBottom(m_Tf)) > _
                   UnitUtilities.ConvertUnits(0.2, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc) Then
                Do Until m_Tf.Overflows OrElse IDUtilities.UsableFrameHeight(m_Tf) <= DefaultLeadingInRulerUnits + UnitUtilities.ConvertUnits(0.2, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                    ' Stops when one line alone fills the usable height to within 0.2 pica.
                    If m_Tf.Lines.Count = 1 And MathUtilities.DoubleEquals(UnitUtilities.ConvertUnits(CType(m_Tf.Lines.IDFirst, InDesign.Line).IDAutoLeading, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc), IDUtilities.UsableFrameHeight(m_Tf), UnitUtilities.ConvertUnits(0.2, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)) Then Exit Do

                    IDUtilities.WaitForFrameToSettle(m_Tf)
                    gb(2) -= DefaultLeadingInRulerUnits
                    ' Never trims below one line plus top and bottom insets.
                    If gb(2) - gb(0) < DefaultLeadingInRulerUnits + IDUtilities.InSetSpacingTop(m_Tf) + IDUtilities.InSetSpacingBottom(m_Tf) Then _
                        gb(2) = gb(0) + DefaultLeadingInRulerUnits + IDUtilities.InSetSpacingTop(m_Tf) + IDUtilities.InSetSpacingBottom(m_Tf)
                    IDUtilities.MySetGeometricBounds(m_Tf, gb)
                    MoveToGLuePointAnyFramesGluedToMeAsExistingFrame()
                    gb = IDUtilities.MyGetGeometricBounds(m_Tf)
                    PAGlobal.CheckCancel()
                    IDUtilities.WaitForFrameToSettle(m_Tf)
                Loop

                ' Adds back one line at a time until the text fits again.
                Do While m_Tf.Overflows
                    gb(2) += DefaultLeadingInRulerUnits
                    IDUtilities.MySetGeometricBounds(m_Tf, gb)
                    If FramesGluedToMeAsExistingFrameAreEmpty() Then ReduceFrameHeightToLastBaselineIfLessThanOneLineBlankSpaceRemains(DefaultLeadingInRulerUnits)
                    MoveToGLuePointAnyFramesGluedToMeAsExistingFrame()
                Loop
            End If

            IDUtilities.WaitForFrameToSettle(m_Tf)

            m_TextFrame.RefreshTextColumns()

        End Sub

        Private Function FramesGluedToMeAsExistingFrameAreEmpty() As Boolean
            ' No glued frames counts as all empty.
            If m_FramesGluedToMeAsExistingFrame.Count = 0 Then
                Return True
            End If
            Return m_FramesGluedToMeAsExistingFrame.Cast(Of ClsSBFrame).All(Function(sbf) sbf.IsEmpty)
        End Function

        ''' <summary>
        ''' Decides whether the frame hugs its text. Overflow fails. A split frame with no text
        ''' passes only when shorter than one line. With several columns, the last column must start
        ''' past half the frame width.
        ''' </summary>
        Private Function FrameFitIsOK() As Boolean
            If m_Tf.Overflows Then Return False

            If NotesWereSplit(m_Tf) Then
                If String.IsNullOrWhiteSpace(m_Tf.IDContents) Then
                    Return IDUtilities.UsableFrameHeight(m_Tf) < DefaultLeadingInRulerUnits
                End If
            End If

            Dim lastColumn As InDesign.TextColumn = m_Tf.TextColumns.IDLast
            If m_Tf.TextFramePreferences.TextColumnCount > 1 AndAlso m_Tf.TextColumns.Count > 0 Then
                If CDbl(lastColumn.HorizontalOffset) < (m_Tf.IDGeometricBounds(3) - m_Tf.IDGeometricBounds(1)) / (2) Then Return False
            End If

            If m_Tf.TextFramePreferences.TextColumnCount = 2 AndAlso m_Tf.TextColumns.Count = 2 Then
                'In a two column frame we must make sure that both columns end within a line of each other
                'and that the lower of the two fills the frame.
                Dim l1 As InDesign.Line = m_Tf.TextColumns.IDFirst.Lines.IDLast
                Dim l2 As InDesign.Line = m_Tf.TextColumns.IDLast.Lines.IDLast
                Dim basel1 As Double = IDUtilities.GetBaseline(l1)
                Dim basel2 As Double = IDUtilities.GetBaseline(l2)
                ' Two columns pass when their last baselines lie within a line plus 6 pt of each
                ' other and the lower descent meets the inner bottom within a quarter line.
                If MathUtilities.DoubleEquals(basel1, basel2, DefaultLeadingInRulerUnits + UnitUtilities.ConvertUnits(6, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)) Then
                    Dim descentMax As Double = Math.Max(basel1 + Convert.ToDouble(l1.Descent), basel2 + Convert.ToDouble(l2.Descent))
                    Return MathUtilities.DoubleEquals(descentMax, (m_Tf.IDGeometricBounds(2) - IDUtilities.FrameStrokeWeight(m_Tf) - IDUtilities.InSetSpacingBottom(m_Tf)), DefaultLeadingInRulerUnits / 4)
                Else
                    Return False
                End If
            Else
                ' One column: the lowest line's descent must meet the bottom less inset and 0.5 pt
                ' within a quarter line; with leading 12 that allows 3 units.
                Return MathUtilities.DoubleEquals(IDUtilities.GetBaseline(CType(LowestLine(), Object)) + LowestLine().IDDescent(),
                                 m_Tf.IDGeometricBounds(2) - IDUtilities.InSetSpacingBottom(m_Tf) - UnitUtilities.ConvertUnits(0.5, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc),
                                 DefaultLeadingInRulerUnits / 4)
            End If
        End Function

        ''' <summary>
        ''' Without a configuration, notes keep their order. Otherwise each note's (type, category)
        ''' gets the index of the first group containing it, and notes in no group are dropped. A
        ''' note is inserted before the first sorted note with a higher index. With groups [(f,a)]
        ''' then [(x,a)], notes x1, f1, x2 become f1, x1, x2. Equal indices keep arrival order.
        ''' </summary>
        Public Shared Function SortNotes(ByVal notes As List(Of NoteInfo),
                                         ByVal externalNotes As Dictionary(Of String, String),
                                         ByVal sortConfig As List(Of List(Of Tuple(Of String, String)))) As List(Of NoteInfo)
            Dim orderedItems As New List(Of NoteInfo)
            'Get the ordered list of note combinations from the Job spec file
            'If there is no sort configuration, order the notes as they come

            If sortConfig Is Nothing OrElse sortConfig.Count = 0 Then
                orderedItems.AddRange(notes)
            Else
                For Each i As NoteInfo In notes
                    Dim sExternalNote As String = ""
                    ' Every inline note must have an external entry; otherwise the document is out
                    ' of date and this throws.
                    If Not externalNotes.TryGetValue(i.NoteId, sExternalNote) Then
                        Throw New InvalidPADataException(String.Format("This document contains a note with an id ({0}) that is not in the external notes file. You should create the document again.", i.NoteId),
                                                         String.Format(NetLoc.Localizer.Str("This document contains a note with an id ({0}) that is not in the external notes file. You should create the document again."), i.NoteId))
                    End If

                    Dim sNoteCat As String = TaggedTextUtilities.GetCategoryName(sExternalNote)
                    Dim sNoteType As String = i.NoteType

                    Dim iOldCount As Int32 = orderedItems.Count
                    Dim tNote As New Tuple(Of String, String)(sNoteType, sNoteCat)
                    Dim idxOrder As Integer = GetOrderingIndex(tNote, sortConfig)
                    If idxOrder = Int32.MinValue Then
                        'we don't have it.  Leave it out.
                    Else
                        For idxSorted As Integer = 0 To orderedItems.Count - 1
                            Dim j As NoteInfo = orderedItems(idxSorted)
                            Dim sNote2Cat As String = TaggedTextUtilities.GetCategoryName(externalNotes(j.NoteId))
                            Dim sNote2Type As String = j.NoteType
                            Dim tNote2 As New Tuple(Of String, String)(sNote2Type, sNote2Cat)

                            If NoteCompare(tNote, tNote2, sortConfig) = 1 Then
                                orderedItems.Insert(idxSorted, i)
                                Exit For
                            End If
                        Next
                        If iOldCount = orderedItems.Count Then orderedItems.Add(i)
                    End If
                Next
            End If

            Return orderedItems
        End Function

        Private Shared Function GetOrderingIndex(ByVal orderable As Tuple(Of String, String), ByVal ordering As List(Of List(Of Tuple(Of String, String)))) As Int32
            ' Tuple equality compares both strings, so a group matches only the same type and
            ' category pair.
            For idx As Int32 = 0 To ordering.Count - 1
                Dim moreImportantGroup As List(Of Tuple(Of String, String)) = ordering(idx)
                If moreImportantGroup.Contains(orderable) Then
                    Return idx
                End If
            Next

            ' Int32.MinValue marks a pair that belongs to no group.
            Return Int32.MinValue
        End Function

        Private Shared Function GetGroupFromConfig(ByVal value As Tuple(Of String, String), ByVal config As List(Of List(Of Tuple(Of String, String)))) As List(Of Tuple(Of String, String))
            ' Returns the first group containing the pair, or Nothing when there is no
            ' configuration or no match.
            If IsNothing(config) Then Return Nothing
            For Each group In config
                If group.Contains(value) Then
                    Return group
                End If
            Next
            Return Nothing
        End Function

        Private Shared Function NoteCompare(ByVal noteCombination As Tuple(Of String, String), ByVal compareCombination As Tuple(Of String, String), ByVal combinationSortOrder As List(Of List(Of Tuple(Of String, String)))) As Integer
            ' Returns 1 when the first pair's group comes earlier, −1 when later and 0 when both
            ' share a group.
            Dim note1Index As Integer = GetOrderingIndex(noteCombination, combinationSortOrder)
            Dim note2index As Integer = GetOrderingIndex(compareCombination, combinationSortOrder)

            If note1Index > note2index Then
                Return -1
            ElseIf note1Index < note2index Then
                Return 1
            Else
                'If they are the same type and category combination then neither is higher priority
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Writes the note text to "temp_&lt;frame&gt;.txt" in the active document's folder as
        ''' UTF-16, even when no note was written. The hash is 0 when nothing was written, which
        ''' keeps PlaceNotes from skipping.
        ''' </summary>
        Private Function CreateNotePlaceFile(ByVal inlineNotes As List(Of NoteInfo),
                                             ByVal externalNotes As Dictionary(Of String, String),
                                             ByRef catFound As Boolean,
                                             ByRef createNoteFileHash As Integer) As Boolean
            Dim bWritten As Boolean = False

            m_NotesPlaceFile = Path.Combine(CType(PAGlobal.IDApp, InDesign._Application).ActiveDocument.FilePath, "temp_" & Name & ".txt")

            Const simplifyForTesting As Boolean = False
            Dim tt As String = GenerateNoteTaggedText(inlineNotes, externalNotes, bWritten, catFound, simplifyForTesting)

            File.WriteAllText(m_NotesPlaceFile, tt, System.Text.Encoding.Unicode)
            If bWritten Then
                createNoteFileHash = tt.GetHashCode
            Else
                createNoteFileHash = 0
            End If

            System.Windows.Forms.Application.DoEvents()
            Return bWritten

        End Function

        ''' <summary>
        ''' Builds InDesign tagged text starting with "&lt;UNICODE-WIN&gt;". Each sorted note that
        ''' belongs to this frame either starts a new paragraph or runs on after a noteEndSpace
        ''' separator. Notes get their id tag, optional first-of-type style suffixes and frame-local
        ''' style names. The text before and after the FinalChanges mapping is also saved for
        ''' inspection.
        ''' </summary>
        Protected Function GenerateNoteTaggedText(ByVal inlineNotes As List(Of NoteInfo),
                                                  ByVal externalNotes As Dictionary(Of String, String),
                                                  ByRef aNoteWasWritten As Boolean,
                                                  ByRef catFound As Boolean,
                                                  Optional ByVal simplifyForTesting As Boolean = False) As String
            Dim lastSfm As Tuple(Of String, String) = Nothing
            Dim lastGroup As List(Of Tuple(Of String, String)) = Nothing
            Dim usedSfms As New HashSet(Of Tuple(Of String, String))
            Dim uniqueSfm As New HashSet(Of String)
            Dim returnValue As String = "<UNICODE-WIN>" & vbCrLf
            aNoteWasWritten = False

            Dim sbNoteInputToFile As String = ""
            Dim sbNotesInputToFile As String = ""

            Dim sortedNotes As List(Of NoteInfo) = SortNotes(inlineNotes, externalNotes, m_FProps.NoteConfiguration)

            For Each curNote As NoteInfo In sortedNotes
                If simplifyForTesting OrElse NoteTypeIsMine(curNote, externalNotes) Then

                    'Resolve the Category that this note is in (if any)
                    Dim sCategory As String = TaggedTextUtilities.GetCategoryName(externalNotes(curNote.NoteId))
                    Dim sbNoteCategory As New SBCategory
                    Dim noteTypeAndCat As New Tuple(Of String, String)(curNote.NoteType, sCategory)

                    ' A new paragraph starts for the first written note, when this pair or the
                    ' previous pair is listed in SbfSfmNewLines, or when the configuration group
                    ' changes, as the next lines check.
                    Dim stBreak As Boolean = Not (aNoteWasWritten AndAlso Not m_FProps.SbfSfmNewLines.Contains(noteTypeAndCat)) OrElse m_FProps.SbfSfmNewLines.Contains(lastSfm)
                    Dim noteGroup = GetGroupFromConfig(New Tuple(Of String, String)(curNote.NoteType, sCategory), m_FProps.NoteConfiguration)
                    If IsNothing(lastGroup) <> IsNothing(noteGroup) Then
                        'configuration group null vs not null mismatch
                        stBreak = True
                    ElseIf Not IsNothing(noteGroup) AndAlso Not noteGroup.Equals(lastGroup) Then
                        stBreak = True
                    End If
                    If stBreak Then
                        returnValue = StringUtilities.EnsureEndsWith(returnValue, vbCrLf)
                    Else
                        ' The run-in separator is added once, even when several notes follow
                        ' without a break.
                        If Not returnValue.EndsWith("noteEndSpace> <CharStyle:>") Then
                            If simplifyForTesting Then
                                returnValue = returnValue + "<CharStyle:noteEndSpace> <CharStyle:>"
                            Else
                                returnValue = returnValue + LocalVersionOfStyles("<CharStyle:noteEndSpace> <CharStyle:>", sbNoteCategory, False)
                            End If
                        End If
                    End If
                    Dim sNoteText As String = externalNotes(curNote.NoteId)
                    If sNoteText.Contains("<TableStart:") Then
                        sNoteText = AdjustTables(sNoteText)
                    End If
                    Dim removedCat As Boolean = False
                    ' A defined category switches on category styling and removes its run for
                    ' later re-insertion. An undefined one shows a message and cancels the run.
                    If sCategory IsNot Nothing AndAlso sCategory <> "" Then
                        If (m_SBCategoryDefs IsNot Nothing AndAlso m_SBCategoryDefs.Any(Function(sbc) sbc.Name = sCategory)) Then
                            sbNoteCategory = m_SBCategoryDefs.First(Function(sbc) sbc.Name = sCategory)
                            removedCat = RemoveEmptyParaCategory(sNoteText)
                            catFound = True
                        Else
                            MsgBox(String.Format(NetLoc.Localizer.Str("Category {0} has not been defined"), sCategory))
                            PAGlobal.ProgressCancel = True
                            PAGlobal.CheckCancel()
                        End If
                    End If

                    ' Keeps the text after the first "|". The external note must contain at least
                    ' one "|".
                    sNoteText = sNoteText.Split(CChar("|"))(1)

                    ' Tags inside note text are escaped with backslashes. The noteId run goes
                    ' right after a leading paragraph style tag, or at the very start.
                    If Not sNoteText.Contains(curNote.NoteId) Then
                        'The noteId is inserted at the beginning of the text
                        If sNoteText.StartsWith("\<ParaStyle") Then
                            sNoteText = Regex.Replace(sNoteText, "(^\\<ParaStyle:[^>]+?\\>)", "$1\<CharStyle:noteId\>" + curNote.NoteId + "\<CharStyle:\>")
                        Else
                            sNoteText = "\<CharStyle:noteId\>" + curNote.NoteId + "\<CharStyle:\>" + sNoteText
                        End If
                    End If

                    If stBreak Then
                        If sNoteText.StartsWith("\<ParaStyle") Then
                        Else
                            ' The paragraph style is named after the note type, with suffixes for
                            ' the first of its type and the first of its type-and-category pair.
                            ' The first "f" note in category "a" gets "f_first_firstcat".
                            Dim t As String = "\<ParaStyle:" & curNote.NoteType
                            If curNote.NoteType IsNot Nothing AndAlso Not uniqueSfm.Contains(curNote.NoteType) Then
                                t += FIRST_SFM_MARKER_STRING
                            End If

                            If sCategory IsNot Nothing _
                            AndAlso sCategory <> "" _
                            AndAlso Not usedSfms.Contains(noteTypeAndCat) Then
                                t += FIRST_CAT_MARKER_STRING
                            End If

                            t += "\>"

                            sNoteText = t & sNoteText

                        End If
                    End If

                    ' Without the Python processor, the note text before and after the
                    ' FinalChanges mapping is collected, separated by a dashed line.
                    If Not simplifyForTesting AndAlso sNoteText <> "<UNICODE-WIN>" & vbCrLf AndAlso Not pythonNoteProcessor.IsActive Then
                        If sbNoteInputToFile <> "" Then sbNoteInputToFile += "= = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =" & vbCrLf
                        sbNoteInputToFile += StringUtilities.EnsureEndsWith(sNoteText, vbCrLf)
                        sNoteText = ChangesTables.MapText(sNoteText, "FinalChanges", m_Job, "Note")
                        If sbNotesInputToFile <> "" Then sbNotesInputToFile += "= = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =" & vbCrLf
                        sbNotesInputToFile += StringUtilities.EnsureEndsWith(sNoteText, vbCrLf)
                    End If
                    If simplifyForTesting Then
                        ' Escapes are removed and style names are made frame-local; the test path
                        ' skips the localizing.
                        returnValue += Trim(RemoveEscapeChars(sNoteText, False))
                    Else
                        returnValue += LocalVersionOfStyles(Trim(RemoveEscapeChars(sNoteText, False)), sbNoteCategory, removedCat)
                    End If

                    aNoteWasWritten = True
                    uniqueSfm.Add(curNote.NoteType)
                    usedSfms.Add(noteTypeAndCat)
                    lastSfm = noteTypeAndCat
                    lastGroup = noteGroup
                End If
                PAGlobal.CheckCancel()
            Next curNote

            ' When the Python processor is active, it rewrites the whole assembled text instead of
            ' the per-note mapping.
            If Not simplifyForTesting AndAlso returnValue <> "<UNICODE-WIN>" & vbCrLf AndAlso pythonNoteProcessor.IsActive Then
                returnValue = ProcessPythonNoteProcessingFile(returnValue)
            End If

            'Write the note text as it was before and after the final changes
            If Not simplifyForTesting Then
                ' Both debug files are written on each call, even when empty, into the job's
                ' import folder as UTF-8.
                File.WriteAllText(IO.Path.Combine(m_Job.ImportPath, Name & ".FinalChanges.Input.txt"), sbNoteInputToFile, System.Text.Encoding.UTF8)
                File.WriteAllText(IO.Path.Combine(m_Job.ImportPath, Name & ".FinalChanges.Output.txt"), sbNotesInputToFile, System.Text.Encoding.UTF8)
            End If

            ' TrimEnd drops the trailing line break, so the placed story has no empty last
            ' paragraph.
            Return returnValue.TrimEnd()

        End Function

        Private Function AdjustTables(ByVal tableText As String) As String
            ' Regex.Split keeps the captured table text in the result, so tables sit at the odd
            ' indices and the text between them at even ones.
            Dim re As New Regex("(\\<TableStart.*?TableEnd:\\>)")
            Dim pieces As String() = re.Split(tableText)
            Dim ret As String = ""
            Dim i As Integer
            For i = 1 To pieces.GetUpperBound(0) Step 2
                Dim table As String = pieces(i)
                AdjustTableColWidths(table)
                pieces(i) = table
            Next
            For i = 0 To pieces.GetUpperBound(0)
                ret += pieces(i)
            Next i
            Return ret
        End Function

        Private Function WidthInPoints() As Double
            Dim bounds() As Double = m_Tf.IDGeometricBounds
            Dim widthInRulerUnits As Double = bounds(3) - bounds(1)
            ' Frame width converted from ruler units to points.
            Return UnitUtilities.ConvertUnits(widthInRulerUnits, _
                                              MeasuringUnits.MuRulerUnits, _
                                              MeasuringUnits.MuPoints, _
                                              1, m_IdDoc)
        End Function

        'Adjusts column widths to equal width columns
        Private Sub AdjustTableColWidths(ByRef table As String)
            ' Sets every column width to the frame width divided by the column count, written in
            ' invariant culture. A 288 pt frame with 3 columns gives "96".
            Dim re As New Regex("(\\<ColStart:\\<tColAttrWidth:)(.+?)(\\>\\>)", RegexOptions.Multiline)
            Dim c As MatchCollection = re.Matches(table)
            Dim cols As Int32 = c.Count
            Dim pageWidth As Double = WidthInPoints() / cols
            table = re.Replace(table, "${1}" & pageWidth.ToString(Globalization.CultureInfo.InvariantCulture) & "${3}")
        End Sub

        ''' <summary>
        ''' Removes the cat-styled category run after the "|" so LocalVersionOfStyles can re-insert
        ''' it after the first paragraph style. The result tells it whether to.
        ''' </summary>
        Private Function RemoveEmptyParaCategory(ByRef note As String) As Boolean
            'The category text at the start of a note is removed here; it is added again
            'with the category char style when the note's styles are localized
            Dim paraCatRegex As New Regex("\\<ParaStyle:cat\\>", RegexOptions.Multiline)
            Dim catCatRegex As New Regex("\|\\<CharStyle:cat\\>([^<]*)\\<CharStyle:\\>\\r\\n", RegexOptions.Multiline)

            Trace.Assert(paraCatRegex.Match(note).Groups.Count = 1, "ClsSBFrame 1990")

            If catCatRegex.Match(note).Groups.Count > 1 Then

                note = catCatRegex.Replace(note, "\|")
                Return True
            Else
                Return False
            End If
        End Function

        'RemoveEmptyParaCategory has to be run before this is called
        Private Function LocalVersionOfStyles(ByVal noteText As String, cat As SBCategory, removedCat As Boolean) As String
            'Returns the note text with its styles renamed to the frame (and category) specific styles
            Dim lt As String() = noteText.Split(New String() {"<Par", "<Cha"}, StringSplitOptions.None)
            Dim lRegexMatch As Match
            ' Group 1 is the C or P letter, group 3 the style name and group 4 the rest of the tag
            ' and the text that follows.
            Dim lRegex As New Regex("([CP])(.+?:)([^>]+)(.*)")
            Dim aParaStyleWasPlaced As Boolean = False
            For idx As Integer = 1 To UBound(lt)
                ' Splitting removed "<Par" or "<Cha", so a piece starting with "a" (from
                ' "aStyle:") came from a paragraph tag. The prefix is restored here and "<" comes
                ' back at Join.
                lt(idx) = CStr(IIf(lt(idx).StartsWith("a"), "Par", "Cha")) + lt(idx)
            Next
            For index As Int32 = 1 To lt.GetLength(0) - 1
                ' The empty character style tag that ends a run is left untouched.
                If lt(index).StartsWith("CharStyle:>") Then Continue For

                lRegexMatch = lRegex.Match(lt(index))
                If lRegexMatch.Groups.Count > 1 Then
                    'Style names are built as: note frame name_style name_category name
                    Dim noteTagType As String = lRegexMatch.Groups(1).ToString
                    Dim styleKexNameToSubstitute As String = lRegexMatch.Groups(3).ToString

                    ' The noteId and cat styles stay global, since other code searches for them by
                    ' name.
                    If styleKexNameToSubstitute = "noteId" OrElse styleKexNameToSubstitute = "cat" Then
                        Continue For
                    End If


                    Dim tOutStyleName As String
                    ' The category goes before the first underscore suffix. Frame "fn", style
                    ' "f_first" and category "a" give "fn_f_cata_first"; without a category,
                    ' "fn_f_first".
                    If cat.Name <> "" AndAlso cat.UseCatStyles Then
                        Dim iUscore As Int32 = styleKexNameToSubstitute.IndexOf("_"c)
                        If iUscore >= 0 Then
                            tOutStyleName = Name & "_" & styleKexNameToSubstitute.Substring(0, iUscore) & "_cat" & cat.Name & styleKexNameToSubstitute.Substring(iUscore)
                        Else
                            tOutStyleName = Name & "_" & styleKexNameToSubstitute & "_cat" & cat.Name
                        End If
                    Else
                        tOutStyleName = Name & "_" & styleKexNameToSubstitute
                    End If

                    If noteTagType = "P" Then
                        InheritIfNotExists(styleKexNameToSubstitute, tOutStyleName)
                        lt(index) = "ParaStyle:" & tOutStyleName

                        ' Only the first paragraph style gets the removed category run back,
                        ' styled "cat".
                        If aParaStyleWasPlaced = False Then
                            aParaStyleWasPlaced = True
                            If removedCat AndAlso cat.Name <> "" Then
                                lt(index) += ("><CharStyle:cat>" & cat.Name & "<CharStyle:")
                                CreateCatCharStyle()
                            End If
                        End If
                        lt(index) += lRegexMatch.Groups(4).ToString
                    Else
                        ' A missing local character style becomes a duplicate based on the global
                        ' style of the same name, or a blank new style.
                        If IDUtilities.IDItemOrNothing(m_IdDoc.CharacterStyles, tOutStyleName) Is Nothing Then
                            Dim oldCs As CharacterStyle = IDUtilities.IDItemOrNothing(m_IdDoc.CharacterStyles, styleKexNameToSubstitute)
                            If oldCs Is Nothing Then
                                Dim newCs As CharacterStyle = m_IdDoc.CharacterStyles.Add
                                newCs.Name = tOutStyleName
                            Else
                                Dim newStyle As CharacterStyle = oldCs.Duplicate
                                newStyle.Name = tOutStyleName
                                newStyle.BasedOn = oldCs
                            End If
                        End If

                        lt(index) = "CharStyle:" & tOutStyleName & lRegexMatch.Groups(4).ToString
                    End If
                End If
                PAGlobal.CheckCancel()
            Next index

            Return Join(lt, "<")
        End Function

        ''' <summary>
        ''' Creates outStyleName as a duplicate based on a source style when it does not exist yet,
        ''' recursing so that intermediate styles exist first. The source is the name without a
        ''' first marker, the part before the last "_cat", the text after a single underscore, or
        ''' the shortest trailing segment that exists.
        ''' </summary>
        Private Sub InheritIfNotExists(ByVal sourceStyleName As String, ByVal outStyleName As String)
            Dim doc As InDesign.Document = CType(m_IdDoc, InDesign.Document)
            Dim pssOut As InDesign.ParagraphStyle = IDUtilities.IDItemOrNothing(doc.ParagraphStyles, outStyleName)
            Dim pssSource As InDesign.ParagraphStyle

            If pssOut Is Nothing Then
                Dim sourceStyle As String = Nothing
                If outStyleName.EndsWith(FIRST_SFM_MARKER_STRING) Then
                    sourceStyle = StringUtilities.EnsureNotEndsWith(outStyleName, FIRST_SFM_MARKER_STRING)
                    InheritIfNotExists(StringUtilities.EnsureNotEndsWith(sourceStyleName, FIRST_SFM_MARKER_STRING), sourceStyle)
                ElseIf outStyleName.EndsWith(FIRST_CAT_MARKER_STRING) Then
                    sourceStyle = StringUtilities.EnsureNotEndsWith(outStyleName, FIRST_CAT_MARKER_STRING)
                    InheritIfNotExists(StringUtilities.EnsureNotEndsWith(sourceStyleName, FIRST_CAT_MARKER_STRING), sourceStyle)
                Else
                    Dim catLoc As Int32 = outStyleName.LastIndexOf("_cat", StringComparison.Ordinal)
                    If catLoc > 0 Then
                        sourceStyle = outStyleName.Substring(0, catLoc)
                        InheritIfNotExists(sourceStyleName, sourceStyle)
                    Else
                        Dim _typefirstLoc As Int32 = outStyleName.IndexOf("_"c)
                        If _typefirstLoc > 0 Then
                            If _typefirstLoc = outStyleName.LastIndexOf("_"c) Then
                                'we are sourcing one style, ex:  defaultheadings_head-2
                                sourceStyle = outStyleName.Substring(_typefirstLoc + 1)
                            Else
                                'Search for the paragraph style to duplicate: remove the last underscored segment
                                'at a time until we get a good paragraph style
                                Dim addleaveOneSegmentAfterUScoreIterator As String = outStyleName
                                Dim startOfLastUnderscoredSegment As Int32 = addleaveOneSegmentAfterUScoreIterator.LastIndexOf("_"c)
                                ' Tries ever longer trailing segments: for "fn_f_x" it checks "x",
                                ' then "f_x".
                                Do While startOfLastUnderscoredSegment > 0
                                    sourceStyle = outStyleName.Substring(startOfLastUnderscoredSegment + 1)
                                    If Not IsNothing(IDUtilities.IDItemOrNothing(doc.ParagraphStyles, sourceStyle)) Then Exit Do
                                    addleaveOneSegmentAfterUScoreIterator = addleaveOneSegmentAfterUScoreIterator.Substring(0, startOfLastUnderscoredSegment)
                                    startOfLastUnderscoredSegment = addleaveOneSegmentAfterUScoreIterator.LastIndexOf("_"c)
                                Loop
                            End If
                        End If
                    End If
                End If
                pssSource = IDUtilities.IDItemOrNothing(doc.ParagraphStyles, sourceStyle)
                ' No source found throws, pointing the user at the final-changes file.
                If IsNothing(pssSource) Then Throw New InvalidPADataException(String.Format("Unknown paragraph style: {0}. You might have a mistake in your finalChanges.txt.", sourceStyle),
                                                                              String.Format(NetLoc.Localizer.Str("Unknown paragraph style: {0}. You might have a mistake in your finalChanges.txt."), sourceStyle))
                pssOut = pssSource.Duplicate()
                pssOut.Name = outStyleName
                pssOut.BasedOn = pssSource
            End If
        End Sub

        ''' <summary>
        ''' Creates the "cat" character style once, as a duplicate of "hiddenChapter".
        ''' </summary>
        Private Sub CreateCatCharStyle()
            Const catCharStyleName As String = "cat"
            Dim csCat As CharacterStyle = IDUtilities.IDItemOrNothing(m_IdDoc.CharacterStyles, catCharStyleName)
            If csCat Is Nothing Then
                csCat = CType(m_IdDoc.CharacterStyles.IDItem("hiddenChapter").Duplicate, CharacterStyle)
                csCat.Name = catCharStyleName
            End If
        End Sub

        ''' <summary>
        ''' Decides whether this frame takes a note. Unknown ids throw. A marker restricted to
        ''' categories takes the note only when they overlap, and otherwise checking moves on to
        ''' later markers. An unrestricted marker takes it unless a category reserves that marker
        ''' for another frame. An "ex" marker also takes "x" notes.
        ''' </summary>
        Private Function NoteTypeIsMine(ByVal note As NoteInfo, ByVal externalNotes As Dictionary(Of String, String)) As Boolean
            Dim sCatsInNote As List(Of String)

            If Not externalNotes.ContainsKey(note.NoteId) Then _
                Throw New InvalidPADataException(String.Format("Invalid Note Id: {0}", note.NoteId),
                                                 String.Format(NetLoc.Localizer.Str("Invalid Note Id: {0}"), note.NoteId))
            sCatsInNote = TaggedTextUtilities.GetCatsInIdString(externalNotes(note.NoteId))

            For Each sfm As SBSfm In m_FProps.SbfSfms
                If sfm.SFMName = note.NoteType Then
                    If sfm.RestrictedToCats.Count > 0 Then
                        If sCatsInNote.Count > 0 AndAlso sfm.RestrictedToCats.Cast(Of String).Any(AddressOf sCatsInNote.Contains) Then _
                            Return True
                    Else
                        ' If there are allowed categories then we have some checking to do
                        If sCatsInNote.Count > 0 Then
                            For Each sCat As String In sCatsInNote
                                ' Every category named in the note must be defined, or this
                                ' throws.
                                If Not m_SBCategoryDefs.Any(Function(sbc) sbc.Name = sCat) Then _
                                    Throw New InvalidPADataException(String.Format("Unexpected category name: {0}", sCat),
                                                                     String.Format(NetLoc.Localizer.Str("Unexpected category name: {0}"), sCat))
                                ' Check my category
                                Dim sb As SBCategory = m_SBCategoryDefs.First(Function(s) s.Name = sCat)
                                For Each rtf As String In sb.UseAsRestrictedToFrames
                                    ' Entries have the form "frame|marker" and must contain "|". A
                                    ' match for another frame excludes the note here.
                                    Dim sName As String = rtf.Substring(0, rtf.IndexOf("|", StringComparison.Ordinal))
                                    Dim sSfm As String = rtf.Substring(rtf.IndexOf("|", StringComparison.Ordinal) + 1)
                                    If sSfm.Equals(sfm.SFMName) AndAlso sName <> Name Then Return False
                                Next rtf
                            Next
                        End If
                        Return True
                    End If
                ElseIf sfm.SFMName = "ex" AndAlso note.NoteType = "x" Then
                    Return True
                End If
                PAGlobal.CheckCancel()
            Next sfm
            Return False
        End Function

        ''' <summary>
        ''' Shifts both edges by the same amount, keeping the height.
        ''' </summary>
        Private Sub MoveFrameVertical(ByVal amount As Double)
            Dim bounds() As Double = IDUtilities.MyGetGeometricBounds(m_Tf)
            bounds(0) += amount
            bounds(2) += amount
            System.Windows.Forms.Application.DoEvents()
            IDUtilities.MySetGeometricBounds(m_Tf, bounds)
            System.Windows.Forms.Application.DoEvents()
        End Sub

        ''' <summary>
        ''' Return the default leading, if any, used in the text frame. "Used" in this case means
        ''' used by any items in that frame
        ''' </summary>
        ''' <returns>Leading in points, 0 if none.</returns>
        ''' <remarks></remarks>
        Private Function FrameDefaultLeadingInPoints() As Double
            Dim pStory As InDesign.Story = m_Tf.ParentStory
            Dim defaultLead As Double = 0
            Dim defaultLeadAutoLeadPercent As Double = 0

            For cur_index As Int32 = 1 To pStory.Paragraphs.Count
                Dim ps As InDesign.ParagraphStyle = pStory.Paragraphs.IDItem(cur_index).IDAppliedParagraphStyle
                If ps.Index >= 2 AndAlso ps.Name.IndexOf("rule", StringComparison.OrdinalIgnoreCase) < 0 AndAlso Not ParaStyleIsBasedOnDefaultHeadings(ps) Then
                    If CInt(ps.Leading) = 1635019116 Then
                        defaultLead = CDbl(ps.PointSize) * ps.AutoLeading / 100
                    Else
                        If CDbl(ps.Leading) > 1 Then Return CDbl(ps.Leading)
                    End If
                Else
                    If ps.Name.IndexOf("rule", StringComparison.OrdinalIgnoreCase) < 0 Then
                        If CInt(ps.Leading) = 1635019116 Then
                            defaultLeadAutoLeadPercent = CDbl(ps.PointSize) * ps.AutoLeading / 100
                        Else
                            If CDbl(ps.Leading) > 1 Then defaultLeadAutoLeadPercent = CDbl(ps.Leading)
                        End If
                    End If
                End If
                PAGlobal.CheckCancel()
            Next

            If defaultLead = 0 Then
                Return defaultLeadAutoLeadPercent
            Else
                Return defaultLead
            End If
        End Function

        Private Shared Function ParaStyleIsBasedOnDefaultHeadings(ByVal ps As InDesign.ParagraphStyle) As Boolean
            ' Walks up the BasedOn chain until it reaches a string or a style named "default".
            ' Returns True when a parent's name contains "defaultheadings".
            Do Until TypeOf ps.BasedOn Is String OrElse CType(ps.BasedOn, InDesign.ParagraphStyle).Name.ToString.Equals("default", StringComparison.OrdinalIgnoreCase)
                If Not TypeOf ps.BasedOn Is String AndAlso CType(ps.BasedOn, InDesign.ParagraphStyle).Name.IndexOf("defaultheadings", StringComparison.OrdinalIgnoreCase) > -1 Then
                    Return True
                End If
                ps = CType(ps.BasedOn, InDesign.ParagraphStyle)
            Loop
            Return False
        End Function

        'If the last line will not fit we can try and keep the frame fit situation right by pushing the last line onto the next text frame, then carrying the resize on into that frame
        Private Function FixPotentialNoBreakProblem() As Boolean
            ' Expands the frame to its grow-to limit for the duration and restores the old bounds
            ' at the end. It returns whether FixLineCausingNoBreakProblem changed anything.
            Dim bChangeWasMade As Boolean = False
            If DefaultLeadingInRulerUnits = 0 Then Return False 'Could happen on the first time through if the book has no body text

            ' Frames shorter than one line are left alone.
            If IDUtilities.UsableFrameHeight(m_Tf) < DefaultLeadingInRulerUnits Then Return False
            Dim gb As Object = m_Tf.GeometricBounds
            ExpandToClosestGrowToFrame()

            Do While m_Tf.Overflows OrElse (NotesWereSplit(m_Tf) AndAlso Not m_Tf.NextTextFrame Is Nothing AndAlso m_Tf.IDNextTextFrame.Overflows)
                ' Stops when the frame is full or its contents end with the character tested on
                ' the next line.
                If IDUtilities.FrameIsFull(m_Tf, DefaultLeadingInRulerUnits) Then Exit Do

                If m_Tf.IDContents.EndsWith(ChrW(22)) Then Exit Do

                Dim bDoLineMove As Boolean = True

                If Not String.IsNullOrWhiteSpace(m_Tf.IDContents) Then
                    Dim frameBottom As Double = Bottom - IDUtilities.InSetSpacingBottom(m_Tf) - IDUtilities.FrameStrokeWeight(m_Tf)

                    Dim lastParagraphIsTerminated As Boolean = CStr(m_Tf.Characters.IDLast.IDContents) = vbCr
                    Dim paraKeeperLinesCount As Integer = 0
                    ' Paragraph of TextFrame must be equal Paragraph of TextStory
                    If (CType(m_Tf.Lines.IDLast(), InDesign.Line).Paragraphs.IDLast.Index <> m_Tf.ParentStory.Paragraphs.IDLast.Index) Then
                        paraKeeperLinesCount = IDUtilities.ParaMaxKeepTogetherLines(m_Tf.ParentStory.Paragraphs.IDNext(CType(m_Tf.Lines.IDLast(), InDesign.Line).Paragraphs.IDLast()))
                    End If
                    ' No move when the last baseline is within a line of the inner bottom, or when
                    ' the last paragraph is closed and the space left is below the next
                    ' paragraph's keep-together lines times leading. Space 20, leading 12 and keep
                    ' 2 give 20 < 24, so it stops.
                    bDoLineMove = Not (MathUtilities.DoubleEquals(IDUtilities.GetBaseline(CType(m_Tf.Lines.LastItem(), Object)), frameBottom, DefaultLeadingInRulerUnits) OrElse
                                       (lastParagraphIsTerminated AndAlso frameBottom - IDUtilities.GetBaseline(CType(m_Tf.Lines.LastItem(), Object)) < DefaultLeadingInRulerUnits * paraKeeperLinesCount))
                End If

                If bDoLineMove = False Then Exit Do

                ' If no pattern found then immediately exit
                If Not FixLineCausingNoBreakProblem(m_Scr, m_Tf, DefaultLeadingInRulerUnits, m_IdDoc) Then Exit Do
                bChangeWasMade = True
                PAGlobal.CheckCancel()
            Loop
            ' Puts back the bounds saved before the temporary expansion.
            m_Tf.GeometricBounds = gb
            Return bChangeWasMade

        End Function

        Public Function ShrinkAllParas() As Boolean
            Return m_TextFrame.ShrinkAllParas()
        End Function

        Public Function ExpandAllParas() As Boolean
            Return m_TextFrame.ExpandAllParas()
        End Function

        Public Function ResetAllParas() As Boolean
            Return m_TextFrame.ResetAllParas()
        End Function

        ''' <summary>
        ''' Walks this page's style ranges backwards and rebuilds tagged text until it reaches the
        ''' noteId run. Non-default character styles are wrapped in CharStyle tags.
        ''' </summary>
        Private Function GetLastNoteAsTaggedText() As String
            Dim sTaggedNote As String = ""

            For index = GetNotesTextReferencedOnThisPage.TextStyleRanges.Count To 1 Step -1
                Dim tsr As TextStyleRange = GetNotesTextReferencedOnThisPage.TextStyleRanges.IDItem(index)
                If tsr.IDAppliedCharacterStyle.Name <> m_IdDoc.CharacterStyles.IDFirst.Name Then
                    sTaggedNote = "<CharStyle:" & tsr.IDAppliedCharacterStyle.Name & ">" & CStr(tsr.Contents) & "<CharStyle:>" & sTaggedNote
                Else
                    sTaggedNote = CStr(tsr.Contents) & sTaggedNote
                End If
                If tsr.IDAppliedCharacterStyle.Name = "noteId" Then
                    Exit For
                End If
            Next

            Return sTaggedNote
        End Function

        Private Function ProcessPythonNoteProcessingFile(ByVal noteText As String) As String
            ' The program's processor keeps each page's bookkeeping itself and hands the previous
            ' page's to the script (it took the place of the previous page's last note).
            Return pythonNoteProcessor.Process(noteText, m_Pg, m_DocPrefs)
        End Function

        Public Overrides Function ToString() As String
            ' Gives a readable label such as "SBFrame: body" in lists and debug views.
            Return "SBFrame: " & Name
        End Function

    End Class

End Namespace
