' Provides a dialog for editing the layout of one frame chosen from a set of frames: margins,
' gutter, columns, rule, glue position, grow-to frames and which note marker/category pairs the
' frame holds. The public constructor loads the project's marker categories. Init then copies the
' chosen frame into the controls and into working lists (cachedNoteConfiguration, cachedNewLines).
' Edits touch only those working copies until UpdateFrameDefinitions writes them back on save or
' when switching frames. Two virtual HTML lists render rows on demand: every project pair with its
' owning frame, found by FindAssignedFrame across all frames, and this frame's pairs with group
' letters and new-line toggles.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports NetLoc
Imports quavitra
Imports Paratext
Imports Paratext.Base
Imports SIL.Extensions
Imports PublishingAssistant.Utilities

Namespace PublishingAssistant
Public Class FrmFrameDefinitions

    ''' <summary>
    ''' Maps each glue position to its localized label. The combo box shows the labels, and
    ''' ReverseLookup turns the chosen label back into the enum, so the labels must be distinct.
    ''' </summary>
    Private ReadOnly gluePositionDict As Dictionary(Of GluePositionTypes, String)
    ''' <summary>
    ''' The frame being edited, taken from allFrameProperties by Init; UpdateFrameDefinitions writes
    ''' into this same object on save or frame switch. It is Nothing until the constructor reaches
    ''' Init.
    ''' </summary>
    Private frameProperties As SBFrameProperties
    ''' <summary>
    ''' Working copy of the frame's new-line marker/category pairs, toggled from the selected list
    ''' and copied back only in UpdateFrameDefinitions, so cancelling leaves the frame untouched.
    ''' </summary>
    Private cachedNewLines As List(Of Tuple(Of String, String))

    ''' <summary>
    ''' One marker/category pair as shown in the lists, plus an optional group letter. Equality uses
    ''' only marker and category, so Contains, Remove and IndexOf find a pair whatever its group.
    ''' </summary>
    Private Class NoteConfiguration
        ''' <summary>
        ''' Mutable because the grouping buttons and DestroySingleMemberGroups change it in place;
        ''' Nothing means ungrouped.
        ''' </summary>
        Public group As String
        Public ReadOnly sfm As String
        Public ReadOnly category As String

        Public Sub New(sfmCatTuple As Tuple(Of String, String), group As String)
            sfm = sfmCatTuple.Item1
            category = sfmCatTuple.Item2
            Me.group = group
        End Sub

        Public Sub New(sfm As String, category As String)
            Me.sfm = sfm
            Me.category = category
        End Sub

        Public Sub New(sfmCatTuple As Tuple(Of String, String))
            sfm = sfmCatTuple.Item1
            category = sfmCatTuple.Item2
        End Sub

        Public Function ToTuple() As Tuple(Of String, String)
            Return New Tuple (Of String, String)(sfm, category)
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            If TypeOf (obj) Is NoteConfiguration
                Dim other As NoteConfiguration = obj
                Return sfm.Equals(other.sfm) AndAlso category.Equals(other.category)
            Else
                return false
            End If
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' Hashes the joined marker and category, so pairs that are equal under Equals hash
            ' alike.
            Return (sfm & category).GetHashCode()
        End Function
    End Class

    ''' <summary>
    ''' The pairs assigned to the active frame, in display order. Members of a group are kept next
    ''' to each other so that ConvertNoteConfigurationsToNestedStringList can store each group as
    ''' one nested list.
    ''' </summary>
    Private ReadOnly cachedNoteConfiguration As New List(Of NoteConfiguration)

    ''' <summary>
    ''' Rows of the options list as (marker column, category column) text. An empty list means
    ''' GetOptionsList must rebuild it, so any change to assignments has to call
    ''' InvalidateOptionsListCache.
    ''' </summary>
    Private ReadOnly optionListCache As New List(Of Tuple(Of String, String))

    ''' <summary>
    ''' Marker names found in the project's categories; each one produces at least one row in the
    ''' options list.
    ''' </summary>
    Private availableSfmCache As New HashSet(Of String)

    Private ReadOnly allFrameProperties As Dictionary(Of String, SBFrameProperties)

    ''' <summary>
    ''' Every marker/category pair in the current project; as a HashSet of NoteConfiguration,
    ''' repeated pairs collapse into one.
    ''' </summary>
    Private ReadOnly availableOptionsCache As New HashSet(Of NoteConfiguration)

    Private Shared Function TuplesToNoteConfiguration(tuples As IEnumerable(Of Tuple(Of String, String))) As _
            IEnumerable(Of NoteConfiguration)
        Return tuples.Select(Function(x) New NoteConfiguration(x))
    End Function

    ''' <summary>
    ''' Reloads both project caches from the current project's categories. The constructor calls it
    ''' before the lists are set up, because GetOptionsList reads these caches.
    ''' </summary>
    Private Sub GetAndCacheParatextCategoryValues()
        availableOptionsCache.Clear()
        Dim categories = ParatextUtilities.CurrentCategories(Paratext.Data.ScrTextCollection.Get(PAGlobal.CurrentProjectName), Nothing)
        availableOptionsCache.AddRange(TuplesToNoteConfiguration(categories))
        availableSfmCache = ParatextUtilities.GetSBNoteMarkersFromScanResults(categories)
    End Sub

    ''' <summary>
    ''' Group letters handed out in order; at most twelve groups can carry a letter at once.
    ''' </summary>
    Private ReadOnly AVAILABLE_GROUP_DESIGNATORS() _
        As String = { "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L" }

    ''' <summary>
    ''' Command word embedded in the selected list's links and checked by
    ''' SelectionListBeforeNavigate.
    ''' </summary>
    Private Const SET_SFM_NEW_LINE_COMMAND As String = "setnewline"
    ''' <summary>
    ''' Localized label that FindAssignedFrame returns for a pair no frame owns; other code compares
    ''' against it to test for unassigned.
    ''' </summary>
    Private ReadOnly unassignedString As String
    Private ReadOnly allString As String
    ''' <summary>
    ''' Summary labels for markers with several categories: "All" when none of its categories is
    ''' assigned, "All Unused" when some are. GetSelectedOptionsFromOptionsListTuple builds a regex
    ''' from both.
    ''' </summary>
    Private ReadOnly allUnusedString As String

    ''' <summary>
    ''' When set, the "esb" marker is reported as owned by manual sidebars and its new-line toggle
    ''' is blanked.
    ''' </summary>
    Private ReadOnly manualSideBars As Boolean

    ''' <summary>
    ''' Runs designer setup and localization. The public constructor chains here so the localized
    ''' labels exist before any list is rendered.
    ''' </summary>
    Private Sub New()
        InitializeComponent()
        ParatextLocalizer.Ctrl(Me)
        Icon = Module1.PaIcon
        unassignedString = Localizer.Str("Unassigned")
        allString = Localizer.Str("All")
        allUnusedString = Localizer.Str("All Unused")
    End Sub

    Public Sub New(frameProperties As SBFrameProperties,
                   allFrameProperties As Dictionary(Of String, SBFrameProperties),
                   manualSideBars As Boolean)
        Me.New()
        ' Categories must be cached before SetupList, which sets the options list's item count
        ' through GetOptionsList.
        GetAndCacheParatextCategoryValues()
        Me.allFrameProperties = allFrameProperties
        Me.manualSideBars = manualSideBars
        Me.Text = frameProperties.SbfName & " - " & Me.Text
        ' Initialize Controls
        gluePositionDict = New Dictionary(Of GluePositionTypes, String)
        gluePositionDict.Add(GluePositionTypes.GpGlueToPageTop, Localizer.Str("Page Top"))
        gluePositionDict.Add(GluePositionTypes.GpGlueToPageBottom, Localizer.Str("Page Bottom"))
        gluePositionDict.Add(GluePositionTypes.GpGlueToFrameAbove, Localizer.Str("Frame Above"))
        gluePositionDict.Add(GluePositionTypes.GpGlueToFrameBelow, Localizer.Str("Frame Below"))
        gluePositionDict.Add(GluePositionTypes.GpGlueToExistingFrameTop, Localizer.Str("Existing Frame Top"))
        gluePositionDict.Add(GluePositionTypes.GpGlueToExistingFrameBottom, _
                                                       Localizer.Str("Existing Frame Bottom"))
        ' SetupList runs before Init assigns frameProperties. FindAssignedFrame copes with that
        ' because the working list is still empty and it checks frameProperties for Nothing.
        SetupList(HtmlVirtualListControlOptions, True)
        SetupList(HtmlVirtualListControlSelected, False)

        ' The frame switcher lists every frame, including the active one, so that Init can select
        ' it by name.
        ComboBoxActiveFrame.Items.Clear()
        For Each fName As String In allFrameProperties.Keys()
            ComboBoxActiveFrame.Items.Add(fName)
        Next

        Init(frameProperties)
    End Sub

    ''' <summary>
    ''' Loads a frame into the form, replacing all controls and working lists. The constructor calls
    ''' it, and so does every switch of frames.
    ''' </summary>
    Private Sub Init(activeFrameProperties As SBFrameProperties)
        ' frameProperties must be set before SelectedItem. Setting SelectedItem can raise
        ' SelectedIndexChanged, and that handler exits early only because the names already match.
        frameProperties = activeFrameProperties
        ComboBoxActiveFrame.SelectedItem = frameProperties.SbfName
        ' Initialize all of the controls
        TextBoxGutter.Text = frameProperties.Gutter
        ' SbfGeometricBounds indices are top 0, inside 1, bottom 2, outside 3;
        ' UpdateFrameDefinitions writes them back with the same mapping.
        TextBoxTop.Text = frameProperties.SbfGeometricBounds(0)
        TextBoxBottom.Text = frameProperties.SbfGeometricBounds(2)
        TextBoxInside.Text = frameProperties.SbfGeometricBounds(1)
        TextBoxOutside.Text = frameProperties.SbfGeometricBounds(3)
        TextBoxWeight.Text = frameProperties.RuleWeight
        CheckBoxBalance.Checked = frameProperties.SbfBalanceColumns
        ComboBoxColumns.Text = frameProperties.SbfCols.tostring
        CheckBoxRuleAbove.Checked = frameProperties.SbfRuleAbove

        ' A missing list is replaced by an empty one on the frame itself, so later code can clear
        ' and fill it without null checks.
        If frameProperties.SbfSfmNewLines Is Nothing Then
            frameProperties.SbfSfmNewLines = new List(Of Tuple(of String, string))
        End If
        ' A copy, so toggles made in the dialog do not reach the frame until it is saved.
        cachedNewLines = New List(Of Tuple(of String, String))(frameProperties.SbfSfmNewLines)

        If frameProperties.NoteConfiguration Is Nothing Then
            frameProperties.NoteConfiguration = new List(of List(of Tuple(Of String, String)))
        End If

        'Initialize the glue frame box
        TextBoxGlueSpace.Text = frameProperties.GlueToFrameSpace

        ListBoxGrowFrames.Items.Clear()
        ComboBoxGrowFrame.Items.Clear()
        ComboBoxGluePosition.Items.Clear()
        ComboBoxGlueFrame.Items.Clear()

        For Each frameItem As SBGrowToFrameItem In frameProperties.GrowToFrames
            ListBoxGrowFrames.Items.Add(CreateStringFromGrowFrameItem(frameItem))
        Next

        ' A frame cannot grow to itself, so its own name is left out.
        For Each frameName As String In allFrameProperties.Keys
            If frameName = frameProperties.SbfName Then
                Continue For
            Else
                ComboBoxGrowFrame.Items.Add(frameName)
            End If
        Next

        ComboBoxGluePosition.Items.AddRange(gluePositionDict.Values.ToArray())
        ' Selecting through the dictionary requires the frame's GluePosition to be one of the six
        ' keys added in the constructor.
        ComboBoxGluePosition.SelectedItem = gluePositionDict(frameProperties.GluePosition)

        For Each frameName As String In allFrameProperties.Keys
            If frameName = frameProperties.SbfName Then
                Continue For
            End If
            ComboBoxGlueFrame.Items.Add(frameName)

            ' Set the selected glue frame...
            If frameName = frameProperties.GlueToFrame Then
                ' The item just added is the last one, so Count - 1 is its index.
                ComboBoxGlueFrame.SelectedIndex = ComboBoxGlueFrame.Items.Count - 1
            End If
        Next

        ' The body frame keeps an empty working list and both marker lists disabled. Every other
        ' frame loads its stored groups and rebuilds the options rows, since assignment state
        ' depends on which frame is active.
        cachedNoteConfiguration.Clear()
        'Populate markers
        If frameProperties.SbfName <> "body" Then
            cachedNoteConfiguration.AddRange(ConvertNestedStringListToNoteConfigurations(frameProperties.NoteConfiguration))
            InvalidateOptionsListCache()
            HtmlVirtualListControlSelected.Enabled = True
            HtmlVirtualListControlOptions.Enabled = True
            RefreshHtmlLists()
        Else
            RefreshHtmlLists()
            HtmlVirtualListControlSelected.Enabled = False
            HtmlVirtualListControlOptions.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Enabling is left to Load. HandleSfmBoxActivation disables the marker lists when the project
    ''' has no categories, and GlueOptionEnabler matches the glue controls to the initial position.
    ''' </summary>
    Private Sub FrmFrameDefinitions_Load(sender As Object, e As EventArgs) Handles Me.Load
        HandleSfmBoxActivation()
        GlueOptionEnabler()
    End Sub

    Private Function CreateStringFromGrowFrameItem(frameItem As SBGrowToFrameItem) As String
        Return CreateStringFromNameAndSpace(frameItem.GrowToFrameName, frameItem.GrowToSpace)
    End Function

    Private Shared Function CreateStringFromNameAndSpace(frameName As String, growSpace As String) As String
        Return frameName & " - " & growSpace
    End Function

    ''' <summary>
    ''' Inverse of CreateStringFromNameAndSpace: "sidebar - 6pt" gives name "sidebar" and space
    ''' "6pt". Any text after a second " - " is dropped.
    ''' </summary>
    Private Shared Function CreateGrowFrameItemFromString(frameString As String) As SBGrowToFrameItem
        Dim parts As String() = frameString.Split(New String() {" - "}, StringSplitOptions.None)
        Return New SBGrowToFrameItem(parts(0), parts(1))
    End Function

    ''' <summary>
    ''' Copies control values and working lists into fProps. It saves into frameProperties and,
    ''' applied to a clone, detects unsaved changes.
    ''' </summary>
    Private Sub UpdateFrameDefinitions(fProps As SBFrameProperties)
        fProps.SbfGeometricBounds(0) = TextBoxTop.Text
        fProps.SbfGeometricBounds(2) = TextBoxBottom.Text
        fProps.SbfGeometricBounds(3) = TextBoxOutside.Text
        fProps.SbfGeometricBounds(1) = TextBoxInside.Text

        fProps.RuleWeight = TextBoxWeight.Text

        ' Glue settings are written only when a position is chosen; otherwise the earlier values
        ' stay.
        If ComboBoxGluePosition.Text <> "" Then
            fProps.GluePosition = gluePositionDict.ReverseLookup(ComboBoxGluePosition.Text)
            fProps.GlueToFrameSpace = TextBoxGlueSpace.Text
            fProps.GlueToFrame = ComboBoxGlueFrame.Text
        End If

        ' Grow frames are rebuilt from the list box strings, so the list box is their only source.
        fProps.GrowToFrames.Clear()
        For Each frameString In ListBoxGrowFrames.Items
            Dim frameItem As SBGrowToFrameItem = CreateGrowFrameItemFromString(frameString)
            fProps.GrowToFrames.Add(frameItem)
        Next

        ' Keeps SbfSfms in step with the working list. Markers newly present are added once each.
        ' Then any marker with no remaining pair is removed, so a marker stays while at least one
        ' of its categories is assigned.
        For Each sfm As SBSfm in cachedNoteConfiguration.Select(Function(x) New SBSfm(x.sfm)).Distinct()
            If not fprops.SbfSfms.Contains(sfm)
                fProps.SbfSfms.Add(sfm)
            End If
        Next

        fProps.SbfSfms.RemoveAll(Function(x) Not cachedNoteConfiguration.Select(Function(y) y.sfm).Contains(x.SFMName))

        fProps.SbfRuleAbove = CheckBoxRuleAbove.Checked
        fProps.Gutter = TextBoxGutter.Text
        ' Integer.Parse assumes the columns text has passed ValidateFormInputs; the save and
        ' frame-switch paths validate first.
        fProps.SbfCols = Integer.Parse(ComboBoxColumns.Text)
        fProps.SbfBalanceColumns = CheckBoxBalance.Checked
        fProps.SbfSfmNewLines.Clear()
        fProps.SbfSfmNewLines.AddRange(cachedNewLines)
        ' Group letters are not stored; grouping survives only as the nesting of the lists.
        fProps.NoteConfiguration = ConvertNoteConfigurationsToNestedStringList(cachedNoteConfiguration)
    End Sub

    ''' <summary>
    ''' Puts consecutive items that share a group letter into one inner list and gives every
    ''' ungrouped item its own one-item list. For example, x (none), y (A), z (A), w (B) becomes
    ''' [[x], [y, z], [w]]. A new list starts whenever the letter differs from the previous item's,
    ''' so a group's members must be contiguous.
    ''' </summary>
    Private Shared Function ConvertNoteConfigurationsToNestedStringList(noteConfigurations As List(Of NoteConfiguration)) _
        As List(Of List(Of Tuple(Of String, String)))
        Dim outList As New List(Of List(Of Tuple(Of String, String)))
        Dim cachedGroup As String = Nothing
        Dim nonGroupList As New List(Of Tuple(Of String, String))
        For Each config As NoteConfiguration In noteConfigurations
            If config.group Is Nothing Then
                Dim newList As New List(Of Tuple(Of String, String))
                newList.Add(config.ToTuple)
                outList.Add(newList)
            Else
                ' VB string comparison treats Nothing as an empty string, so a grouped item that
                ' comes first or follows an ungrouped one opens a new list.
                If cachedGroup <> config.group
                    Dim newList As New List(Of Tuple(Of String, String))
                    ' Add it to the list of lists
                    outList.Add(newList)
                End If
                ' The last list is the one opened for this group, either just now or by an earlier
                ' member.
                outList(outList.Count - 1).Add(config.ToTuple)
            End If
            cachedGroup = config.group
        Next

        If nonGroupList.Count > 0
            outList.Add(nonGroupList)
        End If
        Return outList
    End Function
    
    ''' <summary>
    ''' Reverses the nesting. Empty lists are skipped, one-item lists become ungrouped pairs, and
    ''' each longer list takes the next letter. For example, [[x], [y, z], [], [u, v]] gives x, then
    ''' y and z in A, then u and v in B. Letters are assigned afresh on each load.
    ''' </summary>
    Private Function ConvertNestedStringListToNoteConfigurations(
                nestedList As List(Of List(Of Tuple(Of String, String)))) As List(Of NoteConfiguration)
        Dim result As New List(Of NoteConfiguration)
        Dim groupCount As Integer = 0
        If Not nestedList Is Nothing
            For Each list As List(Of Tuple(of String, string)) In nestedList
                If list.Count = 0
                    Continue For
                ElseIf list.Count = 1
                    result.Add(New NoteConfiguration(list.First()))
                Else
                    Dim groupName As String = AVAILABLE_GROUP_DESIGNATORS(groupCount)
                    groupCount += 1
                    result.AddRange(list.Select(Function(nameItem) New NoteConfiguration(nameItem, groupName)))
                End If
            Next
        End If

        Return result
    End Function

    ''' <summary>
    ''' Margins, checked as measurements or percentages. The error messages call the inside and
    ''' outside margins left and right.
    ''' </summary>
    Private Function RelativeValidations() As List(Of KeyValuePair(Of Control, String))
        Dim validations As New List(Of KeyValuePair(Of Control, String))
        validations.Add(New KeyValuePair(Of Control, String)(TextBoxTop, "top"))
        validations.Add(New KeyValuePair(Of Control, String)(TextBoxBottom, "bottom"))
        validations.Add(New KeyValuePair(Of Control, String)(TextBoxInside, "left"))
        validations.Add(New KeyValuePair(Of Control, String)(TextBoxOutside, "right"))

        Return validations
    End Function

    ''' <summary>
    ''' Measurements that need absolute units. Grow space is not listed here; ValidateFormInputs
    ''' checks each stored entry, and ValidateGrowFrame checks new ones.
    ''' </summary>
    Private Function NonRelativeValidations() As List(Of KeyValuePair(Of Control, String))
        Dim validations As New List(Of KeyValuePair(Of Control, String))
        validations.Add(New KeyValuePair(Of Control, String)(TextBoxGutter, "gutter"))
        validations.Add(new KeyValuePair(of Control, String)(TextBoxWeight, "weight"))
        validations.Add(new KeyValuePair(of Control, String)(TextBoxGlueSpace, "glue space"))

        Return validations
    End Function

    ''' <summary>
    ''' When any measurement control loses focus, unit-less numbers get their default unit and all
    ''' fields are revalidated. Errors are marked on the controls, with no message box.
    ''' </summary>
    Private Sub SubRunQuickValidation() Handles TextBoxBottom.LostFocus, TextBoxOutside.LostFocus,
        TextBoxInside.LostFocus, TextBoxTop.LostFocus, ComboBoxGlueFrame.LostFocus, TextBoxGlueSpace.LostFocus,
        TextBoxGrowSpace.LostFocus, ComboBoxGluePosition.LostFocus, TextBoxGutter.LostFocus,
        TextBoxWeight.LostFocus, ComboBoxColumns.LostFocus
        AddDefaultUnits()
        ValidateFormInputs()
    End Sub

    Private Sub AddDefaultUnits()
        ' Margins are relative and default to percent. Gutter, glue space, grow space and weight
        ' default to points.
        Dim nonRelatives As Control() = {TextBoxGutter, TextBoxGlueSpace, TextBoxGrowSpace, TextBoxWeight}
        Dim relatives As Control() = {TextBoxBottom, TextBoxInside, TextBoxTop, TextBoxOutside}

        For Each c As Control In nonRelatives
            c.Text = ParseUtilities.AddDefaultUnitIfNecessary(c.Text, MeasuringUnits.MuPoints)
        Next
        For Each c As Control In relatives
            c.Text = ParseUtilities.AddDefaultUnitIfNecessary(c.Text, MeasuringUnits.MuPercent)
        Next
    End Sub

    ''' <summary>
    ''' Checks every field, marks failing controls through the error provider, clears marks on
    ''' passing ones and returns the messages; with complainOnFailure it also shows them together.
    ''' Callers treat a non-empty result as blocking.
    ''' </summary>
    Private Function ValidateFormInputs(Optional complainOnFailure As Boolean = False) _
        As List(Of String)
        Dim errorList As New List(Of String)
        ' Validate relative measurements.
        For Each kvp As KeyValuePair(Of Control, String) In RelativeValidations()
            RaiseErrorOnControl(kvp.Key, String.Format(Localizer.Str("The {0} measurement is not valid."), _
                                                       kvp.Value), errorList, _
                                Not ParseUtilities.ValidateNonNegativeMeasurementOrPct(kvp.Key.Text, True))
        Next
        
        ' Validate  non-relative measurements
        For Each kvp As KeyValuePair(Of Control, String) In NonRelativeValidations()
            RaiseErrorOnControl(kvp.Key, String.Format(Localizer.Str("The {0} measurement is not valid."), _
                                                       kvp.Value), errorList, _
                                Not ParseUtilities.ValidateNonNegativeMeasurement(kvp.Key.Text, True))
        Next

        ' Validate grow frames
        For Each growFrame As String In ListBoxGrowFrames.Items
            ' Every grow entry reports on the same list box, so its icon shows the last entry's
            ' result while errorList keeps every failure.
            Dim gf As SBGrowToFrameItem = CreateGrowFrameItemFromString(growFrame)
            RaiseErrorOnControl(ListBoxGrowFrames, String.Format(Localizer.Str("The {0} measurement is not valid."), _
                                                                 gf.GrowToFrameName & " grow space"), errorList,
                                Not ParseUtilities.ValidateNonNegativeMeasurement(gf.GrowToSpace, True))
        Next

        ' Validate columns.
        RaiseErrorOnControl(ComboBoxColumns, Localizer.Str("The number of columns must be an integer."), _
                            errorList, Not ParseUtilities.ValidateNonNegativeInteger(ComboBoxColumns.Text))

        ' A glue frame is required for every position except page top and page bottom; an empty
        ' glue position also counts as requiring one.
        If ComboBoxGlueFrame.Text = "" Then
            RaiseErrorOnControl(ComboBoxGlueFrame, _
                                Localizer.Str("Your glue position requires a glue frame, and you have not specified one."), _
                                errorList, _
                                ComboBoxGluePosition.Text <> gluePositionDict(GluePositionTypes.GpGlueToPageTop) _
                                AndAlso ComboBoxGluePosition.Text <> gluePositionDict(GluePositionTypes.GpGlueToPageBottom))
        End If

        ' Messages are joined one per line into a single dialog.
        If errorList.Count > 0 And complainOnFailure Then
            Dim strcum As String = ""
            For Each s As String in errorList
                strcum &= s & vbCrLf
            Next
            MessageBox.Show(Localizer.Str("Invalid Inputs") & ":" & vbCrLf & strcum, Localizer.Str("Frame Definitions"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        Return errorList
    End Function

    ''' <summary>
    ''' Sets or clears the control's error mark on each call, which is why every check runs each
    ''' time: that is what removes stale marks.
    ''' </summary>
    Private Sub RaiseErrorOnControl(c As Control, errorMessage As String, errorList As List(Of String), isError As Boolean)
        If isError Then
            Dim em As String = errorMessage
            errorList.Add(em)
            ErrorProviderValidation.SetError(c, em)
        Else
            ErrorProviderValidation.SetError(c, "")
        End If
    End Sub

    ''' <summary>
    ''' Owner-draws the tab labels. Text starts 6 pixels in and is centred vertically: a 20-pixel
    ''' tab with 13-pixel text starts 3.5, rounded to 4, pixels down. The selected tab uses a bold
    ''' font one point larger.
    ''' </summary>
    Private Sub TabControl1_DrawItem(sender As Object, e As DrawItemEventArgs) _
        Handles TabControl1.DrawItem
        Dim tabCtrl As TabControl = CType(sender, TabControl)
        Dim g As Graphics = e.Graphics
        Dim tabText As String = tabCtrl.TabPages(e.Index).Text
        Dim ts As SizeF = g.MeasureString(tabText, tabCtrl.Font)
        Dim l As Integer = e.Bounds.Left + 6
        Dim t As Integer = e.Bounds.Top + ((e.Bounds.Height - ts.Height) / 2)
        If Convert.ToBoolean(e.State And DrawItemState.Selected) Then
            Dim boldFont As New Font(TabControl1.Font.Name, _
                        TabControl1.Font.Size + 1, _
                        FontStyle.Bold)
            g.DrawString(tabText, boldFont, Brushes.Black, l, t)
        Else
            g.DrawString(tabText, tabCtrl.Font, Brushes.Black, l, t)
        End If
    End Sub

    ''' <summary>
    ''' Nothing is written unless every input validates. The edits then go into the active frame
    ''' object, which is the same object held in allFrameProperties.
    ''' </summary>
    Private Sub ButtonSave_Click(sender As Object, e As EventArgs) Handles ButtonSave.Click
        If ValidateFormInputs(True).Count > 0 Then Exit Sub
        UpdateFrameDefinitions(frameProperties)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        ' Confirmation is asked only when the controls differ from the stored frame.
        If FrameDefinitionsChanged() Then
            Dim result As DialogResult = Windows.Forms.MessageBox.Show(
                Localizer.Str("All unsaved changes will be lost. Are you sure?"),
                Localizer.Str("Discard changes?"),
                MessageBoxButtons.OKCancel)
            If result = DialogResult.Cancel
                Exit Sub
            End If
        End If
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns Nothing when the entry is acceptable, otherwise the message to show. The name must
    ''' be non-empty, the spacing a non-negative measurement, and each target frame may appear only
    ''' once.
    ''' </summary>
    Private Function ValidateGrowFrame(growName As String, growSpace As String) As String
        If Not growName <> "" Then
            Return Localizer.Str("A grow to frame name must be specified")
        ElseIf Not ParseUtilities.ValidateNonNegativeMeasurement(growSpace, True) Then
            Return Localizer.Str("The grow to spacing must be a positive number with units")
        Else
            For Each existingGrowFrame As Object In ListBoxGrowFrames.Items
                Dim sbFrameItem As SBGrowToFrameItem = CreateGrowFrameItemFromString(existingGrowFrame.ToString)
                If sbFrameItem.GrowToFrameName = growName Then
                    Return Localizer.Str("This frame is already being grown to. Please remove the existing grow frame " & _
                                         "to change the results.")
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Validation runs before the add; on error the list is unchanged.
    ''' </summary>
    Private Sub ButtonAddGrowFrame_Click(sender As Object, e As EventArgs) Handles ButtonAddGrowFrame.Click
        ListBoxGrowFrames.BeginUpdate()
        Dim errorString As String = ValidateGrowFrame(ComboBoxGrowFrame.Text, TextBoxGrowSpace.Text)
        If errorString Is Nothing Then
            ListBoxGrowFrames.Items.Add(CreateStringFromNameAndSpace(ComboBoxGrowFrame.Text, TextBoxGrowSpace.Text))
        Else
            MessageBox.Show(errorString, Localizer.Str("Frame Definitions"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        ListBoxGrowFrames.EndUpdate()
    End Sub

    Private Sub ButtonRemoveGrowFrame_Click(sender As Object, e As EventArgs) Handles ButtonRemoveGrowFrame.Click
        ListBoxGrowFrames.BeginUpdate()
        If ListBoxGrowFrames.SelectedIndex >= 0 Then
            ListBoxGrowFrames.Items.RemoveAt(ListBoxGrowFrames.SelectedIndex)
        Else
            MessageBox.Show(Localizer.Str("You must select a frame before deleting it."), _
                            Localizer.Str("Frame Definitions"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        ListBoxGrowFrames.EndUpdate()
    End Sub

    ''' <summary>
    ''' Init has already disabled the body frame's lists. Other frames get usable marker lists only
    ''' if the project has at least one category.
    ''' </summary>
    Private Sub HandleSfmBoxActivation()
        If frameProperties.SbfName = "body" Then
            Exit Sub
        End If
        HtmlVirtualListControlOptions.Enabled = availableOptionsCache.Any
        HtmlVirtualListControlSelected.Enabled = HtmlVirtualListControlOptions.Enabled
    End Sub

    ''' <summary>
    ''' Returns the position of the group's first member, or 0 when no item has that group.
    ''' </summary>
    Private Shared Function GetIndexOfFirstItemOfGroup(group As String, configList As List(Of NoteConfiguration)) As Integer
        For Each config As NoteConfiguration In configList
            If config.group = group
                Return configList.IndexOf(config)
            End If
        Next

        return 0
    End Function

    Private Shared Function GetAllItemsInGroup(group As String, configList As List(Of NoteConfiguration)) As List(Of NoteConfiguration)
        Dim result As New List(Of NoteConfiguration)
        If group Is Nothing Then
            Return result
        End If
        For Each config As NoteConfiguration In configList
            If config.group = group
               result.Add(config) 
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Moves one item up a step, but jumps over a whole different group rather than entering it. In
    ''' a, B1, B2, c, moving c targets index 1, the position of B1, which puts c above the B group.
    ''' Moving within the same group, or past an ungrouped item, is a single step.
    ''' </summary>
    Private Shared Sub MoveSelectedItemUp(configList As List(Of NoteConfiguration), configToMove As NoteConfiguration)
        If configToMove Is configList.First() Then Exit Sub

        Dim itemIndex As Integer = configList.IndexOf(configToMove)
        Dim abovingItem As NoteConfiguration = configList(itemIndex - 1)
        Dim newIndex As Integer
        If abovingItem.group isNot Nothing AndAlso abovingItem.group <> configToMove.group
            newIndex = GetIndexOfFirstItemOfGroup(abovingItem.group, configList)
        Else
            newIndex = itemIndex - 1

        End If

        ListUtilities.MoveItemToIndex(configList, itemIndex, newIndex)
    End Sub

    ''' <summary>
    ''' Moves one item down, stepping over a whole group. For an ungrouped item, the next item is
    ''' pulled above it and EnsureProperItemOrdering then gathers the rest of that group: c, B1, B2
    ''' becomes B1, c, B2 and then B1, B2, c. For a grouped item, the next item moves to the top of
    ''' the mover's group: A1, A2, d becomes d, A1, A2.
    ''' </summary>
    Private Shared Sub MoveSelectedItemDown(configList As List(Of NoteConfiguration), configToMove As NoteConfiguration)
        If configToMove Is configList.Last() Then Exit Sub

        Dim itemIndex As Integer = configList.IndexOf(configToMove)
        Dim belowingItem As NoteConfiguration = configList(itemIndex + 1)
        If belowingItem.group <> configToMove.group
            ' The item we're moving to is a different group. If we're unheaded, then go BENEATH the group
            ' Otherwise, go ABOVE it
            If configToMove.group Is Nothing Then
                ' move it above specially
                ListUtilities.MoveItemToIndex(configList, configList.IndexOf(belowingItem), itemIndex)
            Else
                ListUtilities.MoveItemToIndex(configList, configList.IndexOf(belowingItem), _
                                              GetIndexOfFirstItemOfGroup(configToMove.group, configList))
            End If
        Else
            ListUtilities.MoveItemToIndex(configList, itemIndex, itemIndex + 1)
        End If
    End Sub

    ''' <summary>
    ''' Dissolves one-member groups first. Then, for each group in order of first appearance, it
    ''' pulls all members to directly after the first member's position, so A1, x, A2 becomes A1,
    ''' A2, x. The loop runs over a copy because the list is reordered inside it.
    ''' </summary>
    Private Sub EnsureProperItemOrdering(configList As List(Of NoteConfiguration))
        Dim encounteredGroups As New List(Of String)
        DestroySingleMemberGroups(configList)
        For Each config As NoteConfiguration in configList.ToList()
            If config.group IsNot Nothing AndAlso Not encounteredGroups.Contains(config.group)
                    Dim index As Integer = configList.IndexOf(config) ' keep where it was!
                    For Each groupItem As NoteConfiguration in GetAllItemsInGroup(config.group, configList)
                        ListUtilities.MoveItemToIndex(configList, configList.IndexOf(groupItem), index)
                        index += 1
                    Next
                    encounteredGroups.Add(config.group)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A group with a single member loses its letter, matching how a one-item list is stored as
    ''' ungrouped anyway.
    ''' </summary>
    Private Shared Sub DestroySingleMemberGroups(configList As List(Of NoteConfiguration))
        For Each config As NoteConfiguration in configList
            Dim ourName As String = config.group
            If ourName Is Nothing
                Continue For
            End If

            If configList.Where(Function(x) x.group = ourname).Count() = 1
                ' DESTROY
                config.group = Nothing
            End If
        Next
    End Sub

    Private Sub ComboBoxGluePosition_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles ComboBoxGluePosition.SelectedIndexChanged
        GlueOptionEnabler()
    End Sub

    ''' <summary>
    ''' Page-top and page-bottom positions need no glue frame, so it is cleared and disabled; other
    ''' positions enable it. The spacing box is enabled whenever a position is chosen. With no
    ''' position, both are disabled.
    ''' </summary>
    Private Sub GlueOptionEnabler()
        If ComboBoxGluePosition.Text <> "" Then
            Dim glueValue As GluePositionTypes = _
                gluePositionDict.ReverseLookup(ComboBoxGluePosition.Text)

            Dim enableFrameSelection As Boolean = True
            If glueValue = GluePositionTypes.GpGlueToPageTop _
                OrElse glueValue = GluePositionTypes.GpGlueToPageBottom Then
                enableFrameSelection = False
                ComboBoxGlueFrame.Text = ""
            End If

            ComboBoxGlueFrame.Enabled = enableFrameSelection
            TextBoxGlueSpace.Enabled = True
        Else
            TextBoxGlueSpace.Enabled = False
            ComboBoxGlueFrame.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the shared look and multi-selection to a virtual list. Setting ItemCount through the
    ''' refresh calls makes the control request rows through RenderItem. Only the selected list
    ''' handles navigation, since only its rows carry links.
    ''' </summary>
    Private Sub SetupList(control As HtmlVirtualListControl, isOptions As Boolean)
        control.BackColor = Color.White
        control.BorderStyle = BorderStyle.FixedSingle
        control.MinItemHeight = 12
        control.SelectionMode = SelectionMode.MultiExtended
        control.Css = ResourceUtilities.GetStringResource("FrameDefinitionsCss")
        control.ForceArrowCursor = False

        If isOptions Then
            control.HeaderHtml = "<th>Marker</th><th>Category</th><th>Frame</th>"
            RefreshOptionsList()
        Else
            control.HeaderHtml = "<th>Marker</th><th>Category</th><th>New Line</th><th>Group</th>"
            AddHandler control.HtmlEditor.BeforeNavigate, AddressOf SelectionListBeforeNavigate
            RefreshSelectedList()
        End If

    End Sub

    ''' <summary>
    ''' Renders one options row by expanding it to the pairs it stands for. The marker and category
    ''' cells are marked unassigned if any of those pairs is unassigned, and the frame cell is
    ''' filled only for a single-pair row. A summary row with no unassigned categories expands to
    ''' nothing, so it shows as assigned.
    ''' </summary>
    Private Sub RenderOptionList(sender As Object, e As HtmlVirtualListItemRenderEventArgs) _
        Handles HtmlVirtualListControlOptions.RenderItem
        Dim matchingTuple As Tuple(Of String, String) = GetOptionsList()(e.Index)
        Dim matchingSetOfCombos As List(of NoteConfiguration) = GetSelectedOptionsFromOptionsListTuple(matchingTuple)

        ' Get the class
        Dim assignedTo As String
        If matchingSetOfCombos.Any(Function(x) FindAssignedFrame(x) = unassignedString)
            assignedTo = "frame_unassigned"
        Else
            assignedTo = "frame_assigned"
        End If
        Dim tdClass As String = String.Format("class='{0}'", assignedTo)

        Dim assignedFrame As String = ""
        If matchingSetOfCombos.Count = 1
            assignedFrame = FindAssignedFrame(matchingSetOfCombos.First())
        End If

        e.Html = String.Format("<td {0}>{1}</td><td {2}>{3}</td><td class='frame_cell'>{4}</td>", _
                               tdClass, matchingTuple.Item1, tdClass, matchingTuple.Item2, assignedFrame)
    End Sub

    ''' <summary>
    ''' Builds the rows lazily and reuses them until invalidated. A marker with one category gives
    ''' one row. With several, it gives a summary row, then one row per category prefixed with "‣ ":
    ''' three categories with one assigned elsewhere give "All Unused (2)". A marker with no
    ''' category gives a row with an empty category. An empty result is rebuilt on every call.
    ''' </summary>
    Private Function GetOptionsList() As List(Of Tuple(Of String, String))
        If optionListCache.Count > 0
            ' Return it if it's there already
            Return optionListCache
        End If
        For Each sfm As String In availableSfmCache
            Dim total As Integer = availableOptionsCache.Where(Function(x) x.sfm = sfm).Count
            Dim unassigned As Integer = availableOptionsCache _
                .Where(Function(x) x.sfm = sfm AndAlso FindAssignedFrame(x) = unassignedString).Count()
            Dim allValue As String = ""
            If total = 1
                allValue = availableOptionsCache.First(Function(x) x.sfm = sfm).category
            ElseIf total > 1
                allValue = String.Format("{0} ({1})", If(total > unassigned, allUnusedString , allString), unassigned)
            End If

            optionListCache.Add(New Tuple(Of String, String)(sfm, allValue))
            If total > 1
                For Each s As String in availableOptionsCache.Where(Function(x) x.sfm = sfm).
                        Select(Function(x) x.category)
                    optionListCache.Add(New Tuple(Of String, String)("‣ " & sfm, s))
                Next
            End If
        Next

        Return optionListCache
    End Function

    Private Sub InvalidateOptionsListCache()
        optionListCache.Clear()
    End Sub

    ''' <summary>
    ''' Renders one selected-list row with its marker, category, new-line checkbox link and group
    ''' letter. The link target is marker:category:command, which SelectionListBeforeNavigate
    ''' parses.
    ''' </summary>
    Private Sub RenderSelectionList(sender As Object, e As HtmlVirtualListItemRenderEventArgs) _
        Handles HtmlVirtualListControlSelected.RenderItem
        Dim thisTuple As NoteConfiguration = cachedNoteConfiguration(e.Index)
        ' Checked when the pair is in cachedNewLines; tuple equality compares both strings.
        Dim symbol As Char = If(cachedNewLines.Contains(thisTuple.ToTuple()), ChrW(&H2611), ChrW(&H2610))
        ' With manual sidebars, "esb" shows a blank instead of a checkbox.
        If thisTuple.sfm.ToLowerInvariant() = "esb" AndAlso manualSideBars
            symbol = " "c
        End If
        Dim ridiculousanchor = String.Format("<a href='{0}:{1}:{2}'>{3}</a>", _
                                             thisTuple.sfm, thisTuple.category, SET_SFM_NEW_LINE_COMMAND, symbol)
        e.Html = String.Format("<td>{0}</td><td>{1}</td><td>{2}</td><td>{3}</td>", _
                               thisTuple.sfm, thisTuple.category, ridiculousanchor, thisTuple.group)
    End Sub

    ''' <summary>
    ''' Handles clicks on the new-line links. It splits the target on colons into marker, category
    ''' and command, toggles the pair in cachedNewLines and redraws both lists.
    ''' </summary>
    Private Sub SelectionListBeforeNavigate(sender As Object, e As BeforeNavigateEventArgs)
        ' Parse
        Dim components As String() = e.Target.Split(":"c)
        Dim sfm As String = components(0)
        Dim category As String = components(1)
        Dim command As String = components(2)

        'Command time!
        Dim theTuple As new NoteConfiguration(sfm, category)

        If command = SET_SFM_NEW_LINE_COMMAND
            If cachedNewLines.Contains(theTuple.ToTuple)
                cachedNewLines.Remove(theTuple.ToTuple)
            Else
                cachedNewLines.Add(theTuple.ToTuple)
            End If
        End If

        RefreshHtmlLists()
    End Sub

    ''' <summary>
    ''' Finds which frame owns a pair, checking in order: manual sidebars for "esb", the active
    ''' frame's working list, then every other frame's stored configuration. It returns
    ''' unassignedString if none matches. The active frame's stored configuration is skipped so
    ''' unsaved edits in the working list take its place.
    ''' </summary>
    Private Function FindAssignedFrame(combination As NoteConfiguration) As String
        If manualSideBars AndAlso combination.sfm = "esb"
            Return Localizer.Str("Manual Sidebars")
        End If
        If cachedNoteConfiguration.Contains(combination)
            Return frameProperties.SbfName
        End If
        For Each frameProp As SBFrameProperties In allFrameProperties.Values()
            ' The Nothing check lets this run from the constructor, before Init has set
            ' frameProperties.
            If Not frameProperties Is Nothing AndAlso frameProp.SbfName = frameProperties.SbfName
                Continue For
            End If

            If frameProp.NoNoteConfiguration
                Continue For
            End If

            For Each groupList As List(Of Tuple(Of String, String)) In frameProp.NoteConfiguration
                For Each item As Tuple(Of String, String) In groupList
                    Dim beep As New NoteConfiguration(item)
                    If beep.Equals(combination)
                        Return frameProp.SbfName
                    End If
                Next
            Next
        Next

        Return unassignedString
    End Function

    ''' <summary>
    ''' Setting ItemCount makes the virtual list redraw its rows with the current assignments.
    ''' </summary>
    Private Sub RefreshOptionsList()
        HtmlVirtualListControlOptions.ItemCount = GetOptionsList().Count()
    End Sub

    Private Sub RefreshSelectedList()
        HtmlVirtualListControlSelected.ItemCount = cachedNoteConfiguration.Count()
    End Sub

    Private Sub RefreshHtmlLists()
        RefreshOptionsList()
        RefreshSelectedList()
    End Sub

    ''' <summary>
    ''' Maps an options row back to pairs. A regex of the known study-bible markers pulls out the
    ''' marker name, which drops the "‣ " prefix. A summary row ("All (n)" or "All Unused (n)")
    ''' expands to every unassigned category of that marker; any other row gives its single pair.
    ''' </summary>
    Private Function GetSelectedOptionsFromOptionsListTuple(optionListTuple As Tuple(Of String, String)) As List(Of NoteConfiguration)
        Dim outList As New List(Of NoteConfiguration)
        Dim rgx As New Regex(String.Format("({0})", String.Join("|", ParatextUtilities.POTENTIAL_STUDY_BIBLE_MARKERS)))
        Dim rgx2 As New Regex("(" & allString & "|" & allUnusedString & ") \(\d+\)")
        Dim sfm As String = rgx.Match(optionListTuple.Item1).Groups(1).Value
        If rgx2.IsMatch(optionListTuple.Item2) Then
            outList.AddRange(availableOptionsCache.Where(Function(x) x.sfm = sfm AndAlso
                                                                     FindAssignedFrame(x) = unassignedString) _
                .Select(Function(x) New NoteConfiguration(sfm, x.category)))
        Else
            outList.Add(New NoteConfiguration(sfm, optionListTuple.Item2))
        End If

        Return outList
    End Function

    ''' <summary>
    ''' Assigns the chosen pairs to this frame. Pairs already present or owned by another frame are
    ''' skipped, so selecting a summary row together with its sub-rows adds each pair once. The
    ''' options rows are then rebuilt because assignment counts changed.
    ''' </summary>
    Private Sub ButtonMoveRight_Click(sender As Object, e As EventArgs) Handles ButtonMoveRight.Click
        Dim selectedCategories As New List(Of NoteConfiguration)
        For Each i As Integer In HtmlVirtualListControlOptions.SelectedIndices()
            selectedCategories.AddRange(GetSelectedOptionsFromOptionsListTuple(GetOptionsList()(i)))
        Next

        For Each category In selectedCategories
            If Not cachedNoteConfiguration.Contains(category) AndAlso FindAssignedFrame(category) = unassignedString
                cachedNoteConfiguration.Add(category)
            End If
        Next

        InvalidateOptionsListCache()
        RefreshHtmlLists()
    End Sub

    ''' <summary>
    ''' Indices are collected before anything is removed so they do not shift; removal matches by
    ''' marker and category.
    ''' </summary>
    Private Sub ButtonMoveLeft_Click(sender As Object, e As EventArgs) Handles ButtonMoveLeft.Click
        Dim toBeRemoved As New List(Of NoteConfiguration)
        For Each i As Integer In HtmlVirtualListControlSelected.SelectedIndices()
            toBeRemoved.Add(cachedNoteConfiguration(i))
        Next

        For Each r In toBeRemoved
            cachedNoteConfiguration.Remove(r)
        Next

        InvalidateOptionsListCache()
        RefreshHtmlLists()
    End Sub

    ''' <summary>
    ''' Gives all selected items, when more than one, the first letter no item uses. The reordering
    ''' that follows can dissolve an old group: if A held x and y, and y joins a new group B with z,
    ''' x is left alone and becomes ungrouped. Selection is cleared because indices have moved.
    ''' </summary>
    Private Sub ButtonGroup_Click(sender As Object, e As EventArgs) Handles ButtonGroup.Click
        If HtmlVirtualListControlSelected.SelectedIndices().Count() > 1
            ' Find next available letter
            Dim newLetter As String = AVAILABLE_GROUP_DESIGNATORS.Where(Function(x) 
                Return Not cachedNoteConfiguration.Select(Function(y) y.group).ToList().Contains(x)
            End Function).First()

            For Each i As Integer In HtmlVirtualListControlSelected.SelectedIndices()
                cachedNoteConfiguration(i).group = newLetter
            Next
        End If

        EnsureProperItemOrdering(cachedNoteConfiguration)
        HtmlVirtualListControlSelected.SelectedIndex = - 1
        RefreshSelectedList()
    End Sub

    ''' <summary>
    ''' Clearing letters can leave a group with one member, which EnsureProperItemOrdering then
    ''' dissolves.
    ''' </summary>
    Private Sub ButtonUngroup_Click(sender As Object, e As EventArgs) Handles ButtonUngroup.Click
        For Each i As Integer in HtmlVirtualListControlSelected.SelectedIndices()
            cachedNoteConfiguration(i).group = nothing
        Next

        EnsureProperItemOrdering(cachedNoteConfiguration)

        HtmlVirtualListControlSelected.SelectedIndex = -1

        RefreshSelectedList()
    End Sub

    ''' <summary>
    ''' Moves only the first selected item, then reorders and reselects it by marker and category,
    ''' since its index may change by more than one.
    ''' </summary>
    Private Sub ButtonMoveDown_Click(sender As Object, e As EventArgs) Handles ButtonMoveDown.Click
        ' Get the currently selected item
        If HtmlVirtualListControlSelected.SelectedIndices().Count() = 0
            Exit Sub
        End If
        Dim index As Integer = HtmlVirtualListControlSelected.SelectedIndices().First()
        If index = cachedNoteConfiguration.Count - 1
            Exit Sub
        End If
        Dim thisItem As NoteConfiguration = cachedNoteConfiguration(index)
        If thisItem Is Nothing
            Exit Sub
        End If
        
        ' Calculate index to move it to
        MoveSelectedItemDown(cachedNoteConfiguration, thisItem)
        EnsureProperItemOrdering(cachedNoteConfiguration)
        HtmlVirtualListControlSelected.SelectedIndex = cachedNoteConfiguration.IndexOf(thisItem)
        RefreshSelectedList()
    End Sub

    ''' <summary>
    ''' Like moving down: only the first selected item moves, then the list is reordered and the
    ''' item reselected.
    ''' </summary>
    Private Sub ButtonMoveUp_Click(sender As Object, e As EventArgs) Handles ButtonMoveUp.Click
        ' Get the currently selected item
        If HtmlVirtualListControlSelected.SelectedIndices().Count() = 0
            Exit Sub
        End If
        Dim index As Integer = HtmlVirtualListControlSelected.SelectedIndices().First()
        If index = 0
            Exit Sub
        End If
        Dim thisItem As NoteConfiguration = cachedNoteConfiguration(index)
        If thisItem Is Nothing
            Exit Sub
        End If

        MoveSelectedItemUp(cachedNoteConfiguration, thisItem)
        EnsureProperItemOrdering(cachedNoteConfiguration)

        HtmlVirtualListControlSelected.SelectedIndex = cachedNoteConfiguration.IndexOf(thisItem)
        RefreshSelectedList()
    End Sub

    ''' <summary>
    ''' Detects unsaved edits by applying the controls to a clone and comparing the two; relies on
    ''' SBFrameProperties' Clone and Equals.
    ''' </summary>
    Private Function FrameDefinitionsChanged() As Boolean
        Dim compare As SBFrameProperties = frameProperties.Clone()
        UpdateFrameDefinitions(compare)
        return Not compare.Equals(frameProperties)
    End Function

    ''' <summary>
    ''' Switching frames validates the inputs, asks before saving changes, writes them into the
    ''' current frame and loads the new one. Saving first lets the new frame's options list see the
    ''' old frame's assignments as taken.
    ''' </summary>
    Private Sub ComboBoxActiveFrame_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxActiveFrame.SelectedIndexChanged
        Dim activeFrameName As String = ComboBoxActiveFrame.SelectedItem.ToString()
        If frameProperties.SbfName = activeFrameName Then
            Exit Sub ' no change!
        End If

        If ValidateFormInputs(True).Count > 0 
            Exit Sub
        End If

        If FrameDefinitionsChanged()
            Dim result As DialogResult = MessageBox.Show(
                Localizer.Str("Changing frames will save the changes you have made to the current frame. Are you sure you want to continue?"), 
                Localizer.Str("Save changes?"), 
                MessageBoxButtons.OKCancel
            )
            If result = System.Windows.Forms.DialogResult.Cancel
                ' Restoring the selection raises this handler again, which then exits at the name
                ' check.
                ComboBoxActiveFrame.SelectedItem = frameProperties.SbfName
                Exit Sub
            End If

            UpdateFrameDefinitions(frameProperties)
        End If

        Init(allFrameProperties(activeFrameName))
    End Sub
End Class
End Namespace
