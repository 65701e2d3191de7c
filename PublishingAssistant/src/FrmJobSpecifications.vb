' Shows and edits the typesetting specifications of a job in a Windows form. On load, the form
' first gathers every control whose Name starts with "pp" into a dictionary keyed by name. It then
' fills the combo-box lists, applies the defaults, and finally selects the project and the job
' that were handed in or last used. Font-family combos are refilled from the current font catalog
' each time they drop down. Choosing a family refills its paired face combo, either keeping the
' current face or switching to a fixed default. CtlCategory exposes the parts of the program's
' category row under the names this form uses.
Option Strict Off
Imports System.ComponentModel
Imports Paratext.Data
Imports PtxUtils
Imports SIL.Scripture
Imports System.Web
Imports System.IO.File


Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These fields hold the designer's controls. Any control whose Name starts with "pp" is
    ''' collected into m_AllPPcontrols on load, so giving a control that prefix, or taking it away,
    ''' changes what PopulateComboBoxes and the font loop can find by name.
    ''' </summary>
    Friend WithEvents LabelConcColWidth As System.Windows.Forms.Label
    Friend WithEvents LabelppConcContinueKeyword As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppConcordance As System.Windows.Forms.LinkLabel
    Friend WithEvents ppCJKNoteStyle As System.Windows.Forms.ComboBox
    Friend WithEvents ppPageBinding As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppPageBinding As System.Windows.Forms.LinkLabel
    Friend WithEvents ppParagraphJustification As System.Windows.Forms.ComboBox
    Friend WithEvents ppDiacriticPositioning As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppParagraphJustification As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppDiacriticPositioning As System.Windows.Forms.LinkLabel
    Friend WithEvents ppCharacterDirection As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppCharacterDirection As System.Windows.Forms.LinkLabel
    Friend WithEvents ppKashidas As System.Windows.Forms.ComboBox
    Friend WithEvents ppHindiDigits As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppKashidas As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppHindiDigits As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppCJKNoteStyle As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppHorizontalScaling As System.Windows.Forms.LinkLabel
    Friend WithEvents ppHorizontalScaling As System.Windows.Forms.TextBox
    Friend WithEvents ppOMA As System.Windows.Forms.ComboBox
    Friend WithEvents ppNRComposer As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppOMA As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppNRComposer As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBoxInDesign_Middle_East As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxDiglot As System.Windows.Forms.GroupBox
    Friend WithEvents LabelppDiglotColumnLayout As System.Windows.Forms.LinkLabel
    Friend WithEvents ppDiglotColumnLayout As System.Windows.Forms.ComboBox
    Friend WithEvents ppDiglotRunningHeaderSource As System.Windows.Forms.ComboBox
    Friend WithEvents ppDiglotAlignmentOptions As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Filled by FillPAProjectCombo during Load with no project preselected, unlike ppPtwProject.
    ''' </summary>
    Friend WithEvents ppDiglotSecondaryProject As Paratext.Base.ScrTextComboBox
    Friend WithEvents ppDiglot As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppDiglotFnFrameAtBottom As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppDiglotSecondaryProjectColWidth As System.Windows.Forms.LinkLabel
    Friend WithEvents ppDiglotSecondaryProjectColWidth As System.Windows.Forms.TextBox
    Friend WithEvents LabelppDiglotSecondaryProject As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppDiglot As System.Windows.Forms.LinkLabel
    Friend WithEvents ppDiglotPgNumSource As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppDiglotPgNumSource As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppDiglotRunningHeaderSource As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppDiglotAlignmentOptions As System.Windows.Forms.LinkLabel
    Friend WithEvents ppDiglotFnFrameAtBottom As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppRunningHeaderSpaceBelow As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppFontRunningHeaderSize As System.Windows.Forms.LinkLabel
    Friend WithEvents ppFontRunningHeaderSize As System.Windows.Forms.TextBox
    Friend WithEvents LabelppRunningHeaderNonConsecutiveSeparator As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppRunningHeaderConsecutiveSeparator As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppRunningHeaderChapterVerseSeparator As System.Windows.Forms.LinkLabel
    Friend WithEvents ppRunningHeaderSpaceBelow As System.Windows.Forms.TextBox
    Friend WithEvents LabelppColumnGutterRuleTopOffset As System.Windows.Forms.LinkLabel
    Friend WithEvents ppDiglotSecondaryProjectJob As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppDiglotSecondaryProjectJob As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBoxMinor_Section_Headings As System.Windows.Forms.GroupBox
    Friend WithEvents ppFontTitleSubSectionReferenceSize As System.Windows.Forms.TextBox
    Friend WithEvents ppSpacingTitleSubSectionMarginBottom As System.Windows.Forms.TextBox
    Friend WithEvents LabelppSpacingTitleSubSectionMarginBottom As System.Windows.Forms.LinkLabel
    Friend WithEvents ppSpacingTitleSubSectionMarginTop As System.Windows.Forms.TextBox
    Friend WithEvents ppSpacingTitleSubSectionInterline As System.Windows.Forms.TextBox
    Friend WithEvents LabelppSpacingTitleSubSectionMarginTop As System.Windows.Forms.LinkLabel
    Friend WithEvents ppFontTitleSubSectionReferenceStyle As System.Windows.Forms.ComboBox
    Friend WithEvents ppAlignTitleSubSection As System.Windows.Forms.ComboBox
    Friend WithEvents ppFontTitleSubSectionStyle As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppSpacingTitleSubSectionInterline As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppFontTitleSubSectionSize As System.Windows.Forms.LinkLabel
    Friend WithEvents ppFontTitleSubSectionSize As System.Windows.Forms.TextBox
    Friend WithEvents LabelppAlignTitleSubSection As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppFontTitleSubSectionReferenceSize As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelppFontTitleSubSectionReferenceStyle As System.Windows.Forms.LinkLabel
    Friend WithEvents ppConcNumberOfColumns As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppConcNumberOfColumns As System.Windows.Forms.LinkLabel
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents ButtonRefreshStyles As System.Windows.Forms.Button
    Friend WithEvents HelpBoxControlJobSpecs As HelpSystem.HelpBoxControl
    Friend WithEvents PictureBoxTemplate As System.Windows.Forms.PictureBox
    Friend WithEvents LabelHeaderCenter As System.Windows.Forms.Label
    ''' <summary>
    ''' Each of the nine header and footer combos gets one separator item and seven ListItem choices
    ''' in PopulateComboBoxes. Their item positions therefore follow the order of headerChoices.
    ''' </summary>
    Friend WithEvents ppHeaderInsideLP As System.Windows.Forms.ComboBox
    Friend WithEvents ppHeaderCenterLP As System.Windows.Forms.ComboBox
    Friend WithEvents ppHeaderOutsideLP As System.Windows.Forms.ComboBox
    Friend WithEvents LabelHeaderOutside As System.Windows.Forms.Label
    Friend WithEvents LabelHeaderLP As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBoxRunningHeaderFooter As System.Windows.Forms.GroupBox
    Friend WithEvents LabelFooter As System.Windows.Forms.LinkLabel
    Friend WithEvents ppFooterInside As System.Windows.Forms.ComboBox
    Friend WithEvents ppFooterCenter As System.Windows.Forms.ComboBox
    Friend WithEvents ppFooterOutside As System.Windows.Forms.ComboBox
    Friend WithEvents LabelHeaderRP As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelHeaderInside As System.Windows.Forms.Label
    Friend WithEvents ppHeaderInsideRP As System.Windows.Forms.ComboBox
    Friend WithEvents ppHeaderOutsideRP As System.Windows.Forms.ComboBox
    Friend WithEvents ppHeaderCenterRP As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBoxCentered_Chapter_Numbers As System.Windows.Forms.GroupBox
    Friend WithEvents ppSpacingTitleCenteredChapterMarginTop As System.Windows.Forms.TextBox
    Friend WithEvents LabelppSpacingTitleCenteredChapterMarginBottom As System.Windows.Forms.LinkLabel
    Friend WithEvents ppSpacingTitleCenteredChapterMarginBottom As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelppMarginalVersesTextMarker As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelppMarginalVersesHideInBody As System.Windows.Forms.LinkLabel
    Friend WithEvents ppMarginalVersesOffset As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelppMarginalVersesOffset As System.Windows.Forms.LinkLabel
    Friend WithEvents ppMarginalVersesLocation As System.Windows.Forms.ComboBox
    Friend WithEvents LinkLabelppMarginalVersesLocation As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelppMarginalVerses As System.Windows.Forms.LinkLabel
    Friend WithEvents ppMarginalVerses As System.Windows.Forms.ComboBox
    Friend WithEvents ppMarginalVersesHideInBody As System.Windows.Forms.ComboBox
    Friend WithEvents ppImageToCaptionSpace As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelppImageToCaptionSpace As System.Windows.Forms.LinkLabel
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImportPA5xJobToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents CopyJobToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonOpenJob As System.Windows.Forms.Button
    Friend WithEvents ButtonOpenInDesign As System.Windows.Forms.Button

