' Wraps an InDesign rectangle frame that holds a graphic so the shared figure-adjustment
' operations can resize, flip, rotate and label it. The constructor records the graphic's original
' size in millimetres, taken from the frame label when it has six pipe-separated fields and from
' the graphic's bounds otherwise, then binds the active document and its preferences. Each resize
' override that does any work hands the scaling to a base routine and then calls FinishResize,
' which shrinks the frame to its content and re-pins its top edge. Wrap, move and caption requests
' are ignored or refused, because a plain graphic has no caption or margin placement.
#Region "Option Statements"
Option Explicit On
Option Strict On
Option Infer Off
#End Region

Imports System.Globalization
Imports NetLoc
Imports PublishingAssistant.Utilities

Namespace PublishingAssistant
Public Class ClsFigImage
    Inherits FigureAdjustmentsBase
    Public Sub New(imgRec As InDesign.Rectangle)
        figureRectangle = imgRec
        figure = figureRectangle.AllGraphics.FirstItem()
        figurePage = IDUtilities.MyParentPage(figureRectangle)
        If IsNothing(figurePage) Then
            figureIdDoc = Nothing
        Else
            ' A page's parent is its spread and the spread's parent is the document; the cast is
            ' required because Option Strict is on.
            figureIdDoc = CType(figurePage.Parent, InDesign.Spread).Parent
        End If
        Dim arr As String() = figureRectangle.Label.Split("|"c)
        ' An upper bound of 5 means six fields, which is the label layout that SaveSizeSettings
        ' writes; any other label falls back to measuring the graphic.
        If arr.GetUpperBound(0) = 5 Then
            originalXMMs = ParseUtilities.ParseDouble(arr(0))
            originalYMMs = ParseUtilities.ParseDouble(arr(1))
        Else
            Dim bounds() As Double
            bounds = IDO.GeometricBounds(figure)
            ' InDesign bounds run top, left, bottom, right, so width is right minus left and
            ' height is bottom minus top; each edge is converted from points to millimetres before
            ' subtracting.
            originalXMMs = UnitUtilities.ConvertUnits(bounds(3), MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters, 1, FigureInDesignDoc) - UnitUtilities.ConvertUnits(bounds(1), MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters, 1, FigureInDesignDoc)
            originalYMMs = UnitUtilities.ConvertUnits(bounds(2), MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters, 2, FigureInDesignDoc) - UnitUtilities.ConvertUnits(bounds(0), MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters, 2, FigureInDesignDoc)
        End If

        Dim doc As ClsDocument = Nothing
        Dim book As PABook = Nothing
        ' Get project and document being laid out.
        IDUtilities.CreateIdAppObject()
        ' The next lines dereference doc, so this call is expected to fill it in.
        GetOrCreateActiveDoc(doc, book)
        ' Set up global objects with document preferences.
        figureDocument = doc
        docPreferences = doc.DocPrefs
        ReportSelection("Image")
    End Sub

    Public Overrides Sub ResizeByAbsolutePercent(amountX As Double, amountY As Double)
        BaseResizeByAbsolutePercent(amountX, amountY, figureRectangle.Label)
        FinishResize()
    End Sub

    Public Overrides Sub ResizeByExplicit(amountX As String, amountY As String)
        BaseResizeByExplicit(amountX, amountY)
        FinishResize()
    End Sub

    Public Overrides Sub ResizeByColumns(numberOfCols As Integer, maintainAspectRatio As Boolean)
        FinishResize()
    End Sub

    Public Overrides Sub ResizeByLines(lines As Double, maintainAspectRatio As Boolean)
        BaseResizeByLines(lines, maintainAspectRatio)
        FinishResize()
    End Sub

    Public Overrides Sub SetTextWrap(columnWide As Boolean)
        Return 'graphics never sit in the margin
    End Sub

    Public Overrides Function GetTextWrap() As Boolean
        Return False ' graphics never sit in the margin
    End Function

    Public Overrides Sub FlipPic(flipOption As InDesign.idFlip)
        ' A zero flip option leaves the frame unchanged.
        If flipOption = 0 Then Return
        figureRectangle.FlipItem(flipOption)
    End Sub

    Public Overrides Sub MovePic(picPos As PicPositionWithinColumn)
        Return 'not applicable for graphics
    End Sub

    Public Overrides Sub RotatePic(rotateCCW As Boolean)
        BaseRotatePic(rotateCCW, figureRectangle.Label)
    End Sub

    Public Overrides Sub ShowHideCaption(showCaption As Boolean)
        Throw New InvalidPADataException("This illustration was not inserted by PA. You cannot show or hide the caption.", Localizer.Str("This illustration was not inserted by PA. You cannot show or hide the caption."))
    End Sub

    Public Overrides Sub SaveSizeSettings(setting As String, x As String, y As String, maintainAspectRatio As Boolean)
        ' Invariant culture keeps a period as the decimal separator, so the stored sizes read back
        ' the same whatever the user's locale.
        figureRectangle.Label = BaseSaveSizeSettings(setting, x, y, maintainAspectRatio, originalXMMs.ToString(CultureInfo.InvariantCulture),
                                                     originalYMMs.ToString(CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>
    ''' Refits the frame to the graphic and then moves both back so their top edge is at saveTop.
    ''' For example, with saveTop 100, a fitted extent of 40 and saveBlankSpace 5, the frame spans
    ''' 100 to 145.
    ''' </summary>
    Private Sub FinishResize()
        figureRectangle.Fit(InDesign.idFitOptions.idFrameToContent)
        Dim bnds() As Double = Module1.DoubleArray(figureRectangle.GeometricBounds)
        ' Index 2 minus index 0 is bottom minus top, so this holds the fitted frame's vertical
        ' extent.
        Dim figWidth As Double = bnds(2) - bnds(0)
        bnds(0) = saveTop
        bnds(2) = bnds(0) + figWidth + saveBlankSpace
        figureRectangle.GeometricBounds = bnds
        bnds = IDO.GeometricBounds(figure)
        ' Keeps the graphic's own height while moving its top to saveTop, without the blank space
        ' that was added to the frame.
        bnds(2) = saveTop + (bnds(2) - bnds(0))
        bnds(0) = saveTop
        IDO.SetGeometricBounds(figure, bnds)

    End Sub
End Class
End Namespace
