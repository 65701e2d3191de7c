Namespace PublishingAssistant.Archiving
    ''' <summary>
    ''' Prepare and Submit POD Bundle (Tools menu): the program's SubmitPODJobForm, called as the
    ''' VB main form's page tools call their commands.
    ''' </summary>
    Public NotInheritable Class FrmSubmitPODJob
        Private Sub New()
        End Sub

        Public Shared Function PrepareAndSubmit(shiftKey As Boolean, controlKey As Boolean, altKey As Boolean) As Object
            Return PAForms.SubmitPODJobForm.PrepareAndSubmit(shiftKey, controlKey, altKey, New OperationOptions())
        End Function
    End Class
End Namespace
