Namespace PublishingAssistant
''' <summary>
''' The font list of the job specifications: the program's font family box, which draws each
''' family in its own face and does not let a separator row be chosen.
''' </summary>
Public Class ComboBoxFont
    Inherits PAForms.Controls.FontFamilyComboBox
End Class
End Namespace
