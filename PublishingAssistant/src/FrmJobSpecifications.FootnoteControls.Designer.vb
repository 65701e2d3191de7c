Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelppSpacingTitleMajorSectionMarginTop As System.Windows.Forms.LinkLabel
    Friend WithEvents ppFontTitleMajorSectionReferenceStyle As System.Windows.Forms.ComboBox
    Friend WithEvents ppAlignTitleMajorSection As System.Windows.Forms.ComboBox
    Friend WithEvents ppFontTitleMajorSectionStyle As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppSpacingTitleMajorSectionInterline As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppFontTitleMajorSectionSize As System.Windows.Forms.LinkLabel
    Friend WithEvents ppFontTitleMajorSectionSize As System.Windows.Forms.TextBox
    Friend WithEvents LabelppAlignTitleMajorSection As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppFontTitleMajorSectionReferenceSize As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppFontTitleMajorSectionReferenceStyle As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBoxSuppress_Footnotes_or_Cross_References As System.Windows.Forms.GroupBox
    Friend WithEvents ppTypesetXRefs As System.Windows.Forms.ComboBox
    Friend WithEvents ppTypesetFNotes As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppTypesetXRefs As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppTypesetFNotes As System.Windows.Forms.LinkLabel
    Friend WithEvents ppSpaceBetweenFtAndXt As System.Windows.Forms.ComboBox
    Friend WithEvents ppNoteOnNewline As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppSpaceBetweenFtAndXt As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppNoteOnNewline As System.Windows.Forms.LinkLabel
    Friend WithEvents ppFontSizeNotes As System.Windows.Forms.TextBox
    Friend WithEvents LabelppSpacingInterlineNotes As System.Windows.Forms.LinkLabel
    Friend WithEvents ppSpacingInterlineNotes As System.Windows.Forms.TextBox
    Friend WithEvents LabelppFontSizeNotes As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupFootnote_Frame As System.Windows.Forms.GroupBox
    Friend WithEvents ppNoteGutterRule As System.Windows.Forms.ComboBox
    Friend WithEvents ppNoteFrameStyle As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppNoteGutterRule As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppNoteFrameStyle As System.Windows.Forms.LinkLabel
    Friend WithEvents ppNoteRule As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppNoteRule As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupReference_in_Footnote As System.Windows.Forms.GroupBox
    Friend WithEvents ppFootnoteReferenceFontStyle As System.Windows.Forms.ComboBox
    Friend WithEvents ppFootnoteIncludeReference As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppFootnoteReferenceFontStyle As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppFootnoteIncludeReference As System.Windows.Forms.LinkLabel
    Friend WithEvents ppCrossReferenceCallerFontStyle As System.Windows.Forms.ComboBox
    Friend WithEvents ppFootnoteCallerFontStyle As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppCrossReferenceCallerFontStyle As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppFootnoteCallerFontStyle As System.Windows.Forms.LinkLabel
    Friend WithEvents ppKern As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppKern As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBetween_Words As System.Windows.Forms.GroupBox
    Friend WithEvents ppSpacingWordStretch As System.Windows.Forms.TextBox
    Friend WithEvents LabelppSpacingWordStretch As System.Windows.Forms.LinkLabel
    Friend WithEvents ppSpacingWordBasic As System.Windows.Forms.TextBox
    Friend WithEvents LabelppSpacingWordSquash As System.Windows.Forms.LinkLabel
End Class
End Namespace
