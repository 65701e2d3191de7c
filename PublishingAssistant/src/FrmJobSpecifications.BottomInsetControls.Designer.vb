Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    Friend WithEvents ppFontTitleMajorSectionFontName As ComboBoxFont
    Friend WithEvents GroupBoxMajor_Section_Headings_Reference As System.Windows.Forms.GroupBox
    Friend WithEvents LinkLabelppFontTitleSubSectionFontName As System.Windows.Forms.LinkLabel
    Friend WithEvents ppFontTitleSubSectionFontName As ComboBoxFont
    Friend WithEvents GroupBoxMinor_Section_Headings_Reference As System.Windows.Forms.GroupBox
    Friend WithEvents TabPageAlignmentHelper As System.Windows.Forms.TabPage
    Friend WithEvents DataSet1 As System.Data.DataSet
    Friend WithEvents TabControlAlignmentTools As System.Windows.Forms.TabControl
    Friend WithEvents TabPageCalculateNoteFramesBottomInsetSpacing As System.Windows.Forms.TabPage
    Friend WithEvents TextBoxBISBodyFrameHeight As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxBISBodyFrameHeightUnits As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBoxAutoAlignBasicTabSettings As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxBISMarginBottom As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelBISMarginBottom As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelBISMarginTop As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBoxBISMarginTop As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxBISPageHeight As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelBISPageHeight As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBoxBISSpacingInterline As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelBISSpacingInterline As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelBISBodyFrameHeight As System.Windows.Forms.LinkLabel
    Friend WithEvents TabPageAlignmentSettingsHelper As System.Windows.Forms.TabPage
    Friend WithEvents TabPageCalculateTopMargin As System.Windows.Forms.TabPage
    Friend WithEvents GroupBoxAutoAlignOptionalSettings As System.Windows.Forms.GroupBox
    Friend WithEvents LinkLabelBISFootnoteBaselineLocation As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBoxGroupBoxAutoAlignCalculatedSettings As System.Windows.Forms.GroupBox
    Friend WithEvents LinkLabelBISNoteFramesBottomInsetSpacing As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBoxBISNoteFramesBottomInsetSpacing As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxBISNoteFramesBottomInsetSpacingUnits As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxBISNoteBaselinesDistanceFromBottomMargin As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits As System.Windows.Forms.ComboBox
    Friend WithEvents LinkLabelBISNoteBaselinesDistanceFromBottomMargin As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBoxBISLowestNotesBaseline As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxBISLowestNotesBaselineUnits As System.Windows.Forms.ComboBox
    Friend WithEvents LinkLabelBISLowestNotesBaseline As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBoxBISLineCount As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelBISLineCount As System.Windows.Forms.LinkLabel
    Friend WithEvents ppBISFootnoteBaselineOffset As System.Windows.Forms.TextBox
    Friend WithEvents ppNoteframeBIS As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelppBottomInsetSpacing As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelBISBottomBodyBaseline As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBoxBISBottomBodyBaseline As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxBISBottomBodyBaselineUnits As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxTTMRunningHeaderSpaceBelow As System.Windows.Forms.TextBox
End Class
End Namespace
