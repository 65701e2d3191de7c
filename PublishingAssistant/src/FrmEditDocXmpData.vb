Namespace PublishingAssistant
    ''' <summary>
    ''' The advanced editing of a document's metadata (support's dialog): the program's form,
    ''' opened by the VB under its own name.
    ''' </summary>
    Public Class FrmEditDocXmpData
        Inherits PAForms.AdvancedEditDocumentMetadataForm

        Public Sub New(idDoc As InDesign.Document)
            MyBase.New(idDoc)
        End Sub
    End Class
End Namespace
