Option Strict On
Option Explicit On


Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Globalization
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Utilities


Namespace PublishingAssistant
Public Class ClsFigGroup
    Inherits FigureAdjustmentsBase
    Private figureGroup As InDesign.Group
    Private figureRectangle As InDesign.Rectangle

    Public Sub New(ByVal picGrp As InDesign.Group)
        figureGroup = picGrp

        Try
            textFrameCaption = IDCollectionExtensions.IDFirst(figureGroup.TextFrames)
            figureRectangle = CType(figureGroup.Rectangles.FirstItem(), InDesign.Rectangle)
        Catch cx As COMException
            ' Only this COM error code becomes a quiet cancel. Any other COM error is rethrown
            ' unchanged.
            If cx.ErrorCode = 30475 Then
                Throw New QuietPACancel("The user is messing around with groups in InDesign. Maybe the user selected a group which isn't a PA image group or maybe the user is ungrouping/grouping a PA image group.", Nothing)
            End If
            Throw
        End Try
        Try
            figure = figureGroup.AllGraphics.FirstItem()
        Catch cx As COMException
            If cx.ErrorCode = 30475 Then
                Throw New QuietPACancel("It looks like the illustration was deleted.", Nothing)
            End If
            Throw
        End Try

        ' A graphic that isn't a picture is only traced, and construction goes on with it.
        If Not IDUtilities.IsPicture(figure) Then
            Trace.TraceInformation("Unknown InDesign graphic type: {0}.", DebugUtilities.GetTypeName(figure))
        End If

        figurePage = IDUtilities.MyParentPage(figureGroup)
        ' A group that isn't on any page leaves figureIdDoc as Nothing.
        If IsNothing(figurePage) Then
            figureIdDoc = Nothing
        Else
            figureIdDoc = CType(figurePage.Parent, InDesign.Spread).Parent
        End If

        ' A label with exactly six "|"-separated fields is read as saved settings, whose first two
        ' fields are the original X and Y sizes in millimetres. Any other field count falls back
        ' to measuring the graphic.
        Dim arraySaveSizes As String() = figureGroup.Label.Split("|"c)

        If arraySaveSizes.GetUpperBound(0) = 5 Then
            originalXMMs = ParseUtilities.ParseDouble(arraySaveSizes(0))
            originalYMMs = ParseUtilities.ParseDouble(arraySaveSizes(1))
        Else

            Dim F As Double() = IDO.GeometricBounds(figure)
            ' The original size is the graphic's current extent: indexes 3 minus 1 for X and 2
            ' minus 0 for Y, each converted from points to millimetres.
            originalXMMs = UnitUtilities.ConvertUnits(F(3), MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters, 1, MyBase.FigureInDesignDoc) -
                UnitUtilities.ConvertUnits(F(1), MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters, 1, MyBase.FigureInDesignDoc)
            originalYMMs = UnitUtilities.ConvertUnits(F(2), MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters, 2, MyBase.FigureInDesignDoc) -
                UnitUtilities.ConvertUnits(F(0), MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters, 2, MyBase.FigureInDesignDoc)
        End If

        Dim doc As ClsDocument
        Dim book As PABook
        doc = Nothing
        book = Nothing
        IDUtilities.CreateIdAppObject()

        Common.GetOrCreateActiveDoc(doc, book, "", job)

        figureDocument = doc
        docPreferences = doc.DocPrefs

        ReportSelection("Group")
    End Sub

    Public Sub ResizeByRelativePercent(ByVal amountX As Double, ByVal amountY As Double)
        BaseResizeByRelativePercent(amountX, amountY)
        ' Every resize path ends with FinishResize, so the rectangle and caption follow the new
        ' graphic size.
        FinishResize()
    End Sub

    Public Overrides Sub ResizeByAbsolutePercent(ByVal amountX As Double, ByVal amountY As Double)
        BaseResizeByAbsolutePercent(amountX, amountY, figureGroup.Label)
        FinishResize()
    End Sub

    Public Overrides Sub ResizeByExplicit(ByVal amountX As String, ByVal amountY As String)
        BaseResizeByExplicit(amountX, amountY)
        FinishResize()
    End Sub

    Public Overrides Sub ResizeByColumns(ByVal numberOfCols As Integer, ByVal maintainAspectRatio As Boolean)
        Dim newWBig As Double 'new pic inside frame width big
        Dim intersectWidth1 As Double 'points frame 1 and pic intersection
        Dim intersectWidth2 As Double 'points frame 2 and pic intersection
        Dim ratio As Double
        Dim newSize(1) As Double
        Dim frames As List(Of IDTextFrame)
        Dim frame1 As IDTextFrame
        Dim frame2 As IDTextFrame
        Dim body1 As Double() 'array: top, left, bottom, right
        Dim body2 As Double() 'array: top, left, bottom, right
        Dim body1H As Double 'height of body frame 1
        Dim body2H As Double 'height of body frame 2
        Dim picG As Double() 'array: top, left, bottom, right
        Dim picBounds As Double()
        Dim picH As Double
        Dim picW As Double

        ' Captured before the graphic is resized below. FinishResize puts the graphic's top edge
        ' and the rectangle's top back at this value.
        saveTop = IDO.GeometricBounds(figure)(0)

        ' This is the gap between the bottom of the graphic and the bottom of its rectangle,
        ' measured before resizing. FinishResize adds it back below the refitted graphic.
        saveBlankSpace = Module1.DoubleArray(figureRectangle.GeometricBounds)(2) - IDO.GeometricBounds(figure)(2)

        intersectWidth1 = 0
        intersectWidth2 = 0

        frames = IDUtilities.GetBodyFrames(figurePage)
        If frames.Count = 0 Then Throw NoBodyFramesError()

        ' With StudyBible both frames are frames(0), so asking for more than one column spans that
        ' single frame and never throws.
        If CType(figureDocument, ClsDocument).DocPrefs.StudyBible Then
            frame1 = frames(0)
            frame2 = frame1
        Else
            If frames.Count = 2 Then
                ' frame1 is the frame with the smaller left coordinate, so a bridged picture runs
                ' from frame1's left edge to frame2's right edge.
                frame1 = If(frames(0).IDGeometricBounds(1) < frames(1).IDGeometricBounds(1), frames(0), frames(1))
                frame2 = If(frame1.Index <> frames(0).Index, frames(0), frames(1))
            Else
                If numberOfCols > 1 AndAlso frames.Count < 2 Then
                    ' This is only reached outside StudyBible. With more than two frames,
                    ' frames(0) is used and bridging stays within it.
                    Throw New InvalidPADataException("This page only has one column. The figure cannot be adjusted wider than that.", NetLoc.Localizer.Str("This page only has one column. The figure cannot be adjusted wider than that.", "", "", ""))
                End If
                frame1 = frames(0)
                frame2 = frame1
            End If
        End If

        body1 = Module1.DoubleArray(frame1.GeometricBounds)
        body2 = Module1.DoubleArray(frame2.GeometricBounds)

        body1H = body1(3) - body1(1)
        body2H = body2(3) - body2(1)

        picG = Module1.DoubleArray(figureGroup.GeometricBounds)
        picBounds = IDO.GeometricBounds(figure)
        picH = picBounds(3) - picBounds(1)
        picW = picBounds(2) - picBounds(0)

        'keep left of pic where it is
        newSize(1) = picG(0)

        'resize the pic to be as wide as the columns allow, maintaining aspect ratio
        'calculate the amount of space we can fill with the pic in each col
        If numberOfCols = 1 Then
            Dim rectBox As Double() = New Double(3) {}
            If CType(figureDocument, ClsDocument).DocPrefs.StudyBible Then
                'StudyBible is a special case-anything goes as far as the width of the pic.
                'It can start as far to the left as the left edge of the PE col 1 and go as far to the right as the left edge of PE col 2 (col 3 frame).
                newSize(0) = body1(1)
                ' This is half the extent of the first frame across indexes 1 and 3, whatever the
                ' group currently overlaps.
                newWBig = body1H / 2
            Else
                rectBox = GeometryUtilities.GbIntersection(body1, picG)
                If rectBox IsNot Nothing Then
                    ' Overlap is taken as a fraction of the column, so columns of different widths
                    ' compare fairly. For example, 60 of a 200-point column is 0.3 and 40 of a
                    ' 100-point column is 0.4, so the second column wins.
                    intersectWidth1 = (rectBox(3) - rectBox(1)) / body1H
                End If
                rectBox = GeometryUtilities.GbIntersection(body2, picG)

                If rectBox IsNot Nothing Then
                    intersectWidth2 = (rectBox(3) - rectBox(1)) / body2H
                End If

                ' Equal fractions fall to body2. When neither column overlaps the group, the inner
                ' Else also picks body2.
                If intersectWidth1 > 0 AndAlso intersectWidth2 > 0 Then
                    'the pic sits in both columns, so take the bigger intersection to determine the column to fill
                    newWBig = If(intersectWidth1 > intersectWidth2, body1H, body2H)
                    newSize(0) = If(intersectWidth1 > intersectWidth2, body1(1), body2(1))
                Else
                    If intersectWidth1 > 0 Then
                        newSize(0) = body1(1)
                        newWBig = body1(3) - body1(1)
                    Else
                        newSize(0) = body2(1)
                        newWBig = body2(3) - body2(1)
                    End If
                End If
            End If
        Else 'user wants the box to bridge the gutter
            newSize(0) = body1(1)
            newWBig = body2(3) - body1(1)
        End If
        picBounds(3) = picBounds(1) + newWBig

        ' This divides the target extent across bounds indexes 1 and 3 by the current one. With
        ' aspect ratio kept, the other extent scales by the same factor. For example, 50 to 100
        ' gives a ratio of 2, so an extent of 30 across indexes 0 and 2 becomes 60.
        ratio = newWBig / picH
        'yes it would be better to call with figure traveling bottom constant, but because we know we need lots of width we already know to travel bottom of figure instead of bottom of the rect.
        If maintainAspectRatio Then picBounds(2) = picBounds(0) + ratio * picW
        IDO.SetGeometricBounds(figure, picBounds)

        ' Move takes x then y, the reverse of the bounds order, so index 0 holds a left edge and
        ' index 1 holds the group's current top.
        figureGroup.Move(newSize)
        FinishResize()
    End Sub

    Public Overrides Sub ResizeByLines(ByVal lines As Double, ByVal maintainAspectRatio As Boolean)
        BaseResizeByLines(lines, maintainAspectRatio)
        FinishResize()
    End Sub

    Public Overrides Sub SetTextWrap(ByVal columnWide As Boolean)
        If columnWide Then
            ' The wrap is written only when the current type differs, so an already matching group
            ' is left as is.
            If IDUtilities.MyGetTextWrapType(figureGroup) <> IDUtilities.MyTextWrapTypes("idJumpObjectTextWrap") Then
                IDUtilities.MySetTextWrapType(figureGroup, "idJumpObjectTextWrap")
            End If
        Else
            If IDUtilities.MyGetTextWrapType(figureGroup) <> IDUtilities.MyTextWrapTypes("idBoundingBoxTextWrap") Then
                IDUtilities.MySetTextWrapType(figureGroup, "idBoundingBoxTextWrap")
            End If
        End If
    End Sub

    ''' <summary>
    ''' This returns True exactly when the group has the wrap type that SetTextWrap(True) sets.
    ''' </summary>
    Public Overrides Function GetTextWrap() As Boolean
        'Returns true if we're supposed to set the text wrap to "column wide."
        Return (IDUtilities.MyGetTextWrapType(figureGroup) = IDUtilities.MyTextWrapTypes("idJumpObjectTextWrap"))
    End Function

    'Flips the pic.
    Public Overrides Sub FlipPic(ByVal flipOption As InDesign.idFlip)
        'Don't flip if the client doesn't want us to.
        If flipOption = 0 Then
            Return
        End If

        ' Bounds are saved before the flip and reapplied after it, so the flip changes the image
        ' but not the graphic's place or size.
        Dim savePicCoords() As Double = IDO.GeometricBounds(figure)
        IDO.FlipItem(figure, flipOption)
        IDO.SetGeometricBounds(figure, savePicCoords)

        If Not (IDUtilities.MyParentPage(figure).Side = figurePage.Side) Then
            'If the figure was on a left page, the function of move items adds the width of the figure to the distance it travels.
            'In this case, we don't want the pic to move at all when we flip it.
            savePicCoords(1) += Module1.DoubleArray(figurePage.Bounds)(1)
            savePicCoords(3) += Module1.DoubleArray(figurePage.Bounds)(1)
            IDO.SetGeometricBounds(figure, savePicCoords)
        End If
    End Sub

    Public Overrides Sub MovePic(ByVal picPos As FigureAdjustmentsBase.PicPositionWithinColumn)
        Dim mustMoveUp As Boolean = False
        ' trip this to nudge the pic up if it is placed at the bottom of the column

        Dim pageBounds = Module1.DoubleArray(figurePage.Bounds)
        ' With None, the group is neither moved nor restyled. It is still nudged to the closest
        ' baseline below, with mustMoveUp False.
        If CType(picPos, PicPositionWithinColumn) <> PicPositionWithinColumn.None Then
            Dim myStyleName = ""
            Dim newPicPosition(1) As Double

            Dim frames = IDUtilities.GetBodyFrames(figurePage)
            ' This is checked here because frames(0) is indexed just below.
            If frames.Count = 0 Then Throw NoBodyFramesError()

            Dim frame1 As IDTextFrame
            Dim frame2 As IDTextFrame

            If CType(figureDocument, ClsDocument).DocPrefs.StudyBible Then
                frame1 = frames(0)
                frame2 = frame1
            Else
                If frames.Count = 2 Then
                    frame1 = If(frames(0).IDGeometricBounds(1) < frames(1).IDGeometricBounds(1), frames(0), frames(1))
                    frame2 = If(frame1.Index <> frames(0).Index, frames(0), frames(1))
                Else
                    frame1 = frames(0)
                    frame2 = frame1 'If there's only one frame then frames can't overlap at all and we'll use the one frame for everything.
                End If
            End If
            Dim body1 As Double() = Module1.DoubleArray(frame1.GeometricBounds) 'array: top, left, bottom, right
            Dim body2 As Double() = Module1.DoubleArray(frame2.GeometricBounds) 'array: top, left, bottom, right

            Dim picG As Double() = Module1.DoubleArray(figureGroup.GeometricBounds) 'array: top, left, bottom, right
            Dim picH As Double = picG(3) - picG(1)
            Dim picW As Double = picG(2) - picG(0)

            ' OK, we have a pic height. Now let's figure out which body frame the picG overlaps, if any.
            Dim topFrame As IDTextFrame = Nothing
            Dim topFrameGb As Double() = Nothing
            ' topFrameGb becomes the area the group is aligned in. That is frame1 alone, frame2
            ' alone, or frame1 widened to frame2's right edge when the group overlaps both.
            If GeometryUtilities.GbIntersection(body1, picG) IsNot Nothing Then
                topFrame = frame1
                topFrameGb = Module1.DoubleArray(frame1.GeometricBounds)
            End If
            If GeometryUtilities.GbIntersection(body2, picG) IsNot Nothing Then
                If topFrame Is Nothing OrElse topFrameGb Is Nothing Then topFrameGb = Module1.DoubleArray(frame2.GeometricBounds) Else topFrameGb(3) = Module1.DoubleArray(frame2.GeometricBounds)(3)
            End If

            ' A group touching neither frame is aligned across both columns.
            If topFrameGb Is Nothing Then
                topFrameGb = Module1.DoubleArray(frame1.GeometricBounds)
                topFrameGb(3) = Module1.DoubleArray(frame2.GeometricBounds)(3)
            End If

            ' A group about as wide as the span from frame1's left to frame2's right is treated as
            ' spanning both columns. Its left anchor becomes frame1's left even if only frame2
            ' overlapped.
            If MathUtilities.PrettyDarnClose(picG(3) - picG(1), body2(3) - body1(1)) Then topFrameGb(1) = Module1.DoubleArray(frame1.GeometricBounds)(1)
            ' at this point, if the pic is cover wide, there is a pic page grid top & bottom and it is the same as the column grid.
            ' If the pic is column wide, and it sits in the gutter between 2 cols across a facing page, there is a pic page grid top and bottom,
            ' but the bottom grid corresponds to the column with one line less vrt space due to the top limit. Ugh. We don't handle this.

            ' Now, all we need to know is the within-column bottom limit.
            Dim noteFrameGb As Double() = Nothing
            If Not CType(figureDocument, ClsDocument).DocPrefs.StudyBible Then
                Dim noteFrame As IDTextFrame = IDUtilities.GetFrameByLabel("note", figurePage, True)
                Dim noteFrameMissingMessage =
                        $"Page {figurePage.Name} is missing a note frame. You should adjust this page to add one."
                Dim noteFrameMissingLocMessage =
                        String.Format(NetLoc.Localizer.Str(
                            "Page {0} is missing a note frame. You should adjust this page to add one.", "", "", ""), figurePage.Name)
                ' Pages outside StudyBible documents must carry a frame labelled "note". Without
                ' it the move is refused.
                If IsNothing(noteFrame) Then
                    Throw New InvalidPADataException(noteFrameMissingMessage, noteFrameMissingLocMessage)
                End If
                noteFrameGb = Module1.DoubleArray(noteFrame.GeometricBounds)
            End If
            Dim bottomLimit As Double
            ' The note frame's top bounds bottom placements only when it overlaps the alignment
            ' area. Otherwise the bottom page margin does. StudyBible pages skip the note frame
            ' lookup, so they always use the margin.
            If noteFrameGb IsNot Nothing AndAlso GeometryUtilities.GbIntersection(noteFrameGb, topFrameGb) IsNot Nothing Then
                bottomLimit = noteFrameGb(0)
            Else
                bottomLimit = pageBounds(2) - CDbl(figurePage.MarginPreferences.Bottom)
            End If

            If CType(figureDocument, ClsDocument).DocPrefs.StudyBible Then
                ' This centres the group vertically between the top and bottom margins. For
                ' example, with a page from 0 to 792, margins of 36 and an extent of 100: (792 -
                ' 36 - 0 - 36) / 2 - 50 + 36 = 346, whose centre 396 is midway between 36 and 756.
                ' Only the Spot positions read picG(0).
                picG(0) = (pageBounds(2) - CDbl(figurePage.MarginPreferences.Bottom) - pageBounds(0) - CDbl(figurePage.MarginPreferences.Top)) / 2 - picW / 2 + CDbl(figurePage.MarginPreferences.Top)
                picG(2) = picG(0) + picW
            End If

            Select Case picPos
                Case PicPositionWithinColumn.TopLeft
                    newPicPosition(0) = topFrameGb(1)
                    newPicPosition(1) = pageBounds(0) + CDbl(figurePage.MarginPreferences.Top)
                    myStyleName = "ImageGroup"
                Case PicPositionWithinColumn.TopCenter
                    ' This centres the group horizontally in the area. For example, with an area
                    ' from 36 to 336 and a group 100 wide: 36 + (300 - 100) / 2 = 136.
                    newPicPosition(0) = topFrameGb(1) + (topFrameGb(3) - topFrameGb(1) - picH) / 2
                    newPicPosition(1) = pageBounds(0) + CDbl(figurePage.MarginPreferences.Top)
                    myStyleName = "ImageGroup"
                Case PicPositionWithinColumn.TopRight
                    newPicPosition(0) = topFrameGb(3) - picH
                    newPicPosition(1) = pageBounds(0) + CDbl(figurePage.MarginPreferences.Top)
                    myStyleName = "ImageGroup"
                Case PicPositionWithinColumn.CenterLeft
                    newPicPosition(0) = topFrameGb(1)
                    newPicPosition(1) = picG(0)
                    myStyleName = "ImageGroup"
                Case PicPositionWithinColumn.CenterCenter
                    newPicPosition(0) = topFrameGb(1) + (topFrameGb(3) - topFrameGb(1) - picH) / 2
                    newPicPosition(1) = picG(0)
                    myStyleName = "ImageGroup"
                Case PicPositionWithinColumn.CenterRight
                    newPicPosition(0) = topFrameGb(3) - picH
                    newPicPosition(1) = picG(0)
                    myStyleName = "ImageGroup"
                Case PicPositionWithinColumn.BottomLeft
                    newPicPosition(0) = topFrameGb(1)
                    ' The group's bottom edge lands on bottomLimit, which is why the bottom cases
                    ' also set mustMoveUp.
                    newPicPosition(1) = bottomLimit - picW
                    myStyleName = "ImageGroupAtBottomOfColumn"
                    mustMoveUp = True
                Case PicPositionWithinColumn.BottomCenter
                    newPicPosition(0) = topFrameGb(1) + (topFrameGb(3) - topFrameGb(1) - picH) / 2
                    newPicPosition(1) = bottomLimit - picW
                    myStyleName = "ImageGroupAtBottomOfColumn"
                    mustMoveUp = True
                Case PicPositionWithinColumn.BottomRight
                    newPicPosition(0) = topFrameGb(3) - picH
                    newPicPosition(1) = bottomLimit - picW
                    myStyleName = "ImageGroupAtBottomOfColumn"
                    mustMoveUp = True
            End Select

            figureGroup.Move(newPicPosition)

            SetImageGroupStyle(figureGroup, myStyleName, MyBase.FigureInDesignDoc)
        End If

        NudgePicToClosestBaseline(mustMoveUp)
    End Sub

    Sub GetSizeSettings(ByRef setting As String, ByRef x As String, ByRef y As String, ByRef maintainAspectRatio As Boolean)
        BaseGetSizeSettings(setting, x, y, maintainAspectRatio, figureGroup.Label)
    End Sub

    ''' <summary>The error for a page with no body frames, whose first frame the caller would take.</summary>
    Private Function NoBodyFramesError() As InvalidPADataException
        Dim themeMessage =
            $"Page {figurePage.Name} doesn't have any body frames. You could try deleting the page or creating the document again."
        Dim locMessage =
            String.Format(NetLoc.Localizer.Str(
                "Page {0} doesn't have any body frames. You could try deleting the page or creating the document again.", "", "", ""), figurePage.Name)
        Return New InvalidPADataException(themeMessage, locMessage)
    End Function

    Private Sub NudgePicToClosestBaseline(ByVal mustMoveUp As Boolean)
        SetFrameBottomToClosestBaselineGrid(figureGroup, figurePage, False, mustMoveUp, True, CType(figureDocument, ClsDocument).DocPrefs)
    End Sub

    Function PicIsNotInOtherCol() As IDTextFrame
        'Returns nothing if the pic we're fixing is in both columns.
        'Otherwise, returns the column that the pic we're fixing is not in.
        Dim frames As List(Of IDTextFrame) = IDUtilities.GetBodyFrames(figurePage)
        ' This requires at least two body frames, since frames(1) throws otherwise. It also
        ' returns Nothing when the group overlaps neither column.
        Dim col1Gb As Double() = Module1.DoubleArray(frames(0).GeometricBounds)
        Dim col2Gb As Double() = Module1.DoubleArray(frames(1).GeometricBounds)
        Dim picG As Double() = Module1.DoubleArray(figureGroup.GeometricBounds)
        Dim inCol1 As Boolean = (Not (GeometryUtilities.GbIntersection(col1Gb, picG) Is Nothing))
        Dim inCol2 As Boolean = (Not (GeometryUtilities.GbIntersection(col2Gb, picG) Is Nothing))
        If inCol1 AndAlso Not inCol2 Then
            Return frames(1)
        ElseIf inCol2 AndAlso Not inCol1 Then
            Return frames(0)
        Else
            Return Nothing
        End If
    End Function

    Public Overrides Sub RotatePic(ByVal rotateCCW As Boolean)
        BaseRotatePic(rotateCCW, figureGroup.Label)
        FinishResize()
    End Sub

    Public Overrides Sub ShowHideCaption(ByVal showCaption As Boolean)
        Dim doHandleCaption As Boolean
        If showCaption Then
            doHandleCaption = BaseShowCaption()
        Else
            doHandleCaption = BaseHideCaption()
        End If
        ' The caption is relaid only when the base show or hide call returns True.
        If doHandleCaption Then
            FinishCaptionResize()
        End If
    End Sub

    'Saves the image group settings as a string in the image grp label.
    Public Overrides Sub SaveSizeSettings(ByVal setting As String, ByVal x As String, ByVal y As String, ByVal maintainAspectRatio As Boolean)
        ' Sizes are written with the invariant culture, so the label parses the same whatever the
        ' user's locale.
        figureGroup.Label = BaseSaveSizeSettings(setting, x, y, maintainAspectRatio,
            originalXMMs.ToString(CultureInfo.InvariantCulture),
            originalYMMs.ToString(CultureInfo.InvariantCulture))
    End Sub

    'Resizes the caption and image to fit the rectangle, restoring the relative "blank space" settings.
    Private Sub FinishResize()
        ' Fitting first makes the rectangle match the graphic. Its top is then reset to saveTop
        ' and its bottom extended by saveBlankSpace. For example, a fit from 100 to 160 with
        ' saveTop 90 and blank space 5 gives 90 to 155.
        figureRectangle.Fit(InDesign.idFitOptions.idFrameToContent)

        'Set the width of the rectangle.
        Dim rectGB() As Double = Module1.DoubleArray(figureRectangle.GeometricBounds)
        Dim myRectWidth As Double = rectGB(2) - rectGB(0)
        rectGB(0) = saveTop
        rectGB(2) = rectGB(0) + myRectWidth + saveBlankSpace
        figureRectangle.GeometricBounds = rectGB

        'Set the width of the pic.
        Dim saveSize() As Double = IDO.GeometricBounds(figure)
        ' This keeps the graphic's extent across indexes 0 and 2 and slides it so its top matches
        ' the rectangle's top.
        saveSize(2) = saveTop + (saveSize(2) - saveSize(0))
        saveSize(0) = saveTop
        IDO.SetGeometricBounds(figure, saveSize)

        FinishCaptionResize()
    End Sub

    'Puts the caption inside the rectangle, moves the rectangle up as far as possible, and fits in the caption.
    Private Sub FinishCaptionResize()
        Dim gb() As Double = Module1.DoubleArray(textFrameCaption.GeometricBounds)

        ' The caption keeps its height and is moved so its top sits on the rectangle's bottom.
        gb(2) = Module1.DoubleArray(figureRectangle.GeometricBounds)(2) + gb(2) - gb(0)
        gb(0) = Module1.DoubleArray(figureRectangle.GeometricBounds)(2)
        textFrameCaption.GeometricBounds = gb

        gb(1) = Module1.DoubleArray(figureRectangle.GeometricBounds)(1)
        gb(3) = Module1.DoubleArray(figureRectangle.GeometricBounds)(3)
        textFrameCaption.GeometricBounds = gb

        ' An empty or whitespace-only caption shrinks to the minimum frame size instead of being
        ' fitted.
        If String.IsNullOrWhiteSpace(textFrameCaption.IDContents()) Then
            IDUtilities.SetFrameHeightToMinimumAllowedSize(textFrameCaption)
        Else
            If PAGlobal.IDVersion.IDRelease = IDReleases.CS6 Then
                IDUtilities.FitFrameBottomToText(textFrameCaption, figurePage, CType(figureDocument, ClsDocument).DocPrefs)
            Else
                textFrameCaption.Fit(InDesign.idFitOptions.idFrameToContent)
            End If
        End If

        ' Fitting can change the caption's horizontal extent, so its sides are set to the
        ' rectangle's again.
        gb = Module1.DoubleArray(textFrameCaption.GeometricBounds)
        gb(1) = Module1.DoubleArray(figureRectangle.GeometricBounds)(1)
        gb(3) = Module1.DoubleArray(figureRectangle.GeometricBounds)(3)
        textFrameCaption.GeometricBounds = gb
    End Sub
End Class
End Namespace