#Region "Class level variables"
    Private m_CreatingNewJob As Boolean
    ''' <summary>
    ''' Load tries to select the remembered job only when this is not Nothing, which is checked
    ''' after the project combo has been filled.
    ''' </summary>
    Private m_ScrText As ScrText
    Private m_SelectedBooks As BookSet
    ''' <summary>
    ''' Holds the controls whose Name starts with "pp", keyed by that Name. It is built in Load
    ''' before PopulateComboBoxes, which looks controls up here by string. Two controls with the
    ''' same Name would make ToDictionary throw.
    ''' </summary>
    Private m_AllPPcontrols As Dictionary(Of String, Control)
    ''' <summary>
    ''' Set by the two-argument constructor and read once in Load for its job name and project. Load
    ''' then sets it back to Nothing.
    ''' </summary>
    Private m_Job As Job
    Private m_IgnoreClick As Boolean
    Private ReadOnly m_Localizer As NetLoc.ParatextLocalizer
    ''' <summary>
    ''' True only while Load tags the labels, fills the lists and applies the defaults.
    ''' </summary>
    Private m_Loading As Boolean
    Private m_ProcessingJobSelection As Boolean
    Private m_FrmSBLayout As FrmCustomPageLayout
    Private m_SBPageDef As SBPageDefinition
    Private m_NewJobResetSpecs As Boolean

