' Sizes and positions figure images and their caption frames on the current page, saves and
' restores the object styles of illustration groups, and finds where each body column's content
' really ends. MakeSurePicFitsOnPage checks an image against the page margins held in m_PgLeft,
' m_PgRight, m_PgTop and m_PgBottom, and shrinks it proportionally through ResizeImageToXorYValue.
' RemoveObjectStylesFromPic returns an IllustrationObjectStyle record that ApplyObjectStylesForPic
' later uses to put the styles back. DetermineColDepths calls DetermineColDepth once per column,
' and that method walks m_Pg.Groups to find figures stacked below the text.
Imports InDesign
Imports Newtonsoft.Json
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Utilities
Imports SIL.Reporting
Imports SIL.Scripture

Namespace PublishingAssistant
Partial Public Class ClsBBPage
    Inherits ClsPageBase

#Region "Code related to laying out Images"

    'In-Design places (resizes) images to be proportional to their original size. As a result, it's possible for the image
    'to end up wider than the width between the left and right margins. It it is too big we want to resize it to just fit 
    'between the margins.
    Private Sub MakeSurePicFitsOnPage(img As Object, f As Figure)
        Dim gb As Object() 'geometrix bounds of image
        gb = img.geometricbounds
        ' InDesign geometric bounds are ordered top, left, bottom, right, so width is index 3
        ' minus index 1 and height is index 2 minus index 0.
        Dim imgWidth As Double = gb(3) - gb(1)
        Dim imgHeight As Double = gb(2) - gb(0)
        ' Width is checked first, and when it is too big only the width is corrected in this call.
        ' PrettyDarnClose keeps an image that overshoots the margin width by a negligible amount
        ' from being resized.
        If imgWidth > m_PgRight - m_PgLeft AndAlso Not PrettyDarnClose(imgWidth, m_PgRight - m_PgLeft) Then
            ResizeImageToXorYValue(img, m_PgRight - m_PgLeft, 0)
        Else
            Dim frm As Object = img.parent
            ' The overflow test adds the image height to the parent frame's top, not to the
            ' image's own top.
            If frm.GeometricBounds(0) + imgHeight > m_PgBottom AndAlso Not PrettyDarnClose(frm.GeometricBounds(0) + imgHeight, m_PgBottom) Then
                ' With no inline figures, the image is scaled to the whole text-area height less
                ' three body lines, whatever its current top is.
                If m_InlineFigs.Count = 0 Then
                    ResizeImageToXorYValue(img, 0, m_PgBottom - m_PgTop - m_DocPrefs.BodyLineSize * 3)
                    Return
                End If
                ' When the only inline figure is also the only figure image, is column-sized and
                ' the layout has two columns, the image may be moved into the other column instead
                ' of shrunk. This happens only if PicIsNotInOtherCol returns a frame.
                If m_InlineFigs.Count = 1 AndAlso m_FigImages.Count = 1 AndAlso (f.Size = "col" And m_DocPrefs.NumberOfColumns = 2) Then
                    Dim picGrpCls As ClsFigGroup = Common.GetActivePicGrpCls(GetPicGrpFromImage(m_FigImages.First))
                    Dim otherColFrame As IDTextFrame = picGrpCls.PicIsNotInOtherCol()
                    If otherColFrame IsNot Nothing Then
                        ' The image keeps its size. For example, a 150-wide, 300-tall image with
                        ' the other column's left at 320 and page top at 36 gets bounds 36, 320,
                        ' 336, 470.
                        gb(0) = m_PgTop
                        gb(2) = m_PgTop + imgHeight
                        gb(1) = otherColFrame.GeometricBounds(1)
                        gb(3) = gb(1) + imgWidth
                        img.geometricbounds = gb
                        ' Fitting the frame to its content makes the parent frame follow the moved
                        ' image.
                        frm.Fit(idFitOptions.idFrameToContent)
                        If imgHeight > m_PgBottom - m_PgTop Then ResizeImageToXorYValue(img, 0, m_PgBottom - m_PgTop - m_DocPrefs.BodyLineSize * 3)
                        Return
                    End If
                End If
                ' Fallback: the image ends three body lines above the page bottom, measured from
                ' the frame top. For example, frame top 500, page bottom 700 and a 12-point line
                ' give a height of 164.
                ResizeImageToXorYValue(img, 0, m_PgBottom - frm.GeometricBounds(0) - m_DocPrefs.BodyLineSize * 3)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scales proportionally while keeping the top-left corner fixed. A positive width wins;
    ''' otherwise a positive height is used. If neither is positive, the bounds are written back
    ''' unchanged.
    ''' </summary>
    Private Shared Sub ResizeImageToXorYValue(img As Object, width As Double, height As Double)
        Dim imgGB As Object()
        imgGB = img.GeometricBounds
        Dim rightMinusLeft As Double = (imgGB(2) - imgGB(0))
        Dim bottomMinusTop As Double = (imgGB(3) - imgGB(1))
        ' rightMinusLeft actually holds the height and bottomMinusTop the width, so aspectRatio is
        ' height over width. For example, an image 100 wide and 200 tall gives 2: a width of 80
        ' then yields a height of 160, and a height of 100 yields a width of 50.
        Dim aspectRatio As Double = rightMinusLeft / bottomMinusTop
        If width > 0 Then
            imgGB(3) = imgGB(1) + width
            imgGB(2) = imgGB(0) + width * aspectRatio
        ElseIf height > 0 Then
            imgGB(2) = imgGB(0) + height
            imgGB(3) = imgGB(1) + height / aspectRatio
        End If
        img.geometricbounds = imgGB
    End Sub

    ''' <summary>
    ''' Creates a one-line caption frame directly under the image and fills it through
    ''' CreateAndPlaceFigCaptionFile. It returns the labelled frame, or deletes the frame and
    ''' returns Nothing if filling fails.
    ''' </summary>
    Private Function PlaceCaption(f As Figure, recImage As InDesign.Rectangle) As IDTextFrame
        Dim capFr As IDTextFrame
        capFr = m_Pg.TextFrames.IDAdd
        'Set its story direction property so that the Jobs settings will be applied when we try to resize the parent frame with the graphic
        SetStoryDirection(capFr, m_DocPrefs)
        Dim gb As Double() = capFr.IDGeometricBounds
        gb(0) = recImage.GeometricBounds(2)
        ' Of the adjusted bounds, only the left edge is used, and only in the right-hand page test
        ' that follows; left and right are then taken from the image.
        AdjustGbLeftRightMargins(m_Pg, gb, m_DocPrefs.Rtl)  'deals with two-page spreads and RTL
        ' On a right-hand page, the page's left bound is added to the image's left edge when the
        ' adjusted left lies on this page but the image's left lies before the page's left bound.
        If m_Pg.Side = idPageSideOptions.idRightHand AndAlso gb(1) >= m_Pg.Bounds(1) AndAlso
            recImage.GeometricBounds(1) < m_Pg.Bounds(1) Then
            '   Tried to use m_PgLeft and m_PgRight but as written below, it seems to work better than 
            '   it did before.
            '   The first test could be a little frightened about the recImage being more than 1 point
            '   into the next page but in something other than a two-page spread, but we can leave 
            '   that to be handled by an overriding Rule if it does actually happen.
            gb(1) = recImage.GeometricBounds(1) + m_Pg.Bounds(1)
        Else
            gb(1) = recImage.GeometricBounds(1)
        End If
        ' The starting size matches the image width and is one body line tall.
        gb(3) = gb(1) + (recImage.GeometricBounds(3) - recImage.GeometricBounds(1)) 'base width on that of the picture
        gb(2) = gb(0) + m_DocPrefs.BodyLineSize
        capFr.GeometricBounds = gb

        ' If the ImageCaption object style has no paragraph style, or has the document's first
        ' paragraph style, it is pointed at "caption" and enabled before the caption is filled.
        If m_IdDoc.ObjectStyles("ImageCaption").AppliedParagraphStyle Is Nothing OrElse
                m_IdDoc.ObjectStyles("ImageCaption").AppliedParagraphStyle.index = m_IdDoc.ParagraphStyles.FirstItem.index Then
            m_IdDoc.ObjectStyles("ImageCaption").AppliedParagraphStyle = m_IdDoc.ParagraphStyles("caption")
            m_IdDoc.ObjectStyles("ImageCaption").EnableParagraphStyle = True
        End If
        If Not CreateAndPlaceFigCaptionFile(m_Job, capFr, f, m_IdDoc, m_DocPrefs, m_Pg) Then
            capFr.Delete()
            Return Nothing
        End If
        ' Takes the frame's current top and bottom after filling, but resets left and right to the
        ' image's own edges. As a result, the right-hand page offset applied above does not carry
        ' into the final frame.
        gb = capFr.IDGeometricBounds
        gb(1) = recImage.GeometricBounds(1)
        gb(3) = recImage.GeometricBounds(3)
        capFr.GeometricBounds = gb
        ' The label "fig" plus the figure's LinkID ties the caption frame to its figure.
        capFr.Label = "fig" & f.LinkID
        Return capFr
    End Function
