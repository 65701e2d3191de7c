/*
 * Declares the state of a Windows Forms window (it derives from Form) used to edit job
 * specifications: two public constants, a public read-only control array, private flags and cached
 * references, and several hundred private fields for menu items, tab pages, layout panels, labels
 * and input controls. The class is partial, so every declaration of it reads and writes these same
 * fields. No control field is assigned here, so each one stays null until it is assigned. The bool
 * flags start false, the counter starts at zero, and the reference fields start null. Any method
 * that reads them before they are set sees those values.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace PublishingAssistant.PAForms
{
	public partial class JobSpecificationsForm : Form
	{
		/// <summary>
		/// Public const string made only of '=' characters. Const values are copied into any
		/// assembly that references them when that assembly is compiled. Changing this text
		/// therefore needs those assemblies rebuilt before they see the new value.
		/// </summary>
		public const string COMBO_COMMENT_DELIMETER = "==============";
		/// <summary>
		/// Compile-time double constant of 5, named for millimetres and kept as it is spelled, with
		/// the double underscore. Like any const, its value is copied into referencing code at
		/// compile time.
		/// </summary>
		public const double MINIMUM__MARGIN_VALUE_IN_MM = 5d;

		/// <summary>
		/// Readonly fixes only which array the field refers to, and arrays cannot be resized. This
		/// one therefore keeps the zero length its initializer gives it, and enumerating it yields
		/// no controls.
		/// </summary>
		public readonly Control[] PAGE_FIT_CONTROLS = new Control[] { };
		/// <summary>
		/// This flag and the five below are set to false explicitly, which matches the default for
		/// bool fields. Every job-state flag therefore starts cleared when the form is built.
		/// </summary>
		private bool creatingNewJob = false;
		private bool ignoreClick = false;
		private bool newJobResetSpecs = false;
		private bool processingJobSelection = false;
		private bool ready = false;
		private bool resettingIndex = false;
		/// <summary>
		/// Declared as an int rather than a bool, so it can hold a count and not just an on/off
		/// state. It starts at zero.
		/// </summary>
		private int programmaticFontChange = 0;
		/// <summary>
		/// String-to-string map that starts null. A lookup made before it is assigned has no
		/// dictionary to read from.
		/// </summary>
		private Dictionary<string, string> vrsForFonts = null;
		/// <summary>
		/// Starts false, like the other flags, until changed.
		/// </summary>
		private bool doNotAskToSaveChanges = false;
		/// <summary>
		/// Stored as text rather than as a number. This field and the width below start null.
		/// </summary>
		private string customPODHeight;
		private string customPODWidth;
		/// <summary>
		/// Reference to a CustomPageLayoutForm instance. It is not created here, so it is null
		/// until assigned.
		/// </summary>
		private CustomPageLayoutForm customLayoutForm;
		/// <summary>
		/// Fully qualified type name. It starts null explicitly, which is the same as the default.
		/// </summary>
		private PublishingAssistant.StudyBible.SBPageDefinition sbPageDef = null;
		/// <summary>
		/// Paratext ScrText reference, null until assigned.
		/// </summary>
		private Paratext.Data.ScrText scrText = null;
		/// <summary>
		/// Typed as object, so a reader must cast or type-test it before using any member. This
		/// field and primaryJobName both start null.
		/// </summary>
		private object primaryScrText = null;
		private object primaryJobName = null;
		/// <summary>
		/// SortedDictionary keyed by string with FontFamilyItem values. Enumeration returns entries
		/// in key order under the default string comparer, and Add rejects a key that is already
		/// present. It is null until assigned.
		/// </summary>
		private SortedDictionary<string, FontFamilyItem> currentFontCatalog;
		/// <summary>
		/// IContainer extends IDisposable, so components added to this container can be disposed
		/// together by disposing it.
		/// </summary>
		private IContainer components;
		/// <summary>
		/// Layout panels arrange their child controls in rows and columns. This one and the project
		/// panel below are the first of many TableLayoutPanel fields in the form.
		/// </summary>
		private TableLayoutPanel tableLayoutPanelGlobal;
		private TableLayoutPanel tableLayoutPanelProject;
		/// <summary>
		/// Menu bar. The ToolStripMenuItem fields that follow are its entries and sub-entries, and
		/// each ToolStripSeparator draws a divider line between neighbouring items.
		/// </summary>
		private MenuStrip menuStripForm;
		private ToolStripMenuItem fileToolStripMenuItem;
		private ToolStripMenuItem saveToolStripMenuItem;
		private ToolStripSeparator toolStripMenuItem1;
		private ToolStripMenuItem deleteJobsToolStripMenuItem;
		private ToolStripMenuItem editToolStripMenuItem;
		private ToolStripMenuItem toolsToolStripMenuItem;
		private ToolStripMenuItem helpToolStripMenuItem;
		private ToolStripMenuItem migrateJobToolStripMenuItem;
		private ToolStripMenuItem copyJobToolStripMenuItem;
		private ToolStripSeparator toolStripMenuItem2;
		private ToolStripMenuItem exitPublishingAssistantProgramToolStripMenuItem;
		private ToolStripMenuItem closeToolStripMenuItem;
		private ToolStripMenuItem editAllChangesFilesToolStripMenuItem;
		private ToolStripSeparator toolStripMenuItem3;
		private ToolStripMenuItem editChangestxtToolStripMenuItem;
		private ToolStripMenuItem editUndoChangestxtToolStripMenuItem;
		private ToolStripMenuItem editFinalChangestxtToolStripMenuItem;
		private ToolStripMenuItem editHeaderChangestxtToolStripMenuItem;
		private ToolStripMenuItem editCaptionChangestxtToolStripMenuItem;
		private ToolStripMenuItem createInDesignDocumentsToolStripMenuItem;
		private ToolStripMenuItem appendToOpenDocumentToolStripMenuItem;
		private ToolStripSeparator toolStripMenuItem4;
		private ToolStripMenuItem createTemplateFromCurrentConfigurationToolStripMenuItem;
		private ToolStripSeparator toolStripMenuItem5;
		private ToolStripMenuItem jobSettingsAndAdjustOverridesToolStripMenuItem;
		private ToolStripMenuItem optionsToolStripMenuItem;
		private ToolStripMenuItem changeUserInterfaceLanguageToolStripMenuItem;
		private ToolStripSeparator toolStripMenuItem6;
		private ToolStripMenuItem adjustJobForPODToolStripMenuItem;
		private ToolStripMenuItem prepareAndSubmitPODBundleToolStripMenuItem;
		private ToolStripMenuItem whatsNewToolStripMenuItem;
		private ToolStripMenuItem userManualToolStripMenuItem;
		private ToolStripMenuItem helpOnMeasurementUnitsToolStripMenuItem;
		private ToolStripSeparator toolStripMenuItem7;
		private ToolStripMenuItem reportAProblemToolStripMenuItem;
		private ToolStripSeparator toolStripMenuItem8;
		private ToolStripMenuItem automaticallyUpdatePublishingAssistantToolStripMenuItem;
		private ToolStripMenuItem checkForUpdatesToolStripMenuItem;
		private ToolStripMenuItem aboutToolStripMenuItem;
		private ToolStripMenuItem advancedToolStripMenuItem;
		private ToolStripSeparator toolStripMenuItem9;
		private ToolStripMenuItem viewTraceLogToolStripMenuItem;
		private ToolStripMenuItem uiSalvageDocumentToolStripMenuItem;
		/// <summary>
		/// Labels for the project, version and job selectors. The ComboBox fields after them hold
		/// the lists the user picks from.
		/// </summary>
		private Label labelppPtwProject;
		private Label labelppIDVersion;
		private Label labelppJobName;
		private ComboBox ppPtwProject;
		private TableLayoutPanel tableLayoutPanelVersion;
		private ComboBox ppIDVersion;
		private ComboBox ppIDVersionRegion;
		/// <summary>
		/// Buttons are declared here but not wired. Their Click handlers are attached where the
		/// controls are created.
		/// </summary>
		private Button buttonOpenInDesign;
		private Button buttonOpenJob;
		private Button buttonCreateNewJob;
		private TableLayoutPanel tableLayoutPanelExecution;
		private Label labelBooksToTypeset;
		private Button buttonBooks;
		private Button buttonAppendToOpenDocument;
		private Button buttonCreateIDDocs;
		/// <summary>
		/// A single ToolTip component can supply tip text for many controls, one SetToolTip call
		/// per control.
		/// </summary>
		private ToolTip toolTipHelp;
		/// <summary>
		/// ErrorProvider shows an icon beside a control after SetError is called with non-empty
		/// text. Calling it with empty text removes the icon.
		/// </summary>
		private ErrorProvider errorProviderForm;
		private TabPage tabPageHeadings;
		private TableLayoutPanel tableLayoutPanelHeadings;
		/// <summary>
		/// From here on, most input fields start with pp, and a label named linkLabel plus the same
		/// name sits beside each one. Many of those labels are Controls.HelpLinkLabel rather than
		/// plain Label.
		/// </summary>
		private Controls.HelpLinkLabel linkLabelppSpacingTitleSubSectionInterline;
		private Controls.HelpLinkLabel linkLabelppFontTitleSubSectionFontName;
		private Controls.HelpLinkLabel linkLabelppFontTitleSubSectionSize;
		private Controls.HelpLinkLabel linkLabelppSpacingTitleSubSectionMarginTop;
		private Controls.HelpLinkLabel linkLabelppSpacingTitleSubSectionMarginBottom;
		/// <summary>
		/// Font input fields use three custom types. FontFamilyComboBox holds the family,
		/// FontStyleComboBox holds the style, and MeasurementTextBox holds sizes and spacing.
		/// </summary>
		private Controls.FontFamilyComboBox ppFontTitleSubSectionFontName;
		private TableLayoutPanel tableLayoutPanelMainFonts;
		private Controls.FontFamilyComboBox ppTitleMainFontName;
		private Controls.MeasurementTextBox ppFontTitleSubSectionSize;
		private Controls.FontStyleComboBox ppFontTitleSubSectionReferenceStyle;
		private Controls.MeasurementTextBox ppFontTitleSubSectionReferenceSize;
		private Controls.FontStyleComboBox ppFontTitleSubSectionStyle;
		private Controls.MeasurementTextBox ppSpacingTitleSubSectionInterline;
		private Controls.MeasurementTextBox ppSpacingTitleSubSectionMarginTop;
		private Controls.MeasurementTextBox ppSpacingTitleSubSectionMarginBottom;
		private Controls.MeasurementTextBox ppTitleMainSize;
		private Controls.HelpLinkLabel linkLabelppFontTitleSubSectionReferenceSize;
		private Controls.HelpLinkLabel linkLabelppFontTitleSubSectionReferenceStyle;
		private TabPage tabPageFootnotes;
		private TableLayoutPanel tableLayoutPanelFootnotesXRefs;
		private Controls.HelpLinkLabel linkLabelppNoteFrameGutterWidth;
		private ComboBox ppNoteFrameStyle;
		private Controls.MeasurementTextBox ppNoteFrameGutterWidth;
		private TabPage tabPageTextFormat;
		private TableLayoutPanel tableLayoutPanelTextFormat;
		private Controls.HelpLinkLabel linkLabelppKern;
		private Controls.HelpLinkLabel linkLabelppHyphenation;
		private Controls.MeasurementTextBox ppSpacingWordSquash;
		private Controls.MeasurementTextBox ppSpacingWordStretch;
		private Controls.MeasurementTextBox ppSpacingGlyphScaleBasic;
		private Controls.MeasurementTextBox ppSpacingGlyphScaleSquash;
		private Controls.MeasurementTextBox ppSpacingGlyphScaleStretch;
		private Controls.MeasurementTextBox ppSpacingLetterBasic;
		private Controls.MeasurementTextBox ppSpacingLetterSquash;
		private Controls.MeasurementTextBox ppSpacingLetterStretch;
		private ComboBox ppKern;
		private Controls.HelpLinkLabel linkLabelppHyphenLimit;
		private Controls.HelpLinkLabel linkLabelppHyphenateWordsWithAtLeast;
		private Controls.HelpLinkLabel linkLabelppHyphenateAfterFirst;
		private Controls.HelpLinkLabel linkLabelppHyphenateBeforeLast;
		private Controls.HelpLinkLabel linkLabelppHyphenationZone;
		private ComboBox ppHyphenation;
		private TabPage tabPageHeadersFooters;
		private TabPage tabPageOther;
		private TableLayoutPanel tableLayoutPanelOther;
		private GroupBox groupBoxTypefaceNames;
		private GroupBox groupBoxTables;
		private GroupBox groupBoxIllustrations;
		private TableLayoutPanel tableLayoutPanelTables;
		private TableLayoutPanel tableLayoutPanelIllustrations;
		private TableLayoutPanel tableLayoutPanelTypeface;
		private Controls.HelpLinkLabel linkLabelppItalicFontName;
		private Controls.HelpLinkLabel linkLabelppTableSpaceAfter;
		private Controls.HelpLinkLabel linkLabelppHeaderLabelsFontStyle;
		private Controls.HelpLinkLabel linkLabelppTableSpaceBefore;
		private Controls.HelpLinkLabel linkLabelppImageToCaptionSpace;
		private Controls.HelpLinkLabel linkLabelppBoldItalicFontName;
		private Controls.HelpLinkLabel linkLabelppBoldFontName;
		private Controls.FontFamilyComboBox ppItalicFontName;
		private Controls.FontFamilyComboBox ppBoldFontName;
		private Controls.FontFamilyComboBox ppBoldItalicFontName;
		private Controls.FontStyleComboBox ppHeaderLabelsFontStyle;
		private Controls.MeasurementTextBox ppTableSpaceBefore;
		private Controls.MeasurementTextBox ppTableSpaceAfter;
		private Controls.MeasurementTextBox ppImageToCaptionSpace;
		private Controls.FontStyleComboBox ppItalicFaceName;
		private Controls.FontStyleComboBox ppBoldFaceName;
		private Controls.FontStyleComboBox ppBoldItalicFaceName;
		private Controls.FontStyleComboBox ppItalicFakeBase;
		private Controls.FontStyleComboBox ppBoldFakeBase;
		private Controls.FontStyleComboBox ppBoldItalicFakeBase;
		/// <summary>
		/// TabPage fields declared across the class are the page type a TabControl hosts.
		/// tabControlJobSpecifications is the only TabControl field declared before
		/// uiTemplateDetailsTabControl.
		/// </summary>
		private TabPage tabPageCustomLayout;
		private TabControl tabControlJobSpecifications;
		private Button buttonRefreshStyles;
		private TabPage tabPageBasics;
		private TableLayoutPanel tableLayoutPanelTypesettingJob;
		private ComboBox ppJobName;
		private ComboBox ppJobType;
		private TabPage tabPageStylesTemplates;
		private TableLayoutPanel tableLayoutPanelStylesTemplates;
		private TableLayoutPanel uiOptionsTableLayoutPanel;
		/// <summary>
		/// With the default AutoCheck, checking a RadioButton unchecks the other RadioButtons that
		/// share its parent container.
		/// </summary>
		private RadioButton radioButtonNoTemplate;
		private RadioButton radioButtonCurrentTxt;
		private GroupBox groupBoxTemplates;
		private ListBox uiTemplatesListBox;
		private TableLayoutPanel tableLayoutPanelBasicSetup;
		private CheckBox checkBoxOptimizeFit;
		private Controls.HelpLinkLabel linkLabelppMarginTop;
		private Controls.HelpLinkLabel linkLabelppMarginBottom;
		private Controls.HelpLinkLabel linkLabelppMarginInside;
		private Controls.MeasurementTextBox ppMarginInside;
		private Controls.MeasurementTextBox ppMarginOutside;
		private Controls.HelpLinkLabel linkLabelppMarginOutside;
		private TableLayoutPanel tableLayoutPanelMarginBottom;
		/// <summary>
		/// Declared as Controls.OptimizeCheckBox rather than CheckBox, like the other
		/// checkBoxAdjust fields for top margin, space-between and body leading.
		/// </summary>
		private Controls.OptimizeCheckBox checkBoxAdjustBottomMargin;
		private Controls.MeasurementTextBox ppMarginBottom;
		private RadioButton radioButtonKeepLines;
		private RadioButton radioButtonFitLines;
		private Button buttonAdjustFit;
		private Button buttonResetFit;
		private ComboBox ppGridStartingPoint;
		private TextBox textBoxOptimizeResults;
		private TabPage tabPageDiglot;
		private CheckBox ppDiglot;
		private TableLayoutPanel tableLayoutPanelDiglotTab;
		private GroupBox groupBoxDiglotLayout;
		private TableLayoutPanel tableLayoutPanelDiglotLayout;
		private Controls.HelpLinkLabel linkLabelppDiglotPgNumSource;
		private Controls.HelpLinkLabel linkLabelppDiglotColumnLayout;
		private ComboBox ppDiglotColumnLayout;
		private Controls.HelpLinkLabel linkLabelppDiglotSecondaryProjectColWidth;
		private Controls.MeasurementTextBox ppDiglotSecondaryProjectColWidth;
		private ComboBox ppDiglotAlignmentOptions;
		private Controls.HelpLinkLabel linkLabelppDiglotAlignmentOptions;
		private CheckBox ppDiglotFnFrameAtBottom;
		private CheckBox ppDiglotRespectVersification;
		private CheckBox ppDiglotMaintainRegistration;
		private Controls.HelpLinkLabel linkLabelppDiglotRunningHeaderSource;
		private ComboBox ppDiglotRunningHeaderSource;
		private ComboBox ppDiglotPgNumSource;
		private GroupBox groupBoxDiglot;
		private TableLayoutPanel tableLayoutPanelSecondaryProject;
		/// <summary>
		/// Both diglot project and job selectors use the custom Controls.DiglotComboBox type rather
		/// than a plain ComboBox.
		/// </summary>
		private Controls.DiglotComboBox ppDiglotSecondaryProject;
		private Controls.HelpLinkLabel linkLabelppDiglotSecondaryProjectJob;
		private Controls.HelpLinkLabel linkLabelppDiglotSecondaryProject;
		private Controls.DiglotComboBox ppDiglotSecondaryProjectJob;
		private Button buttonSwitchPrimarySecondary;
		private TableLayoutPanel tableLayoutPanelSwitchButton;
		private TableLayoutPanel tableLayoutPanelPrimaryProject;
		private TableLayoutPanel tableLayoutPanelReturnButton;
		private Label labelPrimaryJob;
		private Button buttonReturnToPrimary;
		private Label labelPrimaryProject;
		private TextBox textBoxPrimaryProject;
		private TextBox textBoxPrimaryJob;
		private Button buttonCreateSecondaryTaggedText;
		private TableLayoutPanel tableLayoutPanelPrimaryLayout;
		private Label labelPrimaryLayout;
		private Label labelPrimaryColumnWidth;
		private Label labelPrimaryAlignment;
		private Label labelHeaderSource;
		private Label labelPageNumSource;
		private CheckBox checkBoxPrimaryFootnoteAtBottom;
		private CheckBox checkBoxPrimaryVersification;
		private CheckBox uiMaintainRegistrationCheckBox;
		private TextBox textBoxPrimaryLayout;
		private TextBox textBoxPrimaryColumnWidth;
		private TextBox textBoxPrimaryAlignment;
		private TextBox textBoxPrimaryHeaderSource;
		private TextBox textBoxPrimaryPageNumSource;
		private TabPage tabPageChapterVerse;
		private TableLayoutPanel tableLayoutPanelChapterVerseFormat;
		private GroupBox groupBoxChapterNumFormat;
		private Controls.FontStyleComboBox ppTitleMainStyle;
		private TableLayoutPanel tableLayoutPanelChapterNumbers;
		private TableLayoutPanel tableLayoutPanelChapterNumberFormat;
		/// <summary>
		/// FontAwareTextBox is used for fields whose text is typed by the user, such as chapter and
		/// psalm strings, separators and caller sequences.
		/// </summary>
		private Controls.FontAwareTextBox ppPsalmString;
		private Controls.HelpLinkLabel linkLabelppChapterString;
		private Controls.FontAwareTextBox ppChapterString;
		/// <summary>
		/// ComboBoxWithMemory is used only for this chapter-number script field. The verse and
		/// page-number script fields are plain ComboBox.
		/// </summary>
		private Controls.ComboBoxWithMemory ppChapterNumberScriptName;
		private ComboBox ppPsalmsChapterNumber;
		private Controls.HelpLinkLabel linkLabelppChapterNumber;
		private ComboBox ppChapterNumber;
		private CheckBox ppVerseFirstInChapterDisplay;
		private CheckBox ppSingleChapterBookHideChapterNum;
		private Controls.HelpLinkLabel linkLabelppPsalmsChapterNumber;
		private CheckBox ppPsalmsVerseFirstInChapterDisplay;
		private Controls.HelpLinkLabel linkLabelppChapterNumberScriptName;
		private Controls.HelpLinkLabel linkLabelppPsalmString;
		private TableLayoutPanel tableLayoutPanelHeadingFormat;
		private Controls.MeasurementTextBox ppFontTitleHeadingChapterSize;
		private Label labelHeadingFormat;
		private Controls.FontFamilyComboBox ppFontTitleHeadingChapterName;
		private Controls.FontStyleComboBox ppFontTitleHeadingChapterStyle;
		private CheckBox ppCenteredChapterHeading;
		private Controls.HelpLinkLabel linkLabelppSpacingTitleHeadingChapterMarginTop;
		private Controls.HelpLinkLabel linkLabelppSpacingTitleHeadingChapterMarginBottom;
		private Controls.HelpLinkLabel linkLabelppFontTitleHeadingChapterStyle;
		private Controls.HelpLinkLabel linkLabelppFontTitleHeadingChapterSize;
		private Controls.HelpLinkLabel linkLabelppSpacingTitleHeadingChapterInterline;
		private Controls.MeasurementTextBox ppSpacingTitleHeadingChapterInterline;
		private Controls.MeasurementTextBox ppSpacingTitleHeadingChapterMarginBottom;
		private Controls.MeasurementTextBox ppSpacingTitleHeadingChapterMarginTop;
		private Controls.HelpLinkLabel linkLabelppFontTitleHeadingChapterName;
		private GroupBox groupBoxVerseNumberFormat;
		private TableLayoutPanel tableLayoutPanelVerseOptions;
		private TableLayoutPanel tableLayoutPanelVerseNumberFormat;
		private Controls.HelpLinkLabel linkLabelppVerseFontStyle;
		private Controls.FontStyleComboBox ppVerseFontStyle;
		private CheckBox ppVerseFormatRaised;
		private Controls.HelpLinkLabel linkLabelppVerseNumberScriptName;
		private ComboBox ppVerseNumberScriptName;
		private TableLayoutPanel tableLayoutPanelMarginalText;
		private Controls.HelpLinkLabel linkLabelppMarginalVersesTextMarker;
		private Controls.HelpLinkLabel linkLabelppMarginalVersesLocation;
		private Controls.HelpLinkLabel linkLabelppMarginalVersesOffset;
		private Controls.HelpLinkLabel linkLabelppMarginalVersesToShow;
		private ComboBox ppMarginalVersesLocation;
		private ComboBox ppMarginalVersesToShow;
		private ComboBox ppMarginalVersesPoetryMarkers;
		private Controls.MeasurementTextBox ppMarginalVersesOffset;
		private Controls.FontAwareTextBox ppMarginalVersesTextMarker;
		private CheckBox ppMarginalVerses;
		private Controls.HelpLinkLabel linkLabelppMarginalVersesPoetryMarkers;
		private CheckBox ppMarginalVersesHideInBody;
		private Label labelMarginalVerses;
		private GroupBox groupBoxMajorSection;
		private TableLayoutPanel tableLayoutPanelMajorSection;
		private Controls.HelpLinkLabel linkLabelppSpacingTitleMajorSectionInterline;
		private Controls.HelpLinkLabel linkLabelppFontTitleMajorSectionFontName;
		private Controls.HelpLinkLabel linkLabelppFontTitleMajorSectionSize;
		private Controls.MeasurementTextBox ppFontTitleMajorSectionSize;
		private Controls.HelpLinkLabel linkLabelppFontTitleMajorSectionReferenceSize;
		private Controls.HelpLinkLabel linkLabelppFontTitleMajorSectionReferenceStyle;
		private Controls.HelpLinkLabel linkLabelppSpacingTitleMajorSectionMarginTop;
		private Controls.HelpLinkLabel linkLabelppSpacingTitleMajorSectionMarginBottom;
		private Controls.FontFamilyComboBox ppFontTitleMajorSectionFontName;
		private Controls.FontStyleComboBox ppFontTitleMajorSectionStyle;
		private Controls.MeasurementTextBox ppSpacingTitleMajorSectionInterline;
		private Controls.MeasurementTextBox ppSpacingTitleMajorSectionMarginTop;
		private Controls.MeasurementTextBox ppSpacingTitleMajorSectionMarginBottom;
		private Controls.HelpLinkLabel linkLabelppSpacingTitleSectionInterline;
		private Controls.HelpLinkLabel linkLabelppFontTitleSectionFontName;
		private Controls.HelpLinkLabel linkLabelppFontTitleSectionSize;
		private Controls.MeasurementTextBox ppFontTitleSectionSize;
		private Controls.HelpLinkLabel linkLabelppFontTitleSectionReferenceSize;
		private Controls.HelpLinkLabel linkLabelppFontTitleSectionReferenceStyle;
		private Controls.FontStyleComboBox ppFontTitleSectionReferenceStyle;
		private Controls.MeasurementTextBox ppFontTitleSectionReferenceSize;
		private Controls.HelpLinkLabel linkLabelppSpacingTitleSectionMarginTop;
		private Controls.HelpLinkLabel linkLabelppSpacingTitleSectionMarginBottom;
		private Controls.FontFamilyComboBox ppFontTitleSectionFontName;
		private Controls.FontStyleComboBox ppFontTitleSectionStyle;
		private Controls.MeasurementTextBox ppSpacingTitleSectionInterline;
		private Controls.MeasurementTextBox ppSpacingTitleSectionMarginTop;
		private Controls.MeasurementTextBox ppSpacingTitleSectionMarginBottom;
		private Controls.HelpLinkLabel linkLabelppFontTitleMajorSectionStyle;
		private CheckBox ppAlignTitleMajorSection;
		private Controls.FontStyleComboBox ppFontTitleMajorSectionReferenceStyle;
		private Controls.MeasurementTextBox ppFontTitleMajorSectionReferenceSize;
		private Label labelMajorSectionReference;
		private Label labelMajorSectionRule;
		private GroupBox groupBoxMinorSection;
		private TableLayoutPanel tableLayoutPanelMinorSection;
		private CheckBox ppAlignTitleSubSection;
		private Label labelMinorSectionReference;
		private Label labelMinorSectionRule;
		private Controls.HelpLinkLabel linkLabelppFontTitleSubSectionStyle;
		private GroupBox groupBoxSection;
		private TableLayoutPanel tableLayoutPanelSection;
		private CheckBox ppAlignTitleSection;
		private Label labelSectionReference;
		private Label labelSectionRule;
		private Controls.HelpLinkLabel linkLabelppFontTitleSectionStyle;
		private GroupBox groupBoxWordAndLetterSpacing;
		private TableLayoutPanel tableLayoutPanelWordAndLetterSpacing;
		private Controls.MeasurementTextBox ppSpacingWordBasic;
		private CheckBox ppParJustify;
		private Label labelGlyphScaling;
		private Label labelLetterSpacing;
		private Label labelWordSpacing;
		private Label labelSpacingMinimum;
		private Label labelSpacingDesired;
		private Label labelSpacingMaximum;
		private GroupBox groupBoxHyphenation;
		private TableLayoutPanel tableLayoutPanelHyphenation;
		private Controls.MeasurementTextBox ppHyphenateBeforeLast;
		private Controls.MeasurementTextBox ppHyphenateAfterFirst;
		private Controls.MeasurementTextBox ppHyphenateWordsWithAtLeast;
		private Controls.MeasurementTextBox ppHyphenLimit;
		private Controls.MeasurementTextBox ppHyphenationZone;
		private CheckBox ppHyphenateCapitalizedWords;
		private CheckBox ppHyphenateLastWord;
		private CheckBox ppHyphenateAcrossColumns;
		private CheckBox ppIgnoreUnapprovedHyphenation;
		private TableLayoutPanel tableLayoutPanelMiscellaneous;
		private ComboBox ppNRComposer;
		private Controls.HelpLinkLabel linkLabelppNRComposer;
		private CheckBox ppOMA;
		private GroupBox groupBoxME;
		private TableLayoutPanel tableLayoutPanelME;
		private Controls.HelpLinkLabel linkLabelppPageBinding;
		private ComboBox ppPageBinding;
		private Controls.HelpLinkLabel linkLabelppCharacterDirection;
		private ComboBox ppCharacterDirection;
		private Controls.HelpLinkLabel linkLabelppParagraphJustification;
		private ComboBox ppParagraphJustification;
		private Controls.HelpLinkLabel linkLabelppDiacriticPositioning;
		private Controls.HelpLinkLabel linkLabelppHindiDigits;
		private ComboBox ppHindiDigits;
		private ComboBox ppDiacriticPositioning;
		private CheckBox ppKashidas;
		private TableLayoutPanel tableLayoutPanelHeaderFooter;
		private TableLayoutPanel tableLayoutPanelPageNumber;
		private Controls.HelpLinkLabel linkLabelppPageNumberScriptName;
		private ComboBox ppPageNumberScriptName;
		private GroupBox groupBoxHeader;
		private TableLayoutPanel tableLayoutPanel3;
		/// <summary>
		/// Although these header and footer fields carry the linkLabel prefix, they are declared as
		/// plain Label. They therefore have only Label members, unlike the HelpLinkLabel fields
		/// such as linkLabelHeaderRP.
		/// </summary>
		private Label linkLabelppHeaderInsideLP;
		private Label linkLabelppHeaderCenterLP;
		private ComboBox ppHeaderOutsideRP;
		private Label linkLabelppHeaderCenterRP;
		private ComboBox ppHeaderCenterRP;
		private Label linkLabelppHeaderInsideRP;
		private ComboBox ppHeaderInsideRP;
		private Label linkLabelppHeaderOutsideRP;
		private Label linkLabelppHeaderOutsideLP;
		private ComboBox ppHeaderOutsideLP;
		private ComboBox ppHeaderCenterLP;
		private Controls.HelpLinkLabel linkLabelHeaderRP;
		private Controls.HelpLinkLabel linkLabelHeaderLP;
		private ComboBox ppHeaderInsideLP;
		private GroupBox groupBoxFooters;
		private TableLayoutPanel tableLayoutPanelFooter;
		private ComboBox ppFooterOutside;
		private ComboBox ppFooterCenter;
		private Label linkLabelppFooterInside;
		private ComboBox ppFooterInside;
		private Label linkLabelppFooterCenter;
		private Label linkLabelppFooterOutside;
		private Controls.HelpLinkLabel linkLabelFooter;
		private GroupBox groupBoxReferenceSettings;
		private TableLayoutPanel tableLayoutPanelReferenceSettings;
		private ComboBox ppHeaderReferenceHandling;
		private Controls.HelpLinkLabel linkLabelppHeaderReferenceHandling;
		private Controls.HelpLinkLabel linkLabelppRunningHeaderChapterVerseSeparator;
		private Controls.FontAwareTextBox ppRunningHeaderChapterVerseSeparator;
		private Controls.HelpLinkLabel linkLabelppRunningHeaderConsecutiveSeparator;
		private Controls.FontAwareTextBox ppRunningHeaderConsecutiveSeparator;
		private Controls.HelpLinkLabel linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly;
		private Controls.FontAwareTextBox ppRunningHeaderNonConsecutiveSeparatorVerseOnly;
		private Controls.HelpLinkLabel linkLabelppRunningHeaderNonConsecutiveSeparator;
		private Controls.FontAwareTextBox ppRunningHeaderNonConsecutiveSeparator;
		private CheckBox ppMergeFNotesAndXRefs;
		/// <summary>
		/// CheckedGroupBox is the type of the footnote, cross-reference and concordance group
		/// fields. Each is a single control that both groups other controls and carries a pp name
		/// like the inputs.
		/// </summary>
		private Controls.CheckedGroupBox ppTypesetFNotes;
		private TableLayoutPanel tableLayoutPanelFootnotes;
		private CheckBox ppNoteOnNewline;
		private Controls.CheckedGroupBox ppTypesetXRefs;
		private TableLayoutPanel tableLayoutPanelCrossReferences;
		private GroupBox groupBoxGlossaryWords;
		private TableLayoutPanel tableLayoutPanelGlossaryWords;
		private CheckBox ppFNoteIncludeReference;
		private Controls.HelpLinkLabel linkLabelppFNoteCallerSequence;
		private Controls.FontAwareTextBox ppFNoteCallerSequence;
		private Controls.HelpLinkLabel linkLabelppXRefCallerSequence;
		private TableLayoutPanel tableLayoutPanelNoteFrame;
		private CheckBox ppNoteRule;
		private CheckBox ppNoteGutterRule;
		private CheckBox ppXRefOnNewline;
		private CheckBox ppSpaceBetweenFNoteAndXRef;
		private Controls.FontAwareTextBox ppXRefCallerSequence;
		private Controls.HelpLinkLabel linkLabelppGlossaryCaller;
		private Controls.HelpLinkLabel linkLabelGlossaryCallerStyle;
		private Controls.FontStyleComboBox ppGlossaryCallerFontStyle;
		private Controls.FontAwareTextBox ppGlossaryCaller;
		private Controls.HelpLinkLabel linkLabelppGlossaryCallerAfter;
		private Controls.FontAwareTextBox ppGlossaryCallerAfter;
		private CheckBox ppDisable1stParaIndent;
		private TableLayoutPanel tableLayoutPanelConcordance;
		private Controls.HelpLinkLabel linkLabelppConcContinuationCharLoc;
		private Controls.HelpLinkLabel linkLabelppConcNumberOfColumns;
		private Controls.HelpLinkLabel linkLabelppConcContinuationChar;
		private ComboBox ppConcNumberOfColumns;
		private ComboBox ppConcContinuationCharLoc;
		private Controls.FontAwareTextBox ppConcContinuationChar;
		private Label labelConcColWidth;
		private CheckBox ppConcContinueKeyword;
		private CheckBox ppShowFigReference;
		private GroupBox groupBoxPage;
		private TableLayoutPanel tableLayoutPanelPage;
		private CheckBox ppColumnGutterRule;
		private Controls.HelpLinkLabel linkLabelppPageWidth;
		private Controls.MeasurementTextBox ppPageWidth;
		private Controls.HelpLinkLabel linkLabelppPageHeight;
		private Controls.MeasurementTextBox ppPageHeight;
		private Controls.HelpLinkLabel linkLabelppNumberOfColumns;
		private ComboBox ppNumberOfColumns;
		private Controls.HelpLinkLabel linkLabelppColumnGutter;
		private Controls.MeasurementTextBox ppColumnGutter;
		private Controls.HelpLinkLabel linkLabelppColumnGutterRuleTopOffset;
		private Controls.MeasurementTextBox ppColumnGutterRuleTopOffset;
		private Controls.HelpLinkLabel linkLabelppColumnGutterRuleBottomOffset;
		private Controls.MeasurementTextBox ppColumnGutterRuleBottomOffset;
		private Label labelPageColumns;
		private Label labelPageMargins;
		private TableLayoutPanel tableLayoutPanelMarginTop;
		private Controls.OptimizeCheckBox checkBoxAdjustTopMargin;
		private Controls.MeasurementTextBox ppMarginTop;
		private Button buttonEditPageLayout;
		private GroupBox groupBoxTextBasics;
		private TableLayoutPanel tableLayoutPanelText;
		private Controls.HelpLinkLabel linkLabelppRunningHeaderSpaceBelow;
		private Controls.FontFamilyComboBox ppFontName;
		private Controls.FontFamilyComboBox ppFontRunningHeaderName;
		private Controls.HelpLinkLabel linkLabelHeader;
		private Controls.HelpLinkLabel linkLabelFont;
		private Controls.HelpLinkLabel linkLabelSize;
		private Controls.HelpLinkLabel linkLabelLeading;
		private Controls.HelpLinkLabel linkLabelBody;
		private Controls.MeasurementTextBox ppFontRunningHeaderSize;
		private Controls.MeasurementTextBox ppFontSize;
		private Controls.MeasurementTextBox ppSpacingInterlineHeader;
		private Controls.MeasurementTextBox ppMinSpaceBetweenBodyAndNotes;
		private TableLayoutPanel tableLayoutPanelSpaceBelow;
		private Controls.MeasurementTextBox ppRunningHeaderSpaceBelow;
		private Controls.OptimizeCheckBox checkBoxAdjustSpaceBetween;
		private TableLayoutPanel tableLayoutPanelBodyLeading;
		private Controls.MeasurementTextBox ppSpacingInterline;
		private Controls.OptimizeCheckBox checkBoxAdjustBodyLeading;
		private Controls.HelpLinkLabel linkLabelStyle;
		private Controls.FontStyleComboBox ppFontRunningHeaderStyle;
		private Controls.FontStyleComboBox ppFontStyle;
		private Controls.HelpLinkLabel linkLabelppChineseJapaneseLayout;
		private ComboBox ppChineseJapaneseLayout;
		private Controls.HelpLinkLabel linkLabelppHasFooter;
		private CheckBox ppHasFooter;
		private Controls.HelpLinkLabel linkLabelppLineAki;
		private Controls.HelpLinkLabel linkLabelppMinSpaceBetweenBodyAndNotes;
		private Controls.MeasurementTextBox ppLineAki;
		private Controls.MeasurementTextBox ppCharacterAki;
		private Controls.HelpLinkLabel linkLabelppGridLines;
		/// <summary>
		/// NumericUpDown holds a decimal Value. Setting it outside Minimum to Maximum throws
		/// ArgumentOutOfRangeException. The same applies to ppGridCharacters below.
		/// </summary>
		private NumericUpDown ppGridLines;
		private Controls.HelpLinkLabel linkLabelppGridCharacters;
		private NumericUpDown ppGridCharacters;
		private Controls.HelpLinkLabel linkLabelppCharacterAki;
		private Controls.HelpLinkLabel linkLabelNotes;
		private Controls.FontFamilyComboBox ppFontNoteName;
		private Controls.FontStyleComboBox ppFontNoteStyle;
		private Controls.MeasurementTextBox ppFontSizeNotes;
		private Controls.MeasurementTextBox ppSpacingInterlineNotes;
		private Controls.MeasurementTextBox ppDescenderPadding;
		private Controls.MeasurementTextBox ppNoteFrameBottomOffset;
		private Controls.HelpLinkLabel linkLabelppDescenderPadding;
		private Controls.HelpLinkLabel linkLabelppNoteFrameBottomOffset;
		private Controls.HelpLinkLabel linkLabelppLineAkiNotes;
		private Controls.MeasurementTextBox ppLineAkiNotes;
		private Controls.HelpLinkLabel linkLabelppCharacterAkiNotes;
		private Controls.MeasurementTextBox ppCharacterAkiNotes;
		private TableLayoutPanel tableLayoutPanelOptimization;
		private TableLayoutPanel tableLayoutPanelKeepFit;
		private CheckBox ppXRefUseFNoteSequence;
		private TableLayoutPanel tableLayoutPanelCustomLayout;
		private GroupBox groupBoxNoteCategories;
		private TableLayoutPanel tableLayoutPanelNoteCategories;
		/// <summary>
		/// FlowLayoutPanel places its children one after another, wrapping as needed, rather than
		/// in a fixed grid.
		/// </summary>
		private FlowLayoutPanel flowLayoutPanelCategories;
		private GroupBox groupBoxExtendedNotes;
		private TableLayoutPanel tableLayoutPanelExtendedNotes;
		private Controls.HelpLinkLabel linkLabelppEFNoteNumbering;
		private ComboBox ppEFNoteNumbering;
		private Controls.FontAwareTextBox ppEFNoteCallerSequence;
		private Controls.HelpLinkLabel linkLabelppEFNoteCallerSequence;
		private Controls.FontStyleComboBox ppEFNoteCallerFontStyle;
		private Controls.HelpLinkLabel linkLabelEFNoteCallerStyle;
		private CheckBox ppHideEFNoteCallee;
		private GroupBox groupBoxNoteFrame;
		private Controls.HelpLinkLabel linkLabelppNoteFrameStyle;
		/// <summary>
		/// Menu item fields are also declared here, mixed in among the tab controls, so menu
		/// entries are not gathered in one block.
		/// </summary>
		private ToolStripMenuItem showHelpTextsToolStripMenuItem;
		private CheckBox ppHideCaptions;
		private Controls.HelpLinkLabel linkLabelppCJKNoteStyle;
		private ComboBox ppCJKNoteStyle;
		private Controls.CheckedGroupBox ppConcordance;
		private Controls.HelpLinkLabel linkLabelppTitleMainFontName;
		private ToolStripMenuItem sendReceiveToolStripMenuItem;
		private ToolStripMenuItem userPermissionsToolStripMenuItem;
		private ToolStripSeparator toolStripSeparator1;
		private ToolStripSeparator toolStripSeparator2;
		private ToolStripSeparator toolStripSeparator3;
		private ToolStripSeparator toolStripSeparator4;
		private CheckBox ppHideFNoteCallee;
		private Controls.FontStyleComboBox ppFNoteCallerFontStyle;
		private Controls.HelpLinkLabel linkLabelppFNoteCallerFontStyle;
		private ComboBox ppFNoteNumbering;
		private Controls.HelpLinkLabel linkLabelppFNoteNumbering;
		private CheckBox ppHideXRefCallee;
		private Controls.FontStyleComboBox ppXRefCallerFontStyle;
		private ComboBox ppXRefNumbering;
		private Controls.HelpLinkLabel linkLabelXRefCallerStyle;
		private Controls.HelpLinkLabel linkLabelppXRefNumbering;
		private CheckBox ppPreserveSpaceBefore;
		private TableLayoutPanel uiPrimaryTableLayoutPanel;
		private ToolStripMenuItem uiSendReceiveThisJobToolStripMenuItem;
		private ToolStripMenuItem uiSendReceiveThisJobForceUpdateToolStripMenuItem;
		private ToolStripMenuItem uiGetNewJobForProjectToolStripMenuItem;
		private ToolStripSeparator toolStripMenuItem10;
		private ComboBox ppHeaderLocation;
		private FlowLayoutPanel uiHeaderLocationFlowLayoutPanel;
		private Controls.HelpLinkLabel linkLabelppHeaderLocation;
		private Controls.HelpLinkLabel linkLabelBodyFonts;
		private Controls.HelpLinkLabel linkLabelNotesFonts;
		private Controls.HelpLinkLabel linkLabelppItalicFontNameNotes;
		private Controls.HelpLinkLabel linkLabelppBoldFontNameNotes;
		private Controls.FontFamilyComboBox ppItalicFontNameNotes;
		private Controls.FontFamilyComboBox ppBoldFontNameNotes;
		private Controls.FontStyleComboBox ppItalicFaceNameNotes;
		private Controls.FontStyleComboBox ppBoldFaceNameNotes;
		private Controls.FontStyleComboBox ppItalicFakeBaseNotes;
		private Controls.FontStyleComboBox ppBoldFakeBaseNotes;
		private CheckBox ppEFNoteIncludeReference;
		private TableLayoutPanel uiNoteCategoryHeadersTableLayoutPanel;
		private Controls.HelpLinkLabel linkLabelCatName;
		private Controls.HelpLinkLabel linkLabelCatStyles;
		private Controls.HelpLinkLabel linkLabelImagePlacement;
		private Controls.HelpLinkLabel linkLabelCatImage;
		private FlowLayoutPanel uiAdjustResetFlowLayoutPanel;
		private TabControl uiTemplateDetailsTabControl;
		private TabPage uiSummaryTabPage;
		private TabPage uiImageTabPage;
		private Panel uiTemplateDetailsPanel;
		private PictureBox uiTemplatePictureBox;
		/// <summary>
		/// HtmlDisplayControl from Paratext.FormattedEditor sits on the summary tab page of the
		/// template details.
		/// </summary>
		private Paratext.FormattedEditor.HtmlDisplayControl uiSummaryHtmlDisplayControl;
		private ToolStripMenuItem uiSupportersToolStripMenuItem;
		private ToolStripMenuItem uiCreateSRServerReportToolStripMenuItem;
		private ToolStripMenuItem uiAddMissingCatalogLinksToolStripMenuItem;
		private ToolStripMenuItem uiBackupSRServerDataToolStripMenuItem;
		private FlowLayoutPanel uiApplyTemplateFlowLayoutPanel;
		private Button uiApplyTemplateButton;
		private FlowLayoutPanel uiRefreshListFlowLayoutPanel;
		private Label uiTemplateAppliedLabel;
		private Label uiTemplateAppliedNameLabel;
		/// <summary>
		/// MeasurementTextBox inputs for fake weight and skew. The labels beside them, from
		/// linkLabelppItalicFakeWeight through linkLabelppBoldFakeSkewNotes, are again plain Label
		/// despite the linkLabel prefix.
		/// </summary>
		private Controls.MeasurementTextBox ppItalicFakeSkew;
		private Controls.MeasurementTextBox ppItalicFakeWeight;
		private Label linkLabelppItalicFakeWeight;
		private Label linkLabelppBoldFakeWeight;
		private Label linkLabelppBoldItalicFakeWeight;
		private Label linkLabelppItalicFakeWeightNotes;
		private Label linkLabelppBoldFakeWeightNotes;
		private Label linkLabelppItalicFakeBase;
		private Label linkLabelppBoldFakeBase;
		private Label linkLabelppBoldItalicFakeBase;
		private Label linkLabelppItalicFakeBaseNotes;
		private Label linkLabelppBoldFakeBaseNotes;
		private Label linkLabelppItalicFakeSkew;
		private Label linkLabelppBoldFakeSkew;
		private Label linkLabelppBoldItalicFakeSkew;
		private Label linkLabelppItalicFakeSkewNotes;
		private Label linkLabelppBoldFakeSkewNotes;
		private Controls.MeasurementTextBox ppBoldFakeWeight;
		private Controls.MeasurementTextBox ppBoldItalicFakeWeight;
		private Controls.MeasurementTextBox ppItalicFakeWeightNotes;
		private Controls.MeasurementTextBox ppBoldFakeWeightNotes;
		private Controls.MeasurementTextBox ppBoldFakeSkewNotes;
		private Controls.MeasurementTextBox ppItalicFakeSkewNotes;
		private Controls.MeasurementTextBox ppBoldItalicFakeSkew;
		private Controls.MeasurementTextBox ppBoldFakeSkew;
		/// <summary>
		/// Plain CheckBox, so its state is read through Checked or CheckState.
		/// </summary>
		private CheckBox ppHarfBuzz;
		private Controls.HelpLinkLabel linkLabelppLanguage;
		private ComboBox ppLanguage;
		private ToolStripMenuItem uiSelectBooksToolStripMenuItem;
		private Controls.HelpLinkLabel linkLabelFNoteCallerStyle;
		private Controls.HelpLinkLabel linkLabelppFNoteCallerFontName;
		private Controls.FontFamilyComboBox ppFNoteCallerFontName;
		private Controls.FontFamilyComboBox ppXRefCallerFontName;
		private Controls.HelpLinkLabel linkLabelppXRefCallerFontName;
		private Controls.HelpLinkLabel linkLabelppXRefCallerFontStyle;
		private Controls.HelpLinkLabel linkLabelppGlossaryCallerFontName;
		private Controls.FontFamilyComboBox ppGlossaryCallerFontName;
		private Controls.HelpLinkLabel linkLabelppGlossaryCallerFontStyle;
		private Controls.HelpLinkLabel linkLabelppEFNoteCallerFontName;
		private Controls.HelpLinkLabel linkLabelppEFNoteCallerFontStyle;
		private Controls.FontFamilyComboBox ppEFNoteCallerFontName;
		private Controls.HelpLinkLabel linkLabelppFirstPageHeaders;
		private ComboBox ppFirstPageHeaders;
		private Controls.HelpLinkLabel linkLabelppSecondaryTextOffset;
		private Controls.MeasurementTextBox ppSecondaryTextOffset;
		/// <summary>
		/// A single menu item field with a long generated-style name. It is used as it stands.
		/// </summary>
		private ToolStripMenuItem uiExportStylesToCurrenttxtAndObjectStylesMasterDocidmlToolStripMenuItem;
		private Controls.MeasurementTextBox ppTitleMainLeading;
		private ToolStripMenuItem uiDeleteSRJobToolStripMenuItem;
		private ToolStripMenuItem uiDeleteSRCatalogToolStripMenuItem;
		private Controls.HelpLinkLabel linkLabelppRunningHeaderBookNameChapterSeparator;
		private Controls.FontAwareTextBox ppRunningHeaderBookNameChapterSeparator;
		private ToolStripMenuItem uiViewToolStripMenuItem;
		private ToolStripMenuItem uiEnableToolbarKeyboardShortcutsToolStripMenuItem;
		/// <summary>
		/// Menu items for font catalog, folder and edit commands. Like all the fields here they are
		/// private, so only declarations of this class can reach them.
		/// </summary>
		private ToolStripMenuItem uiRebuildFontCatalogToolStripMenuItem;
		private ToolStripMenuItem uiQuickRebuildFontCatalogToolStripMenuItem;
		private ToolStripMenuItem uiOpenJobFolderToolStripMenuItem;
		private ToolStripMenuItem uiOpenProjectFolderToolStripMenuItem;
		private ToolStripMenuItem uiOpenTemplateFolderToolStripMenuItem;
		private ToolStripMenuItem uiEditCurrentTxtToolStripMenuItem;
		private ToolStripMenuItem uiEditCurrentTxtChildrenToolStripMenuItem;
		private ToolStripMenuItem uiEditCurrentTxtAndChildrenToolStripMenuItem;
		private ToolStripMenuItem uiEditTemplateToolStripMenuItem;
		private ToolStripMenuItem uiEditTemplateChildrenToolStripMenuItem;
		private ToolStripMenuItem uiEditTemplateAndChildrenToolStripMenuItem;
	}
}
