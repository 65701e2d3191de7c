Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    Friend WithEvents ppSpacingWordSquash As System.Windows.Forms.TextBox
    Friend WithEvents LabelppSpacingWordBasic As System.Windows.Forms.LinkLabel
    Friend WithEvents ppHyphenation As System.Windows.Forms.ComboBox
    Friend WithEvents ppVerticalJustify As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppHyphenation As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppVerticalJustify As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBoxGlyph_Scaling As System.Windows.Forms.GroupBox
    Friend WithEvents ppSpacingGlyphScaleStretch As System.Windows.Forms.TextBox
    Friend WithEvents LabelppSpacingGlyphScaleStretch As System.Windows.Forms.LinkLabel
    Friend WithEvents ppSpacingGlyphScaleBasic As System.Windows.Forms.TextBox
    Friend WithEvents LabelppSpacingGlyphScaleSquash As System.Windows.Forms.LinkLabel
    Friend WithEvents ppSpacingGlyphScaleSquash As System.Windows.Forms.TextBox
    Friend WithEvents LabelppSpacingGlyphScaleBasic As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBoxBetween_Letters As System.Windows.Forms.GroupBox
    Friend WithEvents ppSpacingLetterStretch As System.Windows.Forms.TextBox
    Friend WithEvents LabelppSpacingLetterStretch As System.Windows.Forms.LinkLabel
    Friend WithEvents ppSpacingLetterBasic As System.Windows.Forms.TextBox
    Friend WithEvents LabelppSpacingLetterSquash As System.Windows.Forms.LinkLabel
    Friend WithEvents ppSpacingLetterSquash As System.Windows.Forms.TextBox
    Friend WithEvents LabelppSpacingLetterBasic As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBoxCJK As System.Windows.Forms.GroupBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ppChineseJapaneseLayout As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppChineseJapaneseLayout As System.Windows.Forms.LinkLabel
    Friend WithEvents ppFontName As PublishingAssistant.ComboBoxFont
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateTemplateFromCurrentConfigurationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateInDesignDocumentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UserManualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpOnMeasurementUnitsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdBooks As System.Windows.Forms.Button
    Friend WithEvents AppendToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents JobSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ppColumnGutterRuleBottomOffset As System.Windows.Forms.TextBox
    Friend WithEvents LabelppColumnGutterRuleBottomOffset As System.Windows.Forms.LinkLabel
    Friend WithEvents ppColumnGutterRuleTopOffset As System.Windows.Forms.TextBox
End Class
End Namespace
