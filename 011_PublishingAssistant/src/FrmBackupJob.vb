Namespace PublishingAssistant
    ''' <summary>
    ''' The job backup dialog: the program's BackupJobForm, for the VB's active document (handed
    ''' over as the program's document for the same InDesign document) and its job, whose
    ''' specifications the program reads converted from the VB job's (as its documents' creation does).
    ''' </summary>
    Public Class FrmBackupJob
        Inherits PAForms.BackupJobForm

        Public Sub New(book As PABook, doc As ClsDocument, job As Job)
            MyBase.New(book, If(doc Is Nothing, Nothing, doc.PADoc),
                       If(job Is Nothing, Nothing, New Job(job.JobName, job.JobDirectory, job.ScrText, job.JobBook) With {.JobSpecs = MigrationUtilities.ConvertedJobSpecs(job)}))
        End Sub
    End Class
End Namespace
