Imports System.Text.RegularExpressions
Imports InDesign
Imports NetLoc
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Styles
Imports PublishingAssistant.UI
Imports PublishingAssistant.StringFlags
Imports PublishingAssistant.DocumentLocations
Imports ScrVers = SIL.Scripture.ScrVers
Imports PublishingAssistant.Utilities
Imports PublishingAssistant.Utilities.IDUtilities

Namespace PublishingAssistant
Partial Public Class ClsDGPage
  Inherits ClsPageBase

  ''' <summary>
  ''' Returns the column whose last verse on the page comes earlier, measured in the primary
  ''' versification; a tie returns the primary column.
  ''' </summary>
  Private Function ColEndingWithLowestRef() As DGCols
    ' In a dual language layout, it is possible for an extra portion of the verse at the bottom of the page in one language to be moved to
    ' the other language, so long as it is the bottom portion of the verse. So, that is what has to be the case.

    Dim lastPrimVP As DGVersePoint = Nothing, lastSecVP As DGVersePoint = Nothing
    ' Both verse point lists must be filled before their last entries are read below.
    GatherVersePointsOnPage()
    If m_VersePoints_Primary.Any Then lastPrimVP = m_VersePoints_Primary.Last
    If m_VersePoints_Secondary.Any Then lastSecVP = m_VersePoints_Secondary.Last
    ' Add any verse point found in previous created and/or linked frames within this chapter.
    If lastPrimVP Is Nothing Then FindLastVerseOnPreviousPages(m_BodyFrame_Primary, lastPrimVP, "hiddenChapter", m_ScrPrimary.Settings.Versification, m_ScrSecondary.Settings.Versification)
    If lastSecVP Is Nothing Then FindLastVerseOnPreviousPages(m_BodyFrame_Secondary, lastSecVP, "hiddenChapter_Diglot", m_ScrSecondary.Settings.Versification, m_ScrPrimary.Settings.Versification)

    ' If neither column has a verse point on this or earlier pages, the primary column is
    ' returned; the secondary column is returned only when just the primary is missing.
    If lastPrimVP Is Nothing OrElse lastSecVP Is Nothing Then
      If lastPrimVP Is Nothing AndAlso Not lastSecVP Is Nothing Then
        Return DGCols.DGSecondary
      Else
        Return DGCols.DGPrimary
      End If
    End If
    ' It is no longer possible to compare based upon the charter anchor paragraph, because verses from the next chapter will often be on the page.
    ' However, the ChapterInOtherColVersification should work across chapter changes, once we get rid of the hidden chapter that used to be placed at the start of each chapter.
    ' In theory this problem should not occur in any verse that has an empty string for the hidden verse text, because those verses were part of the chapter specified in the first place.
    ' However, this is not implemented because PA6.0 currently always puts a hidden verse at the start of each verse.
    ' With these provisions, the chapterInOtherColVersification numbers always match one or the other of these chapter and verse numbers.
    If lastPrimVP.Chapter <> lastSecVP.ChapterInOtherColVersification Then
      ' The secondary chapter is converted to the primary versification, so a higher primary
      ' chapter means the secondary column ends earlier.
      If lastPrimVP.Chapter > lastSecVP.ChapterInOtherColVersification Then
        Return DGCols.DGSecondary
      Else
        Return DGCols.DGPrimary
      End If
    ElseIf lastPrimVP.LastVerse <> lastSecVP.LastVerseInOtherColVersification Then
      If lastPrimVP.LastVerse > lastSecVP.LastVerseInOtherColVersification Then
        Return DGCols.DGSecondary
      Else
        Return DGCols.DGPrimary
      End If
    Else
      Return DGCols.DGPrimary
    End If
  End Function

  ''' <summary>
  ''' Walks back through threaded frames until one holds verse points. If it reaches the document's
  ''' first page first, vpt is left unchanged, and may still be Nothing.
  ''' </summary>
  Private Sub FindLastVerseOnPreviousPages(tf As IDTextFrame, ByRef vpt As DGVersePoint, hiddenChapStyleName As String, curVrs As ScrVers, othVrs As ScrVers)
    Dim tfPrev As IDTextFrame = tf
    Do
      ' Pages are matched by name, not by object.
      If IDUtilities.MyParentPage(tfPrev).Name = m_IdDoc.Pages.FirstItem.Name Then Exit Sub
      Dim tfCurr As IDTextFrame = tfPrev.IDPreviousTextFrame(True)
      ' Any page but the first must have a body frame threaded from a previous page, or this
      ' throws.
      If Not tfCurr.IsValid Then
        Dim message = String.Format("There is a body frame on page {0} which is not threaded to a frame on a previous page.", tfPrev.ParentPage.Name)
        Dim localizedMessage = String.Format(Localizer.Str("There is a body frame on page {0} which is not threaded to a frame on a previous page."), tfPrev.ParentPage.Name)
        Throw New InvalidPADataException(message, localizedMessage)
      End If
      tfPrev = tfCurr
      Dim vpcur As List(Of DGVersePoint) = GatherVersePointsInFrame(tfPrev, hiddenChapStyleName, curVrs, othVrs)
      If vpcur.Any Then
        vpt = vpcur.Last
        Exit Do
      End If
    Loop
  End Sub

  Private Function CreateDGGutterRule(pg As Page, iddoc As Document) As GraphicLine
    'document is single column, but will be transformed when imported into the composition if necessary.
    'from the top of the page to the lowest bottom of the two text frames
    Dim top As Double = -1.0, bottomSec As Double, topPrim As Double
    Dim rule As GraphicLine = Nothing
    If top < 0 Then top = pg.MarginPreferences.Top
    ' only draw gutterRule if the object exist and the flag 'ColumnGutterRule' is set to true
    If m_DocPrefs_Primary.ColumnGutterRule Then
      rule = pg.GraphicLines.Add(Type.Missing, idLocationOptions.idUnknown, Type.Missing)
      Dim ruleBounds As Double() = Module1.DoubleArray(rule.GeometricBounds)
      ruleBounds(0) = top
      Dim primBaseline As Double = 0.0
      ' When the note frame has text, the rule ends at its last line. Otherwise it ends at the
      ' body's last visible line, or at 0 if there is none.
      If m_NoteFrame_Primary.IDContents().Trim = "" Then
        If m_BodyFrame_Primary.Lines.Count > 0 AndAlso LineIsVisible(m_BodyFrame_Primary.Lines.LastItem) Then
          primBaseline = GetBaseline(m_BodyFrame_Primary.Lines.LastItem)
        End If
      Else
        primBaseline = GetBaseline(m_NoteFrame_Primary.Lines.LastItem)
      End If
      Dim secBaseline As Double = 0.0
      If m_NoteFrame_Secondary.IDContents().Trim = "" Then
        If m_BodyFrame_Secondary.Lines.Count > 0 AndAlso LineIsVisible(m_BodyFrame_Secondary.Lines.LastItem) Then
          secBaseline = GetBaseline(m_BodyFrame_Secondary.Lines.LastItem)
        End If
      Else
        secBaseline = GetBaseline(m_NoteFrame_Secondary.Lines.LastItem)
      End If
      ' Geometric bounds are [top, left, bottom, right] with y growing downward, so the larger
      ' baseline is the lower column.
      ruleBounds(2) = IIf(primBaseline >= secBaseline, primBaseline, secBaseline)
      AdjustGbLeftRightMargins(pg, ruleBounds, m_DocPrefs_Primary.RTL)
      ' Next, adjust the positions based on the settings.
      If pg.Side = idPageSideOptions.idLeftHand OrElse m_DocPrefs_Primary.DiglotColumnLayout = DiglotColumnLayouts.PrimaryTextInLeftColumn Then
        topPrim = CDbl(m_BodyFrame_Primary.GeometricBounds(3))
        bottomSec = CDbl(m_BodyFrame_Secondary.GeometricBounds(1))
      Else
        topPrim = CDbl(m_BodyFrame_Secondary.GeometricBounds(3))
        bottomSec = CDbl(m_BodyFrame_Primary.GeometricBounds(1))
      End If
      ruleBounds(0) = ruleBounds(0) + m_DocPrefs_Primary.ColumnGutterRuleTopOffset
      ruleBounds(2) = ruleBounds(2) + m_DocPrefs_Primary.ColumnGutterRuleBottomOffset
      ' The rule sits mid-gap: edges at 200 and 212 give x = 206.
      ruleBounds(1) = topPrim + (bottomSec - topPrim) / 2
      ' Equal left and right make the line vertical.
      ruleBounds(3) = ruleBounds(1)
      rule.GeometricBounds = ruleBounds
      ' Stroke settings change the shared GutterRule style, so every object using it is affected.
      ' They are only set when the style was applied.
      If ApplyObjectStyleToObject(iddoc, rule, "GutterRule") Then
        iddoc.ObjectStyles("GutterRule").StrokeColor = iddoc.Swatches("Black")
        iddoc.ObjectStyles("GutterRule").StrokeWeight = 0.5
        iddoc.ObjectStyles("GutterRule").EnableStroke = True
      End If
      rule.Label = "gutter"
      ' Sent behind the text frames so it never covers text.
      rule.SendToBack()
    End If
    Return rule
  End Function

  Private Sub SetActiveBodyFrameBottom()
    Dim gb As Object = m_BodyFrame_Active.GeometricBounds
    Dim lastLine As Line = m_BodyFrame_Active.Lines.IDLast
    ' The bottom only ever moves up: to the note frame's top, or to the last line's baseline plus
    ' descent, whichever is higher.
    gb(2) = Math.Min(Math.Min(gb(2), m_NoteFrame_Active.GeometricBounds(0)), IDUtilities.GetBaseline(lastLine) + lastLine.Descent)
    m_BodyFrame_Active.GeometricBounds = gb
  End Sub

  Private Sub ResetBodyFrame(tf As IDTextFrame, Optional ignoreExtraSpaceParas As Boolean = False)
    ResetBodyFrameBottom(tf)
    If Not ignoreExtraSpaceParas Then RemoveDiglotExtraSpaceParagraphs(tf)
  End Sub

  Private Sub RemoveDiglotExtraSpaceParagraphs(tf As IDTextFrame)
    Dim i As Integer
    Dim foundSpaceParas As Boolean = False
    Dim gb As Object
    ' We start by sweeping the string within the frame backwards from the end to the start for space paragraphs, deleting
    ' all space paragraphs that are within the overflow text portion of the frame.  This ensures that the first space paragraph
    ' and the content paragraph it adjoins will remain on the page together, even if the space get deleted.
    For i = tf.Paragraphs.Count To 1 Step -1
      If tf.Paragraphs(i).AppliedParagraphStyle.Name = "DiglotExtraSpace" Then
        tf.Paragraphs(i).Delete()
        foundSpaceParas = True
      End If
    Next

    ' Next, if there are no space paragraphs inside the frame, it may be that the extra space at the end of the paragraph is
    ' so close to the bottom of the threaded frame that it was moved to the next frame. If so, we might need to remove it.
    If Not foundSpaceParas Then
      Dim lastPara As Paragraph = tf.Paragraphs.IDLast
      ' The next paragraph in the story is only checked when this frame does not end the story.
      If lastPara.Index <> tf.ParentStory.Paragraphs.IDLast.Index Then
        Dim NextPara As Paragraph = tf.ParentStory.Paragraphs.IDNext(lastPara)
        If NextPara.AppliedParagraphStyle.Name = "DiglotExtraSpace" Then
          NextPara.Delete()
          foundSpaceParas = True
        End If
      End If
    End If

    ' If any space paragraphs were found and deleted, it is hard to imagine how any new ones occurred by moving text past
    ' the bottom of the page.  But, to be safe, we will go back and see if there are any new ones, and if so, delete them, too.
    ' This will not go into an infinite loop (hopefully), because it is only called once to start with per page in the first place,
    ' and the alternative is that no space paragraphs are found, in which case it will not happen again.
    gb = m_BodyFrame_Primary.GeometricBounds
    ' Both body frames get their tops reset, whichever frame was passed in.
    gb(0) = m_Pg.MarginPreferences.Top
    m_BodyFrame_Primary.GeometricBounds = gb
    gb = m_BodyFrame_Secondary.GeometricBounds
    gb(0) = m_Pg.MarginPreferences.Top
    m_BodyFrame_Secondary.GeometricBounds = gb
    ' Repeats until a pass deletes nothing.
    If foundSpaceParas Then
      RemoveDiglotExtraSpaceParagraphs(tf)
    End If
  End Sub

  Private Sub ResetBodyFrameBottom(tf As IDTextFrame)
    Dim gb As Object = tf.GeometricBounds
    ' The reference bottom comes from the "body" frame on the first page of the applied master.
    Dim bodyFrame As IDTextFrame = IDUtilities.GetFrameByLabel("body", m_Pg.AppliedMaster.Pages.FirstItem)
    ' Bounds are only rewritten when they differ beyond the tolerance.
    If Not MathUtilities.PrettyDarnClose(gb(2), bodyFrame.GeometricBounds(2)) Then
      gb(2) = bodyFrame.GeometricBounds(2)
      tf.GeometricBounds = gb
    End If
  End Sub

  Private Sub ShortenFramesToLastLine()
    ShortenFrameToLastLine(m_BodyFrame_Primary)
    ShortenFrameToLastLine(m_BodyFrame_Secondary)
  End Sub

  Private Sub ShortenFrameToLastLine(tf As IDTextFrame)
    If tf.Lines.Count > 0 Then
      SetFrameBottom(tf, BLine(tf.Lines.LastItem) + tf.Lines.LastItem.descent)
    Else
      ' An empty frame collapses to just under the top margin; the 0.01 keeps its height above
      ' zero.
      SetFrameBottom(tf, m_Pg.Bounds(0) + m_Pg.MarginPreferences.Top + 0.01)
    End If
  End Sub

  Private Shared Sub SetFrameBottom(tf As IDTextFrame, bottom As Double)
    Dim gb As Object = tf.GeometricBounds
    gb(2) = bottom
    tf.GeometricBounds = gb
  End Sub

  Private Shared Sub SetFrameHeight(tf As IDTextFrame, height As Double)
    Dim gb As Object = tf.GeometricBounds
    gb(2) = gb(0) + height
    tf.GeometricBounds = gb
  End Sub

  ''' <summary>
  ''' A baseline of 0 is treated as overset text, and this throws instead of returning.
  ''' </summary>
  Private Function BLine(l As Object) As Double
    Dim b = IDUtilities.GetBaseline(l)
    If b = 0 Then
      Dim message = String.Format("There is overset text on page {0}.", m_Pg.Name)
      Dim localizedMessage = String.Format(Localizer.Str("There is overset text on page {0}."), m_Pg.Name)
      Throw New InvalidPADataException(message, localizedMessage)
    End If
    Return b
  End Function

  Private Function GutterPosition(rtl As Boolean) As Double
    Dim primGb As Double() = Module1.DoubleArray(m_BodyFrame_Primary.GeometricBounds)
    Dim secGb As Double() = Module1.DoubleArray(m_BodyFrame_Secondary.GeometricBounds)
    Return GutterPosition(rtl, primGb(1), primGb(3), secGb(1), secGb(3))
  End Function

  ''' <summary>
  ''' Gives the gutter centre's distance from the left edge of the left frame (LTR) or the right
  ''' edge of the right frame (RTL). Frames at 36–200 and 212–376 give 170 in both directions.
  ''' </summary>
  Protected Shared Function GutterPosition(rtl As Boolean, primaryLeft As Double, primaryRight As Double, secondaryLeft As Double, secondaryRight As Double) As Double
    If primaryLeft < secondaryLeft Then
      ' Primary in left column, secondary in right column:
      If rtl Then
        Return secondaryRight - (secondaryLeft + primaryRight) * 0.5
      Else
        Return (secondaryLeft + primaryRight) * 0.5 - primaryLeft
      End If
    Else
      ' Primary in right column, secondary in left column:
      If rtl Then
        Return primaryRight - (primaryLeft + secondaryRight) * 0.5
      Else
        Return (primaryLeft + secondaryRight) * 0.5 - secondaryLeft
      End If
    End If
  End Function

  ''' <summary>
  ''' Setup RH or LH header styles
  ''' </summary>
  Private Sub SetupLRHeaderStyles()
    If m_Pg.Side = idPageSideOptions.idLeftHand Then
      EnsureTabbedParagraphStyleExists("head LeftPg", m_IdDoc, "head")
      EnsureTabbedParagraphStyleExists("head LeftPg_Diglot", m_IdDoc, "head_Diglot")
    Else
      EnsureTabbedParagraphStyleExists("head RightPg", m_IdDoc, "head")
      EnsureTabbedParagraphStyleExists("head RightPg_Diglot", m_IdDoc, "head_Diglot")
    End If
  End Sub
  Private Sub SetupLRFooterStyles()
    If m_Pg.Side = idPageSideOptions.idLeftHand Then
      EnsureTabbedParagraphStyleExists("foot LeftPg", m_IdDoc, "foot")
      ' foot_Diglot is based on head_Diglot on both page sides.
      EnsureTabbedParagraphStyleExists("foot_Diglot", m_IdDoc, "head_Diglot")
      EnsureTabbedParagraphStyleExists("foot LeftPg_Diglot", m_IdDoc, "foot_Diglot")
    Else
      EnsureTabbedParagraphStyleExists("foot RightPg", m_IdDoc, "foot")
      EnsureTabbedParagraphStyleExists("foot_Diglot", m_IdDoc, "head_Diglot")
      EnsureTabbedParagraphStyleExists("foot RightPg_Diglot", m_IdDoc, "foot_Diglot")
    End If
  End Sub

  Private Sub SetupHeadFootRefCharStyles()
    EnsureCharacterStyleExists("headFootRefText", m_IdDoc, "head")
    EnsureCharacterStyleExists("headFootRefText_Diglot", m_IdDoc, "head_Diglot")
  End Sub

  ''' <summary>
  ''' An existing style is left untouched, so its tab stop is only set up when the style is created
  ''' here.
  ''' </summary>
  Private Sub EnsureTabbedParagraphStyleExists(styleName As String, idDoc As Document, sourceStyleName As String)
    ' Remember: any added paragraph style hasn't actually been defined until ParaHandler.ReadAllParagraphData has run.
    If ParaStyleExists(styleName, idDoc) Then Return
    EnsureParagraphStyleExists(styleName, idDoc, sourceStyleName)
    ' Next, if a tab stop for the gutter has not been added to the paragraphs, we will add it.
    Dim paraStyle As ParagraphStyle = idDoc.ParagraphStyles.IDItem(styleName)
    With paraStyle
      If .TabStops.Count = 0 Then
        .TabStops.Add()
      End If
      Dim pvm = m_IdDoc.ViewPreferences.HorizontalMeasurementUnits
      ' In TestMode, units are set to points while the tab is written and restored afterwards.
      ' Outside TestMode the current units stay as they are.
      If TestMode AndAlso pvm <> idMeasurementUnits.idPoints Then
        m_IdDoc.ViewPreferences.HorizontalMeasurementUnits = idMeasurementUnits.idPoints
      End If
      With CType(.TabStops(1), TabStop)
        If .Alignment <> idTabStopAlignment.idCenterAlign Then
          .Alignment = idTabStopAlignment.idCenterAlign
        End If
        ' Invariant culture with six decimals keeps '.' as the separator whatever the locale. The
        ' tolerance check avoids rewriting a position that already matches.
        Dim gutterPos As String = GutterPosition(paraStyle.ParagraphDirection = idParagraphDirectionOptions.idRightToLeftDirection).ToString("F6", Globalization.CultureInfo.InvariantCulture)
        If Not MathUtilities.PrettyDarnClose(ParseUtilities.ParseDouble(gutterPos), .Position) Then .Position = gutterPos
      End With
      If TestMode AndAlso pvm <> idMeasurementUnits.idPoints Then
        m_IdDoc.ViewPreferences.HorizontalMeasurementUnits = pvm
      End If
    End With
  End Sub

  Public Overrides Function ImageCaptionOverflows() As Boolean
    Return False
  End Function

End Class
End Namespace
