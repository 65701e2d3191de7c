' Inserts a page's inline figures into the InDesign layout and rebuilds column bookkeeping after
' text has reflowed. InsertFigures walks the figures that GatherInlineFigsOnPage collects into
' m_InlineFigs. It checks each one against images already placed on this page or elsewhere in the
' document, and calls AddFigure for those that still need placing. AddFigure calls PlaceImage for
' the framed picture, adds a caption and groups the two. PlaceImage records each placed picture in
' m_FigImages, which stacks later pictures below earlier ones and lets ImageExistsOnPage skip
' figures already done.
Imports System.Collections.Generic
Imports InDesign
Imports System.Windows.Forms
Imports PublishingAssistant.Utilities
Imports PublishingAssistant.Enumerations
Imports PublishingAssistant.Extensions
Imports NetLoc

Namespace PublishingAssistant
Partial Public Class ClsBBPage
    Inherits ClsPageBase
    ''' <summary>
    ''' Rebuilds the caller's column objects (hence ByRef) when their edge paragraphs have moved
    ''' out. With two columns, a lost last paragraph of col1 or a lost first paragraph of col2 means
    ''' text crossed the column boundary, so both columns are marked damaged. A lost first paragraph
    ''' of col1 affects only the left column, and a lost last paragraph of col2 only the right. With
    ''' one column, col2 is never read and only col1 can be rebuilt.
    ''' </summary>
    Private Sub ReinitColsIfNecessary(ByRef col1 As PAColumn, ByRef col2 As PAColumn)
        Dim rightColumn As PAColumn
        Dim leftColumn As PAColumn
        Dim col1FirstFits As Boolean
        Dim col1LastFits As Boolean
        Dim col2FirstFits As Boolean
        Dim col2LastFits As Boolean
        Dim damagedLefty, damagedRighty As Boolean
        Dim myPos As Integer
        Dim rowIndx As Integer

        damagedLefty = False
        damagedRighty = False

        col1FirstFits = col1.FirstParagraphStillInColumn
        col1LastFits = col1.LastParagraphStillInColumn
        If m_DocPrefs.NumberOfColumns = 1 Then
            If col1FirstFits = False Then
                damagedLefty = True
            ElseIf col1LastFits = False Then
                damagedLefty = True
            End If
        Else
            col2FirstFits = col2.FirstParagraphStillInColumn
            col2LastFits = col2.LastParagraphStillInColumn

            If col1FirstFits = False Then damagedLefty = True
            If col1LastFits = False Then
                damagedLefty = True
                damagedRighty = True
            End If
            If col2FirstFits = False Then
                damagedLefty = True
                damagedRighty = True
            End If
            If col2LastFits = False Then damagedRighty = True
        End If

        ' Keeps the original column objects so the lookups below still search the old paragraphs
        ' after col1 or col2 has been replaced.
        leftColumn = col1
        rightColumn = col2

        If damagedRighty = True Then 'handle right-side column changes
            ' The second body frame gives the new right column. For each paragraph now in it, the
            ' old right column is searched first, then the old left one, and any old entry found
            ' is handed to ReplaceParagraph. Paragraphs found in neither keep whatever the new
            ' PAColumn built for them.
            col2 = New PAColumn(m_BodyFrames(1), m_AdjustmentProps, m_DocPrefs.IsCJKJob)
            For rowIndx = 0 To col2.ParagraphCount - 1
                myPos = rightColumn.ParagraphExistsInColumn(col2.ParasInColumn()(rowIndx))
                If myPos >= 0 Then
                    col2.ReplaceParagraph(rightColumn.ParasInColumn()(myPos))
                Else
                    myPos = leftColumn.ParagraphExistsInColumn(col2.ParasInColumn()(rowIndx))
                    If myPos >= 0 Then col2.ReplaceParagraph(leftColumn.ParasInColumn()(myPos))
                End If
            Next
        End If

        If damagedLefty = True Then 'handle left-side (or single-column) changes
            ' Same carry-over for the first body frame, but the old left column is searched before
            ' the old right one.
            col1 = New PAColumn(m_BodyFrames.First, m_AdjustmentProps, m_DocPrefs.IsCJKJob)
            For rowIndx = 0 To col1.ParagraphCount - 1
                myPos = leftColumn.ParagraphExistsInColumn(col1.ParasInColumn()(rowIndx))
                If myPos >= 0 Then
                    col1.ReplaceParagraph(leftColumn.ParasInColumn()(myPos))
                Else
                    myPos = rightColumn.ParagraphExistsInColumn(col1.ParasInColumn()(rowIndx))
                    If myPos >= 0 Then col1.ReplaceParagraph(rightColumn.ParasInColumn()(myPos))
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Gathers together all the inline figures for this page in m_InlineFigs.
    ''' This needs to be a fairly fast function, because it gets called a lot.
    ''' </summary>
    Private Sub GatherInlineFigsOnPage()
        'clear out any previous entries
        m_InlineFigs = New Dictionary(Of String, Figure)
        ' When an intro frame exists, its figures form the starting dictionary; otherwise the
        ' empty one above is used. Body-frame figures are then added into whichever dictionary
        ' m_InlineFigs holds.
        If M_IntroFrame IsNot Nothing Then
            m_InlineFigs = GatherFigsInObject(M_IntroFrame, m_Job, Nothing)
        End If
        For Each Fr As IDTextFrame In BodyFrames
            GatherFigsInObject(Fr, m_Job, m_InlineFigs)
        Next
    End Sub

    ''' <summary>
    ''' Matches on the label of each image recorded in m_FigImages by PlaceImage. Callers pass "fig"
    ''' &amp; LinkID.
    ''' </summary>
    Private Function ImageExistsOnPage(name As String) As Boolean
        ' Only images placed through PlaceImage on this object are in the list, so an image with
        ' the same label elsewhere in the document is not matched here.
        Return m_FigImages.Exists(Function(x) x.label = name)
    End Function

    ''' <summary>
    ''' Returns True once every figure was handled or skipped, and False when placing fails or the
    ''' user declines a move. When an image was deleted from another page and re-added here, it
    ''' returns that InDesign.Page so the caller can lay it out again. doNotValidatePics is set True
    ''' when a misplaced image is accepted as it stands. Missing files are reported, or only logged
    ''' under IgnoreProblems, and the loop continues.
    ''' </summary>
    Private Function InsertFigures(ByRef doNotValidatePics As Boolean) As Object
        Dim myFig As Figure
        Dim caption As String = ""
        Dim locFixesOtherIssue, tagIsOnThisPage As Boolean
        Dim newPage As InDesign.Page = Nothing

        For Each kvp As KeyValuePair(Of String, Figure) In m_InlineFigs
            CheckCancel()
            myFig = kvp.Value
            If IsNothing(myFig.FilePath) Then
                If IgnoreProblems Then
                    RecordIgnoredProblem(m_IdDoc.Name, m_Pg,
                            Localizer.Str("Missing illustration file: ") & myFig.ParatextFileName, False, "")
                Else
                    Dim msg As String = String.Format(Localizer.Str("The figure file ""{0}"" on page ""{1}"" is missing."), myFig.ParatextFileName, m_Pg.Name)
                    Dim stbkmsg As String = String.Format("The figure file ""{0}"" on page ""{1}"" is missing.", myFig.ParatextFileName, m_Pg.Name)
                    TestableMessageBox(stbkmsg, msg, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                '==========================
                '1) If the tag's picture   |
                '   is missing, present the|
                '   user with choices.     |
                If InOverflow(myFig.FigTextObject.InsertionPoints.IDFirst()) Then
                    tagIsOnThisPage = False
                Else
                    tagIsOnThisPage = (IDUtilities.MyParentPage(myFig.FigTextObject.InsertionPoints.FirstItem).Name = m_Pg.Name)
                End If
                If tagIsOnThisPage Then
                    ' Already placed during this page's run, so there is nothing to do.
                    If ImageExistsOnPage("fig" & myFig.LinkID) Then GoTo nextPic
                    Dim imgVar As Object = ImageInDocument("fig" & myFig.LinkID)
                    If imgVar IsNot Nothing Then
                        '==========================
                        '2) If the tag's picture   |
                        '   exists in the tagged   |
                        '   page but has been      |
                        '   moved, tell user and   |
                        '   present move choices.  |
                        Dim wasHere As Object = imgVar.Parent
                        ' The image's frame is expected to sit inside a group made by AddFigure. A
                        ' frame outside any group is offered for deletion, and every outcome of
                        ' that question throws, so past this block grp is always set.
                        Dim grp As Group = TryCast(wasHere.Parent, Group)
                        If IsNothing(grp) Then
                            Dim delBtnAns As DialogResult
                            Dim curPage As InDesign.Page = IDUtilities.MyParentPage(wasHere)
                            Dim msg, stbkmsg As String
                            If IsNothing(curPage) Then
                                msg = String.Format(Localizer.Str("The tagging is wrong for illustration ""{0}"". It is currently on the pasteboard. Would you like Publishing Assistant to delete it?"), myFig.FigText)
                                stbkmsg = String.Format("The tagging is wrong for illustration ""{0}"". It is currently on the pasteboard. Would you like Publishing Assistant to delete it?", myFig.FigText)
                            Else
                                msg = String.Format(Localizer.Str("The tagging is wrong for illustration ""{0}"". It is currently on page ""{1}"". Would you like Publishing Assistant to delete it?"), myFig.FigText, curPage.Name)
                                stbkmsg = String.Format("The tagging is wrong for illustration ""{0}"". It is currently on page ""{1}"". Would you like Publishing Assistant to delete it?", myFig.FigText, curPage.Name)
                            End If
                            delBtnAns = TestableMessageBox(stbkmsg, msg, Localizer.Str("Illustration Problem"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            If delBtnAns = DialogResult.Yes Then
                                Dim rect As InDesign.Rectangle = TryCast(wasHere, InDesign.Rectangle)
                                Dim poly As Polygon = TryCast(wasHere, Polygon)
                                If Not IsNothing(rect) Then
                                    rect.Delete()
                                    stbkmsg = Localizer.Str("Try inserting illustrations again.")
                                    Throw New InvalidPADataException("Try inserting illustrations again.", stbkmsg)
                                ElseIf Not IsNothing(poly) Then
                                    poly.Delete()
                                    stbkmsg = Localizer.Str("Try inserting illustrations again.")
                                    Throw New InvalidPADataException("Try inserting illustrations again.", stbkmsg)
                                Else   'This object is not a Rectangle or Polygon
                                    stbkmsg = Localizer.Str("This illustration is not a standard Publishing Assistant illustration, but it may be okay. If not, you should manually delete it.")
                                    Throw New InvalidPADataException("This illustration is not a standard Publishing Assistant illustration, but it may be okay. If not, you should manually delete it.", stbkmsg)
                                End If
                            Else
                                stbkmsg = Localizer.Str("You should fix the problem with this illustration and then try inserting illustrations again.")
                                Throw New InvalidPADataException("You should fix the problem with this illustration and then try inserting illustrations again.", stbkmsg)
                            End If
                        End If
                        ' An "ok" label marks a placement the user accepted earlier.
                        If wasHere.Label = "ok" Then GoTo nextPic
                        '==========================
                        '3) If the tag's picture   |
                        '   exists in the tagged   |
                        '   page but has been      |
                        '   moved to another tagged|
                        '   page, tell user and let|
                        '   user clean-up its mess.|
                        Dim movedMsg, movedStbkMsg As String
                        If IsNothing(IDUtilities.MyParentPage(grp)) Then
                            movedMsg = String.Format(Localizer.Str("Page ""{0}"" has a tag for illustration file ""{1}"" whose caption says ""{2}"". This illustration is currently located on the pasteboard. Is this OK?"), m_Pg.Name, myFig.ParatextFileName, myFig.Caption & " (" & myFig.Reference & ")") & vbCrLf & vbCrLf &
                                String.Format(Localizer.Str("Click ""Yes"" if this is correct. Click ""No"" to move it to page ""{0}"". Click ""Cancel"" to stop and correct this yourself."), m_Pg.Name)
                            movedStbkMsg = String.Format("Page ""{0}"" has a tag for illustration file ""{1}"" whose caption says ""{2}"". This illustration is currently located on the pasteboard. Is this OK?", m_Pg.Name, myFig.ParatextFileName, myFig.Caption & " (" & myFig.Reference & ")") & vbCrLf & vbCrLf &
                                String.Format("Click ""Yes"" if this is correct. Click ""No"" to move it to page ""{0}"". Click ""Cancel"" to stop and correct this yourself.", m_Pg.Name)
                        Else
                            movedMsg = String.Format(Localizer.Str("Page ""{0}"" has a tag for illustration file ""{1}"" whose caption says ""{2}"". This illustration is currently located on page ""{3}"". Is this OK?"), m_Pg.Name, myFig.ParatextFileName, myFig.Caption & " (" & myFig.Reference & ")", IDUtilities.MyParentPage(grp).Name) & vbCrLf & vbCrLf &
                                String.Format(Localizer.Str("Click ""Yes"" if this is correct. Click ""No"" to move it to page ""{0}"". Click ""Cancel"" to stop and correct this yourself."), m_Pg.Name)
                            movedStbkMsg = String.Format("Page ""{0}"" has a tag for illustration file ""{1}"" whose caption says ""{2}"". This illustration is currently located on page ""{3}"". Is this OK?", m_Pg.Name, myFig.ParatextFileName, myFig.Caption & " (" & myFig.Reference & ")", IDUtilities.MyParentPage(grp).Name) & vbCrLf & vbCrLf &
                                String.Format("Click ""Yes"" if this is correct. Click ""No"" to move it to page ""{0}"". Click ""Cancel"" to stop and correct this yourself.", m_Pg.Name)
                        End If
                        ' Under IgnoreProblems the problem is logged and the image is left where
                        ' it is, without asking.
                        If IgnoreProblems Then
                            RecordIgnoredProblem(m_IdDoc.Name, m_Pg, movedMsg, False, "")
                        End If
                        caption = Localizer.Str("Illustration may be wrongly placed!")
                        If IgnoreProblems OrElse AskUserAboutFigure(movedMsg, movedStbkMsg, caption, locFixesOtherIssue, True) Then
                            ' Sets the "ok" label that the earlier check reads, here on the
                            ' group's first rectangle, so later runs can skip this image.
                            If locFixesOtherIssue Then
                                grp.Rectangles.FirstItem.label = "ok"
                            End If
                            doNotValidatePics = True
                            GoTo nextPic
                        Else
                            CheckCancel()
                            Dim curPage As InDesign.Page = IDUtilities.MyParentPage(grp)
                            Dim pg As String
                            If IsNothing(curPage) Then
                                pg = Localizer.Str("the pasteboard")
                            Else
                                pg = String.Format(Localizer.Str("page {0}"), curPage.Name)
                            End If
                            ' Answering Yes moves the figure: the old group is deleted and
                            ' AddFigure places a fresh copy on this page.
                            If MsgBox(String.Format(Localizer.Str("Ok to delete image on {0} and reinsert it on page {1}? "), pg, m_Pg.Name), MsgBoxStyle.YesNo Or IIf(UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0)) = MsgBoxResult.Yes Then
                                ' PageValue compares page positions. Removing an image from an
                                ' earlier page can reflow text onto this one, so a second
                                ' confirmation is required.
                                If IsNothing(curPage) = False AndAlso PageValue(curPage) < PageValue(m_Pg) Then
                                    Dim msg As String = String.Format(Localizer.Str("WARNING! Removing the image from {0} may reflow your text causing notes on that page to be incomplete and possibly even causing the \fig tag to move off of the current page. Are you sure you want to delete this image?"), pg)
                                    If MsgBox(msg, MsgBoxStyle.YesNo Or IIf(UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0)) = MsgBoxResult.No Then Return False
                                End If
                                ' Stays Nothing when the image was on the pasteboard; in that case
                                ' the loop simply continues after AddFigure.
                                newPage = curPage
                                grp.Delete()
                            Else
                                Return False
                            End If
                        End If    'Yes/No question: "Is the tag OK?"
                    End If
                    ' Reached both for figures never placed and for ones just deleted from
                    ' elsewhere.
                    If Not AddFigure(myFig) Then Return False
                    If newPage IsNot Nothing Then
                        Return newPage    'We should redo this page because of figures having moved.
                    End If
                End If
            End If    'else for if the image file isn't missing.
nextPic:
        Next
        Return True
    End Function
    ''' <summary>
    ''' Places the picture and caption for one figure, groups them on the page and stores the
    ''' picture's size in the group label. Returns False after telling the user in three cases:
    ''' placement fails, the frame's top lands below the bottom of the first body frame, or the
    ''' caption cannot be made. Only in the caption case is the placed frame deleted.
    ''' </summary>
    Private Function AddFigure(f As Figure) As Boolean
        Dim pageObj, img, cap As Object
        Dim placedImage As Object = Nothing
        Dim geom() As Object
        img = PlaceImage(f, placedImage)
        If img Is Nothing Then
            MsgBox(String.Format(Localizer.Str("Problem placing image file: {0}."), f.FilePath),
                          MsgBoxStyle.Critical)
            Return False
        ElseIf img.geometricbounds(0) > BodyFrames.First.GeometricBounds(2) Then
            Dim locIllustrationId As String
            ' Newer scripting versions carry the "fig" name set in PlaceImage; older ones fall
            ' back to the label.
            If CInt(IDScriptVersion) > 3 Then
                locIllustrationId = img.Name
            Else
                locIllustrationId = img.Label
            End If
            Dim stbkmsg As String = String.Format("Page {0} does not have room to place this image: ""{1}"". You may want to delete it and then use the story editor to push its ""fig"" style text to the next page.", m_Pg.Name, locIllustrationId)
            Dim msg As String = String.Format(Localizer.Str("Page {0} does not have room to place this image: ""{1}"". You may want to delete it and then use the story editor to push its ""fig"" style text to the next page."), m_Pg.Name, locIllustrationId)
            TestableMessageBox(stbkmsg, msg, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        cap = PlaceCaption(f, img)
        If cap Is Nothing Then
            MsgBox(String.Format(Localizer.Str("Problem placing caption for image file {0}."), f.ParatextFileName),
                   MsgBoxStyle.Critical)
            img.Delete()
            Return False
        Else
            pageObj = m_Pg
            ' The group holds the image frame and the caption's text frame, so they move and wrap
            ' text as one unit.
            Dim ImgGroup As Group = pageObj.Groups.Add(New Object() {img, cap.GetBackingTextFrame})
            ' These are the bounds of the placed graphic itself, not its frame, which PlaceImage
            ' made taller by the image-to-caption space.
            geom = placedImage.geometricbounds
            SetImageGroupStyle(ImgGroup, "ImageGroup", m_IdDoc)
            WaitForPageToSettle()
            ' Snapping to the baseline grid is skipped when vertical justification is on.
            If m_DocPrefs.VerticalJustify = False Then
                SetFrameBottomToClosestBaselineGrid(ImgGroup, m_Pg, False, False, True, m_DocPrefs)
            End If
            WaitForPageToSettle()
            IDUtilities.MySetTextWrapType(ImgGroup, "idBoundingBoxTextWrap")
            ' The label format is width|height|Percentage|100|100|True, with sizes from the placed
            ' graphic converted from points to millimetres. For bounds (36, 36, 136, 196), the
            ' width is 160 pt, about 56.4 mm, and the height is 100 pt, about 35.3 mm.
            ImgGroup.Label = ConvertUnits(geom(3) - geom(1), MeasuringUnits.MuPoints,
                MeasuringUnits.MuMillimeters, 1, m_IdDoc).ToString &
                           "|" & ConvertUnits(geom(2) - geom(0), MeasuringUnits.MuPoints,
                MeasuringUnits.MuMillimeters, 2, m_IdDoc).ToString & "|Percentage|100|100|True"
            WaitForPageToSettle()
            Return True
        End If
    End Function
    ''' <summary>
    ''' Creates a frame at the top of the free space inside the page margins, places f's file in it
    ''' and shrinks the frame to the content. Returns the frame, and through image the placed
    ''' graphic, which is also added to m_FigImages. Returns Nothing when there is no file path or
    ''' the file cannot be found.
    ''' </summary>
    Private Function PlaceImage(f As Figure, ByRef image As Object) As InDesign.Rectangle
        Dim fwgeo As Double
        Dim frame As IDTextFrame
        Dim geom() As Double
        Dim origGeo As Object
        Dim maxFigWidth, vertOffset As Double
        Dim imageRect As InDesign.Rectangle
        Dim locPlaceResult As Object = Nothing
        If IsNothing(f.FilePath) Then Return Nothing
        imageRect = m_Pg.Rectangles.Add(, idLocationOptions.idUnknown)
        geom = imageRect.IDGeometricBounds()
        geom(0) = m_Pg.MarginPreferences.Top
        ' Pushes the top below each image already placed on this page, plus the bottom part of its
        ' group's text-wrap offset, so figures stack downward. With a 36 pt top margin and an
        ' earlier group ending at 200 pt with a 12 pt bottom offset, the top becomes 212 pt.
        For Each i As Object In m_FigImages
            ' Each recorded image sits in a frame whose parent is the group built by AddFigure.
            Dim anchoredRect As Group = i.Parent.Parent
            vertOffset = IDUtilities.MyTextWrapOffset(anchoredRect.TextWrapPreferences.TextWrapOffset)(2)
            If geom(0) <= anchoredRect.GeometricBounds(2) + vertOffset Then
                geom(0) = anchoredRect.GeometricBounds(2) + vertOffset
            End If
        Next
        ' A temporary height of one pica (12 pt) until the width is known.
        geom(2) = geom(0) + ConvertUnits(1, MeasuringUnits.MuPicas, MeasuringUnits.MuPoints, 2, m_CommonDoc.IdDoc)
        AdjustGbLeftRightMargins(m_Pg, geom, m_DocPrefs.RTL)
        ' A "col" figure is limited to the column width of the frame holding its tag, halved when
        ' the page has one column. Any other size spans the page width between the margins.
        If f.Size = "col" Then
            frame = IDUtilities.MyParentTextFrame(f.FigTextObject)
            maxFigWidth = frame.TextFramePreferences.TextColumnFixedWidth
            If m_DocPrefs.NumberOfColumns = 1 Then maxFigWidth /= 2
        Else
            ' Bounds(1) minus Bounds(3) is left minus right, which is negative on a normal page,
            ' hence the sign flip. A 612 pt wide page with 36 pt margins gives 540 pt.
            maxFigWidth = m_Pg.Bounds(1) - m_Pg.Bounds(3)
            If maxFigWidth < 0 Then maxFigWidth *= -1
            maxFigWidth = maxFigWidth - m_Pg.MarginPreferences.Left -
                    m_Pg.MarginPreferences.Right
        End If
        geom(3) = geom(1) + maxFigWidth
        geom(2) = geom(0) + maxFigWidth  'Attempt to make the bottom the same arc as the width.
        imageRect.GeometricBounds = geom
        'setting imageRect.Label = f.linkID (etc.) leads to crashes.  Instead, use ApplyObjectStyleToObject.
        imageRect.Label = ""
        If CInt(IDScriptVersion) > 3 Then imageRect.Name = "fig" & f.LinkID
        ApplyObjectStyleToObject(m_IdDoc, imageRect, "ImageRectangle", False, False, False)
        ' For PDF files, the application-wide PDF crop option is set before placing, and it stays
        ' changed afterwards.
        If LCase(Right(f.ParatextFileName, 3)) = "pdf" Then
            If IDApp.PDFPlacePreferences.PDFCrop <> idPDFCrop.idCropPDF Then
                IDApp.PDFPlacePreferences.PDFCrop = idPDFCrop.idCropPDF
            End If
        End If
        Try
            locPlaceResult = MyRectanglePlace(imageRect, f.FilePath)
        Catch ex As System.Runtime.InteropServices.COMException
            ' Error code 2 is treated as a missing file: the empty frame is removed and Nothing is
            ' returned, which AddFigure then reports. Any other COM error propagates.
            If ex.ErrorCode = 2 Then  'Don't throw an exception (or error report) if we tried to place a non-existent file.  That's just annoying.
                imageRect.Delete()
                Return Nothing
            Else  'Any other COMException is worth reporting.
                Throw
            End If
        End Try
        ' Both a keyed label and the plain label get "fig" & LinkID; ImageExistsOnPage matches on
        ' the plain label.
        If TypeOf locPlaceResult Is InDesign.Image Then
            CType(locPlaceResult, InDesign.Image).InsertLabel("fig" & f.LinkID, "fig" & f.LinkID)
        Else
            locPlaceResult.InsertLabel("fig" & f.LinkID, "fig" & f.LinkID)
        End If
        locPlaceResult.label = "fig" & f.LinkID
        locPlaceResult.GeometricBounds = imageRect.GeometricBounds
        ' Copying the horizontal scale keeps the picture's aspect ratio.
        locPlaceResult.VerticalScale = locPlaceResult.HorizontalScale
        IDUtilities.MySetTextWrapType(locPlaceResult, "idBoundingBoxTextWrap")
        MakeSurePicFitsOnPage(locPlaceResult, f)
        ' Saves the top and left before fitting, since fitting the frame to its content can move
        ' them.
        origGeo = imageRect.GeometricBounds
        imageRect.Fit(idFitOptions.idFrameToContent)
        imageRect.Move(m_Pg) 'this is all that is needed to keep the text size of a px adjusted text from line jumping.
        geom = imageRect.IDGeometricBounds()
        Dim imageToCaptionSpace As Double = m_DocPrefs.ImageToCaptionSpace
        ' The frame is rebuilt at its original top-left with the fitted width and the fitted
        ' height plus the image-to-caption space. The graphic gets the same bounds without that
        ' space, leaving a gap at the frame's bottom for the caption. With an original top-left of
        ' (36, 36), fitted bounds (50, 40, 150, 200) and a 6 pt space, the frame becomes (36, 36,
        ' 142, 196) and the graphic (36, 36, 136, 196).
        geom(2) = origGeo(0) + (geom(2) - geom(0)) + imageToCaptionSpace
        geom(0) = origGeo(0)
        fwgeo = geom(3) - geom(1)

        geom(1) = origGeo(1)
        geom(3) = geom(1) + fwgeo
        imageRect.GeometricBounds = geom
        geom(2) -= imageToCaptionSpace
        locPlaceResult.GeometricBounds = geom
        ApplyObjectStyleToObject(m_IdDoc, locPlaceResult, "Image", False, False, False)
        ' Recording the image here makes later calls stack below it and lets ImageExistsOnPage
        ' find it.
        m_FigImages.Add(locPlaceResult)
        image = locPlaceResult
        Return imageRect
    End Function
End Class
End Namespace
