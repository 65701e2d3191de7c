' A dialog for managing the document's two InDesign asset libraries, one of used items and one of
' available items: it moves selected assets between them and changes their status. The public
' constructor fetches both libraries from the ClsSBDocument once. Each status handler reads the
' current selection in that library's panel through SelectedAsset, then moves or changes the asset
' and asks the document to update that asset's description. The status and go-to handlers run
' inside CatchClickExceptions, so the InvalidPADataException they throw for a missing library or
' an empty selection goes to that helper instead of leaving the event. The form's position is
' restored on load and saved when it closes.
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Utilities

Namespace PublishingAssistant
Public Class FrmLibraryManager
    ''' <summary>
    ''' Both library references are read once in the constructor and kept for the form's lifetime,
    ''' so a library the document creates later is not seen here.
    ''' </summary>
    Private ReadOnly m_SBDoc As ClsSBDocument
    Private ReadOnly m_UsedLib As InDesign.Library
    Private ReadOnly m_AvailableLib As InDesign.Library

    ''' <summary>
    ''' Private, so the form can only be built through the constructor that takes a document, which
    ''' chains to this one for the UI setup first.
    ''' </summary>
    Private Sub New()
        InitializeComponent()
        NetLoc.ParatextLocalizer.Ctrl(Me)
        Icon = PaIcon
    End Sub

    Public Sub New(sbDoc As ClsSBDocument)
        Me.New()
        m_SBDoc = sbDoc
        m_UsedLib = m_SBDoc.UsedItemsLibrary(False)
        m_AvailableLib = m_SBDoc.AvailableItemsLibrary(False)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        ' Hides rather than closes, so the instance keeps its library references and can be shown
        ' again.
        Me.Hide()
    End Sub

    Private Sub FrmLibraryManager_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        PAGlobal.AppSettings.SaveFormPosition(Me)
    End Sub

    Private Sub FrmLibraryManager_Load(sender As Object, e As EventArgs) Handles Me.Load
        PAGlobal.AppSettings.SetFormPosition(Me, True)
    End Sub

    Private Sub ButtonRefreshLibraries_Click(sender As Object, e As EventArgs) Handles ButtonRefreshLibraries.Click
        DebugUtilities.LogKeys("ClickRefreshLibraries", False, False, False)

        Cursor = Cursors.WaitCursor

        ' Find pictures with keys that don't have entries in any library, and create entries for them in the Available library
        Dim pics = m_SBDoc.CreateManualInsertionItemsCollection()

        ' Loops over a ToList snapshot because removing keys from pics while enumerating it
        ' directly would invalidate the enumerator.
        For Each kvp In pics.ToList()
            ' An entry is kept only if its value is found in neither library. For example, with
            ' three pictures where one is in Available and one is in Used, only one is left to
            ' add.
            If (m_AvailableLib.AssetGet(kvp.Value) IsNot Nothing OrElse _
                m_UsedLib.AssetGet(kvp.Value) IsNot Nothing) Then
                pics.Remove(kvp.Key)
            End If
        Next
        ' Skips the add call when every picture already has a library entry.
        If pics.Count > 0 Then
            m_SBDoc.AddItemsToLibrary(pics)
        End If

        ' Runs whether or not anything was added.
        m_SBDoc.UpdateLibraries()

        Cursor = Cursors.Default

    End Sub

    Private Sub ButtonResetNotUsingStatus_Click(sender As Object, e As EventArgs) Handles ButtonResetNotUsingStatus.Click
        DebugUtilities.CatchClickExceptions(
            Sub()
                DebugUtilities.LogKeys("ClickResetNotUsingStatus", False, False, False)

                If IsNothing(m_UsedLib) Then
                    Throw New InvalidPADataException("There is no used asset library.", NetLoc.Localizer.Str("There is no used asset library.", "", "", ""))
                End If
                Dim asset = SelectedAsset(m_UsedLib)
                ' Only an asset marked NotUsing goes back to Available; any other selected asset
                ' is left as it is, with no message.
                If asset IsNot Nothing AndAlso asset.StatusGet = IDExtensionsForSBAssets.AssetStatusTypes.NotUsing Then
                    ' MoveAsset returns the asset in the target library, and that returned asset
                    ' is the one whose description gets updated.
                    Dim newAsset = IDUtilities.MoveAsset(asset, m_UsedLib, m_AvailableLib)
                    m_SBDoc.UpdateAssetDescription(newAsset)
                End If

            End Sub
            )
    End Sub

    ''' <summary>
    ''' Throws when nothing is selected; when several items are selected, only the first is
    ''' returned.
    ''' </summary>
    Private Shared Function SelectedAsset(library As InDesign.Library) As InDesign.Asset
        Dim libPanel As InDesign.LibraryPanel = MyExtensions.MyAssociatedLibraryPanel(library)
        Dim selectedElements As InDesign.Objects = libPanel.Selection
        If selectedElements.Count = 0 Then
            Throw New InvalidPADataException("You need to select a library item.",
                            NetLoc.Localizer.Str("You need to select a library item.", "", "", ""))
        End If
        Return selectedElements.FirstItem()
    End Function

    Private Sub ButtonSetNotUsingStatus_Click(sender As Object, e As EventArgs) Handles ButtonSetUsingStatus.Click
        DebugUtilities.CatchClickExceptions(
            Sub()
                DebugUtilities.LogKeys("ClickSetNotUsingStatus", False, False, False)

                If IsNothing(m_AvailableLib) Then
                    Throw New InvalidPADataException("There is no available asset library.", NetLoc.Localizer.Str("There is no available asset library.", "", "", ""))
                End If
                Cursor = Cursors.WaitCursor
                Dim asset = SelectedAsset(m_AvailableLib)
                If asset IsNot Nothing Then
                    Dim newAsset = IDUtilities.MoveAsset(asset, m_AvailableLib, m_UsedLib)
                    ' The status is set on the moved copy, after the move, so it is the copy in
                    ' the Used library that gets marked NotUsing.
                    newAsset.StatusSet(IDExtensionsForSBAssets.AssetStatusTypes.NotUsing)
                    m_SBDoc.UpdateAssetDescription(newAsset)
                End If
                Cursor = Cursors.Default
            End Sub
            )
    End Sub
    Private Sub ButtonSetDontWarnStatus_Click(sender As Object, e As EventArgs) Handles ButtonSetDontWarnStatus.Click
        DebugUtilities.CatchClickExceptions(
            Sub()
                DebugUtilities.LogKeys("ClickSetDontWarnStatus", False, False, False)

                If IsNothing(m_AvailableLib) Then

                    Throw New InvalidPADataException("There is no available asset library.", NetLoc.Localizer.Str("There is no available asset library.", "", "", ""))
                End If
                Cursor = Cursors.WaitCursor
                Dim asset = SelectedAsset(m_AvailableLib)
                If asset IsNot Nothing Then
                    ' Changes the status in place; unlike the NotUsing handlers, the asset stays
                    ' in its library.
                    asset.StatusSet(IDExtensionsForSBAssets.AssetStatusTypes.NoWarning)
                    m_SBDoc.UpdateAssetDescription(asset)
                End If
                Cursor = Cursors.Default
            End Sub
            )
    End Sub

    Private Sub ButtonResetDontWarnStatus_Click(sender As Object, e As EventArgs) Handles ButtonResetDontWarnStatus.Click
        DebugUtilities.CatchClickExceptions(
            Sub()
                DebugUtilities.LogKeys("ClickResetDontWarnStatus", False, False, False)

                If IsNothing(m_AvailableLib) Then
                    Throw New InvalidPADataException("There is no available asset library.", NetLoc.Localizer.Str("There is no available asset library.", "", "", ""))
                End If
                Cursor = Cursors.WaitCursor
                Dim asset = SelectedAsset(m_AvailableLib)
                If asset IsNot Nothing Then
                    asset.StatusSet(IDExtensionsForSBAssets.AssetStatusTypes.NoStatus)
                    m_SBDoc.UpdateAssetDescription(asset)
                End If
                Cursor = Cursors.Default
            End Sub
            )
    End Sub

    Private Sub ButtonGotoItemLocation_Click(sender As Object, e As EventArgs) Handles ButtonGotoItemLocation.Click
        DebugUtilities.CatchClickExceptions(
            Sub()
                DebugUtilities.LogKeys("ClickGoToItemLocation", False, False, False)

                If IsNothing(m_AvailableLib) Then
                    Throw New InvalidPADataException("There is no available asset library.", NetLoc.Localizer.Str("There is no available asset library.", "", "", ""))
                End If
                Dim asset = SelectedAsset(m_UsedLib)
                If asset IsNot Nothing Then
                    ' The document group is found by the asset's key; if no group matches, the
                    ' click does nothing.
                    Dim SBGroup = m_SBDoc.GetDocGroup(asset.KeyGet)
                    If SBGroup IsNot Nothing Then
                        ' Replaces the current selection with the group, then fits the page in the
                        ' active window so the group can be seen.
                        SBGroup.Select(InDesign.idSelectionOptions.idReplaceWith)
                        PAGlobal.IDApp.ActiveWindow.Zoom(InDesign.idZoomOptions.idFitPage)
                    End If
                End If
            End Sub
            )
    End Sub
End Class
End Namespace
