Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    Friend WithEvents LinkLabelAlignmentHelperRunningHeaderSpaceBelow As LinkLabel
    Friend WithEvents ppTTMMarginToTopOfHeaderOffset As TextBox
    Friend WithEvents LinkLabelppMarginToTopOfHeaderOffset As LinkLabel
    Friend WithEvents TextBoxTTMFontRunningHeaderSize As TextBox
    Friend WithEvents LinkLabelTTMTextBoxFontRunningHeaderSize As LinkLabel
    Friend WithEvents LinkLabelppEffectiveHeaderHeight As LinkLabel
    Friend WithEvents ppTTMEffectiveHeaderHeight As TextBox
    Friend WithEvents TextBoxTTMTotalTopMargin As TextBox
    Friend WithEvents LinkLabelTTMTotalTopMargin As LinkLabel
    Friend WithEvents ComboBoxTTMTotalTopMarginUnits As ComboBox
    Friend WithEvents TextBoxppEffectiveHeaderHeightInUnits As TextBox
    Friend WithEvents TextBoxTTMRunningHeaderSpaceBelowInUnits As TextBox
    Friend WithEvents TextBoxppMarginToTopOfHeaderOffsetInUnits As TextBox
    Friend WithEvents LinkLabelTTMTopMarginAdvise As LinkLabel
    Friend WithEvents gbASHBasics As GroupBox
    Friend WithEvents TextBoxASHppMarginTop As TextBox
    Friend WithEvents LinkLabelASHppMarginTop As LinkLabel
    Friend WithEvents LinkLabelASHppPageHeight As LinkLabel
    Friend WithEvents TextBoxASHppPageHeight As TextBox
    Friend WithEvents TextBoxASHppSpacingInterline As TextBox
    Friend WithEvents LinkLabelASHppSpacingInterline As LinkLabel
    Friend WithEvents TextBoxASHppFontSize As TextBox
    Friend WithEvents LinkLabelASHppFontSize As LinkLabel
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents TextBoxASHppMarginBottom As TextBox
    Friend WithEvents LinkLabelASHppMarginBottom As LinkLabel
    Friend WithEvents gbASHCalculations As GroupBox
    Friend WithEvents LinkLabelASHAvailableWhiteSpaceAtBottomInPointsA As LinkLabel
    Friend WithEvents TextBoxASHAvailableWhiteSpaceAtBottomInPoints As TextBox
    Friend WithEvents LinkLabelASHBodyFrameHeight As LinkLabel
    Friend WithEvents TextBoxASHBodyFrameHeight As TextBox
    Friend WithEvents ComboBoxASHBodyFrameHeightUnits As ComboBox
    Friend WithEvents LinkLabelASHAvailableWhiteSpaceAtBottomInPointsB As LinkLabel
    Friend WithEvents TextBoxASHRecommendReducedLeading As TextBox
    Friend WithEvents TextBoxASHRecommendedExpandLeading As TextBox
    Friend WithEvents LinkLabelASHRecommendations As LinkLabel
    Friend WithEvents LinkLabelASHAnotherLineShortageB As LinkLabel
    Friend WithEvents LinkLabelASHAnotherLineShortageA As LinkLabel
    Friend WithEvents TextBoxASHAnotherLineShortage As TextBox
    Friend WithEvents TextBoxASHRecommendPossibleLineCount As TextBox
    Friend WithEvents TextBoxASHCurrentLineCount As TextBox
    Friend WithEvents LinkLabelASHRecommendReducedLeadingB As LinkLabel
    Friend WithEvents LinkLabelASHCurrentLineCountA As LinkLabel
    Friend WithEvents LinkLabelASHRecommendReducedLeadingA As LinkLabel
    Friend WithEvents LinkLabelASHRecommendedExpandLeadingA As LinkLabel
    Friend WithEvents LinkLabelASHRecommendPossibleLineCountB As LinkLabel
    Friend WithEvents LinkLabelASHCurrentLineCountB As LinkLabel
    Friend WithEvents LinkLabel1ASHRecommendPossibleLineCountA As LinkLabel
End Class
End Namespace
