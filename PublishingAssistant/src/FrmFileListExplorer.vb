' A dialog for editing a list of file paths. The public constructor takes the caller's list, a
' starting folder and an optional caption, and all edits go to a private copy. The add and remove
' handlers change that copy, refill the list box and reset the buttons. OK writes the copy back
' into the caller's list object, and Cancel leaves that list untouched.
Imports NetLoc

Namespace PublishingAssistant
Public Class FrmFileListExplorer
    Private ReadOnly m_FileList As List(Of String)
    Private ReadOnly m_CallerList As List(Of String)
    Private m_CurrentDir As String
    Public FileList As List(Of String)
    
    ''' <summary>
    ''' This private constructor runs only through Me.New in the public constructor, so designer
    ''' setup and localization finish before the fields are assigned.
    ''' </summary>
    Private Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ParatextLocalizer.Ctrl(Me)

    End Sub
    
    Public Sub New(ByVal fileList As List(Of String), ByVal initialDir As String, ByVal caption As String)

        Me.New

        ' Add any initialization after the InitializeComponent() call.
        Icon = Module1.PaIcon
        ' The caller's list is copied, so adds and removals reach it only when OK is pressed.
        m_CallerList = fileList
        m_FileList = New List(Of String)(fileList)
        m_CurrentDir = initialDir
        If caption <> "" Then
            Text = caption
        End If
        ' The list box is filled only on Load, so Remove starts disabled here, and OK is enabled
        ' only if the starting list has at least one path.
        EnableDisableButtons()
    End Sub

    Private Sub PopulateListBox()
        ListBoxFileList.Items.Clear()
        For Each filepath As String In m_FileList
            ListBoxFileList.Items.Add(filepath)
        Next
        ListBoxFileList.Refresh()
        Application.DoEvents()
    End Sub

#Region "Control methods"

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' Clearing and refilling keeps the caller's own list object, so any reference the caller
        ' holds sees the edited paths.
        m_CallerList.Clear()
        m_CallerList.AddRange(m_FileList)
        FileList = m_CallerList
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub ButtonAddFiles_Click(sender As Object, e As EventArgs) Handles ButtonAddFiles.Click
        Dim fileDialog = New OpenFileDialog()
        fileDialog.InitialDirectory = m_CurrentDir
        fileDialog.CheckFileExists = True
        fileDialog.Multiselect = True
        If fileDialog.ShowDialog() = DialogResult.OK Then
            ' FileName is the first selected file, so the next add opens in that file's folder.
            m_CurrentDir = IO.Path.GetDirectoryName(fileDialog.FileName)
            For Each fileName As String In fileDialog.FileNames
                ' Contains compares paths exactly and with case, so the same path in different
                ' letter case is added again.
                If Not m_FileList.Contains(fileName) Then
                    m_FileList.Add(fileName)
                End If
            Next
            PopulateListBox()
            EnableDisableButtons()
        End If
    End Sub

    Private Sub ButtonRemoveFiles_Click(sender As Object, e As EventArgs) Handles ButtonRemoveFiles.Click
        ' Paths are removed from m_FileList and not from the list box, so SelectedItems does not
        ' change during this loop.
        For Each selectedFile As String In ListBoxFileList.SelectedItems
            m_FileList.Remove(selectedFile)
        Next
        PopulateListBox()
        EnableDisableButtons()
    End Sub

    Private Sub FrmFileListExplorer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PopulateListBox()
    End Sub

    Private Sub EnableDisableButtons()
        ButtonRemoveFiles.Enabled = ListBoxFileList.SelectedItems.Count > 0
        OK_Button.Enabled = m_FileList.Count > 0
    End Sub

    Private Sub ListBoxFileList_Click(sender As Object, e As EventArgs) Handles ListBoxFileList.Click
        EnableDisableButtons()
    End Sub

#End Region

End Class
End Namespace
