Imports Paratext.Data

Namespace PublishingAssistant
''' <summary>
''' The delete-job dialog: the program's DeleteJobForm, for the project of the given short name
''' (none when empty); jobComboBox, if given, is the job list to refresh after a deletion.
''' </summary>
Public Class FrmDeleteJob
    Inherits PAForms.DeleteJobForm

    Public Sub New(projectName As String, jobComboBox As ComboBox)
        MyBase.New(If(String.IsNullOrEmpty(projectName), Nothing, ScrTextCollection.Find(projectName)), jobComboBox)
    End Sub

    ''' <summary>The VB program's jobs are those of the project's InDesign folder, as the job specifications form lists them.</summary>
    Protected Overrides Function JobDirectory(jobName As String) As String
        Return Utilities.PathUtilities.GetJobPath(ScrText, jobName)
    End Function

    Protected Overrides Sub PopulateJobs()
        FrmJobSpecifications.ShowAvailableJobsForScrText(ScrText, uiJobComboBox)
    End Sub
End Class
End Namespace
