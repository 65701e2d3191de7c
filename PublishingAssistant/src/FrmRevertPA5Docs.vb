Imports InDesign
Imports NetLoc
Imports Paratext.Data
Imports Paratext.Base
Imports PtxUtils
Imports PtxUtils.Progress
Imports PublishingAssistant.DocumentMetadata
Imports PublishingAssistant.Extensions
Imports System.IO

Namespace PublishingAssistant
''' <summary>
''' The new InDesign script for markers in separate character paragraphs is incompatible with the previous script
''' This dialog allows someone to select those documents that they wish to revert back to a PA 5 incompatible form
''' </summary>
''' <remarks></remarks>
Public Class FrmRevertPA5Docs
    Private _book As PABook
    Private _job As Job
    Private availableDocuments As New List(Of RevertableItem)
    ''' <summary>
    ''' Used only by the public constructor, which also supplies the book and job.
    ''' </summary>
    Private Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ParatextLocalizer.Ctrl(Me)
        
        Icon = PaIcon
    End Sub

    Public Sub New(book As PABook, job As Job)
        Me.New()
        _book = book
        _job=job
    End Sub
    
    ''' <summary>
    ''' Fill the checklist box with those documents that are incompatible with PA5
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FrmRevertPA5Docs_Load(sender As Object, e As EventArgs) Handles Me.Load
        availableDocuments = New List(Of RevertableItem)
        ' The scan finishes before the list is filled. If it is cancelled, only the documents
        ' found so far are shown.
        ProgressUtils.ExecuteOnSameThread(Localizer.Str("Scanning job for revertable documents..."), CancelModes.CancelVariesByHost, AddressOf ScanJobForRevertableDocs)
        For Each r In AvailableDocuments
            CheckedListBoxDocuments.Items.Add(r.IdDocFullName)
        Next
    End Sub

    Private Sub ScanJobForRevertableDocs()
        Dim thisDoc As Document = Nothing
        ' A document the scan opened is closed unsaved; one the user already had open asks first.
        Dim wasOpen As Boolean
        try
            
            For i = 1 To _book.BookContents.Count
                If Progress.Mgr.Cancelled Then Return
                Dim fileName = _book.BookContents.IDItem(i).FullName
                Dim filenameKey = _book.BookContents.IDItem(i).Name
                ' A name like "MAT.indd" gives the key "MAT". The name must contain a dot, or
                ' LastIndexOf returns -1 and Substring throws.
                filenameKey = filenameKey.Substring(0,filenameKey.LastIndexOf("."c))
                ' The ini path is ImportPath joined with "<ScrText.Name>_MAT.ini".
                filenameKey = Path.Combine(_job.ImportPath, $"{filenameKey}.ini")
                ' Only documents with both a document backup and an ini backup are candidates,
                ' because reverting replaces both files from their .bak copies.
                If File.Exists(fileName) AndAlso File.Exists(fileName & ".bak") AndAlso File.Exists(filenameKey & ".bak") Then
                    ' newly added to prevent update to incompatible formats
                    System.Windows.Forms.Application.DoEvents()
                    wasOpen = IDUtilities.IsDocOpen(fileName) IsNot Nothing
                    thisDoc = IDApp.Open(fileName, True, idOpenOptions.idDefaultValue)
                    Dim savedScriptVersionNumber = DocumentMetadata.Metadata(thisDoc)(MtData.mtPADataVersion)
                    If savedScriptVersionNumber = "" Then savedScriptVersionNumber = "0.0.0.0"
                    If UpdateInfo.CompareVersions(savedScriptVersionNumber, "6.2.0.0") < 0 Then  ' can revert only back to 5.0.50, but not forward to 6.1, 6.2, or 6.2
                        If UpdateInfo.CompareVersions(savedScriptVersionNumber, "5.0.50.0") >= 0 Then                     ' 5.0.x version that could be easily reverted
                            Dim ri As New RevertableItem 
                            ri.IdDocFullName = fileName
                            ri.IniDocFullName = filenameKey
                            availableDocuments.Add(ri)
                        End If
                    End If
                    ' close all current documents
                    If Not IsNothing(thisDoc) Then
                        thisDoc.Close(If(wasOpen, idSaveOptions.idAsk, idSaveOptions.idNo))
                        ' need this to set thisDoc to nothing
                        System.Windows.Forms.Application.DoEvents()
                        ' Clearing the reference keeps the Finally block from closing the same
                        ' document a second time.
                        thisDoc = Nothing
                    End If
                End If            
            Next
        Finally
            ' This closes a document left open when an exception is thrown between opening and
            ' closing it.
            If Not IsNothing(thisDoc) Then
                ThisDoc.Close(If(wasOpen, idSaveOptions.idAsk, idSaveOptions.idNo))
                System.Windows.Forms.Application.DoEvents()
            End If
        End Try
    End Sub
    
    Private Sub ButtonSelectAll_Click(sender As Object, e As EventArgs) Handles ButtonSelectAll.Click
        For i As Integer = 0 To CheckedListBoxDocuments.Items.Count - 1
            CheckedListBoxDocuments.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub ButtonClearAll_Click(sender As Object, e As EventArgs) Handles ButtonClearAll.Click
        For i As Integer = 0 To CheckedListBoxDocuments.Items.Count - 1
            CheckedListBoxDocuments.SetItemChecked(i, False)
        Next
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Dim totalCheckedItemCount= CheckedListBoxDocuments.CheckedItems.Count
        For ix As Integer = 0 To CheckedListBoxDocuments.CheckedItems.Count-1
            Dim selectedIdDoc = CheckedListBoxDocuments.CheckedItems(ix).ToString()
            ' List entries are the IdDocFullName strings, so the full name is the lookup key.
            Dim selectedItems = availableDocuments.FirstOrDefault(Function(r) r.IdDocFullName = selectedIdDoc)
            RevertItem(selectedItems)
        Next
        MsgBox(String.Format(Localizer.Str("Finished reverting {0} documents."), totalCheckedItemCount.ToString))
        Me.Close()
    End Sub
    
    Private Shared Sub RevertItem(ri As RevertableItem)
        ' we do this to save a copy of the current files in case things go really wrong.
        If IO.File.Exists(ri.IdDocFullName & ".PA5sav") Then IO.File.Delete(ri.IdDocFullName & ".PA5sav")
        ' File.Copy without overwrite throws if the target exists, hence the delete above. Only
        ' the latest safety copy is kept.
        IO.File.Copy(ri.IdDocFullName, ri.IdDocFullName & ".PA5sav")
        If IO.File.Exists(ri.IniDocFullName & ".PA5sav") Then IO.File.Delete(ri.IniDocFullName & ".PA5sav")
        IO.File.Copy(ri.IniDocFullName, ri.IniDocFullName & ".PA5sav")

        ' remove the .IDMS and ,.ini files
        ' doing this first removes and frees up the specific filenames
        ' this also avoids existing file errors
        IO.File.Delete(ri.IdDocFullName)
        IO.File.Delete(ri.IniDocFullName)

        ' now rename the bak files to the filename names
        My.Computer.FileSystem.RenameFile(ri.IdDocFullName & ".bak", FileUtils.GetFileName(ri.IdDocFullName))
        ' RenameFile takes a bare file name, not a path.
        My.Computer.FileSystem.RenameFile(ri.IniDocFullName & ".bak", FileUtils.GetFileName(ri.IniDocFullName))

        ' report it in the trace statement
        Trace.TraceInformation(String.Format("Reverted {0} and {1} to pre-PA5 update compatibility", ri.IdDocFullName, ri.IniDocFullName) & vbCrLf)
    End Sub

End Class

Public Class RevertableItem
    Public IdDocFullName As String
    Public IniDocFullName As String
End Class
End Namespace