#End Region

#Region "Form Load and Close"
    Private programmaticFontSelectionChange As Boolean
    Private readOnlyJob As String

    ''' <summary>
    ''' noIDFontCatalog is ReadOnly, so it must be created in a constructor. The two-argument
    ''' constructor calls this one first, so both paths create it. The catalog, breakingChanges and
    ''' the book set exist before Load needs them.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' NetLoc overrides the captions of the controls, so this must come after InitializeComponent.
        NetLoc.ParatextLocalizer.Ctrl(Me)
        Icon = PaIcon
        noIDFontCatalog = New SortedDictionary(Of String, FontFamilyItem)
        breakingChanges = New BreakingChanges()
        m_SelectedBooks = New BookSet()
    End Sub

    ''' <summary>
    ''' m_Localizer is ReadOnly and assigned only here. A form built with the parameterless
    ''' constructor keeps it as Nothing.
    ''' </summary>
    Public Sub New(job As Job, loc As NetLoc.ParatextLocalizer)
        Me.New()
        m_Job = job
        m_Localizer = loc
    End Sub

    ''' <summary>
    ''' The job whose specifications the form shows: Nothing until one is chosen or created.
    ''' </summary>
    Public ReadOnly Property Job As Job
        Get
            Return m_Job
        End Get
    End Property

    ''' <summary>
    ''' The order of these steps matters. m_AllPPcontrols must exist before PopulateComboBoxes looks
    ''' controls up in it, and SetSpecificationDefaults picks first items, so the lists must already
    ''' be filled.
    ''' </summary>
    Private Sub FrmJobSpecifications_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_Loading = True
        SetLabelsTagData()
        ' The prefix test is ordinal and case-sensitive. For example, "ppFontName" is included,
        ' while "LabelppFontName" and "PPFontName" are not.
        m_AllPPcontrols = FormUtilities.GetSubControlsByCondition(Function(c) c.Name.StartsWith("pp", StringComparison.Ordinal), Me).ToDictionary(Function(c) c.Name)
        PopulateComboBoxes()
        SetSpecificationDefaults()
        m_Loading = False

        ' The job handed in (the active document's) is opened, otherwise the one last saved.
        Dim jobName As String = If(m_Job IsNot Nothing, m_Job.JobName, PAGlobal.AppSettings.GetSetting("Current", "LastTypesettingJob", ""))
        ' Without a job, the saved project setting is passed through GetNameFromProjectCombo
        ' before ScrTextCollection.Find looks it up.
        Dim project As ScrText = If(m_Job IsNot Nothing, m_Job.ScrText,
            ScrTextCollection.Find(Paratext.Base.ParatextUtils.GetNameFromProjectCombo(PAGlobal.AppSettings.GetSetting("Current", "LastPtwProject", ""))))
        ' Once its name and project have been read, m_Job is reset. The Job property therefore
        ' returns Nothing at this point of Load.
        m_Job = Nothing
        FormUtilities.FillPAProjectCombo(ppDiglotSecondaryProject)
        ' The project found above is passed in to be selected in the combo.
        FormUtilities.FillPAProjectCombo(ppPtwProject, project)
        If m_ScrText IsNot Nothing Then SetComboBoxIndex(jobName, ppTypesettingJob)
        ' Set only after every list and default is in place, just before the controls are enabled
        ' or disabled.
        IsReady = True
        EnableDisableControls()
    End Sub

