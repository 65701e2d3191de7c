Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelppXrefNumbering As System.Windows.Forms.LinkLabel
    Friend WithEvents labelppFnoteNumbering As System.Windows.Forms.LinkLabel
    Friend WithEvents HelpBoxControl1 As HelpSystem.HelpBoxControl
    Friend WithEvents LabelUseStyles As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelCatImageFile As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelCatImageType As System.Windows.Forms.LinkLabel
    Friend WithEvents labelCatName As System.Windows.Forms.LinkLabel
    Friend WithEvents PanelCategories As System.Windows.Forms.Panel
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents LabelNoteCategories As System.Windows.Forms.Label
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ppNoteFrameGutterWidth As System.Windows.Forms.TextBox
    Friend WithEvents LabelppNoteFrameGutterWidth As System.Windows.Forms.LinkLabel
    Friend WithEvents ppDiglotRespectVersification As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppDiglotRespectVersification As System.Windows.Forms.LinkLabel
    Friend WithEvents DeleteJobToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ppPsalmsVerseFirstInChapterDisplay As ComboBox
    Friend WithEvents LabelppPsalmsVerseFirstInChapterDisplay As LinkLabel
    Friend WithEvents GroupBoxChapterNumberFormat As GroupBox
    Friend WithEvents LabelppChapterNumberScriptName As LinkLabel
    Friend WithEvents ppChapterNumberScriptName As ComboBox
    Friend WithEvents ppVerseNumberScriptName As ComboBox
    Friend WithEvents LabelppVerseNumberScriptName As LinkLabel
    Friend WithEvents ppPageNumberScriptName As ComboBox
    Friend WithEvents LabelppPageNumberScriptName As LinkLabel
    Friend WithEvents TabPageOther As TabPage
    Friend WithEvents GroupBoxTables As GroupBox
    Friend WithEvents ppTableSpaceBefore As TextBox
    Friend WithEvents LabelppTableSpaceAfter As LinkLabel
    Friend WithEvents ppTableSpaceAfter As TextBox
    Friend WithEvents ppHeaderLabelsFontStyle As ComboBox
    Friend WithEvents LabelppTableSpaceBefore As LinkLabel
    Friend WithEvents LabelppHeaderLabelsFontStyle As LinkLabel
    Friend WithEvents GroupBoxTypeface_Names As GroupBox
    Friend WithEvents ppBoldItalicFontName As ComboBoxFont
    Friend WithEvents ppBoldFontName As ComboBoxFont
    Friend WithEvents ppItalicFontName As ComboBoxFont
    Friend WithEvents ppBoldItalicFaceName As ComboBox
    Friend WithEvents LabelppBoldItalicFontName As LinkLabel
    Friend WithEvents ppBoldFaceName As ComboBox
    Friend WithEvents LabelppBoldFontName As LinkLabel
    Friend WithEvents ppItalicFaceName As ComboBox
    Friend WithEvents LabelppItalicFontName As LinkLabel
    Friend WithEvents GroupBoxFigs As GroupBox
    Friend WithEvents ppShowFigReference As ComboBox
    Friend WithEvents LinkLabelShowFigsReference As LinkLabel
    Friend WithEvents GroupBoxGlossary As GroupBox
    Friend WithEvents ppGlossaryCaller As TextBox
    Friend WithEvents ppGlossaryCallerFontStyle As ComboBox
End Class
End Namespace
