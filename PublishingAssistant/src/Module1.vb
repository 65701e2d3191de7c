Imports PublishingAssistant.Utilities
Imports PublishingAssistant.Extensions

Namespace PublishingAssistant
''' <summary>
''' Helpers that the pages and forms of the program name as Module1: the program's icon, and
''' the page work that the program's utilities do.
''' </summary>
Public Module Module1

    Private m_PaIcon As Icon

    ''' <summary>The program's icon, shown by its forms (the same icon as the C# main form's).</summary>
    Public ReadOnly Property PaIcon As Icon
        Get
            If m_PaIcon Is Nothing Then m_PaIcon = ResourceUtilities.GetIconResource("PA7")
            Return m_PaIcon
        End Get
    End Property

    ''' <summary>Bounds as InDesign gives them (an array of objects) as an array of Double.</summary>
    Public Function DoubleArray(gb As Object) As Double()
        Return IDClassUtilities.DoubleArray(gb)
    End Function

    ''' <summary>True when the note frame stands in one column rather than across the page.</summary>
    Public Function NoteFrameIsNotPageWide(docPrefs As ClsDocPreferences) As Boolean
        Select Case docPrefs.NoteFrameStyle
            Case NoteFrameStylesEnum.NfInsideCol, NoteFrameStylesEnum.NfLeftCol, NoteFrameStylesEnum.NfOutsideCol, NoteFrameStylesEnum.NfRightCol
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Function FixLineCausingNoBreakProblem(scr As Paratext.Data.ScrText, tf As IDTextFrame, defaultLeadingInRulerUnits As Double, idDoc As InDesign.Document) As Boolean
        Return IDBreakLineUtilities.FixLineCausingNoBreakProblem(scr, tf, defaultLeadingInRulerUnits, idDoc)
    End Function

    Public Function SetFrameBottomToClosestBaselineGrid(frame As Object, pg As InDesign.Page, mustMoveDown As Boolean, mustMoveUp As Boolean, isImage As Boolean, docPrefs As ClsDocPreferences) As Boolean
        Return IDUtilities.SetFrameBottomToClosestBaselineGrid(frame, pg, mustMoveDown, mustMoveUp, isImage, docPrefs)
    End Function


    ''' <summary>The ruler that conversions of point sizes and leadings use: the vertical one.</summary>
    Public Const MEASUREMENT_PRECISION_POINTS As Integer = 2

    ''' <summary>The composer the documents' text defaults use, by its locale-independent key.</summary>
    Public Const HlComposer As String = "$ID/HL Composer"

    ''' <summary>
    ''' The figures (text in the "fig" character style) of an object, parsed and keyed "fig" + LinkID,
    ''' added to figs (a new dictionary when figs is Nothing); figures that do not parse are left out.
    ''' </summary>
    Public Function GatherFigsInObject(obj As Object, job As Job, figs As Dictionary(Of String, Figure)) As Dictionary(Of String, Figure)
        If figs Is Nothing Then figs = New Dictionary(Of String, Figure)
        For Each figText As InDesign.TextStyleRange In IDUtilities.MyInDesignSearchForTextStyleRanges(obj, "fig", IDUtilities.IDParentUntilClassEncountered(Of InDesign.Document)(obj))
            Dim fig As New Figure(figText, job)
            If fig.Parse() Then figs("fig" & fig.LinkID) = fig
        Next
        Return figs
    End Function

    ''' <summary>
    ''' Draws the rule between the body columns of a page, from ruleTop down to ruleBottom (-1: the
    ''' top and bottom margins), when the job asks for column gutter rules; else Nothing.
    ''' </summary>
    Public Function CreateGutterRule(pg As InDesign.Page, idDoc As InDesign.Document, docPrefs As ClsDocPreferences, ruleBottom As Double, ruleTop As Double) As InDesign.GraphicLine
        If docPrefs.NumberOfColumns <= 1 OrElse Not docPrefs.ColumnGutterRule Then Return Nothing
        Dim area As Double() = TextArea(pg)
        If ruleTop < 0 Then ruleTop = area(0)
        If ruleBottom < 0 Then ruleBottom = area(2)
        Dim x As Double = (area(1) + area(3)) / 2
        Return AddGutterRule(pg, idDoc, New Double() {ruleTop, x, ruleBottom, x})
    End Function

    ''' <summary>
    ''' In a vertical layout the body columns lie one above the other: the rule between them runs
    ''' across the text area, from ruleStart (-1: the left margin) to the right margin.
    ''' </summary>
    Public Function CreateGutterRuleHorizontal(pg As InDesign.Page, idDoc As InDesign.Document, docPrefs As ClsDocPreferences, ruleStart As Double) As InDesign.GraphicLine
        If docPrefs.NumberOfColumns <= 1 OrElse Not docPrefs.ColumnGutterRule Then Return Nothing
        Dim area As Double() = TextArea(pg)
        If ruleStart < 0 Then ruleStart = area(1)
        Dim y As Double = (area(0) + area(2)) / 2
        Return AddGutterRule(pg, idDoc, New Double() {y, ruleStart, y, area(3)})
    End Function

    ''' <summary>The page's text area (top, left, bottom, right); left-hand pages carry the outside margin (MarginPreferences.Right) on their left.</summary>
    Private Function TextArea(pg As InDesign.Page) As Double()
        Dim b As Double() = pg.IDBounds()
        Dim m As InDesign.MarginPreference = pg.MarginPreferences
        Dim leftHand As Boolean = pg.Side = InDesign.idPageSideOptions.idLeftHand
        Return New Double() {b(0) + m.IDTop(), b(1) + If(leftHand, m.IDRight(), m.IDLeft()), b(2) - m.IDBottom(), b(3) - If(leftHand, m.IDLeft(), m.IDRight())}
    End Function

    Private Function AddGutterRule(pg As InDesign.Page, idDoc As InDesign.Document, bounds As Double()) As InDesign.GraphicLine
        Dim rule As InDesign.GraphicLine = pg.GraphicLines.Add(Type.Missing, InDesign.idLocationOptions.idUnknown, Type.Missing)
        rule.GeometricBounds = bounds
        If IDUtilities.ApplyObjectStyleToObject(idDoc, rule, "GutterRule") Then
            idDoc.ObjectStyles.IDItem("GutterRule").StrokeColor = idDoc.Swatches.Item("Black")
            idDoc.ObjectStyles.IDItem("GutterRule").StrokeWeight = 0.5
            idDoc.ObjectStyles.IDItem("GutterRule").EnableStroke = True
        End If
        rule.Label = "gutter"
        rule.SendToBack()
        Return rule
    End Function

    ''' <summary>Gives an illustration group its object style; its image rectangle keeps no right text-wrap offset.</summary>
    Public Sub SetImageGroupStyle(grp As InDesign.Group, styleName As String, idDoc As InDesign.Document)
        IDUtilities.ApplyObjectStyleToObject(idDoc, grp, styleName)
        For i As Integer = 1 To grp.AllPageItems.Count
            Dim item As Object = grp.AllPageItems.Item(i)
            If IDO.AppliedObjectStyle(item).Name = "ImageRectangle" Then
                Dim offsets As Double() = IDUtilities.MyTextWrapOffset(item.TextWrapPreferences.TextWrapOffset)
                If offsets(2) <> 0 Then
                    offsets(2) = 0
                    item.TextWrapPreferences.TextWrapOffset = offsets
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills a list or combo box with the stylesheets a job can use: with templatesOnly the program's
    ''' style templates and template bundles alone; else "None" first, then "Current" when the job
    ''' folder holds current.txt, then those templates.
    ''' </summary>
    Public Sub PopulateStylesheetsControl(control As Object, job As Job, templatesOnly As Boolean)
        control.Items.Clear()
        If Not templatesOnly Then
            control.Items.Add("None")
            If IO.File.Exists(IO.Path.Combine(job.JobDirectory, "current.txt")) Then control.Items.Add("Current")
        End If
        Using templates As New ListBox()
            FormUtilities.PopulateStylesheetsControl(templates, job)
            For Each item As Object In templates.Items
                control.Items.Add(item)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Places a figure's caption (with its reference) into the caption frame: the program's
    ''' illustration of the same fig text does it.
    ''' </summary>
    Public Function CreateAndPlaceFigCaptionFile(job As Job, tf As IDTextFrame, fig As Figure, idDoc As InDesign.Document, docPrefs As ClsDocPreferences, pg As InDesign.Page) As Boolean
        Dim parts As String() = fig.FigText.Split(New Char() {"|"c}, 2)
        Dim illustration As New Illustrations.Illustration(parts(0), If(parts.Length > 1, parts(1), ""), job)
        illustration.Parse()
        Return IllustrationUtilities.CreateAndPlaceFigCaptionFile(job, tf, illustration, idDoc, docPrefs, pg)
    End Function

    ''' <summary>The job folder that holds a document (its FilePath), ending with a separator.</summary>
    Public Function JobsInDesignPathFromDocPath(docFilePath As String) As String
        Return docFilePath.TrimEnd("\"c, "/"c) & IO.Path.DirectorySeparatorChar
    End Function

    ''' <summary>
    ''' A project whose encoding converter is a CC table or TECkit mapping cannot be worked on while
    ''' InDesign runs as a 64-bit program (releases after CS6): True then, after telling the user
    ''' when showMessage is set.
    ''' </summary>
    Public Function CheckForTeckitCc64BitModeProblem(scrTextName As String, showMessage As Boolean) As Boolean
        Dim scr As Paratext.Data.ScrText = Paratext.Data.ScrTextCollection.Get(scrTextName)
        If scr Is Nothing OrElse PAGlobal.IDVersion Is Nothing OrElse PAGlobal.IDVersion.IDRelease <= IDReleases.CS6 Then Return False
        Dim converter As String = If(scr.Settings.EncodingConverter, "").ToLowerInvariant()
        If Not (converter.Contains(".cct") OrElse converter.Contains(".tec")) Then Return False
        If showMessage Then
            Dim msg As String = "The project {0} uses the encoding converter {1}, which does not work while InDesign runs as a 64-bit program."
            UI.TestableMessageBox(String.Format(msg, scrTextName, converter), String.Format(NetLoc.Localizer.Str(msg), scrTextName, converter),
                                  NetLoc.Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Return True
    End Function
End Module
End Namespace