#End Region

#Region "FrmJobSpecifications_Load and associated routines"
    ''' <summary>
    ''' Set True at the end of Load, after the lists, defaults and selections.
    ''' </summary>
    <JetBrains.Annotations.UsedImplicitly> _
    Private IsReady As Boolean

    ''' <summary>
    ''' Fills the lists of the specification combo boxes. A Yes/No setting lists its default first,
    ''' as SetSpecificationDefaults chooses the first item of each list.
    ''' </summary>
    Private Sub PopulateComboBoxes()
        ' In these lists "Yes" comes first, so it is the default that SetSpecificationDefaults
        ' picks.
        For Each name As String In {"ppTypesetFNotes", "ppTypesetXRefs", "ppFootnoteIncludeReference", "ppNoteRule", "ppParJustify",
                "ppAlignTitleSection", "ppAlignTitleMajorSection", "ppAlignTitleSubSection", "ppVerseFirstInChapterDisplay",
                "ppVerseFormatRaised", "ppShowPageNumberFirstPage", "ppHyphenateLastWord", "ppHyphenateAcrossColumns", "ppOMA",
                "ppDiglotRespectVersification"}
            ' A name missing from m_AllPPcontrols throws KeyNotFoundException. A control of
            ' another type throws InvalidCastException from DirectCast.
            DirectCast(m_AllPPcontrols(name), ComboBox).Items.AddRange({"Yes", "No"})
        Next
        ' In these lists "No" comes first, so "No" is the default.
        For Each name As String In {"ppColumnGutterRule", "ppConcordance", "ppDiglot", "ppMarginalVerses", "ppMarginalVersesHideInBody",
                "ppMergeFnotesAndXrefs", "ppPOD", "ppStudyBible", "ppNoteGutterRule", "ppSpaceBetweenFtAndXt", "ppNoteOnNewline",
                "ppHyphenateCapitalizedWords", "ppDisable1stParaIndent", "ppDiglotFnFrameAtBottom", "ppPsalmsVerseFirstInChapterDisplay",
                "ppVerticalJustify", "ppHideFnoteCallee", "ppHideXrefCallee", "ppVerseFormatBold",
                "ppConcContinueKeyword", "ppKashidas", "ppShowFigReference"}
            DirectCast(m_AllPPcontrols(name), ComboBox).Items.AddRange({"No", "Yes"})
        Next
        ' These combos list the same four font styles, in the same order.
        For Each name As String In {"ppFontTitleCenteredChapterStyle", "ppFontTitleSectionReferenceStyle", "ppFontTitleMajorSectionReferenceStyle",
                "ppFontTitleSubSectionReferenceStyle", "ppFootnoteCallerFontStyle", "ppCrossReferenceCallerFontStyle",
                "ppFootnoteReferenceFontStyle", "ppGlossaryCallerFontStyle", "ppHeaderLabelsFontStyle"}
            DirectCast(m_AllPPcontrols(name), ComboBox).Items.AddRange({"Regular", "Bold", "Italic", "Bold Italic"})
        Next
        ' Range(0, 26) gives the strings "0" through "25", so the hyphen limit allows zero. The
        ' next list gives "1" through "25".
        ppHyphenLimit.Items.AddRange(Enumerable.Range(0, 26).Select(Function(n) CStr(n)).ToArray())
        ppHyphenateWordsWithAtLeast.Items.AddRange(Enumerable.Range(1, 25).Select(Function(n) CStr(n)).ToArray())
        ' Range(1, 15) gives "1" through "15" for both the after-first and before-last counts.
        ppHyphenateAfterFirst.Items.AddRange(Enumerable.Range(1, 15).Select(Function(n) CStr(n)).ToArray())
        ppHyphenateBeforeLast.Items.AddRange(Enumerable.Range(1, 15).Select(Function(n) CStr(n)).ToArray())
        ppNumberOfColumns.Items.AddRange({"1", "2"})
        ppConcNumberOfColumns.Items.AddRange({"1", "2", "3", "4", "5"})
        ' The chapter-number default is "Drop Cap". The Psalms list below puts "Centered" first,
        ' so Psalms defaults differently.
        ppChapterNumber.Items.AddRange({"Drop Cap", "Centered", "Inline"})
        ppSingleChapterBookHideChapterNum.Items.AddRange({"Hide Chapter Number", "Show Chapter Number"})
        ppPsalmsChapterNumber.Items.AddRange({"Centered", "Drop Cap", "Inline"})
        ppPageBinding.Items.AddRange({"Right to Left", "Left to Right"})
        ppCJKNoteStyle.Items.AddRange({"Inline", "Bottom"})
        ppChineseJapaneseLayout.Items.AddRange({"None", "Horizontal"})
        ppKern.Items.AddRange({"Optical", "Metrics", "None"})
        ppHindiDigits.Items.AddRange({"Default", "Arabic", "Hindi", "Farsi"})
        ppCharacterDirection.Items.AddRange({"Default", "Left To Right", "Right To Left"})
        ppDiacriticPositioning.Items.AddRange({"OpenType", "None", "Loose", "Normal", "Tight"})
        ppParagraphJustification.Items.AddRange({"Naskh", "Arabic", "Standard"})
        ppConcContinuationCharLoc.Items.AddRange({"Before", "After"})
        ppMarginalVersesLocation.Items.AddRange({"Show To Left", "Show To Right", "Show Outside", "Show Inside"})
        ppMarginalVersesToShow.Items.AddRange({"All Verses", "Only those in the Middle of Paragraph"})
        ppMarginalVersesPoetryMarkers.Items.AddRange({"Show markers for all verses in poetry", "Show markers only in middle of poetic paragraph/line"})
        ppDiglotAlignmentOptions.Items.AddRange({"Align Chapters and Section Breaks", "Align Chapters and Verse Paragraphs", "Align Chapters", "Align Top of Columns", "None"})
        ppDiglotRunningHeaderSource.Items.AddRange({"Primary Text", "Secondary Text", "Text In Page Outside Column"})
        ppDiglotPgNumSource.Items.AddRange({"Primary Text", "Secondary Text"})
        ppDiglotColumnLayout.Items.AddRange({"Primary Text in left column", "Primary Text in outside column"})
        NumberScripts.NumberScripts.PopulateNumberScriptCombo(ppChapterNumberScriptName)
        NumberScripts.NumberScripts.PopulateNumberScriptCombo(ppVerseNumberScriptName)
        NumberScripts.NumberScripts.PopulateNumberScriptCombo(ppPageNumberScriptName)

        ' Header, footer and note numbering choices are saved by their key (see GetControlValues).
        Dim headerChoices = {"Page Number", "Chapter Range", "First Chapter", "Last Chapter", "Reference Range", "First Reference", "Last Reference"}
        ' The same items go into all nine header and footer combos, and each item carries a key as
        ' well as its localized text.
        For Each combo As ComboBox In {ppHeaderInsideLP, ppHeaderCenterLP, ppHeaderOutsideLP, ppHeaderInsideRP, ppHeaderCenterRP, ppHeaderOutsideRP,
                ppFooterInside, ppFooterCenter, ppFooterOutside}
            ' Each combo's first item is a dashed separator whose key is HeaderContentsEnum.None.
            combo.Items.Add(New ListItem("------------------------------------------", HeaderContentsEnum.None.ToString()))
            For i As Integer = 0 To headerChoices.Length - 1
                ' The key is computed by adding i to HeaderContentsEnum.PageNumber, which relies
                ' on the seven members from PageNumber on being consecutive and in the same order
                ' as headerChoices. For example, i = 2 shows "First Chapter" with the key of
                ' PageNumber + 2. Only the text is localized; the key is not.
                combo.Items.Add(New ListItem(NetLoc.Localizer.Str(headerChoices(i)), CType(HeaderContentsEnum.PageNumber + i, HeaderContentsEnum).ToString()))
            Next
        Next
        ' The three note-numbering combos list one item per NoteRenumberingOptions member, with
        ' the member name as the key and its localized form as the text.
        For Each combo As ComboBox In {ppFnoteNumbering, ppEFnoteNumbering, ppXrefNumbering}
            For Each choice As NoteRenumberingOptions In [Enum].GetValues(GetType(NoteRenumberingOptions))
                combo.Items.Add(New ListItem(NetLoc.Localizer.Str(choice.ToString()), choice.ToString()))
            Next
        Next
        ' Two choices, whose keys are the PartialVerseYes and PartialVerseNo names.
        ppHeaderReferenceHandling.Items.AddRange({New ListItem(NetLoc.Localizer.Str("Header contains the reference for the partial verse"), HeaderContentsEnum.PartialVerseYes.ToString()),
            New ListItem(NetLoc.Localizer.Str("Header contains the first reference on the page"), HeaderContentsEnum.PartialVerseNo.ToString())})

        ' The InDesign releases from CS5 on, the newest first.
        For release As IDReleases = [Enum].GetValues(GetType(IDReleases)).Cast(Of IDReleases)().Max() To IDReleases.CS5 Step -1
            ppIDVersion.Items.Add(IDApplicationVersion.GetReleaseName(release))
        Next
        ppIDVersionRegion.Items.AddRange({"Roman", "Middle East", "CJK"})
        ' Index 0 is the newest release listed.
        ppIDVersion.SelectedIndex = 0
        ppIDVersionRegion.SelectedIndex = 0
        ' The seven unit combos share the same four unit names, in the same order.
        For Each combo As ComboBox In {ComboBoxTTMTotalTopMarginUnits, ComboBoxBISBodyFrameHeightUnits, ComboBoxBISBottomBodyBaselineUnits,
                ComboBoxBISLowestNotesBaselineUnits, ComboBoxBISNoteBaselinesDistanceFromBottomMarginUnits, ComboBoxBISNoteFramesBottomInsetSpacingUnits,
                ComboBoxASHBodyFrameHeightUnits}
            combo.Items.AddRange({"millimeters", "points", "picas", "inches"})
        Next

        PopulateHyphenationCombo()
        PopulateNoteStyleCombo()
        ' Without the fonts of InDesign, the job's default font is listed all the same.
        UpdateNoIDFontCatalog(DefaultJobFont())
        ' The catalog is refreshed before the loop below fills the font combos from it.
        UpdateFontCatalog("")
        ' Every ComboBoxFont among the pp controls is filled here, not only the eight that refill
        ' on drop-down.
        For Each fontCombo As ComboBoxFont In m_AllPPcontrols.Values.OfType(Of ComboBoxFont)()
            PopulateFontCombo(fontCombo)
        Next
    End Sub

#End Region

#Region "Font Management"
    Private currentFontCatalog As SortedDictionary(Of String, FontFamilyItem)
    Private currentFontCatalogKey As String
    ''' <summary>
    ''' Created in the constructor and seeded during PopulateComboBoxes with the job's default font.
    ''' </summary>
    Private ReadOnly noIDFontCatalog As SortedDictionary(Of String, FontFamilyItem)

    ''' <summary>
    ''' A font list is filled from the font catalog of the chosen InDesign version as it opens.
    ''' </summary>
    Private Sub FontName_DropDown(sender As Object, e As EventArgs) Handles ppFontName.DropDown, ppItalicFontName.DropDown,
            ppBoldFontName.DropDown, ppBoldItalicFontName.DropDown, ppTitleMainFontName.DropDown, ppFontTitleSectionFontName.DropDown,
            ppFontTitleMajorSectionFontName.DropDown, ppFontTitleSubSectionFontName.DropDown
        ' The catalog is refreshed each time a list opens, so the list reflects the catalog at
        ' that moment rather than as it stood at load.
        UpdateFontCatalog("")
        PopulateFontCombo(DirectCast(sender, ComboBoxFont))
    End Sub

    ''' <summary>
    ''' Only the body font also updates the text-box fonts. The italic, bold and bold-italic
    ''' handlers refill only their faces.
    ''' </summary>
    Private Sub ppFontName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ppFontName.SelectedIndexChanged
        ' The face text currently shown is passed along, so it is kept when the newly chosen
        ' family has it.
        SetFaceCombo(ppFontName, ppFaceName, ppFaceName.Text)
        ' The type test skips the update when nothing is selected or the selected item is not a
        ' FontFamilyItem.
        If TypeOf ppFontName.SelectedItem Is FontFamilyItem Then SetTextBoxFonts(DirectCast(ppFontName.SelectedItem, FontFamilyItem))
    End Sub

    Private Sub ppItalicFontName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ppItalicFontName.SelectedIndexChanged
        SetFaceCombo(ppItalicFontName, ppItalicFaceName, ppItalicFaceName.Text)
    End Sub

    Private Sub ppBoldFontName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ppBoldFontName.SelectedIndexChanged
        SetFaceCombo(ppBoldFontName, ppBoldFaceName, ppBoldFaceName.Text)
    End Sub

    Private Sub ppBoldItalicFontName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ppBoldItalicFontName.SelectedIndexChanged
        SetFaceCombo(ppBoldItalicFontName, ppBoldItalicFaceName, ppBoldItalicFaceName.Text)
    End Sub

    Private Sub ppTitleMainFontName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ppTitleMainFontName.SelectedIndexChanged
        ' Changing a title family resets its face to "Bold" rather than keeping the current one.
        ' The same holds for the section, major-section and subsection title families below.
        SetDefaultTitleMainStyle()
    End Sub

    Private Sub ppFontTitleSectionFontName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ppFontTitleSectionFontName.SelectedIndexChanged
        SetDefaultTitleSectionStyle()
    End Sub

    Private Sub ppFontTitleMajorSectionFontName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ppFontTitleMajorSectionFontName.SelectedIndexChanged
        SetDefaultTitleMajorSectionStyle()
    End Sub

    Private Sub ppFontTitleSubSectionFontName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ppFontTitleSubSectionFontName.SelectedIndexChanged
        SetDefaultTitleSubSectionStyle()
    End Sub

    ''' <summary>
    ''' The body face default is "Regular", whereas each title default is "Bold".
    ''' </summary>
    Private Sub SetDefaultFaceName()
        SetFaceCombo(ppFontName, ppFaceName, "Regular")
    End Sub

    Private Sub SetDefaultTitleMainStyle()
        SetFaceCombo(ppTitleMainFontName, ppTitleMainStyle, "Bold")
    End Sub

    Private Sub SetDefaultTitleSectionStyle()
        SetFaceCombo(ppFontTitleSectionFontName, ppFontTitleSectionStyle, "Bold")
    End Sub

    Private Sub SetDefaultTitleMajorSectionStyle()
        SetFaceCombo(ppFontTitleMajorSectionFontName, ppFontTitleMajorSectionStyle, "Bold")
    End Sub

    Private Sub SetDefaultTitleSubSectionStyle()
        SetFaceCombo(ppFontTitleSubSectionFontName, ppFontTitleSubSectionStyle, "Bold")
    End Sub

    ''' <summary>
    ''' Lists the faces of the family chosen in fontCombo, choosing face when the family has it.
    ''' </summary>
    Private Shared Sub SetFaceCombo(fontCombo As ComboBox, faceCombo As ComboBox, face As String)
        ' When no FontFamilyItem is selected, the face combo is left unchanged.
        If TypeOf fontCombo.SelectedItem Is FontFamilyItem Then PopulateTypeFacesCombo(fontCombo, faceCombo, face)
    End Sub

    ''' <summary>
    ''' Selects the first family whose name equals fontName under a case-sensitive comparison. If
    ''' none matches, the current selection is left as it is.
    ''' </summary>
    Private Shared Sub SetFontComboListIndex(fontName As String, fontCombo As ComboBox)
        For Each family As FontFamilyItem In fontCombo.Items.OfType(Of FontFamilyItem)()
            If family.FontFamilyName = fontName Then
                fontCombo.SelectedItem = family
                Return
            End If
        Next
    End Sub

#End Region

    Private m_CustomPODWidth As String
    Private m_CustomPODHeight As String

#Region "Unexpected exceptions while saving and associated routines"
    'inClickExecute prevents handling of unexpected exceptions until we are out of ClickExecute
    Private inClickExecute As Boolean
    Private newHeadingDefault As Boolean
    ''' <summary>
    ''' Created in the constructor.
    ''' </summary>
    Private breakingChanges As BreakingChanges
    Private caughtException As PAException
    Private catchExceptions As Boolean