#End Region

    Private Sub WaitForPageToSettle()
        ' Only the last body frame is waited on.
        WaitForFrameToSettle(m_BodyFrames.Last)
    End Sub

    ''' <summary>
    ''' Both ByRef values are filled. In a single-column layout, col2Bottom receives the same object
    ''' as col1Bottom.
    ''' </summary>
    Private Sub DetermineColDepths(ByRef col1Bottom As Object, ByRef col2Bottom As Object)
        DetermineColDepth(m_BodyFrames.First, col1Bottom)
        If m_DocPrefs.NumberOfColumns = 1 Then
            col2Bottom = col1Bottom
        Else
            DetermineColDepth(m_BodyFrames(1), col2Bottom)
        End If
    End Sub

    ''' <summary>
    ''' Delegates directly, so the result is only ever the note frame or the footer frame.
    ''' </summary>
    Private Function GetHighestOnPageOfNoteFrameOrFooterFrameOrFullWidthFigureAtPageBottom(Optional idCol As IDTextFrame = Nothing) As Object
        Return GetHighestOnPageOfNoteFrameOrFooterFrame(idCol)
    End Function

    ''' <summary>
    ''' A smaller top value is higher on the page. footerFrame is returned unless the note frame
    ''' exists, lies in idCol (or no column was given) and starts above the footer.
    ''' </summary>
    Private Function GetHighestOnPageOfNoteFrameOrFooterFrame(idCol As IDTextFrame) As Object
        Dim highestSoFar As Object = footerFrame
        If m_NoteFrame IsNot Nothing Then
            Dim gb As Double() = m_NoteFrame.IDGeometricBounds
            If (idCol Is Nothing OrElse
                GeometryUtilities.GbInColumn(gb, idCol.IDGeometricBounds)) AndAlso gb(0) < highestSoFar.GeometricBounds(0) Then highestSoFar = m_NoteFrame
        End If
        Return highestSoFar
    End Function

    ''' <summary>
    ''' Frames without lines are skipped, so an empty m_BodyFrames gives True. Any frame whose last
    ''' baseline is at or below the group's top gives False.
    ''' </summary>
    Private Function FigureBelowText(ByVal picGrp As Group) As Boolean
        For Each tf As IDTextFrame In m_BodyFrames
            If tf.Lines.Count > 0 AndAlso (GetBaseline(GetLastLineInTf(tf)) >= picGrp.IDGeometricBounds(0)) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Finds what ends the column: its last text line, or a figure group stacked below it. If the
    ''' column has no lines and no group qualifies, colBottom keeps the value passed in.
    ''' </summary>
    Private Sub DetermineColDepth(col As IDTextFrame, ByRef colBottom As Object)
        Dim tfBottom As Line = Nothing
        If col.Lines.Count > 0 Then
            tfBottom = GetLastLineInTf(col)
            colBottom = tfBottom
        End If
        Dim figGrp As InDesign.Group
        Dim bottomsLastBottom As Double
        bottomsLastBottom = If(IsNothing(tfBottom), col.IDGeometricBounds(0), GetBaseline(colBottom))
        Dim textWasHiddenByInlineGraphic As Boolean = False
        ' The text bottom and the starting colBottom are kept so the result can be reverted at the
        ' end.
        Dim tfLastBottom As Double = bottomsLastBottom, colBottomOnPrevTry = colBottom
        If m_Pg.Groups.Count > 0 Then
            Dim notDone As Boolean = False
            ' notDone is inverted: True means stop. Each pass sets it True, and a pass that
            ' advances the bottom on a page with two or more groups sets it False again, so groups
            ' chained further down are found. Because the bottom only ever increases, the loop
            ' ends.
            While Not notDone
                notDone = True
                For i As Integer = 1 To m_Pg.Groups.Count
                    figGrp = m_Pg.Groups.Item(i)
                    If FigureInColumn(figGrp, col) Then
                        If GetBaseline(figGrp) > bottomsLastBottom Then
                            ' A group qualifies when its top, less its top text-wrap offset, lies
                            ' within one body line of the current bottom. For example, with a
                            ' bottom of 500 and a 12-point line, a group top of 505 with no offset
                            ' qualifies, since 512 is at least 505.
                            If bottomsLastBottom + m_DocPrefs.BodyLineSize >= figGrp.GeometricBounds(0) - IDUtilities.MyTextWrapOffset(figGrp.TextWrapPreferences.TextWrapOffset)(0) Then
                                colBottom = figGrp
                                bottomsLastBottom = GetBaseline(figGrp)
                                notDone = m_Pg.Groups.Count < 2
                                ' Flags the case where the column's last text baseline lies
                                ' between the group's top and its baseline, meaning the figure
                                ' covers that text.
                                If tfLastBottom > figGrp.GeometricBounds(0) AndAlso tfLastBottom < bottomsLastBottom Then textWasHiddenByInlineGraphic = True
                            End If
                        End If
                    End If
                Next
            End While
        End If
        ' When text was covered, the column bottom falls back to the last line, or to the caller's
        ' value.
        If textWasHiddenByInlineGraphic Then colBottom = colBottomOnPrevTry
    End Sub

    ''' <summary>
    ''' Returns True at the first non-whitespace character whose fill swatch is not "None". Empty or
    ''' whitespace-only text gives False.
    ''' </summary>
    Private Function TextIsVisible(characters As Characters) As Boolean
        Dim foundVisibleText As Boolean = False
        Dim i As Integer
        Dim c As Character
        For i = 1 To characters.Count
            c = characters.Item(i)
            If String.IsNullOrWhiteSpace(c.IDContents) Then Continue For
            ' Reading HorizontalOffset acts as a probe. COM error 30615 stops the scan with False,
            ' and any other COM error is rethrown.
            Try
                Dim ho As Object = c.HorizontalOffset
            Catch ex As System.Runtime.InteropServices.COMException
                If ex.ErrorCode <> 30615 Then Throw
                foundVisibleText = False
                Exit For
            End Try
            If CType(c.FillColor, Swatch).Name <> m_IdDoc.Swatches.Item("None").Name Then
                foundVisibleText = True
                Exit For
            End If
        Next
        TextIsVisible = foundVisibleText
    End Function

    ''' <summary>
    ''' Records the group's style, caption style, wrap type and wrap offset before resetting them,
    ''' so ApplyObjectStylesForPic can restore them.
    ''' </summary>
    Private Function RemoveObjectStylesFromPic(grp As Group) As IllustrationObjectStyle
        Dim obj, gr As Object
        Dim ios As New IllustrationObjectStyle
        ios.GroupStyleName = grp.AppliedObjectStyle.Name
        ios.CaptionStyleName = grp.TextFrames.FirstItem.AppliedObjectStyle.Name
        ios.TextWrapType = IDUtilities.MyGetTextWrapType(grp)
        ios.TextWrapOffset = grp.TextWrapPreferences.IDTextWrapOffset
        ' The wrap is set to none only when the group's style was not already the document's first
        ' object style.
        If grp.AppliedObjectStyle.Name <> m_IdDoc.ObjectStyles.IDFirst.Name Then
            ApplyObjectStyleToObject(m_IdDoc, grp, m_IdDoc.ObjectStyles.IDFirst, False, False, False)
            IDUtilities.MySetTextWrapType(grp, "idNone")
        End If
        Dim objLast As Integer = grp.AllPageItems.Count

        Dim i As Integer
        Dim j As Integer
        ' Every page item in the group, and every graphic inside each rectangle, is reset to the
        ' document's first object style.
        For i = 1 To objLast
            obj = grp.AllPageItems.Item(i)
            Dim rect As InDesign.Rectangle = TryCast(obj, InDesign.Rectangle)
            If rect IsNot Nothing Then
                Dim lastJ As Integer = rect.AllGraphics.Count
                For j = 1 To lastJ
                    gr = rect.AllGraphics.Item(j)
                    If gr.AppliedObjectStyle.name <> m_IdDoc.ObjectStyles.IDFirst.Name Then
                        ApplyObjectStyleToObject(m_IdDoc, gr, m_IdDoc.ObjectStyles.IDFirst, False, False, False)
                    End If
                Next
            End If
            If obj.AppliedObjectStyle.name <> m_IdDoc.ObjectStyles.IDFirst.Name Then
                ApplyObjectStyleToObject(m_IdDoc, obj, m_IdDoc.ObjectStyles.IDFirst, False, False, False)
            End If
        Next i
        Return ios
    End Function

    Private Sub ApplyObjectStylesForPic(grp As Group, illustrationStyle As IllustrationObjectStyle)
        Dim obj, gr As Object
        Dim captionName As String
        If Not IsNothing(illustrationStyle) Then
            If grp.AppliedObjectStyle.Name <> illustrationStyle.GroupStyleName Then SetImageGroupStyle(grp, illustrationStyle.GroupStyleName, m_IdDoc)
            captionName = illustrationStyle.CaptionStyleName
            IDUtilities.MySetTextWrapType(grp, illustrationStyle.TextWrapType)
            ' Next-column wrap mode is given only the first offset value; other modes get the
            ' whole offset array.
            If grp.TextWrapPreferences.TextWrapMode = idTextWrapModes.idNextColumnTextWrap Then
                grp.TextWrapPreferences.TextWrapOffset = illustrationStyle.TextWrapOffset.First
            Else
                grp.TextWrapPreferences.TextWrapOffset = illustrationStyle.TextWrapOffset
            End If
        Else
            captionName = Nothing
        End If
        Dim foundCaption As Boolean = False
        Dim objLast As Integer = grp.AllPageItems.Count
        Dim i As Integer
        Dim j As Integer
        For i = 1 To objLast
            obj = grp.AllPageItems.Item(i)
            ' Rectangles are given "ImageRectangle" and their graphics "Image", whether or not a
            ' saved style record exists.
            If TypeOf obj Is InDesign.Rectangle Then
                Dim lastJ As Integer = DirectCast(obj, InDesign.Rectangle).AllGraphics.Count
                For j = 1 To lastJ
                    gr = DirectCast(obj, InDesign.Rectangle).AllGraphics.Item(j)
                    If Not IDO.AppliedObjectStyle(gr).Name = "Image" Then ApplyObjectStyleToObject(m_IdDoc, gr, m_IdDoc.ObjectStyles.IDItem("Image"), False, False, False)
                Next
                If Not IDO.AppliedObjectStyle(obj).Name = "ImageRectangle" Then ApplyObjectStyleToObject(m_IdDoc, obj, m_IdDoc.ObjectStyles.IDItem("ImageRectangle"), False, False, False)
            ElseIf TypeOf obj Is InDesign.TextFrame OrElse TypeOf obj Is EndnoteTextFrame Then ' This is somewhat iffy.  If any other type of TextFrame can be part of an Illustration Group, a different approach will 
                'need to be taken, but for now this will suffice.
                If Not foundCaption Then
                    If Not IsNothing(captionName) Then
                        If IDO.AppliedObjectStyle(obj).Name <> captionName Then
                            ApplyObjectStyleToObject(m_IdDoc, obj, m_IdDoc.ObjectStyles.IDItem(captionName), False, False, False)
                        End If
                    Else
                        ' "ImageEmptyCaption" is used when the story is empty, or when its
                        ' contents equal the figure-space special character or U+2007. Otherwise
                        ' "ImageCaption" is applied, unless the frame already has
                        ' "ImageHiddenCaption".
                        If Not (Len(IDO.ParentStory(obj).Contents) <> 0 AndAlso
                     (Not [Enum].IsDefined(GetType(idSpecialCharacters), IDO.Contents(obj)) OrElse Not IDO.Contents(obj) = idSpecialCharacters.idFigureSpace)) OrElse
                     IDO.Contents(obj) = ChrW(&H2007) Then
                            If IDO.AppliedObjectStyle(obj).Name <> "ImageEmptyCaption" Then
                                ApplyObjectStyleToObject(m_IdDoc, obj, m_IdDoc.ObjectStyles.IDItem("ImageEmptyCaption"), False, False, False)
                            End If
                        ElseIf IDO.AppliedObjectStyle(obj).Name <> "ImageHiddenCaption" Then
                            If IDO.AppliedObjectStyle(obj).Name <> "ImageCaption" Then
                                ApplyObjectStyleToObject(m_IdDoc, obj, m_IdDoc.ObjectStyles.IDItem("ImageCaption"), False, False, False)
                            End If
                        End If
                    End If
                    foundCaption = True
                End If
            End If
        Next i
        ' Runs after all styles are applied.
        RemoveRectangleBottomOffset(grp)
    End Sub

End Class
End Namespace
