' Lays out the frames of a page definition on a scaled page preview and edits them with the mouse.
' The dialog copies page size and margins from the calling job form, scales the page to the fixed
' height of PanelPage, and draws each frame (except a hidden manual sidebar) as a picture box over
' the text area. Frame bounds are strings, either percentages or lengths relative to the text
' area; the convert functions turn them into pixels for drawing and, after a drag, back into
' strings in each bound's previous unit. Add, drag and delete push cloned snapshots for
' Ctrl+Z/Ctrl+Y. CallingForm must be set before Init, and OK validates, saves and writes the page
' fields back.
Imports System.IO
Imports Paratext.Data
Imports PublishingAssistant.Utilities

Namespace PublishingAssistant
Public Class FrmCustomPageLayout
  ''' <summary>
  ''' Source of the job's page size, margins and job paths; Init reads from it and SaveChanges
  ''' writes back to it, so it must be set through CallingForm before Init runs.
  ''' </summary>
  Private m_CallingJobSpecsForm As FrmJobSpecifications
  Private m_SBPageDef As SBPageDefinition
  ''' <summary>
  ''' Frames removed in this session, keyed by name. Undo points snapshot it together with FrameDefs
  ''' so that undo and redo restore both.
  ''' </summary>
  Private m_DeletedFrameDefs As New Dictionary(Of String, SBFrameProperties)
  ''' <summary>
  ''' Snapshots taken before each undoable edit, newest last. Undo pops the last entry, and Redo
  ''' pushes onto it again.
  ''' </summary>
  Private ReadOnly m_UndoStack As New List(Of ClsUndoPoint)
  ''' <summary>
  ''' Snapshots taken by Undo, newest last. AddUndoPoint replaces this list with an empty one, so
  ''' any new edit discards the redo history.
  ''' </summary>
  Private m_RedoStack As New List(Of ClsUndoPoint)
  ''' <summary>
  ''' True while a left-button drag is in progress. While it is set, MyFrameMouseMove keeps the move
  ''' type it chose at the start of the drag instead of re-testing edges on every move.
  ''' </summary>
  Private m_MovingObject As Boolean = False
  Private m_MoveType As MoveTypes
  ''' <summary>
  ''' Name of the frame that MoveAll last handled. It is blank between drags, and MoveAll only
  ''' applies deltas when it matches the frame being moved.
  ''' </summary>
  Private m_SenderName As String = ""
  ''' <summary>
  ''' Panel-relative mouse position at the last applied MoveAll step. (0,0), which is also the value
  ''' after MouseUp assigns Nothing, means that no start point has been recorded yet.
  ''' </summary>
  Private m_LastMousePosition As Point
  ''' <summary>
  ''' Pixels per millimetre for the preview, set by ShowPage as panel height divided by page height.
  ''' For example, 500 px / 250 mm gives 2.
  ''' </summary>
  Private m_ConversionFactor As Double

  ''' <summary>
  ''' Pixel size of the text area panel, refreshed by DrawFrames. These values are the scale used
  ''' for percent-to-pixel conversion in both directions.
  ''' </summary>
  Protected m_PageTextAreaWidthInPixels As Integer
  Protected m_PageTextAreaHeightInPixels As Integer

  ''' <summary>
  ''' Pixel offset of the text area inside PanelPage, set by ShowPage. Frame positions are stored
  ''' relative to the text area, so this offset is added when drawing and subtracted when converting
  ''' back.
  ''' </summary>
  Protected m_PageTextAreaTopInPixels As Integer
  Protected m_PageTextAreaLeftInPixels As Integer

  ''' <summary>
  ''' Text area size in millimetres (page minus the two margins), refreshed by DrawFrames. It is the
  ''' base that lets length-based bounds be expressed as a fraction of the text area.
  ''' </summary>
  Protected m_PageTextAreaHeightInMMs As Double
  Protected m_PageTextAreaWidthInMMs As Double

  ''' <summary>
  ''' The edge or whole-frame move chosen by the mouse hit test. MoveNone means that a left-button
  ''' drag does nothing.
  ''' </summary>
  Private Enum MoveTypes
    MoveNone
    MoveTop
    MoveLeft
    MoveBottom
    MoveRight
    MoveAll
  End Enum
  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    ' NetLoc overrides the caption if the control as entered in the Extensions tab,
    '   so this must come *after* the InitializeComponent call.
    NetLoc.ParatextLocalizer.Ctrl(Me)
    ' The localizer runs before this, so the icon is applied after any localized control settings.
    Icon = PaIcon
  End Sub
  Public WriteOnly Property CallingForm() As FrmJobSpecifications
    Set(ByVal value As FrmJobSpecifications)
      m_CallingJobSpecsForm = value
    End Set
  End Property

  ''' <summary>
  ''' Sets up the dialog from a page definition. CallingForm must already be set, because the page
  ''' fields are copied from it here.
  ''' </summary>
  Public Sub Init(sbPageDef As SBPageDefinition)
    m_SBPageDef = sbPageDef
    ' Runs before the checkboxes are set, so the controls are enabled according to the values that
    ' were already on the form.
    EnableDisableControls()
    SetLabelsTagData()
    ppPageWidth.Text = m_CallingJobSpecsForm.ppPageWidth.Text
    ppPageHeight.Text = m_CallingJobSpecsForm.ppPageHeight.Text
    ppMarginTop.Text = m_CallingJobSpecsForm.ppMarginTop.Text
    ppMarginBottom.Text = m_CallingJobSpecsForm.ppMarginBottom.Text
    ppMarginInside.Text = m_CallingJobSpecsForm.ppMarginInside.Text
    ppMarginOutside.Text = m_CallingJobSpecsForm.ppMarginOutside.Text
    ' The page fields are copied first because, if the checked state changes here,
    ' CheckBoxManualSidebars_CheckedChanged runs right away and calls ShowPage, which reads those
    ' fields.
    CheckBoxMirrorPages.Checked = m_SBPageDef.MirroredPages
    CheckBoxManualSidebars.Checked = m_SBPageDef.ManualSideBars
    UpdateFrameList(sbPageDef.FrameDefs)
    ' ShowPage sizes the preview and draws the frames; this relies on the frame list and page
    ' fields already being filled.
    ShowPage()
    CheckEnableDeleteRenameFrameButtons()
  End Sub

  Private Sub EnableDisableControls()
    ' Manual sidebars can only be switched on for a complex layout, and the sidebar edit button
    ' only works while they are on.
    CheckBoxManualSidebars.Enabled = m_SBPageDef.ComplexLayout
    ButtonEditSbarFrame.Enabled = CheckBoxManualSidebars.Checked
  End Sub

  Private Sub ShowPage()
    ' Half of the difference between the outer width and the client width is the border thickness
    ' of one side. It is used below to size the form around its contents.
    Dim frameSpace As Integer = CInt((Me.Width - ClientSize.Width) / 2)
    Dim captionHeight As Integer = Me.Height - ClientSize.Height - (2 * frameSpace)
    Dim pageHeightInMMs As Double = UnitUtilities.ConvertStringValueToUnits(ppPageHeight.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
    Dim pageWidthInMMs As Double = UnitUtilities.ConvertStringValueToUnits(ppPageWidth.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)

    ' A zero page dimension would make the conversion factor infinite or cause a division by zero.
    ' The dialog reports the problem and closes on the next timer tick instead of closing inside
    ' this call.
    If pageHeightInMMs = 0 OrElse pageWidthInMMs = 0 Then
      MsgBox(NetLoc.Localizer.Str("This job's page size values are invalid. Please correct and try again.", "", "", ""))
      TimerClose.Enabled = True
      Exit Sub
    End If

    ' The panel height is fixed and the width follows it. For example, a 500 px panel and a 250 x
    ' 180 mm page give a factor of 2 and a width of 360 px.
    m_ConversionFactor = (PanelPage.Height) / pageHeightInMMs
    ' lock the width based on the height passed in
    PanelPage.Width = CInt(pageWidthInMMs * m_ConversionFactor)
    ' Widens the form so that the page preview, the frame list and 60 px of padding fit. The
    ' height fits the form down to the OK button, including caption and borders.
    Me.Width = PanelPage.Location.X + PanelPage.Width + ListBoxFrames.Width + 60
    Me.Height = cmdOK.Top + cmdOK.Height + captionHeight + (frameSpace * 2) + 5

    LabelPageLayout.Width = PanelPage.Width
    ' Margins are scaled with the same factor. With factor 2, a 20 mm top margin puts the text
    ' area at y=40. The inside margin is always shown on the left.
    PanelTextArea.Top = CInt(UnitUtilities.ConvertStringValueToUnits(ppMarginTop.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) * m_ConversionFactor)
    PanelTextArea.Left = CInt(UnitUtilities.ConvertStringValueToUnits(ppMarginInside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) * m_ConversionFactor)
    PanelTextArea.Width = PanelPage.Width - PanelTextArea.Left - CInt(UnitUtilities.ConvertStringValueToUnits(ppMarginOutside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) * m_ConversionFactor)
    PanelTextArea.Height = PanelPage.Height - PanelTextArea.Top - CInt(UnitUtilities.ConvertStringValueToUnits(ppMarginBottom.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) * m_ConversionFactor)
    m_PageTextAreaTopInPixels = PanelTextArea.Top
    m_PageTextAreaLeftInPixels = PanelTextArea.Left
    ' DrawFrames must run after the text area panel is sized, because it reads the panel's width
    ' and height as the pixel scale.
    DrawFrames()
  End Sub

  ''' <summary>
  ''' Closes the dialog from a timer so that the invalid-size path in ShowPage does not close the
  ''' form in the middle of Init or an event.
  ''' </summary>
  Private Sub TimerClose_Tick(sender As Object, e As EventArgs) Handles TimerClose.Tick
    Close()
  End Sub

  ''' <summary>
  ''' Replaces the page definition with one reloaded from the job folder, so the caller must redraw
  ''' and refresh the list afterwards.
  ''' </summary>
  Private Sub ImportFrameDefinitions()

    m_SBPageDef = SBPageDefinition.InitializeFromFile(m_CallingJobSpecsForm.Job.JobPath)

  End Sub

  Private Sub DrawFrames()
    ' Walks the controls backwards because removing a control shifts the indexes of the ones after
    ' it. Handlers are detached and the box and its image are disposed so that rebuilt frames do
    ' not leak.
    For idx As Integer = PanelPage.Controls.Count - 1 To 0 Step -1
      Dim ctrl As Control = PanelPage.Controls(idx)
      If TypeOf ctrl Is PictureBox Then
        RemoveHandler ctrl.MouseMove, AddressOf MyFrameMouseMove
        RemoveHandler ctrl.MouseUp, AddressOf MyFrameMouseUp
        RemoveHandler ctrl.DoubleClick, AddressOf MyFrameDoubleClick
        Dim oldImage As Image = DirectCast(ctrl, PictureBox).Image
        PanelPage.Controls.Remove(ctrl)
        ctrl.Dispose()
        If oldImage IsNot Nothing Then oldImage.Dispose()
      End If
    Next

    ' Refreshes the pixel and millimetre sizes of the text area before any bound is converted. The
    ' conversion functions depend on these values.
    m_PageTextAreaWidthInPixels = PanelTextArea.Width
    m_PageTextAreaHeightInPixels = PanelTextArea.Height
    m_PageTextAreaHeightInMMs = UnitUtilities.ConvertStringValueToUnits(ppPageHeight.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) - UnitUtilities.ConvertStringValueToUnits(ppMarginTop.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) - UnitUtilities.ConvertStringValueToUnits(ppMarginBottom.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
    m_PageTextAreaWidthInMMs = UnitUtilities.ConvertStringValueToUnits(ppPageWidth.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) - UnitUtilities.ConvertStringValueToUnits(ppMarginInside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) - UnitUtilities.ConvertStringValueToUnits(ppMarginOutside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)

    ' Frames are created in FrameDisplayOrder, and each is brought to the front, so a frame later
    ' in the order is drawn on top of earlier ones. Every name in FrameDisplayOrder must be a key
    ' in FrameDefs.
    For Each frameDef As SBFrameProperties In m_SBPageDef.FrameDisplayOrder.Select(Function(x) m_SBPageDef.FrameDefs(x))
      If FrameDefIsCustomSBar(frameDef) Then
        Continue For
      End If

      Dim FrameBox As New SelectablePictureBox
      FrameBox.Name = frameDef.SbfName
      FrameBox.AutoSize = False
      FrameBox.BorderStyle = BorderStyle.FixedSingle
      FrameBox.SizeMode = PictureBoxSizeMode.StretchImage
      AddHandler FrameBox.MouseMove, AddressOf MyFrameMouseMove
      AddHandler FrameBox.MouseUp, AddressOf MyFrameMouseUp
      AddHandler FrameBox.DoubleClick, AddressOf MyFrameDoubleClick

      ' Only one- and two-column frames get a preview image; a frame with any other column count
      ' is shown as an empty bordered box. New Bitmap makes a copy, so disposing it later leaves
      ' the resource intact.
      If frameDef.SbfCols = 1 Then
        If frameDef.SbfRuleAbove Then
          FrameBox.Image = New Bitmap(My.Resources.SingleColumnImageWithRule)
        Else
          FrameBox.Image = New Bitmap(My.Resources.SingleColumnImage)
        End If
      ElseIf frameDef.SbfCols = 2 Then
        If frameDef.SbfRuleAbove Then
          FrameBox.Image = New Bitmap(My.Resources.DoubleColumnImageWithRule)
        Else
          FrameBox.Image = New Bitmap(My.Resources.DoubleColumnImage)
        End If
      End If

      ' Bounds are indexed top, left, bottom, right. For example, "0 %" and "25%" across a 400 px
      ' wide text area give a width of 100 px.
      Dim frameSize As New Size With {
              .Width = ConvertStringHorizontalValueToPixels(frameDef.SbfGeometricBounds(3)) -
                       ConvertStringHorizontalValueToPixels(frameDef.SbfGeometricBounds(1)),
              .Height = ConvertStringVerticalValueToPixels(frameDef.SbfGeometricBounds(2)) -
                        ConvertStringVerticalValueToPixels(frameDef.SbfGeometricBounds(0))
            }
      FrameBox.Size = frameSize

      ' The converted bounds are relative to the text area, so the text area offset is added. A
      ' left bound of "0 %" lands at the left margin, not at the page edge.
      Dim framePosition As New Point With {
              .X = ConvertStringHorizontalValueToPixels(frameDef.SbfGeometricBounds(1)) + m_PageTextAreaLeftInPixels,
              .Y = ConvertStringVerticalValueToPixels(frameDef.SbfGeometricBounds(0)) + m_PageTextAreaTopInPixels
            }
      FrameBox.Location = framePosition
      PanelPage.Controls.Add(FrameBox)
      FrameBox.BringToFront()

    Next
  End Sub

  ''' <summary>
  ''' Returns a pixel offset measured from the left of the text area. A '%' after the first
  ''' character is read as a percentage. Otherwise the value is read as a length in mm and divided
  ''' by the text area width, so "30mm" in a 120 mm, 400 px area gives 100.
  ''' </summary>
  Protected Function ConvertStringHorizontalValueToPixels(value As String) As Integer
    Dim percent As Double
    If (value.IndexOf("%", StringComparison.Ordinal) > 0) Then
      percent = ParseUtilities.ParseDoublePercent(value) / 100
    Else
      Dim distance As Double = UnitUtilities.ConvertStringValueToUnits(value, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
      percent = distance / m_PageTextAreaWidthInMMs
    End If
    Return CInt(percent * m_PageTextAreaWidthInPixels)
  End Function

  ''' <summary>
  ''' Vertical counterpart of the horizontal conversion, scaled by the text area height. For
  ''' example, "50%" of a 300 px tall text area gives 150.
  ''' </summary>
  Protected Function ConvertStringVerticalValueToPixels(value As String) As Integer
    Dim percent As Double
    If value.IndexOf("%", StringComparison.Ordinal) > 0 Then
      percent = ParseUtilities.ParseDoublePercent(value) / 100
    Else
      Dim distance As Double = UnitUtilities.ConvertStringValueToUnits(value, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)
      percent = distance / m_PageTextAreaHeightInMMs
    End If
    Return CInt(percent * m_PageTextAreaHeightInPixels)
  End Function

  ''' <summary>
  ''' Rebuilds the list from FrameDisplayOrder so that list order matches drawing order. The sbar
  ''' frame is left out only while manual sidebars are on, so list indexes can differ from
  ''' FrameDisplayOrder indexes.
  ''' </summary>
  Private Sub UpdateFrameList(frames As Dictionary(Of String, SBFrameProperties))
    ListBoxFrames.BeginUpdate()
    ListBoxFrames.Items.Clear()
    For Each frameName As String In m_SBPageDef.FrameDisplayOrder
      If FrameDefIsCustomSBar(frames(frameName)) Then
        ' don't shown this frame
        Continue For
      End If
      ListBoxFrames.Items.Add(frameName)
    Next
    ListBoxFrames.EndUpdate()
  End Sub

  ''' <summary>
  ''' Renames a frame and points other frames' glue and grow-to references at the new name. The
  ''' frame object keeps its identity and is only re-keyed in FrameDefs.
  ''' </summary>
  Private Sub UpdateReferencesToFrame(oldName As String, newName As String)
    ' rename in other frames
    For Each sbFrameProperties As SBFrameProperties In m_SBPageDef.FrameDefs.Values
      ' The frame being renamed is skipped, so its own references to itself are not rewritten.
      If sbFrameProperties.SbfName.Equals(oldName) Then
        Continue For
      End If

      Dim framesUpdated As Boolean = False

      If Not IsNothing(sbFrameProperties.GlueToFrame) AndAlso sbFrameProperties.GlueToFrame.Equals(oldName) Then
        sbFrameProperties.GlueToFrame = newName
        framesUpdated = True
      End If

      ' The matching grow-to entry is cloned, renamed and appended, and then every entry with the
      ' old name is removed. As a result, the renamed entry ends up at the end of the list.
      If (sbFrameProperties.GrowToFrames.Any(Function(gtf As SBGrowToFrameItem) gtf.GrowToFrameName = oldName)) Then
        'first copy the grow to frame
        Dim newGrowToframe As SBGrowToFrameItem = sbFrameProperties.GrowToFrames.First(Function(f As SBGrowToFrameItem) f.GrowToFrameName = oldName).Clone
        newGrowToframe.GrowToFrameName = newName
        sbFrameProperties.GrowToFrames.Add(newGrowToframe)
        sbFrameProperties.GrowToFrames.RemoveAll(Function(f As SBGrowToFrameItem) f.GrowToFrameName = oldName)
        framesUpdated = True
      End If

      If framesUpdated Then
        UpdateFrameList(m_SBPageDef.FrameDefs)
        Application.DoEvents()
      End If
    Next

    ' Re-keying is done last, after all references are updated, because the loop above iterates
    ' FrameDefs.Values and removing or adding keys during that loop would invalidate the
    ' enumeration.
    Dim defCopy As SBFrameProperties = m_SBPageDef.FrameDefs(oldName)
    defCopy.SbfName = newName
    m_SBPageDef.FrameDefs.Remove(oldName)
    m_SBPageDef.FrameDefs.Add(newName, defCopy)
  End Sub

  Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
    ' don't allow ending process at this point until frames have been defined
    Dim errors As String = ValidateSBFrameDefinitions()
    If Not String.IsNullOrWhiteSpace(errors) Then
      MsgBox(errors)
      Exit Sub
    End If

    'save changes
    If Not SaveChanges() Then Exit Sub ' Not saved

    'success - return ok
    DialogResult = DialogResult.OK

  End Sub

  Public Function ValidateSBFrameDefinitions() As String
    Return ValidateSBFrameDefinitions(m_SBPageDef)
  End Function

  ''' <summary>
  ''' Validates frames against the text area size in millimetres (page width minus inside and
  ''' outside margins, page height minus top and bottom margins), using the values currently in this
  ''' dialog's fields.
  ''' </summary>
  Private Function ValidateSBFrameDefinitions(pageDefinition As SBPageDefinition) As String
    Return pageDefinition.ValidateFrameDefinitions(UnitUtilities.ConvertStringValueToUnits(ppPageWidth.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) _
                                                   - UnitUtilities.ConvertStringValueToUnits(ppMarginInside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) _
                                                   - UnitUtilities.ConvertStringValueToUnits(ppMarginOutside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters),
                                                   UnitUtilities.ConvertStringValueToUnits(ppPageHeight.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) _
                                                   - UnitUtilities.ConvertStringValueToUnits(ppMarginTop.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) _
                                                   - UnitUtilities.ConvertStringValueToUnits(ppMarginBottom.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters),
                                                   MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)

  End Function

  ''' <summary>
  ''' Decides whether a frame is hidden from the list and the preview. This is true only for the
  ''' frame named "sbar", and only while manual sidebars are on.
  ''' </summary>
  Private Function FrameDefIsCustomSBar(fd As SBFrameProperties) As Boolean
    Return ((fd.SbfName = "sbar") AndAlso m_SBPageDef.ManualSideBars)
  End Function

  Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
    DialogResult = DialogResult.Cancel
  End Sub

  ''' <summary>
  ''' stamp the StudyBibleLayout file with the new information
  ''' </summary>
  Private Function SaveChanges() As Boolean
    ' This path is used only in the error message; the actual write goes through
    ' SBPageDefinition.SaveChanges with the job folder.
    Dim jobStudyBibleLayoutFile As String = IO.Path.Combine(m_CallingJobSpecsForm.Job.JobPath, "StudyBibleLayout.xml")

    ' The checkbox states are copied onto the definition just before saving, because other code
    ' reads them from m_SBPageDef only at certain points.
    m_SBPageDef.MirroredPages = CheckBoxMirrorPages.Checked
    m_SBPageDef.ManualSideBars = CheckBoxManualSidebars.Checked
    Dim saved As Boolean = m_SBPageDef.SaveChanges(m_CallingJobSpecsForm.Job.JobPath)

    If Not saved Then
      MsgBox(NetLoc.Localizer.Str("Problem saving to file: ", "", "", "") & jobStudyBibleLayoutFile)
    Else
      ' After a successful save, the page size and margins are copied back so that the job form
      ' matches what was saved with the layout. Nothing is copied back on failure.
      m_CallingJobSpecsForm.ppPageWidth.Text = ppPageWidth.Text
      m_CallingJobSpecsForm.ppPageHeight.Text = ppPageHeight.Text
      m_CallingJobSpecsForm.ppMarginTop.Text = ppMarginTop.Text
      m_CallingJobSpecsForm.ppMarginBottom.Text = ppMarginBottom.Text
      m_CallingJobSpecsForm.ppMarginInside.Text = ppMarginInside.Text
      m_CallingJobSpecsForm.ppMarginOutside.Text = ppMarginOutside.Text
    End If
    Return saved
  End Function

  Private Sub ButtonAddFrame_Click(sender As Object, e As EventArgs) Handles ButtonAddFrame.Click
    Dim frameName As New FrmEditProperty(NetLoc.Localizer.Str("Frame Name", "", "", ""), "", Nothing, Nothing, "")
    Dim result As DialogResult = frameName.ShowDialog

    If result = DialogResult.OK Then
      ' Names are lowercased before the duplicate check and are used as dictionary keys, so
      ' "Notes" and "notes" count as the same name only if stored keys are lowercase too.
      Dim Value As String = frameName.PropertyValue.ToLowerInvariant

      If Value.Length = 0 Then
        MsgBox(NetLoc.Localizer.Str("You must specify a frame name.", "", "", ""))
      ElseIf (m_SBPageDef.FrameDefs.Keys.Contains(Value)) Then
        MsgBox(String.Format(NetLoc.Localizer.Str("The frame name ""{0}"" has already been used. Please correct and try again.", "", "", ""), Value))
      Else
        Trace.TraceInformation("~~~ CPL AddFrame {0}", Value)
        ' The snapshot is taken before the frame is added, so Ctrl+Z removes the new frame.
        AddUndoPoint()

        ' first add to layout description
        Dim newFrame As New SBFrameProperties
        newFrame.SbfName = Value
        ' A new frame starts at the top-left of the text area, covering 25% of its width and
        ' height, with one column, zero gutter and spacing in points, and glued to the page
        ' bottom.
        newFrame.SbfGeometricBounds = New String(3) {}
        newFrame.SbfGeometricBounds(0) = "0 %"
        newFrame.SbfGeometricBounds(1) = "0 %"
        newFrame.SbfGeometricBounds(2) = "25%"
        newFrame.SbfGeometricBounds(3) = "25%"
        newFrame.GluePosition = GluePositionTypes.GpGlueToPageBottom
        newFrame.SbfCols = 1
        newFrame.Gutter = ParseUtilities.AddDefaultUnitIfNecessary("0", MeasuringUnits.MuPoints)
        newFrame.SbfSfmNewLines = New List(Of Tuple(Of String, String))
        newFrame.SbfRuleAbove = False
        newFrame.GrowToFrames = New List(Of SBGrowToFrameItem)
        newFrame.SbfSfms = New List(Of SBSfm)
        newFrame.GlueToFrameSpace = ParseUtilities.AddDefaultUnitIfNecessary("0", MeasuringUnits.MuPoints)

        m_SBPageDef.FrameDefs.Add(newFrame.SbfName, newFrame)
        newFrame.NoteConfiguration = New List(Of List(Of Tuple(Of String, String)))

        DrawFrames()
      End If

    End If

    ' Runs whatever the dialog result, so a cancelled or rejected add still refreshes the list.
    UpdateFrameList(m_SBPageDef.FrameDefs)
    frameName.Close()
  End Sub

  ''' <summary>
  ''' Returns the unit suffix of a bound string so that a dragged bound can be rewritten in the same
  ''' unit. "pt" is tested before "p" because "12pt" also contains "p". A match at index 0 is
  ''' ignored. A value with no known suffix returns "".
  ''' </summary>
  Private Shared Function GetCurrentUnitsOfMeasure(value As String) As String
    If value.IndexOf("pt", StringComparison.Ordinal) > 0 Then
      Return "pt"
    End If
    If value.IndexOf("p", StringComparison.Ordinal) > 0 Then
      Return "p"
    End If
    If value.IndexOf("in", StringComparison.Ordinal) > 0 Then
      Return "in"
    End If
    If value.IndexOf("mm", StringComparison.Ordinal) > 0 Then
      Return "mm"
    End If
    If value.IndexOf("cm", StringComparison.Ordinal) > 0 Then
      Return "cm"
    End If
    If value.IndexOf("%", StringComparison.Ordinal) > 0 Then
      Return "%"
    End If
    Return ""
  End Function

  ''' <summary>
  ''' Rewrites all four bounds from the picture box's current pixel rectangle. Each bound keeps the
  ''' unit it had before, so "25%" stays a percentage and "30mm" stays in millimetres.
  ''' </summary>
  Private Sub UpdateFrameMetricsInfo(pic As PictureBox)
    Dim frameDef As SBFrameProperties = m_SBPageDef.FrameDefs(pic.Name)
    frameDef.SbfGeometricBounds(0) = ConvertVerticalPixelValueToString(pic.Top, GetCurrentUnitsOfMeasure(frameDef.SbfGeometricBounds(0)))
    frameDef.SbfGeometricBounds(1) = ConvertHorizontalPixelValueToString(pic.Left, GetCurrentUnitsOfMeasure(frameDef.SbfGeometricBounds(1)))
    frameDef.SbfGeometricBounds(2) = ConvertVerticalPixelValueToString(pic.Top + pic.Height, GetCurrentUnitsOfMeasure(frameDef.SbfGeometricBounds(2)))
    frameDef.SbfGeometricBounds(3) = ConvertHorizontalPixelValueToString(pic.Left + pic.Width, GetCurrentUnitsOfMeasure(frameDef.SbfGeometricBounds(3)))
  End Sub

  ''' <summary>
  ''' Turns a panel y coordinate into a bound string. It subtracts the text area top and divides by
  ''' the text area height. For example, top 140 with area top 40 and height 400 gives 0.25 of the
  ''' area's height in mm.
  ''' </summary>
  Protected Function ConvertVerticalPixelValueToString(value As Integer, currentUnits As String) As String
    value = value - m_PageTextAreaTopInPixels
    Dim percent As Double = value / m_PageTextAreaHeightInPixels
    Return UnitUtilities.ConvertPercentValueToString(percent, UnitUtilities.ConvertSuffixToMeasuringUnit(currentUnits), m_PageTextAreaHeightInMMs)
  End Function

  ''' <summary>
  ''' Horizontal counterpart, measured from the text area's left edge and scaled by the text area
  ''' width in millimetres.
  ''' </summary>
  Protected Function ConvertHorizontalPixelValueToString(value As Integer, currentUnits As String) As String
    value = value - m_PageTextAreaLeftInPixels
    Dim percent As Double = value / m_PageTextAreaWidthInPixels
    Return UnitUtilities.ConvertPercentValueToString(percent, UnitUtilities.ConvertSuffixToMeasuringUnit(currentUnits), m_PageTextAreaWidthInMMs)
  End Function

  ''' <summary>
  ''' Highlights only the picture box whose name equals the list selection; with no selection, every
  ''' box is cleared.
  ''' </summary>
  Private Sub SetSelectedFrame()
    For Each c As Control In PanelPage.Controls
      Dim picBox As SelectablePictureBox = TryCast(c, SelectablePictureBox)
      If picBox IsNot Nothing Then
        picBox.selected = (ListBoxFrames.SelectedItem IsNot Nothing AndAlso picBox.Name = ListBoxFrames.SelectedItem.ToString)
        picBox.Refresh()
      End If
    Next
  End Sub

  ''' <summary>
  ''' Ends any drag. The reset of m_SenderName and m_LastMousePosition makes the next MoveAll record
  ''' a fresh start point instead of jumping.
  ''' </summary>
  Private Sub MyFrameMouseUp(sender As Object, e As MouseEventArgs)
    ListBoxFrames.SelectedItem = DirectCast(sender, PictureBox).Name
    m_MovingObject = False
    m_MoveType = MoveTypes.MoveNone
    m_SenderName = ""
    m_LastMousePosition = Nothing
    SetSelectedFrame()
  End Sub

  ''' <summary>
  ''' MouseUp has already selected this frame in the list, so the editor opens for the frame that
  ''' was double-clicked.
  ''' </summary>
  Private Sub MyFrameDoubleClick(sender As Object, e As EventArgs)
    Try
      OpenFrameDefinitionsForSelectedItem()
    Catch ex As PAException
      ex.ReportToUser()
    End Try
  End Sub

  ''' <summary>
  ''' The mouse position is converted from the box's client coordinates to PanelPage coordinates,
  ''' which is the space that the edge and snap logic uses.
  ''' </summary>
  Private Sub MyFrameMouseMove(sender As Object, e As MouseEventArgs)
    Dim thisPic As PictureBox = DirectCast(sender, PictureBox)
    Dim localMousePosition As Point = thisPic.PointToClient(Cursor.Position)
    Dim panelRelativeMousePosition = New Point()
    panelRelativeMousePosition.Y = thisPic.Top + localMousePosition.Y
    panelRelativeMousePosition.X = thisPic.Left + localMousePosition.X

    ' Hit testing is done only when not dragging. Edges are checked in the order top, bottom,
    ' left, right, within 5 px, and the interior is treated as a whole-frame move.
    If Not m_MovingObject Then
      If IsNearPoint(localMousePosition.Y, 0) Then
        m_MoveType = MoveTypes.MoveTop
        thisPic.Cursor = Cursors.HSplit

      ElseIf IsNearPoint(localMousePosition.Y, thisPic.Height) Then
        m_MoveType = MoveTypes.MoveBottom
        thisPic.Cursor = Cursors.HSplit

      ElseIf IsNearPoint(localMousePosition.X, 0) Then
        m_MoveType = MoveTypes.MoveLeft
        thisPic.Cursor = Cursors.VSplit

      ElseIf IsNearPoint(localMousePosition.X, thisPic.Width) Then
        m_MoveType = MoveTypes.MoveRight
        thisPic.Cursor = Cursors.VSplit

      ElseIf PointIsInsidePicFrame(localMousePosition, thisPic) Then
        ' move the frame
        m_MoveType = MoveTypes.MoveAll
        thisPic.Cursor = Cursors.SizeAll
      Else
        m_MoveType = MoveTypes.MoveNone
        thisPic.Cursor = Cursors.Default
      End If
    End If

    ' A drag happens only with the left button held over an active zone. The undo snapshot is
    ' taken once, on the first move of the drag, not on every mouse event.
    If e.Button = MouseButtons.Left AndAlso thisPic.Cursor <> Cursors.Default Then
      If Not m_MovingObject Then
        AddUndoPoint()
      End If

      m_MovingObject = True

      Select Case m_MoveType
        Case MoveTypes.MoveTop
          MoveTopEdge(panelRelativeMousePosition, thisPic)
        Case MoveTypes.MoveLeft
          MoveLeftEdge(panelRelativeMousePosition, thisPic)
        Case MoveTypes.MoveBottom
          MoveBottomEdge(panelRelativeMousePosition, thisPic)
        Case MoveTypes.MoveRight
          MoveRightEdge(panelRelativeMousePosition, thisPic)
        Case MoveTypes.MoveAll
          MoveAll(panelRelativeMousePosition, thisPic)
      End Select

      thisPic.Refresh()
    Else
      m_MovingObject = False
    End If
  End Sub

  ''' <summary>
  ''' Snaps a proposed top edge. Within tolerance 5 of the text area top it aligns to that top; near
  ''' or above 0 it aligns to the page top. It returns True and the needed offset only when a snap
  ''' happens.
  ''' </summary>
  Private Function SnapTop(panelRelativeMousePosition As Integer, picFrame As PictureBox, ByRef amountToMove As Integer) As Boolean
    If MathUtilities.DoubleEquals(panelRelativeMousePosition, m_PageTextAreaTopInPixels, 5) Then
      amountToMove = m_PageTextAreaTopInPixels - picFrame.Top
    ElseIf MathUtilities.DoubleEquals(panelRelativeMousePosition, 0, 5) OrElse panelRelativeMousePosition < 0 Then
      amountToMove = 0 - picFrame.Top
    Else
      Return False
    End If
    Return True
  End Function

  Private Function SnapLeft(panelRelativeMousePosition As Integer, picFrame As PictureBox, ByRef amountToMove As Integer) As Boolean
    If MathUtilities.DoubleEquals(panelRelativeMousePosition, m_PageTextAreaLeftInPixels, 5) Then
      amountToMove = m_PageTextAreaLeftInPixels - picFrame.Left
    ElseIf MathUtilities.DoubleEquals(panelRelativeMousePosition, 0, 5) OrElse panelRelativeMousePosition < 0 Then
      amountToMove = 0 - picFrame.Left
    Else
      Return False
    End If
    Return True
  End Function

  ''' <summary>
  ''' Snaps a proposed bottom edge to the text area bottom, or to 2 px above the panel bottom when
  ''' it is near or past the panel edge.
  ''' </summary>
  Private Function SnapBottom(panelRelativeMousePosition As Integer, picFrame As PictureBox, ByRef amountToMove As Integer) As Boolean
    If MathUtilities.DoubleEquals(panelRelativeMousePosition, m_PageTextAreaTopInPixels + m_PageTextAreaHeightInPixels, 5) Then
      amountToMove = m_PageTextAreaTopInPixels + m_PageTextAreaHeightInPixels - picFrame.Bottom
    ElseIf MathUtilities.DoubleEquals(panelRelativeMousePosition, PanelPage.Height, 5) OrElse panelRelativeMousePosition > PanelPage.Height Then
      amountToMove = PanelPage.Height - picFrame.Bottom - 2
    Else
      Return False
    End If
    Return True
  End Function

  ''' <summary>
  ''' Horizontal counterpart of SnapBottom, for the right edge against the text area right and the
  ''' panel width.
  ''' </summary>
  Private Function SnapRight(panelRelativeMousePosition As Integer, picFrame As PictureBox, ByRef amountToMove As Integer) As Boolean
    If MathUtilities.DoubleEquals(panelRelativeMousePosition, m_PageTextAreaLeftInPixels + m_PageTextAreaWidthInPixels, 5) Then
      amountToMove = m_PageTextAreaLeftInPixels + m_PageTextAreaWidthInPixels - picFrame.Right
    ElseIf MathUtilities.DoubleEquals(panelRelativeMousePosition, PanelPage.Width, 5) OrElse panelRelativeMousePosition > PanelPage.Width Then
      amountToMove = PanelPage.Width - picFrame.Right - 2
    Else
      Return False
    End If
    Return True
  End Function
  ''' <summary>
  ''' Moves only the top edge: the top shifts by the given amount and the height shrinks by the same
  ''' amount, so the bottom edge does not move.
  ''' </summary>
  Private Sub MoveTopEdge(panelRelativeMousePosition As Point, picFrame As PictureBox)
    Dim amount As Integer = 0
    If Not SnapTop(panelRelativeMousePosition.Y, picFrame, amount) Then
      amount = panelRelativeMousePosition.Y - picFrame.Top
    End If
    picFrame.Top += amount
    picFrame.Height += 0 - amount
    UpdateFrameMetricsInfo(picFrame)
  End Sub

  ''' <summary>
  ''' Moves only the left edge: the left shifts and the width shrinks by the same amount, so the
  ''' right edge does not move.
  ''' </summary>
  Private Sub MoveLeftEdge(panelRelativeMousePosition As Point, picFrame As PictureBox)
    Dim amount As Integer = 0
    If Not SnapLeft(panelRelativeMousePosition.X, picFrame, amount) Then
      amount = panelRelativeMousePosition.X - picFrame.Left
    End If
    picFrame.Left += amount
    picFrame.Width += 0 - amount
    UpdateFrameMetricsInfo(picFrame)
  End Sub

  ''' <summary>
  ''' Moves only the bottom edge by changing the height, snapping the same way as SnapBottom.
  ''' </summary>
  Private Sub MoveBottomEdge(panelRelativeMousePosition As Point, picFrame As PictureBox)
    Dim amount As Integer = 0
    If Not SnapBottom(panelRelativeMousePosition.Y, picFrame, amount) Then
      amount = panelRelativeMousePosition.Y - picFrame.Bottom
    End If
    picFrame.Height += amount
    UpdateFrameMetricsInfo(picFrame)
  End Sub

  Private Sub MoveRightEdge(panelRelativeMousePosition As Point, picFrame As PictureBox)
    Dim amount As Integer = 0
    If Not SnapRight(panelRelativeMousePosition.X, picFrame, amount) Then
      amount = panelRelativeMousePosition.X - picFrame.Right
    End If
    picFrame.Width += amount
    UpdateFrameMetricsInfo(picFrame)
  End Sub

  ''' <summary>
  ''' Moves the whole frame by the mouse delta since the last recorded position. The first event of
  ''' a drag only records the position. Snaps are tested against the proposed new edges, so a frame
  ''' that would cross a margin stops on it.
  ''' </summary>
  Private Sub MoveAll(panelRelativeMousePosition As Point, picFrame As PictureBox)
    Dim moveX As Integer = 0
    Dim moveY As Integer = 0

    If m_SenderName = picFrame.Name Then
      ' Top takes priority over bottom, and left over right. When a snap applies on an axis, its
      ' offset replaces the raw delta for that axis.
      Dim movedPastY As Boolean = SnapTop(panelRelativeMousePosition.Y - m_LastMousePosition.Y + picFrame.Top, picFrame, moveY)
      If Not movedPastY Then
        movedPastY = SnapBottom(panelRelativeMousePosition.Y - m_LastMousePosition.Y + picFrame.Bottom, picFrame, moveY)
      End If
      Dim movedPastX As Boolean = SnapLeft(panelRelativeMousePosition.X - m_LastMousePosition.X + picFrame.Left, picFrame, moveX)

      If Not movedPastX Then
        movedPastX = SnapRight(panelRelativeMousePosition.X - m_LastMousePosition.X + picFrame.Right, picFrame, moveX)
      End If

      If Not movedPastY Then
        moveY = panelRelativeMousePosition.Y - m_LastMousePosition.Y
      End If

      If Not movedPastX Then
        moveX = panelRelativeMousePosition.X - m_LastMousePosition.X
      End If
    End If
    ' The start point is advanced only when the frame actually moves, or when no start has been
    ' recorded, so small deltas of zero do not lose the reference position.
    If (moveX <> 0 OrElse moveY <> 0) OrElse (m_LastMousePosition.X = 0 AndAlso m_LastMousePosition.Y = 0) Then
      m_LastMousePosition = panelRelativeMousePosition
    End If

    If moveX <> 0 OrElse moveY <> 0 Then
      picFrame.Top += moveY
      picFrame.Left += moveX

    End If
    UpdateFrameMetricsInfo(picFrame)
    m_SenderName = picFrame.Name
  End Sub

  ''' <summary>
  ''' True when the point is not within tolerance of any of the four edges, that is, in the interior
  ''' where a drag moves the whole frame.
  ''' </summary>
  Private Shared Function PointIsInsidePicFrame(localMousePosition As Point, picFrame As PictureBox) As Boolean
    Return ((Not IsNearPoint(localMousePosition.Y, 0)) AndAlso
            (Not IsNearPoint(localMousePosition.Y, picFrame.Height)) AndAlso
            (Not IsNearPoint(localMousePosition.X, 0)) AndAlso
            (Not IsNearPoint(localMousePosition.X, picFrame.Width)))
  End Function

  ''' <summary>
  ''' Tests whether two pixel coordinates are equal within the given variance, 5 px by default,
  ''' using MathUtilities.DoubleEquals.
  ''' </summary>
  Private Shared Function IsNearPoint(currentPoint As Integer, targetPoint As Integer, Optional variance As Integer = 5) As Boolean
    Return MathUtilities.DoubleEquals(currentPoint, targetPoint, variance)
  End Function

  Private Sub ButtonImport_Click(sender As Object, e As EventArgs) Handles ButtonImport.Click
    ' The handler body is passed to CatchClickExceptions so that a failed import is reported by
    ' that helper instead of escaping the event.
    DebugUtilities.CatchClickExceptions(
      Sub()
        Dim loadDialog As New OpenFileDialog
        loadDialog.CheckFileExists = True
        loadDialog.AutoUpgradeEnabled = True
        loadDialog.CheckPathExists = True
        loadDialog.InitialDirectory = SettingsFolder
        loadDialog.Multiselect = False
        loadDialog.Title = NetLoc.Localizer.Str("Browse for file:", "", "", "")
        loadDialog.Filter = "StudyBibleLayout files|StudyBibleLayout.xml|Old format StudyBibleLayout files|StudyBibleLayout.txt|All Files|*.*"
        If Not (loadDialog.ShowDialog = DialogResult.Cancel) Then
          Trace.TraceInformation("~~~ CPL Import Layout {0}", loadDialog.FileName)

          'LT-22564 : Creating backups of files
          FileUtils.CopyFile(IO.Path.Combine(m_CallingJobSpecsForm.Job.JobPath, "StudyBibleLayout.xml"),
                             IO.Path.Combine(m_CallingJobSpecsForm.Job.JobPath, "StudyBibleLayout.xml.bak"), True)
          FileUtils.CopyFile(IO.Path.Combine(m_CallingJobSpecsForm.Job.JobPath, "StudyBibleLayout.txt"),
                             IO.Path.Combine(m_CallingJobSpecsForm.Job.JobPath, "StudyBibleLayout.txt.bak"), True)

          ' The extension picks the target: a chosen .txt file replaces the job's txt layout, and
          ' any other file replaces the xml layout.
          If loadDialog.FileName.EndsWith(".txt", StringComparison.InvariantCulture) Then
            FileUtils.CopyFile(loadDialog.FileName, (IO.Path.Combine(m_CallingJobSpecsForm.Job.JobPath, "StudyBibleLayout.txt")), True)
          Else
            FileUtils.CopyFile(loadDialog.FileName, (IO.Path.Combine(m_CallingJobSpecsForm.Job.JobPath, "StudyBibleLayout.xml")), True)
          End If

          'LT-22564 : Store old categories
          Dim oldSbCategoryList As HashSet(Of SBCategory) = m_SBPageDef.CategoryDefs
          ImportFrameDefinitions()

          For Each colDef As SBCategory In oldSbCategoryList
            If Not m_SBPageDef.CategoryDefs.Any(Function(cd) cd.Name = colDef.Name) Then
              m_SBPageDef.CategoryDefs.Add(colDef)
            End If
          Next

          ' Redraws the page from the reloaded definition; the list refresh below runs even when
          ' the file dialog was cancelled.
          ShowPage()
        End If
        UpdateFrameList(m_SBPageDef.FrameDefs)
      End Sub)

  End Sub

  ''' <summary>
  ''' Stores each field's help text in its label's Tag, followed by the default-units line.
  ''' ShowLabelHelp shows that text when the label is clicked.
  ''' </summary>
  Private Sub SetLabelsTagData()
    Dim suffixline As String = NetLoc.Localizer.Str("(default units: mm)", "", "", "")

    LabelppMarginOutside.Tag = NetLoc.Localizer.Str("Enter the outside margin. Specify partial values with decimals, e.g. .75 _not_ 3/4.", "", "", "") _
        & vbCrLf & suffixline
    LabelppMarginInside.Tag = NetLoc.Localizer.Str("Enter the inside margin. Specify partial values with decimals, e.g. .75 _not_ 3/4.", "", "", "") _
        & vbCrLf & suffixline
    LabelppMarginBottom.Tag = NetLoc.Localizer.Str("Enter the bottom margin. Specify partial values with decimals, e.g. .75 _not_ 3/4.", "", "", "") _
        & vbCrLf & suffixline
    LabelppMarginTop.Tag = NetLoc.Localizer.Str("Enter the top margin. Specify partial values with decimals, e.g. .75 _not_ 3/4.", "", "", "") _
        & vbCrLf & suffixline
    LabelppPageHeight.Tag = NetLoc.Localizer.Str("Enter the page height. Specify partial values with decimals, e.g. 8.5 _not_ 8 1/2.", "", "", "") _
        & vbCrLf & suffixline
    LabelppPageWidth.Tag = NetLoc.Localizer.Str("Enter the page width. Specify partial values with decimals, e.g. 8.5 _not_ 8 1/2.", "", "", "") _
        & vbCrLf & suffixline
  End Sub

  Private Shared Sub ShowLabelHelp(sender As Object)
    ' The message box reads right-to-left when the interface is in an RTL language.
    MsgBox(DirectCast(sender, Control).Tag.ToString, IIf(UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0), "Help")
  End Sub

  Private Shared Sub LabelppPageWidth_Click(sender As Object, e As EventArgs) Handles LabelppPageWidth.Click
    ShowLabelHelp(sender)
  End Sub

  Private Shared Sub LabelppPageHeight_Click(sender As Object, e As EventArgs) Handles LabelppPageHeight.Click
    ShowLabelHelp(sender)
  End Sub

  Private Shared Sub LabelppMarginTop_Click(sender As Object, e As EventArgs) Handles LabelppMarginTop.Click
    ShowLabelHelp(sender)
  End Sub

  Private Shared Sub LabelppMarginBottom_Click(sender As Object, e As EventArgs) Handles LabelppMarginBottom.Click
    ShowLabelHelp(sender)
  End Sub

  Private Shared Sub LabelppMarginInside_Click(sender As Object, e As EventArgs) Handles LabelppMarginInside.Click
    ShowLabelHelp(sender)
  End Sub

  Private Shared Sub LabelppMarginOutside_Click(sender As Object, e As EventArgs) Handles LabelppMarginOutside.Click
    ShowLabelHelp(sender)
  End Sub

  ''' <summary>
  ''' Leaving a page or margin field recomputes the scale and redraws every frame from its stored
  ''' bounds.
  ''' </summary>
  Private Sub ppPageWidth_Leave(sender As Object, e As EventArgs) Handles ppPageWidth.Leave
    ShowPage()
  End Sub

  Private Sub ppPageHeight_Leave(sender As Object, e As EventArgs) Handles ppPageHeight.Leave
    ShowPage()
  End Sub

  Private Sub ppMarginTop_Leave(sender As Object, e As EventArgs) Handles ppMarginTop.Leave
    ShowPage()
  End Sub

  Private Sub ppMarginBottom_Leave(sender As Object, e As EventArgs) Handles ppMarginBottom.Leave
    ShowPage()
  End Sub

  Private Sub ppMarginInside_Leave(sender As Object, e As EventArgs) Handles ppMarginInside.Leave
    ShowPage()
  End Sub

  Private Sub ppMarginOutside_Leave(sender As Object, e As EventArgs) Handles ppMarginOutside.Leave
    ShowPage()
  End Sub
  Private Sub ppPageWidth_KeyDown(sender As Object, e As KeyEventArgs) Handles ppPageWidth.KeyDown
    ' Enter (key value 13) applies the field immediately, in the same way as leaving it.
    If e.KeyValue = 13 Then
      ShowPage()
    End If
  End Sub

  Private Sub ppPageHeight_KeyDown(sender As Object, e As KeyEventArgs) Handles ppPageHeight.KeyDown
    If e.KeyValue = 13 Then
      ShowPage()
    End If
  End Sub

  Private Sub ppMarginTop_KeyDown(sender As Object, e As KeyEventArgs) Handles ppMarginTop.KeyDown
    If e.KeyValue = 13 Then
      ShowPage()
    End If
  End Sub

  Private Sub ppMarginBottom_KeyDown(sender As Object, e As KeyEventArgs) Handles ppMarginBottom.KeyDown
    If e.KeyValue = 13 Then
      ShowPage()
    End If
  End Sub

  Private Sub ppMarginInside_KeyDown(sender As Object, e As KeyEventArgs) Handles ppMarginInside.KeyDown
    If e.KeyValue = 13 Then
      ShowPage()
    End If
  End Sub

  Private Sub ppMarginOutside_KeyDown(sender As Object, e As KeyEventArgs) Handles ppMarginOutside.KeyDown
    If e.KeyValue = 13 Then
      ShowPage()
    End If

  End Sub

  ''' <summary>
  ''' Ctrl+Z and Ctrl+Y are handled here, and SuppressKeyPress keeps the key from also reaching the
  ''' focused control.
  ''' </summary>
  Private Sub FrmCustomPageLayout_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    If e.Control = True AndAlso e.KeyCode = Keys.Z Then
      ' undo
      e.SuppressKeyPress = True
      Undo()
    ElseIf e.Control = True AndAlso e.KeyCode = Keys.Y Then
      ' redo
      e.SuppressKeyPress = True
      Redo()
    End If
  End Sub

  ''' <summary>
  ''' The current state is pushed onto redo before the last snapshot is restored. Restored
  ''' dictionaries come from a snapshot that is then discarded, so the live data shares nothing with
  ''' the remaining stack.
  ''' </summary>
  Private Sub Undo()
    If m_UndoStack.Count = 0 Then
      Return
    End If

    m_RedoStack.Add(New ClsUndoPoint(m_SBPageDef.FrameDefs, m_DeletedFrameDefs))
    Dim undoPoint As ClsUndoPoint = m_UndoStack.Last
    m_SBPageDef.FrameDefs = undoPoint.FrameDefinitions
    m_DeletedFrameDefs = undoPoint.DeletedFrameDefinitions
    m_UndoStack.RemoveAt(m_UndoStack.Count - 1)
    DrawFrames()
    UpdateFrameList(m_SBPageDef.FrameDefs)
  End Sub

  ''' <summary>
  ''' Mirror of Undo: the current state goes onto the undo list and the newest redo snapshot becomes
  ''' live.
  ''' </summary>
  Private Sub Redo()
    If m_RedoStack.Count = 0 Then
      Return
    End If
    m_UndoStack.Add(New ClsUndoPoint(m_SBPageDef.FrameDefs, m_DeletedFrameDefs))
    Dim redoPoint As ClsUndoPoint = m_RedoStack.Last
    m_SBPageDef.FrameDefs = redoPoint.FrameDefinitions
    m_DeletedFrameDefs = redoPoint.DeletedFrameDefinitions
    m_RedoStack.RemoveAt(m_RedoStack.Count - 1)
    DrawFrames()
    UpdateFrameList(m_SBPageDef.FrameDefs)
  End Sub

  ' Add a point that can be used for undo or redo operations
  Private Sub AddUndoPoint()
    ' save a small file for debugging purposes so we can see the file format that can't be reopened
    ' find out how the bad format happened
    SaveDebugLayoutFile()

    ' A new edit makes the redo history invalid, so it is replaced with an empty list.
    m_UndoStack.Add(New ClsUndoPoint(m_SBPageDef.FrameDefs, m_DeletedFrameDefs))
    m_RedoStack = New List(Of ClsUndoPoint)
  End Sub

  ''' <summary>
  ''' Copies the job's current layout file to the debug folder with a ".Bad" suffix, then saves the
  ''' in-memory definition there as well. This also writes the checkbox states into m_SBPageDef.
  ''' </summary>
  Private Sub SaveDebugLayoutFile()
    Dim debugFileName As String = Path.Combine(m_CallingJobSpecsForm.Job.DebugPath, Path.GetFileName(SBUtilities.DeserializableFilePath(m_CallingJobSpecsForm.Job.JobPath)) + ".Bad")
    File.Delete(debugFileName)
    FileCopy(SBUtilities.DeserializableFilePath(m_CallingJobSpecsForm.Job.JobPath), debugFileName)
    m_SBPageDef.MirroredPages = CheckBoxMirrorPages.Checked
    m_SBPageDef.ManualSideBars = CheckBoxManualSidebars.Checked
    m_SBPageDef.SaveChanges(m_CallingJobSpecsForm.Job.DebugPath)
  End Sub

#Region "events to control custom texture area"
  Private Sub PanelTextArea_Paint(sender As Object, e As PaintEventArgs) Handles PanelTextArea.Paint
    ' Draws a light-grey outline of the text area. The -1 keeps the right and bottom lines inside
    ' the panel's client area.
    e.Graphics.DrawRectangle(Pens.LightGray, 0, 0, PanelTextArea.Width - 1, PanelTextArea.Height - 1)
    OnPaint(e)
  End Sub
#End Region

#Region "edit sidebar events"

  ''' <summary>
  ''' When manual sidebars are turned on, this makes sure an "sbar" frame exists that spans the full
  ''' text area height from the top. Turning them off keeps the frame, which is then listed and
  ''' drawn again.
  ''' </summary>
  Private Sub CheckBoxManualSidebars_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxManualSidebars.CheckedChanged

    EnableDisableControls()
    m_SBPageDef.ManualSideBars = CheckBoxManualSidebars.Checked

    ' if we are using custom sidebars, need to create some defaults and save
    Trace.TraceInformation("~~~ CPL Check manual sidebars {0}", CheckBoxManualSidebars.Checked)
    If m_SBPageDef.ManualSideBars Then
      Dim defSbar As SBFrameProperties
      If (m_SBPageDef.FrameDefs.Keys.Contains("sbar")) Then
        defSbar = m_SBPageDef.FrameDefs("sbar")
      Else
        defSbar = New SBFrameProperties
        defSbar.SbfName = "sbar"
        Dim newSfm As New SBSfm("esb")
        defSbar.SbfSfms = New List(Of SBSfm)
        defSbar.SbfSfms.Add(newSfm)
        defSbar.SbfGeometricBounds = New String(3) {}
        defSbar.SbfGeometricBounds(1) = "0%"
        defSbar.SbfGeometricBounds(3) = "50%"
        defSbar.SbfCols = 1
        defSbar.Gutter = "12pt"
        defSbar.SbfSfmNewLines = New List(Of Tuple(Of String, String))
        defSbar.SbfRuleAbove = False
        defSbar.GrowToFrames = New List(Of SBGrowToFrameItem)
        defSbar.NoteConfiguration = New List(Of List(Of Tuple(Of String, String)))
      End If
      ' Top and bottom are always reset to 0% and 100%, and grow-to links are cleared, whether the
      ' frame already existed or was just created.
      defSbar.SbfGeometricBounds(0) = "0%"
      defSbar.SbfGeometricBounds(2) = "100%"
      defSbar.GrowToFrames = New List(Of SBGrowToFrameItem)
      defSbar.GluePosition = GluePositionTypes.GpGlueToPageTop
      ' Remove then Add makes sure the key holds defSbar whether or not "sbar" was already
      ' present.
      m_SBPageDef.FrameDefs.Remove("sbar")
      m_SBPageDef.FrameDefs.Add("sbar", defSbar)
    End If
    UpdateFrameList(m_SBPageDef.FrameDefs)
    ShowPage()
  End Sub

  ''' <summary>
  ''' Prepares the sidebar frame in the same way as turning manual sidebars on, then opens the
  ''' sidebar editor. When "sbar" already exists, the resets below change the stored object
  ''' directly, before and regardless of the dialog result.
  ''' </summary>
  Private Sub ButtonEdit_Click(sender As Object, e As EventArgs) Handles ButtonEditSbarFrame.Click
    Dim defSbar As SBFrameProperties
    If (m_SBPageDef.FrameDefs.Keys.Contains("sbar")) Then
      defSbar = m_SBPageDef.FrameDefs("sbar")
    Else
      defSbar = New SBFrameProperties
      defSbar.SbfName = "sbar"
      Dim newSfm As New SBSfm("esb")
      defSbar.SbfSfms = New List(Of SBSfm)
      defSbar.SbfSfms.Add(newSfm)
      defSbar.SbfGeometricBounds = New String(3) {}
      defSbar.SbfGeometricBounds(1) = "0%"
      defSbar.SbfGeometricBounds(3) = "50%"
      defSbar.SbfCols = 1
      defSbar.Gutter = "12pt"
      defSbar.SbfSfmNewLines = New List(Of Tuple(Of String, String))
      defSbar.SbfRuleAbove = False
      defSbar.GrowToFrames = New List(Of SBGrowToFrameItem)
    End If
    defSbar.SbfGeometricBounds(0) = "0%"
    defSbar.SbfGeometricBounds(2) = "100%"
    defSbar.GrowToFrames = New List(Of SBGrowToFrameItem)
    defSbar.GluePosition = GluePositionTypes.GpGlueToPageTop
    Dim sbarEDialog As New FrmEditSidebarDefinition(defSbar)

    ' The edited definition from the dialog replaces the stored one only on OK.
    If sbarEDialog.ShowDialog(Me) = DialogResult.OK Then
      Trace.TraceInformation("~~~ CPL Edit Sidebar")
      ' save frame - only when OK is pressed
      m_SBPageDef.FrameDefs.Remove("sbar")
      m_SBPageDef.FrameDefs.Add("sbar", sbarEDialog.SbarDef)
    End If
    sbarEDialog.Close()
    UpdateFrameList(m_SBPageDef.FrameDefs)
  End Sub

#End Region

#Region "edit Frame events"
  Private Sub ListBoxFrames_DoubleClick() Handles ListBoxFrames.DoubleClick
    DebugUtilities.CatchClickExceptions(AddressOf OpenFrameDefinitionsForSelectedItem)
  End Sub

  ''' <summary>
  ''' Opens the frame editor for the selected list item. The dictionary of other frames is built
  ''' from the list, so a hidden sidebar is not passed in.
  ''' </summary>
  Private Sub OpenFrameDefinitionsForSelectedItem()
    If ListBoxFrames.SelectedIndex = -1 Then
      Return
    End If

    Dim frameName As String = ListBoxFrames.SelectedItem.ToString()
    If frameName Is Nothing Then
      Return
    End If

    Dim frameDef As SBFrameProperties = m_SBPageDef.FrameDefs(frameName)
    Dim frames As New Dictionary(Of String, SBFrameProperties)()
    For Each obj As Object In ListBoxFrames.Items
      Dim frameItemName As String = obj.ToString
      frames.Add(frameItemName, m_SBPageDef.FrameDefs(frameItemName))
    Next

    Using editFrmDlg As New FrmFrameDefinitions(frameDef, frames, CheckBoxManualSidebars.Checked)
      Dim result As DialogResult = editFrmDlg.ShowDialog()
      ' On OK the whole layout is saved to the job folder straight away and the preview is
      ' redrawn. This is not recorded as an undo point.
      If (result = DialogResult.OK) Then
        m_SBPageDef.SaveChanges(m_CallingJobSpecsForm.Job.JobPath)
        DrawFrames()
      End If
    End Using
  End Sub

#End Region

  Private Sub ButtonDeleteFrame_Click(sender As Object, e As EventArgs) Handles ButtonDeleteFrame.Click
    DeleteSelectedFrame()
  End Sub

  Private Sub ListBoxFrames_KeyUp(sender As Object, e As KeyEventArgs) Handles ListBoxFrames.KeyUp
    If e.KeyCode = Keys.Delete Then
      DeleteSelectedFrame()
    End If
    If e.KeyCode = Keys.Enter Then
      OpenFrameDefinitionsForSelectedItem()
    End If
  End Sub

  ''' <summary>
  ''' Records the frame in the deleted set the first time it is deleted, before the snapshot, then
  ''' removes it and clears every glue and grow-to reference to it in the other frames.
  ''' </summary>
  Private Sub DeleteSelectedFrame()
    If ListBoxFrames.SelectedItem IsNot Nothing Then
      Dim frameName As String = ListBoxFrames.SelectedItem.ToString()
      Trace.TraceInformation("~~~ CPL DeleteFrame {0}", frameName)
      If (Not m_DeletedFrameDefs.ContainsKey((frameName))) Then
        m_DeletedFrameDefs.Add(frameName, m_SBPageDef.FrameDefs(frameName))
      End If
      AddUndoPoint()
      m_SBPageDef.FrameDefs.Remove(frameName)
      For Each frm As SBFrameProperties In m_SBPageDef.FrameDefs.Values
        If frm.GlueToFrame = frameName Then
          frm.GlueToFrame = ""
        End If
        frm.GrowToFrames.RemoveAll(Function(f As SBGrowToFrameItem) f.GrowToFrameName = frameName)
      Next
      UpdateFrameList(m_SBPageDef.FrameDefs)
      CheckEnableDeleteRenameFrameButtons()
      ' ShowPage rebuilds the preview so that the deleted frame's picture box goes away.
      ShowPage()
    End If
  End Sub

  Private Sub ListBoxFrames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxFrames.SelectedIndexChanged
    CheckEnableDeleteRenameFrameButtons()
    SetSelectedFrame()
  End Sub

  Private Sub CheckEnableDeleteRenameFrameButtons()
    If ListBoxFrames.SelectedItem IsNot Nothing Then
      ButtonDeleteFrame.Enabled = True
      ButtonRenameFrame.Enabled = True
    Else
      ButtonDeleteFrame.Enabled = False
      ButtonRenameFrame.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' Renames the selected frame after checking that the new name is non-empty and unused. The
  ''' picture box is renamed too, because UpdateFrameMetricsInfo finds frame definitions by box
  ''' name.
  ''' </summary>
  Private Sub ButtonRenameFrame_Click(sender As Object, e As EventArgs) Handles ButtonRenameFrame.Click
    If ListBoxFrames.SelectedItem Is Nothing Then
      Exit Sub
    End If
    Dim oldName As String = ListBoxFrames.SelectedItem.ToString()
    Using newFrameNameProp As New FrmEditProperty(NetLoc.Localizer.Str("New Frame Name", "", "", ""), oldName, Nothing, Nothing, "")
    Dim result As DialogResult = newFrameNameProp.ShowDialog

    If result = DialogResult.OK Then
      Dim newValue As String = newFrameNameProp.PropertyValue.ToLowerInvariant

      If newValue.Length = 0 Then
        MsgBox(NetLoc.Localizer.Str("You must specify a frame name.", "", "", ""))
        Exit Sub
      End If

      If (m_SBPageDef.FrameDefs.Keys.Contains(newValue)) Then
        MsgBox(String.Format(NetLoc.Localizer.Str("The frame name {0} has already been used. Please correct and try again.", "", "", ""), newValue))
        Exit Sub
      End If

      Trace.TraceInformation("~~~ RenameFrame from {0} to {1}", oldName, newValue)
      ' References and the dictionary key are updated before the list is rebuilt, so the list and
      ' FrameDefs agree on the new name.
      UpdateReferencesToFrame(oldName, newValue)
      UpdateFrameList(m_SBPageDef.FrameDefs)

      'change the name of the frame
      For Each c As Control In PanelPage.Controls
        If TypeOf c Is PictureBox AndAlso c.Name = oldName Then
          c.Name = newValue
        End If

      Next

    End If
    End Using

  End Sub

  ''' <summary>
  ''' Load runs when the form is first shown, so the deleted set starts empty for each showing of
  ''' the dialog.
  ''' </summary>
  Private Sub FrmCustomPageLayout_Load(sender As Object, e As EventArgs) Handles Me.Load
    m_DeletedFrameDefs = New Dictionary(Of String, SBFrameProperties)
  End Sub

  ''' <summary>
  ''' Moves the selected frame one step earlier in FrameDisplayOrder, using the list index directly
  ''' as the display-order index. A redraw then puts it under the frame it passed.
  ''' </summary>
  Private Sub ButtonMoveUp_Click(sender As Object, e As EventArgs) Handles ButtonMoveUp.Click
    If ListBoxFrames.SelectedIndex = 0 OrElse ListBoxFrames.SelectedItem Is Nothing Then
      Exit Sub
    End If
    Dim newIndex As Integer = ListBoxFrames.SelectedIndex - 1
    ListUtilities.MoveItemToIndex(m_SBPageDef.FrameDisplayOrder, ListBoxFrames.SelectedIndex, newIndex)
    UpdateFrameList(m_SBPageDef.FrameDefs)
    DrawFrames()
    ListBoxFrames.SelectedIndex = newIndex
  End Sub

  ''' <summary>
  ''' Moves the selected frame one step later in display order, unless it is already last, then
  ''' redraws and reselects it at its new index.
  ''' </summary>
  Private Sub ButtonMoveDown_Click(sender As Object, e As EventArgs) Handles ButtonMoveDown.Click
    If ListBoxFrames.SelectedIndex = ListBoxFrames.Items.Count - 1 OrElse ListBoxFrames.SelectedItem Is Nothing Then
      Exit Sub
    End If
    Dim newIndex As Integer = ListBoxFrames.SelectedIndex + 1
    ListUtilities.MoveItemToIndex(m_SBPageDef.FrameDisplayOrder, ListBoxFrames.SelectedIndex, newIndex)
    UpdateFrameList(m_SBPageDef.FrameDefs)
    DrawFrames()
    ListBoxFrames.SelectedIndex = newIndex
  End Sub

  ' A picturebox that will show a highlight when it is selected
  Private Class SelectablePictureBox
    Inherits PictureBox

    ''' <summary>
    ''' Set by SetSelectedFrame; OnPaint reads it to choose between the green highlight and the
    ''' normal border.
    ''' </summary>
    Public selected As Boolean = False

    ''' <summary>
    ''' A selected box drops its fixed border and draws a green one; an unselected box gets the
    ''' single fixed border back.
    ''' </summary>
    Protected Overrides Sub OnPaint(pe As PaintEventArgs)
      MyBase.OnPaint(pe)
      If selected Then
        BorderStyle = BorderStyle.None
        ControlPaint.DrawBorder(pe.Graphics, pe.ClipRectangle, Color.LawnGreen, ButtonBorderStyle.Solid)
      Else
        BorderStyle = BorderStyle.FixedSingle
      End If
    End Sub
  End Class

  ' A class that can be used to keep track of an undo or redo  point
  Private Class ClsUndoPoint
    Public ReadOnly FrameDefinitions As Dictionary(Of String, SBFrameProperties)
    Public ReadOnly DeletedFrameDefinitions As Dictionary(Of String, SBFrameProperties)
    ''' <summary>
    ''' Snapshots both dictionaries by storing the Clone of each frame, so later edits to the live
    ''' definitions do not affect the stored values.
    ''' </summary>
    Public Sub New(ByVal frameDefinitions As Dictionary(Of String, SBFrameProperties), ByVal deletedFrameDefs As Dictionary(Of String, SBFrameProperties))
      Me.FrameDefinitions = CloneFrameDefinitions(frameDefinitions)
      Me.DeletedFrameDefinitions = CloneFrameDefinitions(deletedFrameDefs)
    End Sub

    ''' <summary>
    ''' Rebuilds the dictionary keyed by each clone's SbfName. ToDictionary throws if two frames
    ''' share a name.
    ''' </summary>
    Private Shared Function CloneFrameDefinitions(col As Dictionary(Of String, SBFrameProperties)) As Dictionary(Of String, SBFrameProperties)
      Return (From frameProperties In col.Values
              Select frameProperties.Clone).ToDictionary(Function(sbf) sbf.SbfName)
    End Function
  End Class

End Class
End Namespace
