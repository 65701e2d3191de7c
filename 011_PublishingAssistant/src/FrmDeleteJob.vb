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
End Class
End Namespace
