Namespace PublishingAssistant.Archiving
    ''' <summary>
    ''' Prepare and Submit POD Bundle (Tools menu): the program's SubmitPODJobForm on the VB's
    ''' active document, called as the VB main form's page tools call their commands.
    ''' </summary>
    Public NotInheritable Class FrmSubmitPODJob
        Private Sub New()
        End Sub

        Public Shared Function PrepareAndSubmit(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean) As Object
            Dim doc As ClsDocument = Nothing
            Dim book As PABook = Nothing
            Dim job As Job = Nothing
            If PAGlobal.IDApp.Documents.Count > 0 AndAlso Common.CheckAndGetActiveDocumentLocation(doc, book, job) Then
                Return PAForms.SubmitPODJobForm.Prepare(Common.ProgramJob(job), book, doc.PADoc)
            End If
            Return Nothing
        End Function
    End Class
End Namespace
