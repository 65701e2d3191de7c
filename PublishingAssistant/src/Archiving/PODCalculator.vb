Imports PtxUtils
Imports PublishingAssistant.Utilities

Namespace PublishingAssistant.Archiving
Public Class PODCalculator

    Public CustomWidth As Integer
    Public CustomHeight As Integer

    Public Sub New(customWidth As String, customHeight As String)
        ' CInt rounds to the nearest whole millimetre, ties to even, so a custom size such as
        ' 152.5 becomes 152.
        Me.CustomWidth = CInt(UnitUtilities.ConvertStringValueToUnits(customWidth, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters))
        Me.CustomHeight = CInt(UnitUtilities.ConvertStringValueToUnits(customHeight, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters))
    End Sub

    ''' <summary>
    ''' Every edge-space array has four entries in this order, with top first, then inner, bottom
    ''' and outer.
    ''' </summary>
    Public Const EDGE_SPACE_TOP_INDEX As Integer = 0
    Public Const EDGE_SPACE_INNER_INDEX As Integer = 1
    Public Const EDGE_SPACE_BOTTOM_INDEX As Integer = 2
    Public Const EDGE_SPACE_OUTER_INDEX As Integer = 3

    ''' <summary>
    ''' A new list is built on each call, so changes made by a caller do not affect other callers.
    ''' List order decides ties in ClosestDefaultPageSize.
    ''' </summary>
    Public Shared Function PageSizes() As List(Of Drawing.Size)
        Dim sizes As List(Of Drawing.Size) = New List(Of Drawing.Size)

        ' Most common sizes:
        sizes.Add(New Drawing.Size(140, 210))
        sizes.Add(New Drawing.Size(148, 210))
        sizes.Add(New Drawing.Size(150, 230))
        sizes.Add(New Drawing.Size(155, 230))
        sizes.Add(New Drawing.Size(170, 240))

        Return sizes
    End Function

    Public Function PageSizeOkay(pageWidth As Integer, pageHeight As Integer) As Boolean
        ' The custom size is checked first and must match exactly in whole millimetres.
        If pageWidth = CustomWidth AndAlso pageHeight = CustomHeight Then
            Return True
        End If
        Return PageSizes.Any(Function(podPageSize) podPageSize.Width = pageWidth AndAlso podPageSize.Height = pageHeight)
    End Function

    Private Shared Function FormatPageSize(pageSize As Drawing.Size) As String
        Return FormatPageSize(pageSize.Width, pageSize.Height)
    End Function

    Public Shared Function FormatPageSize(pageWidth As Integer, pageHeight As Integer) As String
        Return pageWidth.ToString() + " mm  x  " + pageHeight.ToString() + " mm"
    End Function

    Public Shared Function FormattedPageSizes() As List(Of String)
        Dim sizes As List(Of Drawing.Size) = PageSizes()
        Return sizes.Select(Function(pageSize) FormatPageSize(pageSize)).ToList
    End Function

    Public Function ClosestFormattedPageSize(pageWidth As Integer, pageHeight As Integer, sayCustom As Boolean) As String
        Dim defaultSize As Drawing.Size = ClosestDefaultPageSize(New Drawing.Size(pageWidth, pageHeight))
        Dim defaultSquareDistance As Double = SquareDistance(pageWidth, pageHeight, defaultSize.Width, defaultSize.Height)
        Dim formattedSize As String = FormatPageSize(defaultSize)

        Dim customSquareDistance As Double = SquareDistance(pageWidth, pageHeight, CustomWidth, CustomHeight)
        ' Strict less-than means a tie between the custom size and a standard size reports the
        ' standard size.
        If customSquareDistance < defaultSquareDistance Then
            If sayCustom Then
                formattedSize = "Custom"
            Else
                formattedSize = FormatPageSize(New Drawing.Size(CustomWidth, CustomHeight))
            End If
        End If

        Return formattedSize
    End Function

    Public Shared Function ClosestDefaultPageSize(inputSize As Drawing.Size) As Drawing.Size
        Dim closestSize As New Drawing.Size()

        Dim smallestSquareDistance As Double = Double.MaxValue
        For Each podPageSize In PageSizes()
            Dim squareDistance As Double = PODCalculator.SquareDistance(inputSize.Width, inputSize.Height, podPageSize.Width, podPageSize.Height)
            ' Strict less-than means the earlier size in PageSizes wins a tie. With an empty list
            ' the result would stay at 0 x 0.
            If squareDistance < smallestSquareDistance Then
                smallestSquareDistance = squareDistance
                closestSize = podPageSize
            End If
        Next

        Return closestSize
    End Function

    ''' <summary>
    ''' It is not necessary to take the square root of the square distance value
    ''' in order to compare the relative distances between the square distances.
    ''' </summary>
    Private Shared Function SquareDistance(pageWidth As Integer, pageHeight As Integer, sizeWidth As Integer, sizeHeight As Integer) As Double
        Dim distanceWidth As Double = pageWidth - sizeWidth
        Dim distanceHeight As Double = pageHeight - sizeHeight

        ' Example: 150 x 228 against 150 x 230 gives 0 + 4 = 4.
        Return distanceWidth * distanceWidth + distanceHeight * distanceHeight
    End Function

    ' Minimum width of the border (edge space) around a book
    Public Shared Function MinimumEdgeSpace() As Integer
        Return 5
    End Function

    Public Shared Function RecalculateEdgeSpace(originalDimensions As Drawing.Size, targetDimensions As Drawing.Size,
                                                originalEdgeSpace As Double(),
                                                targetEdgeSpace As Double(),
                                                adjustVertical As Boolean) As Double()
        ' Distance from left edge of record body (after trim) to the opposite right edge of record body
        ' (in millimetres)
        Dim originalEdgeToEdgeWidth As Double = originalDimensions.Width - originalEdgeSpace(1) - originalEdgeSpace(3)
        ' Distance from top edge of record body (after trim) to the opposite bottom edge of record body
        ' (in millimetres)
        Dim originalEdgeToEdgeHeight As Double = originalDimensions.Height - originalEdgeSpace(0) - originalEdgeSpace(2)

        ' Distance from left edge of page body (after trim) to the right edge of page body (Width)
        ' (in millimetres)
        Dim targetEdgeToEdgeWidth As Double = targetDimensions.Width - targetEdgeSpace(1) - targetEdgeSpace(3)
        ' Distance from top edge of page body (after trim) to the opposite bottom edge of page body
        Dim targetEdgeToEdgeHeight As Double = targetDimensions.Height - targetEdgeSpace(0) - targetEdgeSpace(2)

        ' Adjusting record vertically (and setting horizontal space at edges)
        ' or adjusting record horizontally (and setting vertical space at edges)
        Dim originalAspectRatio As Double = originalEdgeToEdgeWidth / originalEdgeToEdgeHeight

        ' Filled in the top, inner, bottom, outer order of the EDGE_SPACE constants, which match
        ' the literal indices 0 to 3 used above.
        Dim edgeSpace As Double() = New Double(3) {}
        If adjustVertical Then ' Record is taller relative to page than expected
            ' The body keeps its original shape and the width is fixed, so only the bottom margin
            ' absorbs the change. Example: a 100 x 200 body (ratio 0.5) on a 120 wide target body
            ' needs a height of 240.
            Dim targetHeight As Double = targetEdgeToEdgeWidth / originalAspectRatio

            edgeSpace(EDGE_SPACE_TOP_INDEX) = targetEdgeSpace(0)
            edgeSpace(EDGE_SPACE_BOTTOM_INDEX) = targetDimensions.Height - targetEdgeSpace(0) - targetHeight

            edgeSpace(EDGE_SPACE_INNER_INDEX) = targetEdgeSpace(1) ' horizontal edge space unchanged
            edgeSpace(EDGE_SPACE_OUTER_INDEX) = targetEdgeSpace(3) ' horizontal edge space unchanged
        Else ' Record is wider relative to page than expected
            ' The height is fixed and only the outer margin changes. Example: a 0.5 ratio on a 240
            ' high target body gives a width of 120.
            Dim targetWidth As Double = targetEdgeToEdgeHeight * originalAspectRatio

            edgeSpace(EDGE_SPACE_TOP_INDEX) = targetEdgeSpace(0) ' vertical edge space unchanged
            edgeSpace(EDGE_SPACE_BOTTOM_INDEX) = targetEdgeSpace(2) ' vertical edge space unchanged

            edgeSpace(EDGE_SPACE_INNER_INDEX) = targetEdgeSpace(1)
            edgeSpace(EDGE_SPACE_OUTER_INDEX) = targetDimensions.Width - targetEdgeSpace(1) - targetWidth
        End If

        Return edgeSpace
    End Function

    Public Shared Function CalculateScalingFactor(originalDimensions As Drawing.Size, targetDimensions As Drawing.Size,
                                                  originalEdgeSpace As Double(),
                                                  targetEdgeSpace As Double()
                                     ) As Double
        ' Non-uniform scaling adds a share of distortion (such as stretching round characters into ellipses)
        ' To avoid this - uniform scaling is done and the record is left-aligned (and top-aligned)
        '   aligning at the top and end of the first line (not the baseline)
        Dim horizontalRatio As Double = (targetDimensions.Width - targetEdgeSpace(1) - targetEdgeSpace(3)) /
                                        (originalDimensions.Width - originalEdgeSpace(1) - originalEdgeSpace(3))
        ' Both ratios use Double division, so a zero-height original body gives Infinity or NaN
        ' rather than an exception.
        Dim verticalRatio As Double = (targetDimensions.Height - targetEdgeSpace(0) - targetEdgeSpace(2)) /
                                      (originalDimensions.Height - originalEdgeSpace(0) - originalEdgeSpace(2))

        ' Expect the horizontal and vertical ratios to be the same
        If Math.Abs(horizontalRatio - verticalRatio) > 0.01 AndAlso ErrorUtils.IsFirstTime() Then
            Trace.Fail("PODCalculator 140")
        End If

        ' Use the average of the horizontal and vertical ratios
        Dim scalingFactor As Double = (horizontalRatio + verticalRatio) / 2

        Return scalingFactor
    End Function

    ''' <summary>
    ''' If the additional edge space is negative, the pages will have to be scaled up (in size) in order
    ''' to meet the expected dimensions.
    ''' </summary>
    Public Shared Function CalculateAdditionalEdgeSpace(originalDimensions As Drawing.Size, targetDimensions As Drawing.Size,
                                                         originalEdgeSpace As Double(),
                                                         targetEdgeSpace As Double()
                                     ) As Double()
        Dim scalingFactor As Double = CalculateScalingFactor(originalDimensions, targetDimensions, originalEdgeSpace, targetEdgeSpace)
        Dim scaledUpEdgeSpace(3) As Double
        Dim additionalEdgeSpace(3) As Double

        For i As Integer = 0 To 3
            ' Example: an original top margin of 10 at a factor of 1.2 scales to 12, so a target
            ' top margin of 15 leaves 3 to add.
            scaledUpEdgeSpace(i) = originalEdgeSpace(i) * scalingFactor
            additionalEdgeSpace(i) = targetEdgeSpace(i) - scaledUpEdgeSpace(i)
            ' The first negative margin stops the loop and returns Nothing, so callers must check
            ' for Nothing before reading any index; no partial array is returned.
            If additionalEdgeSpace(i) < 0 Then
                Return Nothing ' This scaling factor cannot be achieved without removing content
            End If
        Next

        Return additionalEdgeSpace
    End Function

End Class
End Namespace
