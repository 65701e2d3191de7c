Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    Friend WithEvents ppRunningHeaderNonConsecutiveSeparator As TextBox
    Friend WithEvents ppRunningHeaderConsecutiveSeparator As TextBox
    Friend WithEvents ppRunningHeaderChapterVerseSeparator As TextBox
    Friend WithEvents ppShowPageNumberFirstPage As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppShowPageNumberFirstPage As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBoxConcordance_Builder_Names_Index_Builder As System.Windows.Forms.GroupBox
    Friend WithEvents ppPsalmString As System.Windows.Forms.TextBox
    Friend WithEvents ppPsalmsChapterNumber As System.Windows.Forms.ComboBox
    Friend WithEvents ppChapterNumber As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppPsalmString As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppPsalmsChapterNumber As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppChapterNumber As System.Windows.Forms.LinkLabel
    Friend WithEvents ppSingleChapterBookHideChapterNum As System.Windows.Forms.ComboBox
    Friend WithEvents ppVerseFirstInChapterDisplay As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppSingleChapterBookHideChapterNum As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppVerseFirstInChapterDisplay As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBoxVerse_Number_Format As System.Windows.Forms.GroupBox
    Friend WithEvents ppVerseFormatRaised As System.Windows.Forms.ComboBox
    Friend WithEvents ppVerseFormatBold As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppVerseFormatRaised As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppVerseFormatBold As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBoxSection_Headings As System.Windows.Forms.GroupBox
    Friend WithEvents ppFontTitleSectionReferenceStyle As System.Windows.Forms.ComboBox
    Friend WithEvents ppAlignTitleSection As System.Windows.Forms.ComboBox
    Friend WithEvents ppFontTitleSectionStyle As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppSpacingTitleSectionInterline As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppFontTitleSectionSize As System.Windows.Forms.LinkLabel
    Friend WithEvents ppFontTitleSectionSize As System.Windows.Forms.TextBox
    Friend WithEvents LabelppAlignTitleSection As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppFontTitleSectionReferenceSize As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppFontTitleSectionReferenceStyle As System.Windows.Forms.LinkLabel
    Friend WithEvents ppSpacingTitleSectionMarginBottom As System.Windows.Forms.TextBox
    Friend WithEvents LabelppSpacingTitleSectionMarginBottom As System.Windows.Forms.LinkLabel
    Friend WithEvents ppSpacingTitleSectionMarginTop As System.Windows.Forms.TextBox
    Friend WithEvents ppSpacingTitleSectionInterline As System.Windows.Forms.TextBox
    Friend WithEvents LabelppSpacingTitleSectionMarginTop As System.Windows.Forms.LinkLabel
    Friend WithEvents ppTitleMainSize As System.Windows.Forms.TextBox
    Friend WithEvents LabelppTitleMainSize As System.Windows.Forms.LinkLabel
    Friend WithEvents ppFontTitleSectionReferenceSize As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxMajor_Section_Headings As System.Windows.Forms.GroupBox
    Friend WithEvents ppFontTitleMajorSectionReferenceSize As System.Windows.Forms.TextBox
    Friend WithEvents ppSpacingTitleMajorSectionMarginBottom As System.Windows.Forms.TextBox
    Friend WithEvents LabelppSpacingTitleMajorSectionMarginBottom As System.Windows.Forms.LinkLabel
    Friend WithEvents ppSpacingTitleMajorSectionMarginTop As System.Windows.Forms.TextBox
    Friend WithEvents ppSpacingTitleMajorSectionInterline As System.Windows.Forms.TextBox
End Class
End Namespace
