Namespace PublishingAssistant
''' <summary>The dialog that imports a job of an earlier version: the program's MigrateJobForm.</summary>
Public Class FrmMigrateJob
    Inherits PAForms.MigrateJobForm

    ''' <summary>How a project is listed: its short name, then its full name when that differs.</summary>
    Public Shared Function CreateJobDisplayName(shortName As String, fullName As String) As String
        If String.IsNullOrEmpty(fullName) OrElse fullName = shortName Then Return shortName
        Return shortName & " - " & fullName
    End Function
End Class
End Namespace
