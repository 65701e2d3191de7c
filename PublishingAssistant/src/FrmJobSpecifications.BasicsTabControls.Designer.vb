Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControlSpecs As System.Windows.Forms.TabControl
    Friend WithEvents TabPageBasics As System.Windows.Forms.TabPage
    Friend WithEvents TabPageChapterVerse As System.Windows.Forms.TabPage
    Friend WithEvents TabPageHeadings As System.Windows.Forms.TabPage
    Friend WithEvents TabPageFootNotes As System.Windows.Forms.TabPage
    Friend WithEvents TabPageTextSpacing As System.Windows.Forms.TabPage
    Friend WithEvents TabPageHeadersFooters As System.Windows.Forms.TabPage
    Public WithEvents ButtonCreateIDDocs As System.Windows.Forms.Button
    Friend WithEvents LabelppIDVersion As System.Windows.Forms.Label
    Friend WithEvents ppIDVersion As System.Windows.Forms.ComboBox
    Public WithEvents ButtonAppendToOpenDocument As System.Windows.Forms.Button
    Public WithEvents LabelBooks_To_Typeset As System.Windows.Forms.Label
    Public WithEvents LabelppPtwProject As System.Windows.Forms.Label
    Public WithEvents ppTypesettingJob As System.Windows.Forms.ComboBox
    Public WithEvents LabelppTypesettingJob As System.Windows.Forms.Label
    Public WithEvents ButtonCreate_New_Job As System.Windows.Forms.Button
    Public WithEvents ppPtwProject As System.Windows.Forms.ComboBox
    Friend WithEvents ppColumnGutterRule As System.Windows.Forms.ComboBox
    Friend WithEvents ppNumberOfColumns As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppColumnGutterRule As System.Windows.Forms.LinkLabel
    Friend WithEvents ppColumnGutter As System.Windows.Forms.TextBox
    Friend WithEvents LabelppColumnGutter As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppNumberOfColumns As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelColumns As System.Windows.Forms.Label
    Friend WithEvents ppMarginOutside As System.Windows.Forms.TextBox
    Friend WithEvents LabelppMarginOutside As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppMarginInside As System.Windows.Forms.LinkLabel
    Friend WithEvents ppMarginInside As System.Windows.Forms.TextBox
    Friend WithEvents ppPageHeight As System.Windows.Forms.TextBox
    Friend WithEvents LabelppPageHeight As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppPageWidth As System.Windows.Forms.LinkLabel
    Friend WithEvents ppPageWidth As System.Windows.Forms.TextBox
    Friend WithEvents LabelPage_Size As System.Windows.Forms.Label
    Friend WithEvents ppParJustify As System.Windows.Forms.ComboBox
    Friend WithEvents ppSpacingInterline As System.Windows.Forms.TextBox
    Friend WithEvents ppFontSize As System.Windows.Forms.TextBox
    Friend WithEvents ppFaceName As System.Windows.Forms.ComboBox
    Friend WithEvents ppUseSavedStylesheet As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppParJustify As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppSpacingInterline As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppFontSize As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppFontName As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppUseSavedStylesheet As System.Windows.Forms.LinkLabel
    Friend WithEvents ppIDVersionRegion As System.Windows.Forms.ComboBox
    Friend WithEvents TabPageLayout As System.Windows.Forms.TabPage
    Friend WithEvents ppConcContinuationCharLoc As ComboBox
    Friend WithEvents ppConcContinueKeyword As ComboBox
    Friend WithEvents ppConcordance As ComboBox
    Friend WithEvents LabelppConcContinuationChar As LinkLabel
    Friend WithEvents LabelppConcContinuationCharLoc As LinkLabel
    Friend WithEvents ppConcContinuationChar As TextBox
End Class
End Namespace
