' A dialog lists document names and lets the user pick some, returning them through
' SelectedDocuments and DialogResult. Callers construct it, call Init with a mode, set DocNames
' and optionally DocNamesToSelect, then show it. Init sets the title and, only in debugBackup
' mode, shows the picture-backup radio buttons. OK rebuilds SelectedDocuments from the list box.
' Both OK and Cancel only hide the form, so the caller can still read the public fields
' afterwards.
Option Strict Off
Option Explicit On
Imports System.Reflection
Imports PublishingAssistant.Utilities
Imports NetLoc

Namespace PublishingAssistant
Public Class FrmDocSelector

    ''' <summary>
    ''' Holds the list given to DocNamesToSelect until OK replaces it with a new list built from the
    ''' list box; after Cancel it keeps whatever was last assigned.
    ''' </summary>
    Public SelectedDocuments As New List(Of String)
    ''' <summary>
    ''' Written only on OK while the backup radio buttons are visible, which happens only in
    ''' debugBackup mode; otherwise it keeps its previous value.
    ''' </summary>
    Public BackupAllPictures As Boolean

    Public Enum DocSelectorModes
        debugBackup
        normalSelection
        whiteSpaceReport
        overwrittenDocs
        otherList
    End Enum

    ''' <summary>
    ''' Kept so EnableOkButton can allow OK with nothing selected in overwrittenDocs mode.
    ''' </summary>
    Private m_DisplayMode As DocSelectorModes


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        NetLoc.ParatextLocalizer.Ctrl(Me)

        Me.Icon = PaIcon
    End Sub

    Public Sub [Init](displayMode As DocSelectorModes, Optional ByVal caption As String = "")
        Select Case displayMode
            Case DocSelectorModes.debugBackup
                Me.Text = Localizer.Str("Select Documents to Backup", "", "", "")
                RadioButton1FigsSelected.Visible = True
                RadioButtonFigsAll.Visible = True
                RadioButton1FigsSelected.Checked = True
            Case DocSelectorModes.normalSelection
                Me.Text = Localizer.Str("Select Documents", "", "", "")
                RadioButton1FigsSelected.Visible = False
                RadioButtonFigsAll.Visible = False
            Case DocSelectorModes.whiteSpaceReport
                Me.Text = Localizer.Str("Select Documents to Analyze", "", "", "")
                RadioButton1FigsSelected.Visible = False
                RadioButtonFigsAll.Visible = False
            Case DocSelectorModes.overwrittenDocs
                Me.Text = Localizer.Str("These documents will be overwritten", "", "", "")
                RadioButton1FigsSelected.Visible = False
                RadioButtonFigsAll.Visible = False
            Case DocSelectorModes.otherList
                ' An empty caption leaves the form's existing title unchanged.
                If (Not caption = "") Then
                    Me.Text = caption
                End If
                RadioButton1FigsSelected.Visible = False
                RadioButtonFigsAll.Visible = False
        End Select
        ' Stored before EnableOkButton runs, so the overwrittenDocs exception takes effect at
        ' once.
        m_DisplayMode = displayMode
        EnableOkButton()
    End Sub

    Public WriteOnly Property SelectionMode() As SelectionMode
        Set(ByVal value As SelectionMode)
            lstDocs.SelectionMode = value
        End Set
    End Property

    Public WriteOnly Property DocNames() As List(Of String)
        Set(ByVal Value As List(Of String))
            ' Clearing the items also drops any selection, so DocNamesToSelect must be set after
            ' this property.
            lstDocs.Items.Clear()
            For Each sDoc As String In Value
                lstDocs.Items.Add(sDoc)
            Next
            EnableOkButton()
        End Set
    End Property

    Public WriteOnly Property DocNamesToSelect() As List(Of String)
        Set(ByVal value As List(Of String))
            If (value.Count > 0) Then
                For Each sDoc As String In value
                    SetListBoxIndex(sDoc, Me.lstDocs, False)
                Next
            End If
            ' The caller's list object itself is stored, so until OK is pressed the field returns
            ' that same list.
            SelectedDocuments = value
        End Set
    End Property

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        SelectedDocuments = New List(Of String)
        For i As Integer = 0 To lstDocs.Items.Count - 1
            If lstDocs.GetSelected(i) Then
                SelectedDocuments.Add(lstDocs.Items(i).ToString)
            End If
        Next
        ' The radio buttons' visibility marks debugBackup mode.
        If RadioButton1FigsSelected.Visible Then BackupAllPictures = RadioButtonFigsAll.Checked
        Me.DialogResult = DialogResult.OK
        Me.Hide()

    End Sub

    Private Sub EnableOkButton()
        ' With zero items selected, OK is disabled in normalSelection mode but enabled in
        ' overwrittenDocs mode, which lets the user confirm a list that is shown for information.
        cmdOK.Enabled = lstDocs.SelectedItems.Count > 0 OrElse m_DisplayMode = DocSelectorModes.overwrittenDocs
    End Sub

    Private Sub lstDocs_Click(sender As Object, e As EventArgs) Handles lstDocs.Click
        EnableOkButton()
    End Sub

    Private Sub FrmDocSelector_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Ctrl+A adds every index to the selection.
        If e.Control AndAlso e.KeyCode = Keys.A Then
            For i As Integer = 0 To lstDocs.Items.Count - 1
                lstDocs.SelectedIndices.Add(i)
            Next
        End If
    End Sub

    Private Sub FrmDocSelector_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' This runs on Shown, when all the controls exist.
        If PAGlobal.UiIsRTL Then
            WindowUtilities.SetControlsToRTL(Me)
        End If
    End Sub

    Private Sub lstDocs_DoubleClick(sender As Object, e As EventArgs) Handles lstDocs.DoubleClick
        If cmdOK.Enabled Then
            ' Button's protected OnClick is called through reflection, so a double-click goes
            ' through cmdOK_Click exactly like a real click.
            Dim info As MethodInfo = GetType(Button).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic)
            info.Invoke(cmdOK, New Object() {EventArgs.Empty})
        End If
    End Sub

    Private Sub lstDocs_SelectedValueChanged(sender As Object, e As EventArgs) Handles lstDocs.SelectedValueChanged
        EnableOkButton()
    End Sub
End Class
End Namespace
