/*
 * Declares the state of the job-specifications window, a Windows Forms Form: two public constants,
 * one public read-only array of controls, private state fields, and private fields for the menu,
 * tab pages, layout panels, labels and input controls. Apart from the two constants, no field here
 * has an initializer. Each field therefore starts at its type's default (false for bool, 0 for
 * int, null for every reference) and keeps it until assigned. Every field except the three public
 * members is private. Input fields mix standard types such as ComboBox, CheckBox and NumericUpDown
 * with types from the imported PublishingAssistant.PAForms.Controls namespace.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using PublishingAssistant.PAForms.Controls;

namespace PublishingAssistant.PAForms
{
	public partial class JobSpecificationsForm : Form
	{
		/// <summary>
		/// A public const string made of fourteen equals signs. A const value is copied into every
		/// assembly that reads it when that assembly is compiled. A change here therefore reaches
		/// code in other assemblies only after they are rebuilt.
		/// </summary>
		public const string COMBO_COMMENT_DELIMETER = "==============";
		/// <summary>
		/// A const is implicitly static, so callers read it through the class name and must match
		/// the double underscore in the name. Taken in millimetres, as the name gives, 5.0 mm is 5
		/// / 25.4 ≈ 0.197 inch, which is 0.197 × 72 ≈ 14.17 points.
		/// </summary>
		public const double MINIMUM__MARGIN_VALUE_IN_MM = 5.0;
		/// <summary>
		/// Being readonly, this field can be set only by an initializer or a constructor. It has no
		/// initializer, so it stays null unless a constructor assigns it, and indexing a null array
		/// throws NullReferenceException. Readonly fixes only which array the field points at; the
		/// elements of that array can still be replaced at any time.
		/// </summary>
		public readonly Control[] PAGE_FIT_CONTROLS;

		/// <summary>
		/// Like the other bool fields below, this flag starts as false because it has no
		/// initializer.
		/// </summary>
		private bool creatingNewJob;
		private bool ignoreClick;
		private bool newJobResetSpecs;
		private bool processingJobSelection;
		private bool ready;
		private bool resettingIndex;
		/// <summary>
		/// Unlike the bool flags around it, this is an int. It starts at 0 and can hold values
		/// other than 0 and 1.
		/// </summary>
		private int programmaticFontChange;
		/// <summary>
		/// If this dictionary is created without a comparer, keys are matched by ordinal,
		/// case-sensitive equality, so keys differing only in case are separate entries. Add throws
		/// ArgumentException on a duplicate key, while assigning through the indexer replaces the
		/// old value. A null key throws ArgumentNullException.
		/// </summary>
		private Dictionary<string, string> vrsForFonts;
		private bool doNotAskToSaveChanges;
		/// <summary>
		/// The custom height here and the width below are kept as strings. They hold whatever text
		/// they are given, and no numeric range is applied by the fields themselves.
		/// </summary>
		private string customPODHeight;
		private string customPODWidth;
		/// <summary>
		/// A form object stays reachable for as long as this field refers to it. The field is null
		/// until assigned.
		/// </summary>
		private CustomPageLayoutForm customLayoutForm;
		/// <summary>
		/// The type is written fully qualified because the file has no using directive for
		/// PublishingAssistant.StudyBible.
		/// </summary>
		private PublishingAssistant.StudyBible.SBPageDefinition sbPageDef;
		/// <summary>
		/// The type is fully qualified because no Paratext namespace is imported here. Like the
		/// other reference fields, it is null until assigned.
		/// </summary>
		private Paratext.Data.ScrText scrText;
		/// <summary>
		/// This field and the next are typed object, so they accept any value, including null.
		/// Using them as a specific type needs a cast. A direct cast throws InvalidCastException on
		/// a mismatch, while the as operator yields null instead.
		/// </summary>
		private object primaryScrText;
		private object primaryJobName;
		/// <summary>
		/// Without a custom comparer, a SortedDictionary with string keys orders them with
		/// Comparer&lt;string&gt;.Default, which is culture-sensitive. Enumeration therefore
		/// follows that sort order, not insertion order. Lookups and inserts take logarithmic time.
		/// A null key throws ArgumentNullException, and Add throws ArgumentException on a key that
		/// is already present.
		/// </summary>
		private SortedDictionary<string, FontFamilyItem> currentFontCatalog;

		/// <summary>
		/// An IContainer can hold IComponent objects such as the ToolTip and ErrorProvider declared
		/// below. A System.ComponentModel.Container disposes each component it holds when it is
		/// disposed itself. Child controls are separate: they are disposed through the Controls
		/// collection of their parent when the form is disposed.
		/// </summary>
		private IContainer components;
		/// <summary>
		/// A TableLayoutPanel places its child controls in a grid of rows and columns, one control
		/// per cell unless a control spans several cells. Row and column sizes come from its
		/// RowStyles and ColumnStyles collections.
		/// </summary>
		private TableLayoutPanel tableLayoutPanelGlobal;
		private TableLayoutPanel tableLayoutPanelProject;
		/// <summary>
		/// A MenuStrip shows only the top-level items in its Items collection. Each
		/// ToolStripMenuItem can hold further items in its DropDownItems collection, which opens as
		/// a submenu.
		/// </summary>
		private MenuStrip menuStripForm;
		private ToolStripMenuItem fileToolStripMenuItem;
		private ToolStripMenuItem saveToolStripMenuItem;
		/// <summary>
		/// A ToolStripSeparator draws a dividing line between neighbouring items in a menu or
		/// drop-down. Unlike the menu items around it, it has no ShortcutKeys or Checked property.
		/// </summary>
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
		/// <summary>
		/// A ToolStripMenuItem raises Click when chosen. With CheckOnClick set, each click also
		/// toggles its Checked state.
		/// </summary>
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
		/// A Label shows text but cannot receive focus. When UseMnemonic is true, an ampersand in
		/// its text marks an access key, and pressing that key moves focus to the next control in
		/// tab order.
		/// </summary>
		private Label labelppPtwProject;
		private Label labelppIDVersion;
		private Label labelppJobName;
		/// <summary>
		/// SelectedIndex on a ComboBox is -1 while no item is selected, and SelectedItem is then
		/// null. With DropDownStyle set to DropDown the user can type text that matches no item, so
		/// Text and SelectedItem can differ. DropDownList allows only listed items.
		/// </summary>
		private ComboBox ppPtwProject;
		private TableLayoutPanel tableLayoutPanelVersion;
		private ComboBox ppIDVersion;
		private ComboBox ppIDVersionRegion;
		/// <summary>
		/// A Button raises Click when pressed with the mouse or activated with Enter or Space while
		/// focused.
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
		/// One ToolTip serves many controls. SetToolTip(control, text) attaches hover text to each
		/// control, and passing null or an empty string removes it.
		/// </summary>
		private ToolTip toolTipHelp;
		/// <summary>
		/// SetError(control, message) on an ErrorProvider shows a blinking icon beside the control,
		/// with the message as its tooltip. Calling it with an empty string hides the icon for that
		/// control.
		/// </summary>
		private ErrorProvider errorProviderForm;
		private TabPage tabPageHeadings;
		private TableLayoutPanel tableLayoutPanelHeadings;
		/// <summary>
		/// HelpLinkLabel is one of the control types from the imported
		/// PublishingAssistant.PAForms.Controls namespace, along with MeasurementTextBox,
		/// FontFamilyComboBox, FontStyleComboBox and the other custom types used below.
		/// </summary>
		private HelpLinkLabel linkLabelppSpacingTitleSubSectionInterline;
		private HelpLinkLabel linkLabelppFontTitleSubSectionFontName;
		private HelpLinkLabel linkLabelppFontTitleSubSectionSize;
		private HelpLinkLabel linkLabelppSpacingTitleSubSectionMarginTop;
		private HelpLinkLabel linkLabelppSpacingTitleSubSectionMarginBottom;
		private FontFamilyComboBox ppFontTitleSubSectionFontName;
		private TableLayoutPanel tableLayoutPanelMainFonts;
		private FontFamilyComboBox ppTitleMainFontName;
		private MeasurementTextBox ppFontTitleSubSectionSize;
		private FontStyleComboBox ppFontTitleSubSectionReferenceStyle;
		private MeasurementTextBox ppFontTitleSubSectionReferenceSize;
		private FontStyleComboBox ppFontTitleSubSectionStyle;
		private MeasurementTextBox ppSpacingTitleSubSectionInterline;
		private MeasurementTextBox ppSpacingTitleSubSectionMarginTop;
		private MeasurementTextBox ppSpacingTitleSubSectionMarginBottom;
		private MeasurementTextBox ppTitleMainSize;
		private HelpLinkLabel linkLabelppFontTitleSubSectionReferenceSize;
		private HelpLinkLabel linkLabelppFontTitleSubSectionReferenceStyle;
		private TabPage tabPageFootnotes;
		private TableLayoutPanel tableLayoutPanelFootnotesXRefs;
		private HelpLinkLabel linkLabelppNoteFrameGutterWidth;
		private ComboBox ppNoteFrameStyle;
		private MeasurementTextBox ppNoteFrameGutterWidth;
		private TabPage tabPageTextFormat;
		private TableLayoutPanel tableLayoutPanelTextFormat;
		private HelpLinkLabel linkLabelppKern;
		private HelpLinkLabel linkLabelppHyphenation;
		private MeasurementTextBox ppSpacingWordSquash;
		private MeasurementTextBox ppSpacingWordStretch;
		private MeasurementTextBox ppSpacingGlyphScaleBasic;
		private MeasurementTextBox ppSpacingGlyphScaleSquash;
		private MeasurementTextBox ppSpacingGlyphScaleStretch;
		private MeasurementTextBox ppSpacingLetterBasic;
		private MeasurementTextBox ppSpacingLetterSquash;
		private MeasurementTextBox ppSpacingLetterStretch;
		private ComboBox ppKern;
		private HelpLinkLabel linkLabelppHyphenLimit;
		private HelpLinkLabel linkLabelppHyphenateWordsWithAtLeast;
		private HelpLinkLabel linkLabelppHyphenateAfterFirst;
		private HelpLinkLabel linkLabelppHyphenateBeforeLast;
		private HelpLinkLabel linkLabelppHyphenationZone;
		private ComboBox ppHyphenation;
		private TabPage tabPageHeadersFooters;
		private TabPage tabPageOther;
		private TableLayoutPanel tableLayoutPanelOther;
		/// <summary>
		/// A GroupBox draws a captioned frame around its child controls. Radio buttons placed
		/// directly inside one group box are exclusive only among themselves.
		/// </summary>
		private GroupBox groupBoxTypefaceNames;
		private GroupBox groupBoxTables;
		private GroupBox groupBoxIllustrations;
		private TableLayoutPanel tableLayoutPanelTables;
		private TableLayoutPanel tableLayoutPanelIllustrations;
		private TableLayoutPanel tableLayoutPanelTypeface;
		private HelpLinkLabel linkLabelppItalicFontName;
		private HelpLinkLabel linkLabelppTableSpaceAfter;
		private HelpLinkLabel linkLabelppHeaderLabelsFontStyle;
		private HelpLinkLabel linkLabelppTableSpaceBefore;
		private HelpLinkLabel linkLabelppImageToCaptionSpace;
		private HelpLinkLabel linkLabelppBoldItalicFontName;
		private HelpLinkLabel linkLabelppBoldFontName;
		private FontFamilyComboBox ppItalicFontName;
		private FontFamilyComboBox ppBoldFontName;
		private FontFamilyComboBox ppBoldItalicFontName;
		private FontStyleComboBox ppHeaderLabelsFontStyle;
		private MeasurementTextBox ppTableSpaceBefore;
		private MeasurementTextBox ppTableSpaceAfter;
		private MeasurementTextBox ppImageToCaptionSpace;
		private FontStyleComboBox ppItalicFaceName;
		private FontStyleComboBox ppBoldFaceName;
		private FontStyleComboBox ppBoldItalicFaceName;
		private FontStyleComboBox ppItalicFakeBase;
		private FontStyleComboBox ppBoldFakeBase;
		private FontStyleComboBox ppBoldItalicFakeBase;
		private TabPage tabPageCustomLayout;
		/// <summary>
		/// A TabControl shows the page of its selected tab only. SelectedIndex reports that tab's
		/// position, and it is -1 when the control has no tabs.
		/// </summary>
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
		/// With AutoCheck left at its default of true, checking a RadioButton clears every other
		/// radio button in the same parent container. The two radio buttons here, and the pair
		/// further on, behave as a choice only if they share a parent.
		/// </summary>
		private RadioButton radioButtonNoTemplate;
		private RadioButton radioButtonCurrentTxt;
		private GroupBox groupBoxTemplates;
		/// <summary>
		/// On a ListBox, SelectedIndex is -1 and SelectedItem is null while nothing is selected.
		/// With SelectionMode.One, at most one item is selected at a time.
		/// </summary>
		private ListBox uiTemplatesListBox;
		private TableLayoutPanel tableLayoutPanelBasicSetup;
		/// <summary>
		/// The Checked value of a CheckBox is false until set. When ThreeState is true, CheckState
		/// can also be Indeterminate, and Checked then reports true.
		/// </summary>
		private CheckBox checkBoxOptimizeFit;
		private HelpLinkLabel linkLabelppMarginTop;
		private HelpLinkLabel linkLabelppMarginBottom;
		private HelpLinkLabel linkLabelppMarginInside;
		private MeasurementTextBox ppMarginInside;
		private MeasurementTextBox ppMarginOutside;
		private HelpLinkLabel linkLabelppMarginOutside;
		private TableLayoutPanel tableLayoutPanelMarginBottom;
		private OptimizeCheckBox checkBoxAdjustBottomMargin;
		private MeasurementTextBox ppMarginBottom;
		private RadioButton radioButtonKeepLines;
		private RadioButton radioButtonFitLines;
		private Button buttonAdjustFit;
		private Button buttonResetFit;
		private ComboBox ppGridStartingPoint;
		/// <summary>
		/// Text of a TextBox is an empty string, not null, when the box is empty. Setting ReadOnly
		/// keeps the text selectable but stops the user from editing it.
		/// </summary>
		private TextBox textBoxOptimizeResults;
		private TabPage tabPageDiglot;
		private CheckBox ppDiglot;
		private TableLayoutPanel tableLayoutPanelDiglotTab;
		private GroupBox groupBoxDiglotLayout;
		private TableLayoutPanel tableLayoutPanelDiglotLayout;
		private HelpLinkLabel linkLabelppDiglotPgNumSource;
		private HelpLinkLabel linkLabelppDiglotColumnLayout;
		private ComboBox ppDiglotColumnLayout;
		private HelpLinkLabel linkLabelppDiglotSecondaryProjectColWidth;
		private MeasurementTextBox ppDiglotSecondaryProjectColWidth;
		private ComboBox ppDiglotAlignmentOptions;
		private HelpLinkLabel linkLabelppDiglotAlignmentOptions;
		private CheckBox ppDiglotFnFrameAtBottom;
		private CheckBox ppDiglotRespectVersification;
		private CheckBox ppDiglotMaintainRegistration;
		private HelpLinkLabel linkLabelppDiglotRunningHeaderSource;
		private ComboBox ppDiglotRunningHeaderSource;
		private ComboBox ppDiglotPgNumSource;
		private GroupBox groupBoxDiglot;
		private TableLayoutPanel tableLayoutPanelSecondaryProject;
		private DiglotComboBox ppDiglotSecondaryProject;
		private HelpLinkLabel linkLabelppDiglotSecondaryProjectJob;
		private HelpLinkLabel linkLabelppDiglotSecondaryProject;
		private DiglotComboBox ppDiglotSecondaryProjectJob;
		private Button buttonSwitchPrimarySecondary;
		private TableLayoutPanel tableLayoutPanelSwitchButton;
		private TableLayoutPanel tableLayoutPanelPrimaryProject;
		private TableLayoutPanel tableLayoutPanelReturnButton;
		private Label labelPrimaryJob;
		private Button buttonReturnToPrimary;
		private Label labelPrimaryProject;
		/// <summary>
		/// The primary project text box here and the primary job text box below hold plain text.
		/// The diglot comboboxes above are of the imported DiglotComboBox type.
		/// </summary>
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
		private FontStyleComboBox ppTitleMainStyle;
		private TableLayoutPanel tableLayoutPanelChapterNumbers;
		private TableLayoutPanel tableLayoutPanelChapterNumberFormat;
		private FontAwareTextBox ppPsalmString;
		private HelpLinkLabel linkLabelppChapterString;
		private FontAwareTextBox ppChapterString;
		/// <summary>
		/// This field is typed ComboBoxWithMemory, while the page-number and verse-number script
		/// fields further on are plain ComboBox. Members exist only on the imported type, so the
		/// fields cannot be swapped without a cast or a change of type.
		/// </summary>
		private ComboBoxWithMemory ppChapterNumberScriptName;
		private ComboBox ppPsalmsChapterNumber;
		private HelpLinkLabel linkLabelppChapterNumber;
		private ComboBox ppChapterNumber;
		private CheckBox ppVerseFirstInChapterDisplay;
		private CheckBox ppSingleChapterBookHideChapterNum;
		private HelpLinkLabel linkLabelppPsalmsChapterNumber;
		private CheckBox ppPsalmsVerseFirstInChapterDisplay;
		private HelpLinkLabel linkLabelppChapterNumberScriptName;
		private HelpLinkLabel linkLabelppPsalmString;
		private TableLayoutPanel tableLayoutPanelHeadingFormat;
		private MeasurementTextBox ppFontTitleHeadingChapterSize;
		private Label labelHeadingFormat;
		private FontFamilyComboBox ppFontTitleHeadingChapterName;
		private FontStyleComboBox ppFontTitleHeadingChapterStyle;
		private CheckBox ppCenteredChapterHeading;
		private HelpLinkLabel linkLabelppSpacingTitleHeadingChapterMarginTop;
		private HelpLinkLabel linkLabelppSpacingTitleHeadingChapterMarginBottom;
		private HelpLinkLabel linkLabelppFontTitleHeadingChapterStyle;
		private HelpLinkLabel linkLabelppFontTitleHeadingChapterSize;
		private HelpLinkLabel linkLabelppSpacingTitleHeadingChapterInterline;
		private MeasurementTextBox ppSpacingTitleHeadingChapterInterline;
		private MeasurementTextBox ppSpacingTitleHeadingChapterMarginBottom;
		private MeasurementTextBox ppSpacingTitleHeadingChapterMarginTop;
		private HelpLinkLabel linkLabelppFontTitleHeadingChapterName;
		private GroupBox groupBoxVerseNumberFormat;
		private TableLayoutPanel tableLayoutPanelVerseOptions;
		private TableLayoutPanel tableLayoutPanelVerseNumberFormat;
		private HelpLinkLabel linkLabelppVerseFontStyle;
		private FontStyleComboBox ppVerseFontStyle;
		private CheckBox ppVerseFormatRaised;
		private HelpLinkLabel linkLabelppVerseNumberScriptName;
		private ComboBox ppVerseNumberScriptName;
		private TableLayoutPanel tableLayoutPanelMarginalText;
		private HelpLinkLabel linkLabelppMarginalVersesTextMarker;
		private HelpLinkLabel linkLabelppMarginalVersesLocation;
		private HelpLinkLabel linkLabelppMarginalVersesOffset;
		private HelpLinkLabel linkLabelppMarginalVersesToShow;
		private ComboBox ppMarginalVersesLocation;
		private ComboBox ppMarginalVersesToShow;
		private ComboBox ppMarginalVersesPoetryMarkers;
		private MeasurementTextBox ppMarginalVersesOffset;
		private FontAwareTextBox ppMarginalVersesTextMarker;
		private CheckBox ppMarginalVerses;
		private HelpLinkLabel linkLabelppMarginalVersesPoetryMarkers;
		private CheckBox ppMarginalVersesHideInBody;
		private Label labelMarginalVerses;
		private GroupBox groupBoxMajorSection;
		private TableLayoutPanel tableLayoutPanelMajorSection;
		private HelpLinkLabel linkLabelppSpacingTitleMajorSectionInterline;
		private HelpLinkLabel linkLabelppFontTitleMajorSectionFontName;
		private HelpLinkLabel linkLabelppFontTitleMajorSectionSize;
		private MeasurementTextBox ppFontTitleMajorSectionSize;
		private HelpLinkLabel linkLabelppFontTitleMajorSectionReferenceSize;
		private HelpLinkLabel linkLabelppFontTitleMajorSectionReferenceStyle;
		private HelpLinkLabel linkLabelppSpacingTitleMajorSectionMarginTop;
		private HelpLinkLabel linkLabelppSpacingTitleMajorSectionMarginBottom;
		private FontFamilyComboBox ppFontTitleMajorSectionFontName;
		private FontStyleComboBox ppFontTitleMajorSectionStyle;
		private MeasurementTextBox ppSpacingTitleMajorSectionInterline;
		private MeasurementTextBox ppSpacingTitleMajorSectionMarginTop;
		private MeasurementTextBox ppSpacingTitleMajorSectionMarginBottom;
		private HelpLinkLabel linkLabelppSpacingTitleSectionInterline;
		private HelpLinkLabel linkLabelppFontTitleSectionFontName;
		private HelpLinkLabel linkLabelppFontTitleSectionSize;
		private MeasurementTextBox ppFontTitleSectionSize;
		private HelpLinkLabel linkLabelppFontTitleSectionReferenceSize;
		private HelpLinkLabel linkLabelppFontTitleSectionReferenceStyle;
		private FontStyleComboBox ppFontTitleSectionReferenceStyle;
		private MeasurementTextBox ppFontTitleSectionReferenceSize;
		private HelpLinkLabel linkLabelppSpacingTitleSectionMarginTop;
		private HelpLinkLabel linkLabelppSpacingTitleSectionMarginBottom;
		private FontFamilyComboBox ppFontTitleSectionFontName;
		private FontStyleComboBox ppFontTitleSectionStyle;
		private MeasurementTextBox ppSpacingTitleSectionInterline;
		private MeasurementTextBox ppSpacingTitleSectionMarginTop;
		private MeasurementTextBox ppSpacingTitleSectionMarginBottom;
		private HelpLinkLabel linkLabelppFontTitleMajorSectionStyle;
		private CheckBox ppAlignTitleMajorSection;
		private FontStyleComboBox ppFontTitleMajorSectionReferenceStyle;
		private MeasurementTextBox ppFontTitleMajorSectionReferenceSize;
		private Label labelMajorSectionReference;
		private Label labelMajorSectionRule;
		private GroupBox groupBoxMinorSection;
		private TableLayoutPanel tableLayoutPanelMinorSection;
		private CheckBox ppAlignTitleSubSection;
		private Label labelMinorSectionReference;
		private Label labelMinorSectionRule;
		private HelpLinkLabel linkLabelppFontTitleSubSectionStyle;
		private GroupBox groupBoxSection;
		private TableLayoutPanel tableLayoutPanelSection;
		private CheckBox ppAlignTitleSection;
		private Label labelSectionReference;
		private Label labelSectionRule;
		private HelpLinkLabel linkLabelppFontTitleSectionStyle;
		private GroupBox groupBoxWordAndLetterSpacing;
		private TableLayoutPanel tableLayoutPanelWordAndLetterSpacing;
		private MeasurementTextBox ppSpacingWordBasic;
		private CheckBox ppParJustify;
		private Label labelGlyphScaling;
		private Label labelLetterSpacing;
		private Label labelWordSpacing;
		private Label labelSpacingMinimum;
		private Label labelSpacingDesired;
		private Label labelSpacingMaximum;
		private GroupBox groupBoxHyphenation;
		private TableLayoutPanel tableLayoutPanelHyphenation;
		private MeasurementTextBox ppHyphenateBeforeLast;
		private MeasurementTextBox ppHyphenateAfterFirst;
		private MeasurementTextBox ppHyphenateWordsWithAtLeast;
		private MeasurementTextBox ppHyphenLimit;
		private MeasurementTextBox ppHyphenationZone;
		private CheckBox ppHyphenateCapitalizedWords;
		private CheckBox ppHyphenateLastWord;
		private CheckBox ppHyphenateAcrossColumns;
		private CheckBox ppIgnoreUnapprovedHyphenation;
		private TableLayoutPanel tableLayoutPanelMiscellaneous;
		private ComboBox ppNRComposer;
		private HelpLinkLabel linkLabelppNRComposer;
		private CheckBox ppOMA;
		private GroupBox groupBoxME;
		private TableLayoutPanel tableLayoutPanelME;
		private HelpLinkLabel linkLabelppPageBinding;
		private ComboBox ppPageBinding;
		private HelpLinkLabel linkLabelppCharacterDirection;
		private ComboBox ppCharacterDirection;
		private HelpLinkLabel linkLabelppParagraphJustification;
		private ComboBox ppParagraphJustification;
		private HelpLinkLabel linkLabelppDiacriticPositioning;
		private HelpLinkLabel linkLabelppHindiDigits;
		private ComboBox ppHindiDigits;
		private ComboBox ppDiacriticPositioning;
		private CheckBox ppKashidas;
		private TableLayoutPanel tableLayoutPanelHeaderFooter;
		private TableLayoutPanel tableLayoutPanelPageNumber;
		private HelpLinkLabel linkLabelppPageNumberScriptName;
		private ComboBox ppPageNumberScriptName;
		private GroupBox groupBoxHeader;
		private TableLayoutPanel tableLayoutPanel3;
		/// <summary>
		/// Though named linkLabel, this field and the header and footer labels next to it are
		/// declared as Label, not HelpLinkLabel. Only Label members can be reached through them
		/// without a cast.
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
		private HelpLinkLabel linkLabelHeaderRP;
		private HelpLinkLabel linkLabelHeaderLP;
		private ComboBox ppHeaderInsideLP;
		private GroupBox groupBoxFooters;
		private TableLayoutPanel tableLayoutPanelFooter;
		private ComboBox ppFooterOutside;
		private ComboBox ppFooterCenter;
		private Label linkLabelppFooterInside;
		private ComboBox ppFooterInside;
		private Label linkLabelppFooterCenter;
		private Label linkLabelppFooterOutside;
		private HelpLinkLabel linkLabelFooter;
		private GroupBox groupBoxReferenceSettings;
		private TableLayoutPanel tableLayoutPanelReferenceSettings;
		private ComboBox ppHeaderReferenceHandling;
		private HelpLinkLabel linkLabelppHeaderReferenceHandling;
		private HelpLinkLabel linkLabelppRunningHeaderChapterVerseSeparator;
		private FontAwareTextBox ppRunningHeaderChapterVerseSeparator;
		private HelpLinkLabel linkLabelppRunningHeaderConsecutiveSeparator;
		private FontAwareTextBox ppRunningHeaderConsecutiveSeparator;
		private HelpLinkLabel linkLabelppRunningHeaderNonConsecutiveSeparatorVerseOnly;
		private FontAwareTextBox ppRunningHeaderNonConsecutiveSeparatorVerseOnly;
		private HelpLinkLabel linkLabelppRunningHeaderNonConsecutiveSeparator;
		private FontAwareTextBox ppRunningHeaderNonConsecutiveSeparator;
		private CheckBox ppMergeFNotesAndXRefs;
		/// <summary>
		/// The footnote and cross-reference groups are typed CheckedGroupBox, an imported type, not
		/// GroupBox. Code that handles them must use that type's members.
		/// </summary>
		private CheckedGroupBox ppTypesetFNotes;
		private TableLayoutPanel tableLayoutPanelFootnotes;
		private CheckBox ppNoteOnNewline;
		private CheckedGroupBox ppTypesetXRefs;
		private TableLayoutPanel tableLayoutPanelCrossReferences;
		private GroupBox groupBoxGlossaryWords;
		private TableLayoutPanel tableLayoutPanelGlossaryWords;
		private CheckBox ppFNoteIncludeReference;
		private HelpLinkLabel linkLabelppFNoteCallerSequence;
		private FontAwareTextBox ppFNoteCallerSequence;
		private HelpLinkLabel linkLabelppXRefCallerSequence;
		private TableLayoutPanel tableLayoutPanelNoteFrame;
		private CheckBox ppNoteRule;
		private CheckBox ppNoteGutterRule;
		private CheckBox ppXRefOnNewline;
		private CheckBox ppSpaceBetweenFNoteAndXRef;
		private FontAwareTextBox ppXRefCallerSequence;
		private HelpLinkLabel linkLabelppGlossaryCaller;
		private HelpLinkLabel linkLabelGlossaryCallerStyle;
		private FontStyleComboBox ppGlossaryCallerFontStyle;
		private FontAwareTextBox ppGlossaryCaller;
		private HelpLinkLabel linkLabelppGlossaryCallerAfter;
		private FontAwareTextBox ppGlossaryCallerAfter;
		private CheckBox ppDisable1stParaIndent;
		private TableLayoutPanel tableLayoutPanelConcordance;
		private HelpLinkLabel linkLabelppConcContinuationCharLoc;
		private HelpLinkLabel linkLabelppConcNumberOfColumns;
		private HelpLinkLabel linkLabelppConcContinuationChar;
		private ComboBox ppConcNumberOfColumns;
		private ComboBox ppConcContinuationCharLoc;
		private FontAwareTextBox ppConcContinuationChar;
		private Label labelConcColWidth;
		private CheckBox ppConcContinueKeyword;
		private CheckBox ppShowFigReference;
		private GroupBox groupBoxPage;
		private TableLayoutPanel tableLayoutPanelPage;
		private CheckBox ppColumnGutterRule;
		private HelpLinkLabel linkLabelppPageWidth;
		private MeasurementTextBox ppPageWidth;
		private HelpLinkLabel linkLabelppPageHeight;
		private MeasurementTextBox ppPageHeight;
		private HelpLinkLabel linkLabelppNumberOfColumns;
		private ComboBox ppNumberOfColumns;
		private HelpLinkLabel linkLabelppColumnGutter;
		private MeasurementTextBox ppColumnGutter;
		private HelpLinkLabel linkLabelppColumnGutterRuleTopOffset;
		private MeasurementTextBox ppColumnGutterRuleTopOffset;
		private HelpLinkLabel linkLabelppColumnGutterRuleBottomOffset;
		private MeasurementTextBox ppColumnGutterRuleBottomOffset;
		private Label labelPageColumns;
		private Label labelPageMargins;
		private TableLayoutPanel tableLayoutPanelMarginTop;
		private OptimizeCheckBox checkBoxAdjustTopMargin;
		private MeasurementTextBox ppMarginTop;
		private Button buttonEditPageLayout;
		private GroupBox groupBoxTextBasics;
		private TableLayoutPanel tableLayoutPanelText;
		private HelpLinkLabel linkLabelppRunningHeaderSpaceBelow;
		private FontFamilyComboBox ppFontName;
		private FontFamilyComboBox ppFontRunningHeaderName;
		private HelpLinkLabel linkLabelHeader;
		private HelpLinkLabel linkLabelFont;
		private HelpLinkLabel linkLabelSize;
		private HelpLinkLabel linkLabelLeading;
		private HelpLinkLabel linkLabelBody;
		private MeasurementTextBox ppFontRunningHeaderSize;
		private MeasurementTextBox ppFontSize;
		private MeasurementTextBox ppSpacingInterlineHeader;
		private MeasurementTextBox ppMinSpaceBetweenBodyAndNotes;
		private TableLayoutPanel tableLayoutPanelSpaceBelow;
		private MeasurementTextBox ppRunningHeaderSpaceBelow;
		private OptimizeCheckBox checkBoxAdjustSpaceBetween;
		private TableLayoutPanel tableLayoutPanelBodyLeading;
		private MeasurementTextBox ppSpacingInterline;
		private OptimizeCheckBox checkBoxAdjustBodyLeading;
		private HelpLinkLabel linkLabelStyle;
		private FontStyleComboBox ppFontRunningHeaderStyle;
		private FontStyleComboBox ppFontStyle;
		private HelpLinkLabel linkLabelppChineseJapaneseLayout;
		private ComboBox ppChineseJapaneseLayout;
		private HelpLinkLabel linkLabelppHasFooter;
		private CheckBox ppHasFooter;
		private HelpLinkLabel linkLabelppLineAki;
		private HelpLinkLabel linkLabelppMinSpaceBetweenBodyAndNotes;
		private MeasurementTextBox ppLineAki;
		private MeasurementTextBox ppCharacterAki;
		private HelpLinkLabel linkLabelppGridLines;
		/// <summary>
		/// A NumericUpDown keeps its decimal Value between Minimum and Maximum, which default to 0
		/// and 100. Setting Value outside that range in code throws ArgumentOutOfRangeException.
		/// For example, 101 with the default limits throws, while 100 is accepted.
		/// </summary>
		private NumericUpDown ppGridLines;
		private HelpLinkLabel linkLabelppGridCharacters;
		/// <summary>
		/// Same NumericUpDown rules as the grid-lines field: the decimal Value must stay between
		/// Minimum and Maximum.
		/// </summary>
		private NumericUpDown ppGridCharacters;
		private HelpLinkLabel linkLabelppCharacterAki;
		private HelpLinkLabel linkLabelNotes;
		private FontFamilyComboBox ppFontNoteName;
		private FontStyleComboBox ppFontNoteStyle;
		private MeasurementTextBox ppFontSizeNotes;
		private MeasurementTextBox ppSpacingInterlineNotes;
		private MeasurementTextBox ppDescenderPadding;
		private MeasurementTextBox ppNoteFrameBottomOffset;
		private HelpLinkLabel linkLabelppDescenderPadding;
		private HelpLinkLabel linkLabelppNoteFrameBottomOffset;
		private HelpLinkLabel linkLabelppLineAkiNotes;
		private MeasurementTextBox ppLineAkiNotes;
		private HelpLinkLabel linkLabelppCharacterAkiNotes;
		private MeasurementTextBox ppCharacterAkiNotes;
		private TableLayoutPanel tableLayoutPanelOptimization;
		private TableLayoutPanel tableLayoutPanelKeepFit;
		private CheckBox ppXRefUseFNoteSequence;
		private TableLayoutPanel tableLayoutPanelCustomLayout;
		private GroupBox groupBoxNoteCategories;
		private TableLayoutPanel tableLayoutPanelNoteCategories;
		/// <summary>
		/// A FlowLayoutPanel lays out its children one after another in its FlowDirection. With
		/// WrapContents true, the default, a child that does not fit starts a new row or column.
		/// </summary>
		private FlowLayoutPanel flowLayoutPanelCategories;
		private GroupBox groupBoxExtendedNotes;
		private TableLayoutPanel tableLayoutPanelExtendedNotes;
		private HelpLinkLabel linkLabelppEFNoteNumbering;
		private ComboBox ppEFNoteNumbering;
		private FontAwareTextBox ppEFNoteCallerSequence;
		private HelpLinkLabel linkLabelppEFNoteCallerSequence;
		private FontStyleComboBox ppEFNoteCallerFontStyle;
		private HelpLinkLabel linkLabelEFNoteCallerStyle;
		private CheckBox ppHideEFNoteCallee;
		private GroupBox groupBoxNoteFrame;
		private HelpLinkLabel linkLabelppNoteFrameStyle;
		private ToolStripMenuItem showHelpTextsToolStripMenuItem;
		private CheckBox ppHideCaptions;
		private HelpLinkLabel linkLabelppCJKNoteStyle;
		private ComboBox ppCJKNoteStyle;
		private CheckedGroupBox ppConcordance;
		private HelpLinkLabel linkLabelppTitleMainFontName;
		private ToolStripMenuItem sendReceiveToolStripMenuItem;
		private ToolStripMenuItem userPermissionsToolStripMenuItem;
		private ToolStripSeparator toolStripSeparator1;
		private ToolStripSeparator toolStripSeparator2;
		private ToolStripSeparator toolStripSeparator3;
		private ToolStripSeparator toolStripSeparator4;
		private CheckBox ppHideFNoteCallee;
		private FontStyleComboBox ppFNoteCallerFontStyle;
		private HelpLinkLabel linkLabelppFNoteCallerFontStyle;
		private ComboBox ppFNoteNumbering;
		private HelpLinkLabel linkLabelppFNoteNumbering;
		private CheckBox ppHideXRefCallee;
		private FontStyleComboBox ppXRefCallerFontStyle;
		private ComboBox ppXRefNumbering;
		private HelpLinkLabel linkLabelXRefCallerStyle;
		private HelpLinkLabel linkLabelppXRefNumbering;
		private CheckBox ppPreserveSpaceBefore;
		private TableLayoutPanel uiPrimaryTableLayoutPanel;
		private ToolStripMenuItem uiSendReceiveThisJobToolStripMenuItem;
		private ToolStripMenuItem uiSendReceiveThisJobForceUpdateToolStripMenuItem;
		private ToolStripMenuItem uiGetNewJobForProjectToolStripMenuItem;
		private ToolStripSeparator toolStripMenuItem10;
		private ComboBox ppHeaderLocation;
		private FlowLayoutPanel uiHeaderLocationFlowLayoutPanel;
		private HelpLinkLabel linkLabelppHeaderLocation;
		private HelpLinkLabel linkLabelBodyFonts;
		private HelpLinkLabel linkLabelNotesFonts;
		private HelpLinkLabel linkLabelppItalicFontNameNotes;
		private HelpLinkLabel linkLabelppBoldFontNameNotes;
		private FontFamilyComboBox ppItalicFontNameNotes;
		private FontFamilyComboBox ppBoldFontNameNotes;
		private FontStyleComboBox ppItalicFaceNameNotes;
		private FontStyleComboBox ppBoldFaceNameNotes;
		private FontStyleComboBox ppItalicFakeBaseNotes;
		private FontStyleComboBox ppBoldFakeBaseNotes;
		private CheckBox ppEFNoteIncludeReference;
		private TableLayoutPanel uiNoteCategoryHeadersTableLayoutPanel;
		private HelpLinkLabel linkLabelCatName;
		private HelpLinkLabel linkLabelCatStyles;
		private HelpLinkLabel linkLabelImagePlacement;
		private HelpLinkLabel linkLabelCatImage;
		private FlowLayoutPanel uiAdjustResetFlowLayoutPanel;
		/// <summary>
		/// A second TabControl, separate from the main one. Its selected tab is independent of
		/// which page of the main tab control is showing.
		/// </summary>
		private TabControl uiTemplateDetailsTabControl;
		private TabPage uiSummaryTabPage;
		private TabPage uiImageTabPage;
		/// <summary>
		/// A Panel groups child controls without a caption. AutoScroll adds scroll bars when the
		/// children extend past its edges.
		/// </summary>
		private Panel uiTemplateDetailsPanel;
		/// <summary>
		/// A PictureBox draws its Image according to SizeMode. With the default Normal mode, an
		/// image larger than the box is clipped at the top-left corner.
		/// </summary>
		private PictureBox uiTemplatePictureBox;
		/// <summary>
		/// The type is fully qualified because the Paratext.FormattedEditor namespace is not
		/// imported in this file.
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
		private MeasurementTextBox ppItalicFakeSkew;
		private MeasurementTextBox ppItalicFakeWeight;
		/// <summary>
		/// These fake-weight, fake-base and fake-skew labels are typed Label, like the header
		/// labels above, despite their linkLabel names.
		/// </summary>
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
		private MeasurementTextBox ppBoldFakeWeight;
		private MeasurementTextBox ppBoldItalicFakeWeight;
		private MeasurementTextBox ppItalicFakeWeightNotes;
		private MeasurementTextBox ppBoldFakeWeightNotes;
		private MeasurementTextBox ppBoldFakeSkewNotes;
		private MeasurementTextBox ppItalicFakeSkewNotes;
		private MeasurementTextBox ppBoldItalicFakeSkew;
		private MeasurementTextBox ppBoldFakeSkew;
		/// <summary>
		/// A plain CheckBox; its Checked value starts as false until set.
		/// </summary>
		private CheckBox ppHarfBuzz;
		private HelpLinkLabel linkLabelppLanguage;
		/// <summary>
		/// A plain ComboBox, so the same rules hold here: SelectedIndex of -1 means no item is
		/// chosen.
		/// </summary>
		private ComboBox ppLanguage;
		private ToolStripMenuItem uiSelectBooksToolStripMenuItem;
		private HelpLinkLabel linkLabelFNoteCallerStyle;
		private HelpLinkLabel linkLabelppFNoteCallerFontName;
		private FontFamilyComboBox ppFNoteCallerFontName;
		private FontFamilyComboBox ppXRefCallerFontName;
		private HelpLinkLabel linkLabelppXRefCallerFontName;
		private HelpLinkLabel linkLabelppXRefCallerFontStyle;
		private HelpLinkLabel linkLabelppGlossaryCallerFontName;
		private FontFamilyComboBox ppGlossaryCallerFontName;
		private HelpLinkLabel linkLabelppGlossaryCallerFontStyle;
		private HelpLinkLabel linkLabelppEFNoteCallerFontName;
		private HelpLinkLabel linkLabelppEFNoteCallerFontStyle;
		private FontFamilyComboBox ppEFNoteCallerFontName;
		private HelpLinkLabel linkLabelppFirstPageHeaders;
		private ComboBox ppFirstPageHeaders;
		private HelpLinkLabel linkLabelppSecondaryTextOffset;
		private MeasurementTextBox ppSecondaryTextOffset;
		private ToolStripMenuItem uiExportStylesToCurrenttxtAndObjectStylesMasterDocidmlToolStripMenuItem;
		private MeasurementTextBox ppTitleMainLeading;
		private ToolStripMenuItem uiDeleteSRJobToolStripMenuItem;
		private ToolStripMenuItem uiDeleteSRCatalogToolStripMenuItem;
		private HelpLinkLabel linkLabelppRunningHeaderBookNameChapterSeparator;
		private FontAwareTextBox ppRunningHeaderBookNameChapterSeparator;
		private ToolStripMenuItem uiViewToolStripMenuItem;
		/// <summary>
		/// A ToolStripMenuItem can carry ShortcutKeys. These fire only while the item belongs to a
		/// ToolStrip that is processing keys, such as a MenuStrip on the active form.
		/// </summary>
		private ToolStripMenuItem uiEnableToolbarKeyboardShortcutsToolStripMenuItem;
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
		/// <summary>
		/// The last menu-item field. Like every field here it is null until assigned, so the menu
		/// has no such entry until an item object is created and added to a parent's DropDownItems.
		/// </summary>
		private ToolStripMenuItem uiEditTemplateAndChildrenToolStripMenuItem;
	}
}
