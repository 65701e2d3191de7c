Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelppGlossaryCallerFontStyle As LinkLabel
    Friend WithEvents LabelppGlossaryCaller As LinkLabel
    Friend WithEvents GroupBoxMergeNotes As GroupBox
    Friend WithEvents ComboBoxMergeNotesCallerSequence As ComboBox
    Friend WithEvents ppMergeFnotesAndXrefs As ComboBox
    Friend WithEvents LinkLabelMergedNotesCallerSequence As LinkLabel
    Friend WithEvents LinkLabelMergeFnotesAndXrefs As LinkLabel
    Friend WithEvents GroupBoxCalleeHandling As GroupBox
    Friend WithEvents ppHideXrefCallee As ComboBox
    Friend WithEvents ppHideFnoteCallee As ComboBox
    Friend WithEvents LabelppHideXrefCallee As LinkLabel
    Friend WithEvents LabelppHideFnoteCallee As LinkLabel
    Friend WithEvents ppDisable1stParaIndent As ComboBox
    Friend WithEvents LinkLabelppDisable1stParaIndent As LinkLabel
    Friend WithEvents EditToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditAllChangesFilesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents EditChangestxtToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditUndoChangestxtToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditFinalChangestxtToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditHeaderChangestxtToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditCaptionChangestxtToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GroupBoxHyphenation As GroupBox
    Friend WithEvents GroupBoxMiscellaneous As GroupBox
    Friend WithEvents ppHyphenLimit As ComboBox
    Friend WithEvents LinkLabelppHyphenLimit As LinkLabel
    Friend WithEvents ppHyphenateBeforeLast As ComboBox
    Friend WithEvents LinkLabelppHyphenateBeforeLast As LinkLabel
    Friend WithEvents ppHyphenateAcrossColumns As ComboBox
    Friend WithEvents LinkLabelppHyphenateAcrossColumns As LinkLabel
    Friend WithEvents ppHyphenateLastWord As ComboBox
    Friend WithEvents LinkLabelppHyphenateLastWord As LinkLabel
    Friend WithEvents ppHyphenateAfterFirst As ComboBox
    Friend WithEvents LinkLabelppHyphenateAfterFirst As LinkLabel
    Friend WithEvents LinkLabelppHyphenationZone As LinkLabel
    Friend WithEvents ppHyphenateWordsWithAtLeast As ComboBox
    Friend WithEvents LinkLabelppHyphenateWordsWithAtLeast As LinkLabel
    Friend WithEvents ppHyphenationZone As TextBox
    Friend WithEvents ppHyphenateCapitalizedWords As ComboBox
    Friend WithEvents LinkLabelppHyphenateCapitalizedWords As LinkLabel
    Friend WithEvents LinkLabelppFontTitleSectionFontName As LinkLabel
    Friend WithEvents ppFontTitleSectionFontName As ComboBoxFont
    Friend WithEvents GroupBoxSection_Headings_Reference As GroupBox
    Friend WithEvents ppTitleMainStyle As ComboBox
    Friend WithEvents LinkLabelppTitleMainFontNameAndStyle As LinkLabel
    Friend WithEvents ppTitleMainFontName As ComboBoxFont
    Friend WithEvents LinkLabelppFontTitleMajorSectionFontName As LinkLabel
End Class
End Namespace
