Imports System.IO
Imports NetLoc
Imports PtxUtils.ErrorUtils
Imports PublishingAssistant.Utilities.DebugUtilities

Namespace PublishingAssistant
''' <summary>
''' Dialog that edits one metadata property across the selected documents. Grid columns are 0
''' Document, 1 Original Value, 2 Current Value and 3 New Value; a row counts as changed when
''' columns 2 and 3 differ.
''' </summary>
Public Class FrmEditDocMetadata
    Private book As PABook
    Private selectedDocuments As New List(Of String)
    ' Index of selected property (starts at 1)
    Private currentPropertyIndex As Integer
    Private table As DataTable
    Private WithEvents dataGridView1 As New DataGridView
    Private selectionInProcess As Boolean

    Private Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ParatextLocalizer.Ctrl(Me)
    End Sub

    Public Sub New(document As ClsDocument, book As PABook)
        ' This call is required by the designer.
        Me.New()

        ' Add any initialization after the InitializeComponent() call.
        Icon = PaIcon
        Me.book = book
        ' The document the dialog was opened for is the first selection.
        selectedDocuments.Add(document.IdDoc.FullName)

        FillTable()

    End Sub

    Private Sub FillTable()
        ' Create table
        table = New DataTable
        table.Columns.Add(Localizer.Str("Document"), GetType(String))
        table.Columns.Add(Localizer.Str("Original Value"), GetType(String))
        table.Columns.Add(Localizer.Str("Current Value"), GetType(String))
        table.Columns.Add(Localizer.Str("New Value"), GetType(String))

        ' Add rows to the table
        For Each path In selectedDocuments.ToArray
            Dim filename As String
            Dim doc As ClsDocument = Nothing
            If File.Exists(path) AndAlso
                    GetOrCreateActiveDoc(doc, book, path) Then
                filename = doc.DocName
                Dim value = DocumentMetadata.Metadata(doc.IdDoc)(currentPropertyIndex)
                table.Rows.Add(
                    filename,
                    DocumentMetadata.OriginalMetadata(doc.IdDoc)(currentPropertyIndex),
                    value,
                    value)
            Else
                ' Remove the path from the list
                selectedDocuments.Remove(path)
            End If
        Next
    End Sub

    Private Sub EmptyTable()
        ' Create table
        table = New DataTable
        table.Columns.Add(Localizer.Str("Document"), GetType(String))
        table.Columns.Add(Localizer.Str("Original Value"), GetType(String))
        table.Columns.Add(Localizer.Str("Current Value"), GetType(String))
        table.Columns.Add(Localizer.Str("New Value"), GetType(String))

        ' Add rows to the table
        For Each path In selectedDocuments.ToArray
            Dim filename As String
            ' Shows the text after the last folder separator, e.g. "C:\Books\ch1.indd" gives "ch1.indd".
            ' With no separator, LastIndexOf gives -1, so the whole path is shown.
            filename = path.Substring(path.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
            ' Placeholder rows shown until FillTable loads the real values.
            table.Rows.Add(filename, "??", "??", "??")
        Next
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        If SaveChangesVerbose() Then
            ' Setting DialogResult closes the form and runs FormClosing, which checks again. After
            ' a Yes or a No, columns 2 and 3 already match, so there is no second prompt.
            DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub FrmEditDocMetadata_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Load the available properties into the combo box
        propertyComboBox.Items.Clear()
        For Each pt As String In DocumentMetadata.PropertyNames()
            propertyComboBox.Items.Add(pt)
        Next
        ' Must be set before SelectedIndex, so the SelectedIndexChanged raised by the next line
        ' sees an unchanged property and returns at once.
        currentPropertyIndex = 1
        propertyComboBox.SelectedIndex = 0

        FillTable()

        ' Add the grid to the table in the dialog
        MainTableLayoutPanel.Controls.Add(dataGridView1, 0, 1)

        With dataGridView1
            .AutoGenerateColumns = True
            .Dock = DockStyle.Fill
            .DataSource = table
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
            .BorderStyle = BorderStyle.Fixed3D
            .EditMode = DataGridViewEditMode.EditOnEnter
            .AutoResizeColumns()
            ' Only the New Value column can be edited.
            .Columns(0).ReadOnly = True
            .Columns(1).ReadOnly = True
            .Columns(2).ReadOnly = True
        End With

    End Sub

    Private Sub SelectDocumentsButton_Click(sender As Object, e As EventArgs) Handles selectDocumentsButton.Click
        CatchClickExceptions(
            Sub()
                If Not SaveChangesVerbose() Then
                    Return
                End If
                Dim includeBook As Boolean
                selectedDocuments = SelectDocsInBook(book, includeBook,
                                                     FrmDocSelector.DocSelectorModes.normalSelection,
                                                     selectedDocuments)
                LogParameters("selectedDocuments", String.Join(""", ", selectedDocuments))
                ShowAgain()
            End Sub)
    End Sub

    Private Sub PropertyComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles propertyComboBox.SelectedIndexChanged

        ' Setting SelectedIndex inside this handler raises the event again; this flag stops those
        ' nested calls.
        If selectionInProcess Then
            Return
        End If

        ' The combo box is zero-based but currentPropertyIndex is one-based, so combo item 0 is
        ' property 1.
        Dim index = propertyComboBox.SelectedIndex + 1
        If currentPropertyIndex = index Then
            Return
        End If

        ' Don't let this selection change get processed twice
        selectionInProcess = True

        If Not SaveChangesVerbose() Then
            ' The user cancelled, so put the combo box back on the property still shown in the
            ' table.
            propertyComboBox.SelectedIndex = currentPropertyIndex - 1
            ' All done
            selectionInProcess = False
            Return
        End If

        ' Get the new property's data
        currentPropertyIndex = index
        ShowAgain()

        ' On Windows 10, changing the selected index in the OK message box causes the selected index change encent
        ' to interfere with the OK message box dialog, causing the dialog to disappear and the application to hang.
        ' We work around this bug by changing the selected index, positioning the table, and then changing the index again.
        If propertyComboBox.SelectedIndex <> currentPropertyIndex - 1 Then
            index = propertyComboBox.SelectedIndex + 1
            propertyComboBox.SelectedIndex = currentPropertyIndex - 1
            selectionInProcess = False
            propertyComboBox.SelectedIndex = index - 1
        Else
            selectionInProcess = False
        End If
    End Sub

    Private Sub ShowAgain()
        ' We have to reload the table twice because sometimes it doesn't load properly the first time
        EmptyTable()
        dataGridView1.DataSource = table
        FillTable()
        dataGridView1.DataSource = table
        dataGridView1.AutoResizeColumns()
        Return
    End Sub

    ''' <summary>
    ''' Returns False only when the user picks Cancel, so the caller must abort. No discards the
    ''' edits and Yes saves them; both return True, as does having no changes.
    ''' </summary>
    Private Function SaveChangesVerbose() As Boolean
        ' See if the data was changed
        Dim changed As Boolean = False
        Dim cell As Integer
        For cell = 0 To selectedDocuments.Count - 1
            ' ToString makes an empty cell and a DBNull cell compare equal.
            If Not table.Rows(cell)(2).ToString = table.Rows(cell)(3).ToString Then
                changed = True
            End If
        Next
        If changed Then
            Dim result = MessageBox.Show(Localizer.Str("Save these changes?"),
                                         Localizer.Str("Edit Publishing Assistant Metadata"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If result = DialogResult.Cancel Then
                Return False
            ElseIf result = DialogResult.No Then
                For cell = 0 To selectedDocuments.Count - 1
                    table.Rows(cell)(3) = table.Rows(cell)(2)
                Next
                Return True
            Else
                SaveChanges()
            End If
        End If

        Return True
    End Function

    ' Save this property for all selected documents
    Private Sub SaveChanges()
        ' Determine which documents have changed metadata
        Dim index As Integer = 0
        For Each path In selectedDocuments
            ' Only rows whose new value differs are written, and each such document is saved by
            ' itself.
            If Not table.Rows(index)(2).ToString = table.Rows(index)(3).ToString Then
                Dim doc As ClsDocument = Nothing
                If GetOrCreateActiveDoc(doc, book, path) Then
                    Dim value As String = table.Rows(index)(3).ToString
                    DocumentMetadata.Metadata(doc.IdDoc)(currentPropertyIndex) = value
                    doc.IdDoc.Save()
                    ' Once saved, the new value becomes the current one, so later checks find no
                    ' change; a document that could not be opened keeps its current value.
                    table.Rows(index)(2) = value
                End If
            End If
            index += 1
        Next
    End Sub

    Private Sub PreviousButton_Click(sender As Object, e As EventArgs) Handles previousButton.Click
        For index = 0 To selectedDocuments.Count - 1
            table.Rows(index)(3) = table.Rows(index)(2)
        Next
    End Sub

    Private Sub OriginalButton_Click(sender As Object, e As EventArgs) Handles originalButton.Click
        For index = 0 To selectedDocuments.Count - 1
            table.Rows(index)(3) = table.Rows(index)(1)
        Next
    End Sub

    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles saveButton.Click
        SaveChanges()
    End Sub

    Private Sub FrmEditDocMetadata_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        CatchClickExceptions(
            Sub()
                ' If user is closing the form via the Close button the SaveChanges() normal flow
                ' will already have been executed, so in this case save the changes before closing the form
                If Not SaveChangesVerbose() Then
                    ' Cancel closing of form
                    e.Cancel = True
                    Return
                End If
            End Sub)
    End Sub

    Public Sub CheckForChangedMetadata()
        For Each path In selectedDocuments
            DocumentMetadata.CheckForChangedMetadata(path, True)
        Next
    End Sub
End Class
End Namespace
