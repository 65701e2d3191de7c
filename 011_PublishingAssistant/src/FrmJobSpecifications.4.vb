Namespace PublishingAssistant
Partial Public Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

End Class
End Namespace