#End Region

#Region "Module Variable for Selected Alignment Tool Tab"
    Private m_SelectedAlignmentHelperToolTab As TabPage
#End Region

End Class

''' <summary>
''' A row of the note categories of a custom layout: the program's CategoryControl, under the
''' names the job specifications form uses for its parts.
''' </summary>
Public Class CtlCategory
    Inherits PAForms.Controls.CategoryControl

    ''' <summary>
    ''' Passes the category and the sidebar flag straight to CategoryControl.
    ''' </summary>
    Public Sub New(cat As SBCategory, inManualSidebar As Boolean)
        MyBase.New(cat, inManualSidebar)
    End Sub

    ''' <summary>
    ''' Each property here returns the base control's own part. Changes made through these names
    ''' apply to the row's controls themselves.
    ''' </summary>
    Public ReadOnly Property txtCatName As TextBox
        Get
            Return uiCategoryNameTextBox
        End Get
    End Property

    Public ReadOnly Property CheckBoxCatStyles As CheckBox
        Get
            Return uiCategorySpecificStylesCheckBox
        End Get
    End Property

    Public ReadOnly Property ComboCatType As ComboBox
        Get
            Return uiImagePlacementTypeComboBox
        End Get
    End Property

    Public ReadOnly Property ButtonCatImageFile As Button
        Get
            Return uiSelectImageButton
        End Get
    End Property

    ''' <summary>
    ''' Maps the base's uiUseCategorySettingsCheckBox to the name this form uses.
    ''' </summary>
    Public ReadOnly Property CheckBoxUseCatSettings As CheckBox
        Get
            Return uiUseCategorySettingsCheckBox
        End Get
    End Property

    ''' <summary>
    ''' Returns the base's ToolTipControl under the name ToolTip1.
    ''' </summary>
    Public ReadOnly Property ToolTip1 As ToolTip
        Get
            Return ToolTipControl
        End Get
    End Property
End Class
End Namespace
