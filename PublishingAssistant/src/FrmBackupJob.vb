Namespace PublishingAssistant
    ''' <summary>
    ''' The job backup dialog: the program's BackupJobForm, for the VB's active document (handed
    ''' over as the program's document for the same InDesign document) and its job.
    ''' </summary>
    Public Class FrmBackupJob
        Inherits PAForms.BackupJobForm

        Public Sub New(book As PABook, doc As ClsDocument, job As Job)
            MyBase.New(book, If(doc Is Nothing, Nothing, doc.PADoc),
                       If(job Is Nothing, Nothing, Common.ProgramJob(job)))
        End Sub
    End Class
End Namespace
