/*
 * Loads and holds the typesetting preferences of one InDesign document from two stores: a per-book
 * ini file and the document's own metadata. The constructor finds the ini file and loads the
 * breaking-change flags, then GetDocumentPreferences reads each setting through GetString,
 * GetBoolean, GetDouble or GetEnum. Those helpers prefer the metadata value, seed it from the ini
 * when it is empty, and overwrite it from the ini when resetPreferences is set. Measures are
 * stored in picas and converted to ruler units on every read. Persisting setters write through
 * SetString to both stores. Secondary diglot preferences read only their own ini file and never
 * write metadata.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using Paratext.Data;
using PtxUtils;
using PublishingAssistant.Headers;
using PublishingAssistant.Utilities;
using SIL.Scripture;
using StringUtils = PtxUtils.StringUtils;

namespace PublishingAssistant
{


	public class PADocPreferences : Interfaces.IDocumentHeaderPreferences, Interfaces.IDocPreferences, IDocumentNotePreferences
	{
		protected string M_DocName = "";
		public bool ColumnGutterRule;
		public FirstPageHeadersOptions FirstPageHeaders;
		public bool NoteGutterRule;
		public NoteRenumberingOptions FNoteRenumberingOptions;
		public NoteRenumberingOptions EFNoteRenumberingOptions;
		public NoteRenumberingOptions XRefRenumberingOptions;
		public bool IsSecondaryProjectPrefs;
		/// <summary>
		/// False for secondary diglot preferences; SetMetaData and the metadata restore in
		/// GetDouble's error path do nothing then, so such an object reads and writes only its ini
		/// file.
		/// </summary>
		private bool hasMetadata;
		public string DiglotSecondaryProjectName;
		public string DiglotSecondaryProjectGuid;
		public bool DiglotFnFrameAtBottom;
		public DiglotAlignmentOptions DiglotAlignmentOption;
		public bool DiglotRespectVersification;
		public bool DiglotMaintainRegistration;

		public bool Concordance;
		public bool ConcordanceContinueKeyword;
		public string ConcordanceContinuationChar;
		public bool ConcordanceContinuationCharBefore;

		public bool TypesetFNotes;
		public bool TypesetXRefs;
		public string DefaultComposer;
		public bool HarfBuzz;
		public bool CJKInlineNotes;
		public string ProjectName;
		public string ProjectGuid;
		public HexId DocumentGuid;

		public bool StudyBible;
		public bool PODCover;
		public int PODPages;

		public string ParagraphJustification;
		public bool HideCaptions;

		/// <summary>
		/// Loaded from the ini file in the constructor before any preference is read;
		/// GetDocumentPreferences and several getters branch on these flags, so they must be loaded
		/// first.
		/// </summary>
		public BreakingChanges BreakingChanges = new BreakingChanges();

		protected PADocPreferences() { }

		/// <summary>
		/// Order matters: the metadata, ScrText and secondary flag are set first because every Get
		/// helper consults them, then the ini file is found and loaded, then the breaking-change
		/// flags, and only then the preferences that depend on both.
		/// </summary>
		public PADocPreferences(ScrText scrTextValue, InDesign.Document idDoc, bool resetPreferences, bool isSecondaryProjectPrefsValue, Job jobValue)
		{
			m_IdDoc = idDoc;
			metadata = DocumentMetadata.Metadata(idDoc);
			m_Scr = scrTextValue;
			IsSecondaryProjectPrefs = isSecondaryProjectPrefsValue;
			// Only primary preferences own the InDesign metadata; a secondary object still holds
			// the document's metadata object but never writes to it.
			hasMetadata = !isSecondaryProjectPrefsValue;
			this.Job = jobValue;

			// BookId and GuessBookNum both parse this name, which IDUtilities.BookIdFromFileName
			// takes with its ".indd" extension.
			M_DocName = idDoc.Name;

			// Secondary diglot settings come from a separate import folder, so the same document
			// name resolves to a different ini file there.
			var iniFilePath = isSecondaryProjectPrefsValue ? jobValue.ImportDiglotDirectory : jobValue.ImportDirectory;
			// For a document named MAT.indd the file looked for is MAT.ini in that folder.
			var iniFile = Path.Combine(iniFilePath, System.IO.Path.GetFileNameWithoutExtension(idDoc.Name) + ".ini");

			if (!File.Exists(iniFile))
			{
				// Try to guess the name of the ini file
				var possibleIniFile = Path.Combine(iniFilePath, GuessBookNum + BookId + ".ini");
				if (File.Exists(possibleIniFile))
				{
					iniFile = possibleIniFile;
				}
				else
				{
					// Neither file exists; the exception carries the first path tried and the bare
					// document name.
					throw new NotPAFileException(iniFile, Path.GetFileNameWithoutExtension(idDoc.Name));
				}
			}


			IniFile = new IniFile(iniFile);
			IniFile.Load();
			this.BreakingChanges.LoadValues(IniFile);
			// With resetPreferences set, each setting read here overwrites the document metadata
			// with the ini value.
			GetDocumentPreferences(resetPreferences);
		}

		/// <summary>
		/// Always true when hiding is off; false for an id Canon cannot number; otherwise false
		/// only for books whose versification ends at chapter 1.
		/// </summary>
		public bool ShowSingleChapterNumber(string id)
		{
			if (!m_SingleChapterBookHideChapterNumber)
				return true;
			int book = Canon.BookIdToNumber(id);
			if (book <= 0)
				return false;

			// In test mode with no project loaded, the listed one-chapter book ids decide the
			// answer instead of a versification lookup.
			if (m_Scr == null && UI.TestMode)
				return id != "OBA" && id != "PHM" && id != "2JN" && id != "3JN" && id != "JUD";

			// If m_Scr is null outside test mode, the null-conditional yields null, null == 1 is
			// false, and the method returns true.
			return !(m_Scr?.Settings.Versification.GetLastChapter(book) == 1);
		}

		PADocPreferences secondaryDocPrefs;
		/// <summary>
		/// Built lazily on first access, from the secondary project found by its GUID, against the
		/// same InDesign document with reset off and the secondary flag on, so it reads the ini in
		/// the diglot import folder.
		/// </summary>
		public PADocPreferences SecondaryDocPrefs
		{
			get
			{
				if (Diglot != true)
					throw new InvalidOperationException("Only diglots have secondary doc preferences.");
				// A cached object is reused only while it has an ini file; the null-safe check
				// also covers the first access, when nothing is cached yet.
				if (secondaryDocPrefs?.IniFile == null)
				{
					var Scr = ScrTextCollection.FindById(HexId.FromStr(DiglotSecondaryProjectGuid));
					secondaryDocPrefs = new PADocPreferences(Scr, m_IdDoc, false, true, this.Job);
					secondaryDocPrefs.IniFile.Load();
				}
				return secondaryDocPrefs;
			}
		}

		/// <summary>
		/// The field holds picas; each read converts to the document's current ruler units, so the
		/// result follows any later ruler change. The same pattern holds for the measure properties
		/// below.
		/// </summary>
		public double SecondaryTextOffset
		{
			get
			{
				return UnitUtilities.ConvertUnits(secondaryTextOffset, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}
		public double ColumnGutterRuleTopOffset
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_ColumnGutterRuleTopOffset, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}
		public double ColumnGutterRuleBottomOffset
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_ColumnGutterRuleBottomOffset, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}

		public string BookId
		{
			get
			{
				return IDUtilities.BookIdFromFileName(M_DocName);
			}
		}

		/// <summary>
		/// Footers have no left or right variant; any of the three footer slots with a page-number
		/// code makes this true.
		/// </summary>
		public bool FooterContainsPageNumber
		{
			get
			{
				return FooterCenter.ContainsPageNumber() ||
						FooterInside.ContainsPageNumber() ||
						FooterOutside.ContainsPageNumber();
			}
		}

		/// <summary>
		/// True when page numbers appear somewhere, the first page is set to show a footer page
		/// number, and the footer itself carries none.
		/// </summary>
		public bool NeedSpecialFirstPageFooterPageNumbers
		{
			get
			{
				return ShowingPageNumbers && FirstPageHeaders == FirstPageHeadersOptions.FooterPageNumber && !FooterContainsPageNumber;
			}
		}

		/// <summary>
		/// Checks the three slots of the given side; any side other than left hand is treated as
		/// the right-hand page.
		/// </summary>
		bool HeaderContainsPageNumber(InDesign.idPageSideOptions pageSide)
		{
			if (pageSide == InDesign.idPageSideOptions.idLeftHand)
				return HeaderInsideLP.ContainsPageNumber() ||
										  HeaderCenterLP.ContainsPageNumber() ||
										  HeaderOutsideLP.ContainsPageNumber();
			else
				return HeaderInsideRP.ContainsPageNumber() ||
										  HeaderCenterRP.ContainsPageNumber() ||
										  HeaderOutsideRP.ContainsPageNumber();
		}

		bool ShowingPageNumbers
		{
			get
			{
				return FooterContainsPageNumber ||
						HeaderContainsPageNumber(InDesign.idPageSideOptions.idLeftHand) ||
						HeaderContainsPageNumber(InDesign.idPageSideOptions.idRightHand);
			}
		}

		/// <summary>
		/// With isHeader false the footer slots are checked and pageSide is ignored; otherwise the
		/// left-page header slots, or the right-page ones for any other side.
		/// </summary>
		public bool ShowingHeaderFooterVerses(bool isHeader, InDesign.idPageSideOptions pageSide)
		{
			if (isHeader == false)
				return FooterInside.ContainsVerseNumber() ||
					   FooterCenter.ContainsVerseNumber() ||
					   FooterOutside.ContainsVerseNumber();
			else if (pageSide == InDesign.idPageSideOptions.idLeftHand)
				return HeaderInsideLP.ContainsVerseNumber() ||
										  HeaderCenterLP.ContainsVerseNumber() ||
										  HeaderOutsideLP.ContainsVerseNumber();
			else
				return HeaderInsideRP.ContainsVerseNumber() ||
										  HeaderCenterRP.ContainsVerseNumber() ||
										  HeaderOutsideRP.ContainsVerseNumber();
		}

		/// <summary>
		/// Same slot selection as ShowingHeaderFooterVerses, testing for references.
		/// </summary>
		public bool ShowingHeaderFooterReferences(bool isHeader, InDesign.idPageSideOptions pageSide)
		{
			if (isHeader == false)
				return FooterInside.ContainsReference() ||
					   FooterCenter.ContainsReference() ||
					   FooterOutside.ContainsReference();
			else if (pageSide == InDesign.idPageSideOptions.idLeftHand)
				return HeaderInsideLP.ContainsReference() ||
										  HeaderCenterLP.ContainsReference() ||
										  HeaderOutsideLP.ContainsReference();
			else
				return HeaderInsideRP.ContainsReference() ||
										  HeaderCenterRP.ContainsReference() ||
										  HeaderOutsideRP.ContainsReference();
		}

		/// <summary>
		/// Same slot selection as ShowingHeaderFooterVerses, testing for user data.
		/// </summary>
		public bool ShowingHeaderFooterUserData(bool isHeader, InDesign.idPageSideOptions pageSide)
		{
			if (isHeader == false)
				return FooterInside.ContainsUserData() ||
					   FooterCenter.ContainsUserData() ||
					   FooterOutside.ContainsUserData();
			else if (pageSide == InDesign.idPageSideOptions.idLeftHand)
				return HeaderInsideLP.ContainsUserData() ||
										  HeaderCenterLP.ContainsUserData() ||
										  HeaderOutsideLP.ContainsUserData();
			else
				return HeaderInsideRP.ContainsUserData() ||
										  HeaderCenterRP.ContainsUserData() ||
										  HeaderOutsideRP.ContainsUserData();
		}

		public bool ShowingHeaderOrFooter(InDesign.idPageSideOptions pageSide)
		{
			return FooterNotEmpty || HeaderNotEmpty(pageSide);
		}

		/// <summary>
		/// All three slots of the side must be empty; any side other than left hand checks the
		/// right page.
		/// </summary>
		public bool HeaderEmpty(InDesign.idPageSideOptions pageSide)
		{
			if (pageSide == InDesign.idPageSideOptions.idLeftHand)
				return HeaderInsideLP.Empty() &&
										  HeaderCenterLP.Empty() &&
										  HeaderOutsideLP.Empty();
			else
				return HeaderInsideRP.Empty() &&
										  HeaderCenterRP.Empty() &&
										  HeaderOutsideRP.Empty();
		}
		bool HeaderNotEmpty(InDesign.idPageSideOptions pageSide)
		{
			return !HeaderEmpty(pageSide);
		}
		public bool HasFooter
		{
			get { return m_HasFooter; }
		}

		public bool FooterNotEmpty
		{
			get
			{
				return FooterInside.NotEmpty() ||
					   FooterCenter.NotEmpty() ||
					   FooterOutside.NotEmpty();
			}
		}

		public bool FooterEmpty
		{
			get
			{
				return FooterInside.Empty() &&
					   FooterCenter.Empty() &&
					   FooterOutside.Empty();
			}
		}
		/// <summary>
		/// True only when both page sides have no header content; HeadersFootersEmpty adds the
		/// footer test.
		/// </summary>
		private bool HeadersEmpty
		{
			get
			{
				return HeaderEmpty(InDesign.idPageSideOptions.idLeftHand) &&
								  HeaderEmpty(InDesign.idPageSideOptions.idRightHand);
			}
		}

		public bool HeadersFootersEmpty
		{
			get { return HeadersEmpty && FooterEmpty; }
		}

		/// <summary>
		/// Joins the raw codes of all six header slots, deletes every "&lt;p&gt;" and tests for
		/// nothing left, so headers holding only page-number codes, or no codes at all, give true;
		/// footers are not checked. For example "&lt;p&gt;" + "" + "&lt;p&gt;" reduces to "" and
		/// gives true.
		/// </summary>
		public bool HeadersContainOnlyPageNumbers
		{
			get
			{
				return (HeaderOutsideLP.GetCodes() + HeaderCenterLP.GetCodes() + HeaderInsideLP.GetCodes() +
				   HeaderOutsideRP.GetCodes() + HeaderCenterRP.GetCodes() + HeaderInsideRP.GetCodes()).Replace("<p>", "") == "";
			}
		}
		/// <summary>
		/// Each of the nine slots appends its codes to one shared list: left-page headers first,
		/// then right-page headers, then footers.
		/// </summary>
		public List<string> SFMCodes
		{
			get
			{
				var x = new List<string>();
				HeaderInsideLP.SFMCodes(x);
				HeaderCenterLP.SFMCodes(x);
				HeaderOutsideLP.SFMCodes(x);
				HeaderInsideRP.SFMCodes(x);
				HeaderCenterRP.SFMCodes(x);
				HeaderOutsideRP.SFMCodes(x);
				FooterInside.SFMCodes(x);
				FooterCenter.SFMCodes(x);
				FooterOutside.SFMCodes(x);
				return x;
			}
		}

		/// <summary>
		/// Space under header text: header font size times the descender factor read from
		/// mtDescenderPadding, but at least one point; CJK jobs use none. A 9 pt header with factor
		/// 0.2 gives 1.8 pt; with factor 0.05 it gives 0.45 pt, which is raised to 1 pt.
		/// </summary>
		public double HeaderDescenderPadding
		{
			get
			{
				if(IsCJKJob)
					return 0;
				return Math.Max(descenderEms * HeaderFontSize,
					UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, m_IdDoc));
			}
		}

		/// <summary>
		/// BodyFrameBottom also uses this height for the footer frame.
		/// </summary>
		public double HeaderFrameHeight
		{
			get { return HeaderLeading + HeaderDescenderPadding; }
		}

		/// <summary>
		/// A quarter pica, that is 3 points, in ruler units.
		/// </summary>
		public double MinimumFrameHeightInRulerUnits
		{
			get
			{
				return UnitUtilities.ConvertUnits(0.25, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}


		public double TopMargin
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_TopMargin, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}
		/// <summary>
		/// With top headers the body starts below the header frame and its spacing; otherwise the
		/// headers sit beside the body and the body starts at the top margin.
		/// </summary>
		public double BodyFrameTop
		{
			get
			{
				return TopHeaders?
					TopMargin + HeaderFrameSpaceBelow + HeaderFrameHeight :
					TopMargin;
			}
		}

		public double BottomMargin
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_BottomMargin, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}
		/// <summary>
		/// Checks first that mtHasFooter agrees with the three footer slots and throws
		/// InvalidPADataException when they disagree in either direction, because the result below
		/// depends on the flag.
		/// </summary>
		public double BodyFrameBottom
		{ // set Frame bottom
			get
			{
				if (HasFooter == false && !FooterEmpty)
				{
					// It says here the doc should have no footer, but there are footer options
					var targetMessage = string.Format("The specifications for this document indicate that it has " +
						"no footers, even though it does. Check these fields in your metadata: " +
						"{0}, {1}, {2}, and {3}.",
						"ppHasFooter", "ppFooterInside", "ppFooterCenter", "ppFooterOutside");
					// The same text is formatted twice, plain and through Localizer.Str, and both
					// go into the exception.
					var message = string.Format(Localizer.Str("The specifications for this document indicate that it has " +
						"no footers, even though it does. Check these fields in your metadata: " +
						"{0}, {1}, {2}, and {3}."),
						"ppHasFooter", "ppFooterInside", "ppFooterCenter", "ppFooterOutside");
					throw new InvalidPADataException(targetMessage, message);
				}
				if (HasFooter && FooterEmpty)
				{
					// It says here the doc should have a footer, but there are no footer options
					var targetMessage = string.Format("The specifications for this document indicate that it has " +
						"footers, but there are none. Check these fields in your metadata: " +
						"{0}, {1}, {2}, and {3}.",
						"ppHasFooter", "ppFooterInside", "ppFooterCenter", "ppFooterOutside");
					var message = string.Format(Localizer.Str("The specifications for this document indicate that it has " +
						"footers, but there are none. Check these fields in your metadata: " +
						"{0}, {1}, {2}, and {3}."),
						"ppHasFooter", "ppFooterInside", "ppFooterCenter", "ppFooterOutside");
					throw new InvalidPADataException(targetMessage, message);
				}
				// Without a footer the body reaches the bottom margin; with one it stops above a
				// frame of header height plus the footer spacing. In picas: page 54, bottom margin
				// 3, frame 1 and spacing 0.5 give 54 - 4.5 = 49.5.
				if (HasFooter != true)
					return PageHeight - BottomMargin;
				else
					return PageHeight - (BottomMargin + HeaderFrameHeight + FooterFrameSpaceAbove);

			}
		}
		/// <summary>
		/// When headers are not on top they take the outside edge, so the body moves inward by the
		/// header font size plus the header spacing.
		/// </summary>
		public double OutsideBodyFrameMargin
		{
			get
			{
				return TopHeaders?
					OutsideMargin :
					OutsideMargin + HeaderFrameSpaceBelow + HeaderFontSize;
			}
		}

		public double InsideMargin
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_InsideMargin, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 1, m_IdDoc);
			}
		}
		public double OutsideMargin
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_OutsideMargin, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 1, m_IdDoc);
			}
		}

		public double PageHeight
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_PageHeight, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}

		public double PageWidth
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_PageWidth, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 1, m_IdDoc);
			}
		}

		/// <summary>
		/// Subtracts the margins in picas before converting, for example 54 - 4 - 3 = 47 picas,
		/// then converts once.
		/// </summary>
		public double UsablePageHeight
		{
			get { return UnitUtilities.ConvertUnits(m_PageHeight - m_TopMargin - m_BottomMargin, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc); }
		}

		public double UsablePageWidth
		{
			get { return UnitUtilities.ConvertUnits(m_PageWidth - m_InsideMargin - m_OutsideMargin, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 1, m_IdDoc); }
		}

		public double DefaultFontSize
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_DefaultFontSize, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}
		/// <summary>
		/// Converts without the document, so ruler units play no part: a 10 pt font stored as about
		/// 0.833 picas returns 10.
		/// </summary>
		public double DefaultFontSizeInPoints
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_DefaultFontSize, MeasuringUnits.MuPicas, MeasuringUnits.MuPoints);
			}
		}
		public double DefaultNoteFontSize
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_DefaultNoteFontSize, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}
		/// <summary>
		/// Space left in each body line beyond the font size; 12 pt leading over a 10 pt font gives
		/// 2 pt, expressed in ruler units.
		/// </summary>
		public double BodyLineAki { get { return BodyLeading - DefaultFontSize; } }
		public double NoteLeading
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_NoteLineSize, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}
		public double NoteLineAki { get { return NoteLeading - DefaultNoteFontSize; } }

		/// <summary>
		/// Clamped at zero, so a negative stored inset returns 0.
		/// </summary>
		public double NoteFrameBottomInsetSpacing
		{
			get
			{
				return Math.Max(0, UnitUtilities.ConvertUnits(
					m_NoteFrameBottomInsetSpacing,
					MeasuringUnits.MuPicas,
					MeasuringUnits.MuRulerUnits, 2, m_IdDoc));
			}
		}
		/// <summary>
		/// Repeats the inset calculation done for m_NoteFrameBottomInsetSpacing at load, from the
		/// same pica fields and BodyFramePlacement flag, but adds the caller's offset after
		/// conversion, so offset must already be in ruler units; the total is clamped at zero.
		/// </summary>
		public double DiglotNoteFrameBottomInsetSpacing(double offset)
		{
			return Math.Max(0, offset + UnitUtilities.ConvertUnits(
				PAUtilities.CalculateNoteFrameBottomInsetSpacing(
					m_PageHeight,
					m_TopMargin,
					m_BottomMargin,
					m_HeaderLeading,
					m_HeaderFontSize,
					m_DefaultFontSize,
					m_DescenderHeight,
					headerSpaceBelow,
					HasFooter,
					m_BodyLeading,
					MeasuringUnits.MuPicas,
					this.BreakingChanges[BreakingChangesEnum.BodyFramePlacement]),
				MeasuringUnits.MuPicas,
				MeasuringUnits.MuRulerUnits, 2, m_IdDoc));
		}
		public double NoteFrameBottomOffset
		{
			get
			{
				return UnitUtilities.ConvertUnits(noteFrameBottomOffset, MeasuringUnits.MuPicas,
										  MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}
		public double BodyLeading
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_BodyLeading, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}

		/// <summary>The body line (leading) under the name IDocPreferences gives it.</summary>
		public double BodyLineSize => BodyLeading;

		public double BodyLeadingInPoints
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_BodyLeading, MeasuringUnits.MuPicas, MeasuringUnits.MuPoints);
			}
		}
		public double ColumnGutter
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_ColumnGutter, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 1, m_IdDoc);
			}
		}

		public double NoteFrameGutterWidth
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_NoteFrameGutterWidth, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 1, m_IdDoc);
			}
		}

		public double DefaultColWidth
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_DefaultColWidth, MeasuringUnits.MuPicas,
						MeasuringUnits.MuRulerUnits, 1, m_IdDoc);
			}
		}
		public double DescenderHeight
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_DescenderHeight, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 1, m_IdDoc);
			}
		}
		/// <summary>
		/// Used by ImageToCaptionSpace when no caption spacing was given.
		/// </summary>
		double AscentHeight
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_AscentHeight, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 1, m_IdDoc);
			}
		}
		/// <summary>
		/// At load this starts from mtHeaderSpaceBelow but, with BodyFramePlacement set, has the
		/// header descender padding subtracted, so it can differ from the stored setting.
		/// </summary>
		public double HeaderFrameSpaceBelow
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_HeaderFrameSpaceBelow, MeasuringUnits.MuPicas,
					MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}
		/// <summary>
		/// Equals the header spacing unless BodyFramePlacement is set, when GetDocumentPreferences
		/// derives it from body leading and header sizes.
		/// </summary>
		public double FooterFrameSpaceAbove
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_FooterFrameSpaceAbove, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}

		/// <summary>
		/// The field is the header font size times the interline factor from
		/// mtSpacingInterlineHeader, computed in picas at load.
		/// </summary>
		public double HeaderLeading
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_HeaderLeading, MeasuringUnits.MuPicas,
										  MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}
		public double HeaderFontSize
		{
			get
			{
				return UnitUtilities.ConvertUnits(m_HeaderFontSize, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}

		public JobTypes JobType { get; set; }

		/// <summary>
		/// Setting updates the field and writes the value through SetString to the ini file and the
		/// metadata.
		/// </summary>
		public string DiglotSecondaryProjectColWidth
		{
			get
			{
				return m_DiglotSecondaryProjectColWidth;
			}
			set
			{
				m_DiglotSecondaryProjectColWidth = value;
				SetString(MtData.mtDiglotSecondaryProjectColWidth, value);
			}
		}

		/// <summary>
		/// The setter stores "Yes" or "No" through SetBoolean.
		/// </summary>
		public bool ShowFigReference
		{
			get
			{
				return m_ShowFigReference;
			}
			set
			{
				m_ShowFigReference = value;
				SetBoolean(MtData.mtShowFigReference, value);
			}
		}

		public int GuessBookNum
		{
			get
			{
				return PAUtilities.GuessBookNum(M_DocName);
			}
		}

		/// <summary>
		/// Only "f" and "x" are accepted; any other value throws InvalidPADataException.
		/// </summary>
		public bool GetHideCalleeFromSequenceType(string noteSequenceType)
		{
			if (noteSequenceType == "f")
				return HideFNoteCallee;
			if (noteSequenceType == "x")
				return HideXRefCallee;
			var message = string.Format("Note sequence type {0} is not recognised.", noteSequenceType);
			var targetMessage = string.Format(Localizer.Str("Note sequence type {0} is not recognised."), noteSequenceType);
			throw new InvalidPADataException(message, targetMessage);
		}

		public ScrText ScrText
		{
			get
			{
				return m_Scr;
			}
		}

		/// <summary>
		/// A negative stored value marks that no spacing was given; then the ascent height is used,
		/// which is the interline factor times the default font size, or the font size itself for
		/// CJK jobs.
		/// </summary>
		public double ImageToCaptionSpace
		{

			get
			{
				if (m_ImageToCaptionSpaceInPicas < 0)
					return AscentHeight;
				else
					return UnitUtilities.ConvertUnits(m_ImageToCaptionSpaceInPicas, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc);
			}
		}

		/// <summary>
		/// This is needed for job validation for the PA creator (PTXprint) version.
		/// </summary>
		public JobCreatedTypes PACreationVersion
		{
			get
			{
				throw new NotSupportedException("You shouldn't be here.");
			}
		}

		private InDesign.Document m_IdDoc;
		private DocumentMetadata metadata;
		private ScrText m_Scr;

		/// <summary>
		/// Page geometry in picas, converted from millimetres at load; the public properties of
		/// matching names turn these into ruler units.
		/// </summary>
		double m_TopMargin;
		double m_BottomMargin;
		double m_InsideMargin;
		double m_OutsideMargin;
		double m_PageHeight;
		double m_PageWidth;

		/// <summary>
		/// Type sizes and spacings in picas; ascenderEms and descenderEms are plain multipliers of
		/// a font size.
		/// </summary>
		double m_DefaultFontSize;
		double m_DefaultNoteFontSize;
		double m_NoteLineSize;
		double m_NoteFrameBottomInsetSpacing;
		double noteFrameBottomOffset;
		double m_BodyLeading;
		double m_ColumnGutter;
		double m_DescenderHeight;
		double m_NoteFrameGutterWidth;
		double m_AscentHeight;
		double m_DefaultColWidth;
		double headerSpaceBelow;
		double m_HeaderFrameSpaceBelow;
		double m_FooterFrameSpaceAbove;
		double m_HeaderFontSize;
		double m_HeaderLeading;
		double ascenderEms;
		double descenderEms;

		double m_ColumnGutterRuleTopOffset;
		double m_ColumnGutterRuleBottomOffset;

		string m_DiglotSecondaryProjectColWidth;

		double secondaryTextOffset;

		bool m_HasFooter;
		DocBookNameData m_DocBookNameInfos;
		string m_DefaultHeader;
		bool m_SingleChapterBookHideChapterNumber;
		string m_IDVersion;
		string m_PADataVersion;
		string m_PAProgramVersion;

		string m_PageNumberScriptName;
		string m_ChapterNumberScriptName;
		string m_VerseNumberScriptName;

		bool m_ShowFigReference;

		/// <summary>
		/// Each slot starts as an empty options object so the header and footer properties are
		/// never null, even before GetDocumentPreferences replaces them.
		/// </summary>
		HeaderContentsOptions m_HeaderInsideLP = new HeaderContentsOptions();
		HeaderContentsOptions m_HeaderCenterLP = new HeaderContentsOptions();
		HeaderContentsOptions m_HeaderOutsideLP = new HeaderContentsOptions();
		HeaderContentsOptions m_HeaderInsideRP = new HeaderContentsOptions();
		HeaderContentsOptions m_HeaderCenterRP = new HeaderContentsOptions();
		HeaderContentsOptions m_HeaderOutsideRP = new HeaderContentsOptions();
		HeaderContentsOptions m_FooterInside = new HeaderContentsOptions();
		HeaderContentsOptions m_FooterCenter = new HeaderContentsOptions();
		HeaderContentsOptions m_FooterOutside = new HeaderContentsOptions();
		HeaderContentsEnum m_HeaderReferenceHandling;
		/// <summary>
		/// Set at load; only a CJK job can have it false, since every other job is forced to top
		/// headers.
		/// </summary>
		public bool TopHeaders;

		public string DefaultFontName { get; set; }
		public string DefaultFontStyle { get; set; }

		public int NumberOfColumns { get; set; }

		public string MarginalVersesLocation;
		public string MarginalVersesAnchoredInsetSpacing;
		public string MarginalVersesToShow;
		public bool MarginalVersesHideInBody;
		public string MarginalVersesPoetryMarkers;
		public string MarginalVersesTextMarker;

		public bool VerticalJustify { get; set; }

		public bool FootnotesOnSeparateLines { get; set; }

		public bool XRefsOnSeparateLines { get; set; }

		public bool NoteRule { get; set; }

		public NoteFrameStylesEnum NoteFrameStyle { get; set; }

		public bool HideFNoteCallee = false;
		public bool HideEFNoteCallee = false;
		public bool HideXRefCallee = false;

		public string FNoteCallerSequence;
		public string EFNoteCallerSequence;
		public string XRefCallerSequence;

		public bool XRefUseFNoteSequence;
		/// <summary>
		/// Picas, or -1 when the setting is empty.
		/// </summary>
		double m_ImageToCaptionSpaceInPicas;
		public bool SpaceBetweenFNoteAndXRef { get; set; }
		public bool MergeFNotesAndXRefs { get; set; }
		/// <summary>
		/// Only loading sets this, and a true value forces two columns.
		/// </summary>
		public bool Diglot { get; private set; }

		public DiglotRunningHeaderSources DiglotRunningHeaderSource { get; set; }

		public DiglotRunningHeaderSources DiglotPgNumSource { get; set; }

		public DiglotColumnLayouts DiglotColumnLayout { get; set; }

		public CJKLayoutEnum CJKLayout { get; set; }

		/// <summary>
		/// True only for CJK grid jobs, and throws when such a job runs in an InDesign build whose
		/// region is not CJK; loading calls this several times, so such a job fails while its
		/// preferences are read.
		/// </summary>
		public bool IsCJKJob
		{
			get
			{
				if (JobType != JobTypes.CJKGrid)
					return false;
				if (PAGlobal.IDVersion.IDRegion != IDRegions.CJK)
				{
					var message = Localizer.Str("This job requires InDesign CJK.");
					throw new InvalidPADataException("This job requires InDesign CJK.", message);
				}
				return true;
			}

		}

		public bool OMA { get; set; }

		public bool RTL { get; set; }

		public bool RequiresIDME { get; set; }

		private string m_HeaderConsecutiveSeparator;

		public bool RTLPageBinding { get; set; }

		/// <summary>
		/// Basic character spacing (as EM fraction (i.e. over 100%)?)
		/// </summary>
		public double SpacingLetterBasic { get; set; }

		/// <summary>
		/// Maximum character stretch (as EM fraction (i.e. over 100%)?)
		/// </summary>
		public double SpacingLetterStretch { get; set; }

		///<summary>
		/// Maximum character squash (as EM fraction (i.e. over 100%)?)
		/// </summary>
		public double SpacingLetterSquash;

		/// <summary>
		/// Basic word spacing (as % of the font's width for a space?)
		/// </summary>
		public double SpacingWordBasic { get; set; }

		/// <summary>
		/// Maximum word spacing (as % of the font's width for a space?)
		/// </summary>
		public double SpacingWordStretch { get; set; }

		/// <summary>
		/// Maximum word spacing (as % of the font's width for a space?)
		/// </summary>
		public double SpacingWordSquash;

		/// <summary>
		/// Basic glyph width-scaling (as EM fraction (i.e. over 100%)?)
		/// </summary>
		private double SpacingGlyphScaleBasic;

		/// <summary>
		/// Maximum glyph squashing (as EM fraction (i.e. over 100%) (less than 100%)?)
		/// </summary>
		public double SpacingGlyphScaleSquash;

		/// <summary>
		/// Maximum glyph stretching (as EM fraction (i.e. over 100%)?)
		/// </summary>
		public double SpacingGlyphScaleStretch;

		/// <summary>
		/// Null only for objects built with the protected constructor; GetValueFromFile then
		/// returns empty strings and SetValueInFile does nothing.
		/// </summary>
		private IniFile IniFile { get; set; }
		public Job Job { get; private set; }

		public bool MarginalAnchoredVerses { get; set; }
		public string ChapterNumber; // "1"
		public string PsalmsChapterNumber; // "120"

		/// <summary>
		/// Reads the settings in a fixed order, converting measures to picas; later values derive
		/// from earlier ones (font sizes before ascent and descent, body leading before header
		/// spacing, column count before column width), so moving a read earlier can use an unset
		/// field.
		/// </summary>
		private void GetDocumentPreferences(bool resetPreferences)
		{
			// Local functions
			string ReplaceWordsWithCharacters(string fieldValue)
			{
				// Replaces the words emdash, endash and figurespace, in any letter case, with the
				// em dash, en dash and figure space characters, so "EmDash" becomes "—"; other
				// text is kept.
				fieldValue = Regex.Replace(fieldValue, "emdash", "—", RegexOptions.IgnoreCase);
				fieldValue = Regex.Replace(fieldValue, "endash", "–", RegexOptions.IgnoreCase);
				fieldValue = Regex.Replace(fieldValue, "figurespace", "\u2007", RegexOptions.IgnoreCase);
				return fieldValue;
			}

			// The TryParse result is not checked, so an empty or unknown job type leaves the
			// enum's zero value.
			Enum.TryParse(GetString(MtData.mtJobType, resetPreferences), out JobTypes jobTypeValue);
			JobType = jobTypeValue;

			// Read with millimetres as the default unit and stored in picas; one pica is 1/6 inch,
			// so 25.4 mm becomes 6 picas.
			m_TopMargin = GetDouble(MtData.mtTopMargin, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas);
			m_BottomMargin = GetDouble(MtData.mtBottomMargin, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas);
			m_InsideMargin = GetDouble(MtData.mtInsideMargin, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas);
			m_OutsideMargin = GetDouble(MtData.mtOutsideMargin, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas);
			m_PageWidth = GetDouble(MtData.mtPageWidth, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas);
			m_PageHeight = GetDouble(MtData.mtPageHeight, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas);
			m_NoteLineSize = GetDouble(MtData.mtNoteLineSize, resetPreferences, MeasuringUnits.MuPoints, MeasuringUnits.MuPicas);
			m_BodyLeading = GetDouble(MtData.mtBodyLineSize, resetPreferences, MeasuringUnits.MuPoints, MeasuringUnits.MuPicas);

			// Rounded by Convert.ToInt32; an empty value reads as 0. Diglot and concordance
			// settings can replace this count later.
			NumberOfColumns = Convert.ToInt32(GetDouble(MtData.mtNumberOfColumns, resetPreferences));
			m_ColumnGutter = GetDouble(MtData.mtColumnGutter, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas);
			ColumnGutterRule = GetBoolean(MtData.mtColumnGutterRule, resetPreferences);

			VerticalJustify = GetBoolean(MtData.mtVerticalJustify, resetPreferences);

			m_HeaderFontSize = GetDouble(MtData.mtFontRunningHeaderSize, resetPreferences, MeasuringUnits.MuPoints, MeasuringUnits.MuPicas);
			// Kept as ascenderEms because the body ascent height below reuses the same factor.
			ascenderEms = GetDouble(MtData.mtSpacingInterlineHeader, resetPreferences, MeasuringUnits.MuEm, MeasuringUnits.MuEm);
			// A 9 pt header, 0.75 picas, with factor 1.2 gives 0.9 picas of leading.
			m_HeaderLeading = m_HeaderFontSize * ascenderEms;

			m_HeaderInsideLP = new Headers.HeaderContentsOptions(GetString(MtData.mtHeaderInsideLP, resetPreferences));
			m_HeaderInsideRP = new Headers.HeaderContentsOptions(GetString(MtData.mtHeaderInsideRP, resetPreferences));
			m_HeaderCenterLP = new Headers.HeaderContentsOptions(GetString(MtData.mtHeaderCenterLP, resetPreferences));
			m_HeaderCenterRP = new Headers.HeaderContentsOptions(GetString(MtData.mtHeaderCenterRP, resetPreferences));
			m_HeaderOutsideLP = new Headers.HeaderContentsOptions(GetString(MtData.mtHeaderOutsideLP, resetPreferences));
			m_HeaderOutsideRP = new Headers.HeaderContentsOptions(GetString(MtData.mtHeaderOutsideRP, resetPreferences));
			m_FooterInside = new Headers.HeaderContentsOptions(GetString(MtData.mtFooterInside, resetPreferences));
			m_FooterCenter = new Headers.HeaderContentsOptions(GetString(MtData.mtFooterCenter, resetPreferences));
			m_FooterOutside = new Headers.HeaderContentsOptions(GetString(MtData.mtFooterOutside, resetPreferences));
			m_HasFooter = (GetBoolean(MtData.mtHasFooter, resetPreferences));
			// Any other value, including empty, selects PartialVerseYes.
			if (GetString(MtData.mtHeaderReferenceHandling, resetPreferences) ==
				"PartialVerseNo")
				m_HeaderReferenceHandling = HeaderContentsEnum.PartialVerseNo;
			else
				m_HeaderReferenceHandling = HeaderContentsEnum.PartialVerseYes;
			m_PADataVersion = GetString(MtData.mtPADataVersion, resetPreferences);
			m_PAProgramVersion = GetString(MtData.mtPAProgramVersion, resetPreferences);
			m_PageNumberScriptName = GetString(MtData.mtPageNumberScriptName, resetPreferences);
			m_ChapterNumberScriptName = GetString(MtData.mtChapterNumberScriptName, resetPreferences);
			m_VerseNumberScriptName = GetString(MtData.mtVerseNumberScriptName, resetPreferences);

			// With the FirstPageHeaders change the enum is read directly with FooterPageNumber as
			// default; without it the older yes/no field mtShowPageNumberFirstPage decides between
			// a footer page number and no headers.
			if (this.BreakingChanges[BreakingChangesEnum.FirstPageHeaders])
			{
				// SHOW PAGE - Footer will enable page numbers on first page. None disables first page headers
				// INSIDE TOP - Page number (defined by two standard page number fields)
				// OUTSIDE TOP - Page number (defined by two standard page number fields)
				// BOTTOM - Page number (defined by two standard page number fields)
				// None - Page numbers will not appear on the first page
				FirstPageHeaders = GetEnum<FirstPageHeadersOptions>(MtData.mtFirstPageHeaders,
					resetPreferences, FirstPageHeadersOptions.FooterPageNumber); // Yes, No, Top, Empty, Footer
			}
			else
			{
				bool showPageNumberArgument = GetBoolean(MtData.mtShowPageNumberFirstPage, resetPreferences, "Yes");
				FirstPageHeaders = showPageNumberArgument ? FirstPageHeadersOptions.FooterPageNumber : FirstPageHeadersOptions.NoHeaders;
				GetEnum<FirstPageHeadersOptions>(MtData.mtFirstPageHeaders, resetPreferences, FirstPageHeaders); // Yes, No, Top, Empty, Footer
			}
			FootnotesOnSeparateLines = GetBoolean(MtData.mtNoteOnNewline, resetPreferences);
			XRefsOnSeparateLines = GetBoolean(MtData.mtXRefOnNewline, resetPreferences);
			NoteRule = GetBoolean(MtData.mtNoteRule, resetPreferences);
			m_NoteFrameGutterWidth = GetDouble(MtData.mtNoteFrameGutterWidth, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas);

			// See GetNoteRenumberingOptions for how older "n" values and unknown names are mapped.
			FNoteRenumberingOptions = GetNoteRenumberingOptions(MtData.mtFNoteRenumberingOptions, resetPreferences, MtData.mtOverrideFNoteCallers);
			EFNoteRenumberingOptions = GetNoteRenumberingOptions(MtData.mtEFNoteRenumberingOptions, resetPreferences, MtData.mtOverrideEFNoteCallers);
			XRefRenumberingOptions = GetNoteRenumberingOptions(MtData.mtXRefRenumberingOptions, resetPreferences, MtData.mtOverrideXRefCallers);
			MergeFNotesAndXRefs = GetBoolean(MtData.mtMergeFNotesAndXRefs, resetPreferences);
			DefaultFontName = GetString(MtData.mtDefaultFontName, resetPreferences);
			DefaultFontStyle = GetString(MtData.mtDefaultFontStyle, resetPreferences);
			m_DefaultFontSize = GetDouble(MtData.mtDefaultFontSize, resetPreferences, MeasuringUnits.MuPoints, MeasuringUnits.MuPicas);
			m_DefaultNoteFontSize = GetDouble(MtData.mtFontSizeNotes, resetPreferences, MeasuringUnits.MuPoints, MeasuringUnits.MuPicas);
			// Must follow the font size reads: CJK jobs get no descender and an ascent equal to
			// the font size; others multiply the font size by the descender and interline factors,
			// so a 10 pt font with factor 0.2 gets a 2 pt descender.
			if (IsCJKJob)
			{
				m_DescenderHeight = 0;
				descenderEms = 0;
				m_AscentHeight = m_DefaultFontSize;
			}
			else
			{
				descenderEms = GetDouble(MtData.mtDescenderPadding, resetPreferences, MeasuringUnits.MuEm, MeasuringUnits.MuEm);
				m_DescenderHeight = descenderEms * m_DefaultFontSize;
				m_AscentHeight = ascenderEms * m_DefaultFontSize;
			}
			// This overload also receives the body leading, so it must run after m_BodyLeading is
			// read.
			headerSpaceBelow = GetDouble(MtData.mtHeaderSpaceBelow, resetPreferences, m_BodyLeading, MeasuringUnits.MuPoints, MeasuringUnits.MuPicas);
			m_HeaderFrameSpaceBelow = headerSpaceBelow;
			m_FooterFrameSpaceAbove = m_HeaderFrameSpaceBelow;
			// The header gap loses the descender padding, converted back from ruler units to
			// picas, and the footer gap becomes header space + body leading - body descender -
			// header leading; in picas, 1 + 1 - 0.167 - 0.9 = 0.933.
			if (this.BreakingChanges[BreakingChangesEnum.BodyFramePlacement])
			{
				m_HeaderFrameSpaceBelow -= UnitUtilities.ConvertUnits(HeaderDescenderPadding, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPicas, 2, m_IdDoc);
				m_FooterFrameSpaceAbove = headerSpaceBelow + m_BodyLeading - m_DefaultFontSize * descenderEms - m_HeaderFontSize * ascenderEms;
			}

			// Letter spacing percentages become em fractions through PercentToEm; word spacing
			// stays in percent.
			SpacingLetterBasic = (GetDouble(MtData.mtSpacingLetterBasic, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent)).PercentToEm();
			SpacingLetterSquash = (GetDouble(MtData.mtSpacingLetterSquash, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent)).PercentToEm();
			SpacingLetterStretch = (GetDouble(MtData.mtSpacingLetterStretch, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent)).PercentToEm();
			SpacingWordBasic = GetDouble(MtData.mtSpacingWordBasic, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent);
			SpacingWordSquash = GetDouble(MtData.mtSpacingWordSquash, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent);
			SpacingWordStretch = GetDouble(MtData.mtSpacingWordStretch, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent);

			SpacingGlyphScaleBasic = GetDouble(MtData.mtSpacingGlyphScaleBasic, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent);
			SpacingGlyphScaleSquash = GetDouble(MtData.mtSpacingGlyphScaleSquash, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent);
			SpacingGlyphScaleStretch = GetDouble(MtData.mtSpacingGlyphScaleStretch, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent);
			// A zero in any glyph scale, as an empty setting produces, resets all three to 100
			// together.
			if (SpacingGlyphScaleStretch == 0 || SpacingGlyphScaleSquash == 0 || SpacingGlyphScaleBasic == 0)
			{
				SpacingGlyphScaleBasic = 100;
				SpacingGlyphScaleSquash = 100;
				SpacingGlyphScaleStretch = 100;
			}


			// Without BookNameChapterSpace the separator is always a figure space; with it the
			// stored text is used, which may be empty.
			if (this.BreakingChanges[BreakingChangesEnum.BookNameChapterSpace])
			{
				HeaderBookChapterSeparator = GetString(MtData.mtRunningHeaderBookNameChapterSeparator, resetPreferences);
				HeaderBookChapterSeparator = ReplaceWordsWithCharacters(HeaderBookChapterSeparator);
			}
			else
			{
				HeaderBookChapterSeparator = "\u2007";
			}

			// Empty values take defaults: "." between chapter and verse, "," for consecutive
			// verses, an em dash for non-consecutive ones. The chapter-verse separator does not
			// pass through ReplaceWordsWithCharacters.
			HeaderChapVerseSeparator = GetString(MtData.mtHeaderChapVerseSeparator, resetPreferences);
			if (HeaderChapVerseSeparator == "")
				HeaderChapVerseSeparator = ".";
			m_HeaderConsecutiveSeparator = GetString(MtData.mtHeaderConsecutiveSeparator, resetPreferences);
			if (m_HeaderConsecutiveSeparator == "")
				m_HeaderConsecutiveSeparator = ",";
			m_HeaderConsecutiveSeparator = ReplaceWordsWithCharacters(m_HeaderConsecutiveSeparator);


			HeaderNonConsecutiveSeparator = GetString(MtData.mtHeaderNonConsecutiveSeparator, resetPreferences);
			if (HeaderNonConsecutiveSeparator == "")
				HeaderNonConsecutiveSeparator = "—";
			HeaderNonConsecutiveSeparator = ReplaceWordsWithCharacters(HeaderNonConsecutiveSeparator);


			HeaderNonConsecutiveSeparatorVerseOnly = GetString(MtData.mtHeaderNonConsecutiveSeparatorVerseOnly, resetPreferences);
			// Copies the already converted separator, so the second replacement pass leaves it
			// unchanged.
			if (HeaderNonConsecutiveSeparatorVerseOnly == "")
				HeaderNonConsecutiveSeparatorVerseOnly = HeaderNonConsecutiveSeparator;
			HeaderNonConsecutiveSeparatorVerseOnly = ReplaceWordsWithCharacters(HeaderNonConsecutiveSeparatorVerseOnly);


			var cjkLayout = GetString(MtData.mtCJKLayout, resetPreferences);
			// Matched in any letter case; any other value, including empty, is logged and throws
			// for CJK jobs, and becomes Horizontal otherwise.
			switch (cjkLayout.ToLowerInvariant())
			{
				case "horizontal":
					CJKLayout = CJKLayoutEnum.Horizontal;
					break;
				case "vertical":
					CJKLayout = CJKLayoutEnum.Vertical;
					break;
				default:
					if (IsCJKJob)
					{
						PtxUtils.ErrorUtils.LogParameters("value", cjkLayout);
						throw new NotSupportedException("Only horizontal and vertical are supported");
					}
					else
					{
						CJKLayout = CJKLayoutEnum.Horizontal;
					}
					break;
			}

			var cjkNoteStyle = GetString(MtData.mtCJKNoteStyle, resetPreferences);
			CJKInlineNotes = cjkNoteStyle.ToLowerInvariant() == "inline";

			// The OR makes every non-CJK job use top headers whatever mtHeaderLocation says.
			TopHeaders = GetString(MtData.mtHeaderLocation, resetPreferences) == "Top";
			TopHeaders |= (IsCJKJob == false);

			Concordance = GetBoolean(MtData.mtConcordance, resetPreferences);
			ConcordanceContinueKeyword = GetBoolean(MtData.mtConcContinueKeyword, resetPreferences);
			ConcordanceContinuationChar = GetString(MtData.mtConcContinuationChar, resetPreferences);
			ConcordanceContinuationCharBefore = (GetString(MtData.mtConcContinuationCharLocation, resetPreferences) == "Before");


			// Study Bible status follows the job type rather than a stored setting.
			this.StudyBible = JobType == JobTypes.CustomLayoutExtended || JobType == JobTypes.CustomLayoutStandard;
			PODCover = GetBoolean(MtData.mtPODCover, resetPreferences);
			PODPages = Convert.ToInt32(GetDouble(MtData.mtPODPages, resetPreferences));

			OMA = GetBoolean(MtData.mtOMA, resetPreferences);
			RTL = GetBoolean(MtData.mtRTL, resetPreferences);
			RequiresIDME = GetBoolean(MtData.mtRequiresIDME, resetPreferences);
			RTLPageBinding = GetString(MtData.mtPageBinding, resetPreferences) == "Right to Left";
			// Right-to-left binding survives only for a vertical layout in a CJK job or when
			// RequiresIDME is set; otherwise it is cleared and "Left to Right" is written back to
			// the ini file and metadata.
			if (RTLPageBinding)
			{
				if (CJKLayout != CJKLayoutEnum.Vertical || IsCJKJob == false)
				{
					if (RequiresIDME != true)
					{
						RTLPageBinding = false;
						SetString(MtData.mtPageBinding, "Left to Right");
					}
				}
			}
			ParagraphJustification = GetString(MtData.mtParaJust, resetPreferences);
			HideCaptions = GetBoolean(MtData.mtHideCaptions, resetPreferences);
			TypesetFNotes = GetBoolean(MtData.mtTypesetFNotes, resetPreferences, "Yes");
			TypesetXRefs = GetBoolean(MtData.mtTypesetXRefs, resetPreferences, "Yes");
			m_DefaultHeader = GetString(MtData.mtDefaultHeader, resetPreferences);

			// A diglot always uses two columns, overriding mtNumberOfColumns; the column width
			// later is computed from this count.
			Diglot = GetBoolean(MtData.mtDiglot, resetPreferences);
			if (Diglot)
			{
				NumberOfColumns = 2;
			}
			DiglotFnFrameAtBottom = GetBoolean(MtData.mtDiglotFnFrameAtBottom, resetPreferences);
			DiglotSecondaryProjectName = GetString(MtData.mtDiglotSecondaryProject, resetPreferences);
			DiglotSecondaryProjectGuid = GetString(MtData.mtDiglotSecondaryProjectGuid, resetPreferences);
			m_DiglotSecondaryProjectColWidth = GetString(MtData.mtDiglotSecondaryProjectColWidth, resetPreferences);
			var value_s = GetString(MtData.mtSecondaryTextOffset, resetPreferences);
			secondaryTextOffset = UnitUtilities.ConvertStringValueToUnits(value_s, MeasuringUnits.MuPicas, m_DefaultFontSize, MeasuringUnits.MuEm);
			value_s = GetString(MtData.mtDiglotAlignmentOptions, resetPreferences);
			// "Align Chapters and Section Breaks" maps to AlignChaptersAndSectionHeads; empty or
			// unknown text becomes AlignChapters with no message.
			switch (value_s)
			{
				case "Align Chapters":
					DiglotAlignmentOption = DiglotAlignmentOptions.AlignChapters;
					break;
				case "Align Chapters and Verse Paragraphs":
					DiglotAlignmentOption = DiglotAlignmentOptions.AlignChaptersAndVerseParagraphs;
					break;
				case "Align Chapters and Section Breaks":
					DiglotAlignmentOption = DiglotAlignmentOptions.AlignChaptersAndSectionHeads;
					break;
				case "Align Top of Columns":
					DiglotAlignmentOption = DiglotAlignmentOptions.AlignTopOfColumnsOnly;
					break;
				case "None":
					DiglotAlignmentOption = DiglotAlignmentOptions.None;
					break;
				default:
					DiglotAlignmentOption = DiglotAlignmentOptions.AlignChapters;
					break;
			}
			// With RespectMoreVersification the stored value applies to every alignment except top
			// of columns; without it, only to chapter and verse paragraph alignment. In all other
			// cases it is forced false.
			if (this.BreakingChanges[BreakingChangesEnum.RespectMoreVersification])
			{
				if (DiglotAlignmentOption != DiglotAlignmentOptions.AlignTopOfColumnsOnly)
					DiglotRespectVersification = GetBoolean(MtData.mtDiglotRespectVersification, resetPreferences);
				else
					DiglotRespectVersification = false; // Checkbox disabled only should be available when it makes sense.
			}
			else
			{
				if (DiglotAlignmentOption == DiglotAlignmentOptions.AlignChaptersAndVerseParagraphs)
					DiglotRespectVersification = GetBoolean(MtData.mtDiglotRespectVersification, resetPreferences);
				else
					DiglotRespectVersification = false; // Checkbox disabled only should be available when it makes sense.
			}
			DiglotMaintainRegistration = GetBoolean(MtData.mtDiglotMaintainRegistration, resetPreferences);


			value_s = GetString(MtData.mtDiglotRunningHeaderSource, resetPreferences);
			// Empty leaves the property as it was; an unknown value shows a message box naming the
			// field and falls back to PrimaryText.
			switch (value_s)
			{
				case "Primary Text":
					DiglotRunningHeaderSource = DiglotRunningHeaderSources.PrimaryText;
					break;
				case "Secondary Text":
					DiglotRunningHeaderSource = DiglotRunningHeaderSources.SecondaryText;
					break;
				case "Text In Page Outside Column":
					DiglotRunningHeaderSource = DiglotRunningHeaderSources.TextInPageOutsideColumn;
					break;
				case "":
					// Don't complain about a blank value, just assumed it's some earlier version.
					break;
				default:
					InvalidPreference(MtData.mtDiglotRunningHeaderSource, value_s, "Primary Text");
					DiglotRunningHeaderSource = DiglotRunningHeaderSources.PrimaryText;
					break;
			}

			value_s = GetString(MtData.mtDiglotColumnLayout, resetPreferences);
			// Text matching neither label leaves the layout unchanged, with no message.
			switch (value_s)
			{
				case "Primary Text in left column":
					DiglotColumnLayout = DiglotColumnLayouts.PrimaryTextInLeftColumn;
					break;
				case "Primary Text in outside column":
					DiglotColumnLayout = DiglotColumnLayouts.PrimaryTextInOutsideColumn;
					break;
			}

			value_s = GetString(MtData.mtDiglotPgNumSource, resetPreferences);
			switch (value_s)
			{
				case "Primary Text":
					DiglotPgNumSource = DiglotRunningHeaderSources.PrimaryText;
					break;
				case "Secondary Text":
					DiglotPgNumSource = DiglotRunningHeaderSources.SecondaryText;
					break;
				case "":
					// Don't complain about a blank value, just assumed it's some earlier version.
					break;
				default:
					InvalidPreference(MtData.mtDiglotPgNumSource, value_s, "Primary Text");
					DiglotPgNumSource = DiglotRunningHeaderSources.PrimaryText;
					break;
			}

			value_s = GetString(MtData.mtNoteFrameStyle, resetPreferences);
			// "none" and empty both mean one page-wide column; other unmatched labels leave
			// NoteFrameStyle unchanged.
			if (value_s == "none" || value_s == "")
				value_s = "1 Column - Page Wide";
			switch (value_s)
			{
				case "1 Column - Page Wide":
					NoteFrameStyle = NoteFrameStylesEnum.Nf1ColPageWide;
					break;
				case "2 Columns - Page Wide":
					NoteFrameStyle = NoteFrameStylesEnum.Nf2ColPageWide;
					break;
				case "1 Column - Left":
					NoteFrameStyle = NoteFrameStylesEnum.NfLeftCol;
					break;
				case "1 Column - Right":
					NoteFrameStyle = NoteFrameStylesEnum.NfRightCol;
					break;
				case "1 Column - Inside":
					NoteFrameStyle = NoteFrameStylesEnum.NfInsideCol;
					break;
				case "1 Column - Outside":
					NoteFrameStyle = NoteFrameStylesEnum.NfOutsideCol;
					break;
			}
			NoteGutterRule = GetBoolean(MtData.mtNoteGutterRule, resetPreferences);
			SpaceBetweenFNoteAndXRef = GetBoolean(MtData.mtSpaceBetweenFNoteAndXRef, resetPreferences);
			// Read in millimetres and stored in picas, then added to the inset PAUtilities
			// computes from the page geometry, header sizes, footer flag and BodyFramePlacement.
			noteFrameBottomOffset = UnitUtilities.ConvertStringValueToUnits(GetString(MtData.mtNoteFrameBottomOffset, resetPreferences),
											MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas);
			m_NoteFrameBottomInsetSpacing = noteFrameBottomOffset +
					PAUtilities.CalculateNoteFrameBottomInsetSpacing(
						m_PageHeight,
						m_TopMargin,
						m_BottomMargin,
						m_HeaderLeading,
						m_HeaderFontSize,
						m_DefaultFontSize,
						m_DescenderHeight,
						headerSpaceBelow,
						HasFooter,
						m_BodyLeading,
						MeasuringUnits.MuPicas,
						this.BreakingChanges[BreakingChangesEnum.BodyFramePlacement]);
			// Column width after margins and gutters, in picas: page 36, margins 3 and 4, gutter 1
			// and two columns give (36 - 3 - 4 - 1) / 2 = 14.
			m_DefaultColWidth = (m_PageWidth - m_InsideMargin - m_OutsideMargin - m_ColumnGutter * (NumberOfColumns - 1)) / NumberOfColumns;


			ChapterNumber = GetString(MtData.mtChapterNumber, resetPreferences); // "1"
			PsalmsChapterNumber = GetString(MtData.mtPsalmsChapterNumber, resetPreferences); // "120"


			// The stored InDesign version string passes through
			// MigrationUtilities.MigrateIDVersion before it is kept.
			m_IDVersion = MigrationUtilities.MigrateIDVersion(
				GetString(MtData.mtIDVersion, resetPreferences));

			// Both branches read the same two offsets relative to the default font size, through
			// different ConvertStringValueToUnits overloads with the units in different positions.
			if (this.BreakingChanges[BreakingChangesEnum.GutterRuleOffsets])
			{
				var temp = GetString(MtData.mtColumnGutterRuleTopOffset, resetPreferences);
				m_ColumnGutterRuleTopOffset = UnitUtilities.ConvertStringValueToUnits(temp,
					MeasuringUnits.MuPicas, m_DefaultFontSize, MeasuringUnits.MuEm);

				temp = GetString(MtData.mtColumnGutterRuleBottomOffset, resetPreferences);
				m_ColumnGutterRuleBottomOffset = UnitUtilities.ConvertStringValueToUnits(temp,
					MeasuringUnits.MuPicas, m_DefaultFontSize, MeasuringUnits.MuEm);
			}
			else
			{ // Actually having "false" here keeps backwards compatibility. (Existing books on older PA versions always had "true" here)
				var temp = GetString(MtData.mtColumnGutterRuleTopOffset, resetPreferences);
				m_ColumnGutterRuleTopOffset = UnitUtilities.ConvertStringValueToUnits(temp, MeasuringUnits.MuEm,
					m_DefaultFontSize, MeasuringUnits.MuPicas, MeasuringUnits.MuPicas);

				temp = GetString(MtData.mtColumnGutterRuleBottomOffset, resetPreferences);
				m_ColumnGutterRuleBottomOffset = UnitUtilities.ConvertStringValueToUnits(temp, MeasuringUnits.MuEm,
					m_DefaultFontSize, MeasuringUnits.MuPicas, MeasuringUnits.MuPicas);
			}

			if (Concordance)
			{
				// String.Contains is true when BookId occurs inside "CNC.NDX", so both CNC and NDX
				// qualify.
				if ("CNC.NDX".Contains(BookId))
				{
					// PA for PTX uses a separate setting for concordance number of columns
					var concColumns = GetDouble(MtData.mtNumberOfColumns, resetPreferences);
					if (concColumns > 0)
					{
						// The count comes straight from the ini key ppConcNumberOfColumns,
						// defaulting to the current count; it is written back as mtNumberOfColumns
						// and the column width is recomputed from it.
						NumberOfColumns = Convert.ToInt32(IniFile.Read("Settings", "ppConcNumberOfColumns",
							NumberOfColumns.ToString()));
						SetString(MtData.mtNumberOfColumns, NumberOfColumns.ToString());
						m_DefaultColWidth = (m_PageWidth - m_InsideMargin - m_OutsideMargin - m_ColumnGutter * (NumberOfColumns - 1)) / NumberOfColumns;
					}
				}
			}
			DefaultComposer = GetString(MtData.mtDefaultComposer, resetPreferences);
			HarfBuzz = GetBoolean(MtData.mtHarfBuzz, resetPreferences);

			// Passes false, so a reset never replaces book names already in the metadata; they
			// come from the ini only when the metadata field is empty.
			value_s = GetString(MtData.mtBookNameInfos, false);
			m_DocBookNameInfos = new DocBookNameData(value_s);

			m_SingleChapterBookHideChapterNumber = GetBoolean(MtData.mtSingleChapterBookHideChapterNum, resetPreferences);

			m_ShowFigReference = GetBoolean(MtData.mtShowFigReference, resetPreferences, "No");

			MarginalAnchoredVerses = GetBoolean(MtData.mtMarginalVerses, resetPreferences);
			MarginalVersesLocation = GetString(MtData.mtMarginalVersesLocation, resetPreferences);
			// Reduces free text to one keyword by substring, tested in the order outside, inside,
			// left, right, so "Left outside" becomes "outside"; text with none of them is kept.
			if (MarginalVersesLocation.ToLowerInvariant().Contains("outside"))
			{
				MarginalVersesLocation = "outside";
			}
			else if (MarginalVersesLocation.ToLowerInvariant().Contains("inside"))
			{
				MarginalVersesLocation = "inside";
			}
			else if (MarginalVersesLocation.ToLowerInvariant().Contains("left"))
			{
				MarginalVersesLocation = "left";
			}
			else if (MarginalVersesLocation.ToLowerInvariant().Contains("right"))
			{
				MarginalVersesLocation = "right";
			}

			MarginalVersesAnchoredInsetSpacing = GetString(MtData.mtMarginalVersesOffset, resetPreferences);
			MarginalVersesHideInBody = GetBoolean(MtData.mtMarginalVersesHideInBody, resetPreferences);
			MarginalVersesTextMarker = GetString(MtData.mtMarginalVersesTextMarker, resetPreferences);
			MarginalVersesToShow = GetString(MtData.mtMarginalVersesToShow, resetPreferences);
			// Same reduction, testing "all" before "middle".
			if (MarginalVersesToShow.ToLowerInvariant().Contains("all"))
			{
				MarginalVersesToShow = "all";
			}
			else if (MarginalVersesToShow.ToLowerInvariant().Contains("middle"))
			{
				MarginalVersesToShow = "middle";
			}
			MarginalVersesPoetryMarkers = GetString(MtData.mtMarginalVersesPoetryMarkers, resetPreferences);
			if (MarginalVersesPoetryMarkers.ToLowerInvariant().Contains("all"))
			{
				MarginalVersesPoetryMarkers = "all";
			}
			else if (MarginalVersesPoetryMarkers.ToLowerInvariant().Contains("middle"))
			{
				MarginalVersesPoetryMarkers = "middle";
			}

			value_s = GetString(MtData.mtImageToCaptionSpace, resetPreferences);
			// Empty stores -1 so ImageToCaptionSpace falls back to the ascent height; otherwise
			// the value is read in points and stored in picas.
			if (value_s == "")
			{
				m_ImageToCaptionSpaceInPicas = -1;
			}
			else
			{
				m_ImageToCaptionSpaceInPicas = UnitUtilities.ConvertStringValueToUnits(value_s, MeasuringUnits.MuPoints, MeasuringUnits.MuPicas);
			}

			HideFNoteCallee = GetBoolean(MtData.mtHideFNoteCallee, resetPreferences);
			HideEFNoteCallee = GetBoolean(MtData.mtHideEFNoteCallee, resetPreferences);
			HideXRefCallee = GetBoolean(MtData.mtHideXRefCallee, resetPreferences);
			FNoteCallerSequence = GetString(MtData.mtFNoteCallerSequence, resetPreferences);
			EFNoteCallerSequence = GetString(MtData.mtEFNoteCallerSequence, resetPreferences);
			XRefCallerSequence = GetString(MtData.mtXRefCallerSequence, resetPreferences);
			XRefUseFNoteSequence = GetBoolean(MtData.mtXRefUseFNoteSequence, resetPreferences);

			ProjectName = GetString(MtData.mtProjectName, resetPreferences);
			ProjectGuid = GetString(MtData.mtProjectGuid, resetPreferences);

			// Without a stored GUID a new one is made for this object; it is not written back
			// here.
			if (string.IsNullOrEmpty(GetString(MtData.mtGuid, resetPreferences)))
				DocumentGuid = HexId.CreateNew();
			else
				DocumentGuid = HexId.FromStr(GetString(MtData.mtGuid, resetPreferences));
		}

		/// <summary>
		/// Shows a localised error message box; the caller then assigns its own fallback value.
		/// </summary>
		static void InvalidPreference(MtData mtData, string value, string defaultValue)
		{
			var message = String.Format(Localizer.Str("The metadata field, {0}, has an invalid value \"{1}\". \"{2}\" will be used instead."),
				mtData, value, defaultValue);
			UI.TestableMessageBox(string.Format("The metadata field, {0}, has an invalid value \"{1}\". \"{2}\" will be used instead.",
				mtData, value, defaultValue), message, "Metadata Error",
				MessageBoxButtons.OK, MessageBoxIcon.Error);
		}

		/// <summary>
		/// Parses by exact, case-sensitive comparison with each enum name, returning defaultValue
		/// when none match. Secondary preferences parse the ini value directly. Otherwise a reset
		/// stores the parsed ini value in metadata, an empty metadata field is seeded from the ini
		/// or, if that is empty too, from the default, and the metadata text is parsed.
		/// </summary>
		private T GetEnum<T>(MtData datatype, bool resetPreferences, T defaultValue)
		{
			T SafeParse(string s)
			{
				foreach (T value in Enum.GetValues(typeof(T)).Cast<T>())
				{
					if (s == value.ToString())
						return value;
				}
				return defaultValue;
			}

			if (IsSecondaryProjectPrefs)
				return SafeParse(GetValueFromFile(datatype));
			if (resetPreferences)
			{
				T result = SafeParse(GetValueFromFile(datatype));
				// Stores the parsed name, so an unknown ini value becomes the default's name in
				// metadata.
				SetMetaData(datatype, result.ToString());
			}


			if (metadata[datatype] == "")
			{
				if (GetValueFromFile(datatype) == "")
				{
					SetMetaData(datatype, defaultValue.ToString());
				}
				else
					SetMetaData(datatype, GetValueFromFile(datatype));
			}
			return SafeParse(metadata[datatype]);
		}

		/// <summary>
		/// Only "yes" or "true", in any letter case, count as true; everything else is false.
		/// Secondary preferences test the ini value, or defaultValue when it is empty.
		/// </summary>
		private bool GetBoolean(MtData datatype, bool resetPreferences, string defaultValue = "No")
		{
			if (IsSecondaryProjectPrefs)
			{
				var valueString = GetValueFromFile(datatype);
				if (valueString.Length == 0)
					valueString = defaultValue;
				return (valueString.ToLowerInvariant() == "yes" || valueString.ToLowerInvariant() == "true");
			}
			if (resetPreferences)
			{
				var fileString = GetValueFromFile(datatype);
				if (fileString.Length == 0)
					fileString = defaultValue;
				// On reset the ini value, or defaultValue if empty, replaces the metadata as
				// written, without lowercasing; the final test lowercases anyway.
				SetMetaData(datatype, fileString);
			}

			if (metadata[datatype] == "")
			{
				if (GetValueFromFile(datatype) == "")
				{
					SetMetaData(datatype, defaultValue.ToLowerInvariant());
				}
				else
					SetMetaData(datatype, GetValueFromFile(datatype).ToLowerInvariant());
			}
			return (metadata[datatype].ToLowerInvariant() == "yes" || metadata[datatype].ToLowerInvariant() == "true");
		}
		/// <summary>
		/// Maybe this should be done globally instead of just importing.
		/// </summary>
		private double GetDouble(MtData datatype, bool resetPreferences, MeasuringUnits defaultMeasureSys = MeasuringUnits.MuNone, MeasuringUnits returnMeasureSys = MeasuringUnits.MuNone)
		{
			// Reads the text like GetString, trims it and treats empty as "0", then converts from
			// the default unit to the requested one. On ArgumentException it logs, tries to
			// restore the field from the backed-up original metadata, and throws
			// InvalidPADataException saying whether a replacement was made, so a retry reads the
			// restored value.
			string valueString;
			if (IsSecondaryProjectPrefs)
				valueString = GetValueFromFile(datatype).Trim();
			else
			{
				if (resetPreferences)
					SetMetaData(datatype, GetValueFromFile(datatype));

				if (metadata[datatype] == "")
					SetMetaData(datatype, GetValueFromFile(datatype));

				valueString = metadata[datatype].Trim();
			}
			if (valueString == "")
				valueString = "0";
			try
			{
				return UnitUtilities.ConvertStringValueToUnits(valueString, defaultMeasureSys, returnMeasureSys);
			}
			catch (ArgumentException ae)
			{
				PtxUtils.ErrorUtils.LogException(ae);
				var targetMessage = string.Format("The metadata field \"{0}\" has an invalid value: \"{1}\".", datatype, metadata[datatype]);
				var message = string.Format(Localizer.Str("The metadata field \"{0}\" has an invalid value: \"{1}\"."), datatype, metadata[datatype]);
				var fix = AttemptMetadataFix(datatype);
				if (fix != null)
				{
					targetMessage += " " + string.Format("Publishing Assistant is replacing its value with \"{0}\". Try again.", fix);
					message += " " + string.Format(Localizer.Str("Publishing Assistant is replacing its value with \"{0}\". Try again."), fix);
				}
				throw new InvalidPADataException(targetMessage, message);
			}
		}

		private string AttemptMetadataFix(MtData datatype)
		{
			// Writes the backed-up original value into the current metadata and returns it;
			// returns null when this object has no metadata or the value already matches the
			// backup.
			if (hasMetadata)
			{
				var origMD = DocumentMetadata.OriginalMetadata(m_IdDoc);
				var newValue = origMD[datatype];
				if (metadata[datatype] != newValue)
				{
					metadata[datatype] = newValue;
					return newValue;
				}
			}
			return null;
		}
		// This version is for values specified in Points, but there are only a couple of those.
		private double GetDouble(MtData datatype, bool resetPreferences, double maxValue, MeasuringUnits defaultMeasureSys, MeasuringUnits returnMeasureSys)
		{
			// Same reading steps as the other overload but with no catch, so a conversion
			// exception reaches the caller; maxValue is passed between the result and default
			// units.
			string valueString;
			if (IsSecondaryProjectPrefs)
				valueString = GetValueFromFile(datatype).Trim();
			else
			{
				if (resetPreferences)
					SetMetaData(datatype, GetValueFromFile(datatype));

				if (metadata[datatype] == "")
					SetMetaData(datatype, GetValueFromFile(datatype));

				valueString = metadata[datatype].Trim();
			}
			if (valueString == "")
				valueString = "0";

			return UnitUtilities.ConvertStringValueToUnits(valueString, returnMeasureSys, maxValue, defaultMeasureSys);
		}

		private string GetString(MtData datatype, bool resetPreferences)
		{
			// Secondary preferences read only the ini. Otherwise metadata wins: a reset copies the
			// ini over it, an empty field is seeded from the ini, and a value over 500 characters
			// is read from the ini instead, because SetString stores only value.Left(501) in
			// metadata while the ini holds the whole text.
			if (IsSecondaryProjectPrefs)
				return GetValueFromFile(datatype);
			else
			{
				if (resetPreferences)
					SetMetaData(datatype, GetValueFromFile(datatype));

				if (metadata[datatype] == "")
					SetMetaData(datatype, GetValueFromFile(datatype));

				if (metadata[datatype].Length > 500)
					return GetValueFromFile(datatype);

				return metadata[datatype];
			}
		}

		private NoteRenumberingOptions GetNoteRenumberingOptions(MtData datatype, bool resetPreferences, MtData overrideData)
		{
			// Without OverrideCallers, an ini value starting with "n" in any case means Original;
			// this looks at the ini, not metadata. Otherwise the stored text is matched against
			// enum names from Book through SequencePerBook; no match gives Original without
			// OverrideCallers and Book with it.
			if (!this.BreakingChanges[BreakingChangesEnum.OverrideCallers] &&
				GetValueFromFile(datatype).StartsWith("n", StringComparison.InvariantCultureIgnoreCase))
				return NoteRenumberingOptions.Original;

			var result = GetString(datatype, resetPreferences);
			for (var mode = NoteRenumberingOptions.Book; mode <= NoteRenumberingOptions.SequencePerBook; mode++)
			{
				if (result == mode.ToString())
					return mode;
			}
			if (!this.BreakingChanges[BreakingChangesEnum.OverrideCallers])
				return NoteRenumberingOptions.Original;
			return NoteRenumberingOptions.Book;
		}

		private void SetBoolean(MtData datatype, bool value)
		{
			SetString(datatype, value ? "Yes" : "No");
		}

		private void SetString(MtData datatype, string value)
		{
			// The ini gets the full value and is saved at once; metadata gets value.Left(501),
			// which GetString recognises by its length.
			SetValueInFile(datatype, value);
			SetMetaData(datatype, value.Left(501));
		}

		/// <summary>
		/// This method exists only so we can override this behaviour in the unit testing project,
		/// which is crucial for migration testing.
		/// </summary>
		protected virtual void SetMetaData(MtData datatype, string data)
		{
			// Secondary diglot preferences skip this, so their Set calls reach only the ini file.
			if (hasMetadata)
				metadata[datatype] = data;
		}

		private string GetValueFromFile(MtData datatype)
		{
			var value = "";
			if (IniFile != null)
				value = IniFile.Read("Settings", PAUtilities.ParameterName(datatype), "");
			if (value.Contains('<'))
				value = value.ReplaceAngleBracketCharacters();
			return value;
		}

		private void SetValueInFile(MtData datatype, string value)
		{
			// Saves the whole ini after every write, so each persisting setter touches the disk.
			if (IniFile != null)
			{
				IniFile.Write("Settings", PAUtilities.ParameterName(datatype), value);
				IniFile.Save();
			}
		}

		public DocBookNameData BookNameInfos
		{
			get { return m_DocBookNameInfos; }
			set { m_DocBookNameInfos = value; SetString(MtData.mtBookNameInfos, value.PackForDocBookNamesMetaData()); }
		}
		public string DefaultHeader
		{
			get { return m_DefaultHeader; }
			set { m_DefaultHeader = value; SetString(MtData.mtDefaultHeader, value); }
		}
		public DocBookNameInfo BookNameInfo(string code)
		{
			// Returns null when no book names are loaded rather than querying an empty collection.
			if (m_DocBookNameInfos.Count > 0)
				return m_DocBookNameInfos.BookNameInfo(code);
			return null;
		}
		public bool SingleChapterBookHideChapterNum
		{
			get { return m_SingleChapterBookHideChapterNumber; }
			set { m_SingleChapterBookHideChapterNumber = value; SetBoolean(MtData.mtSingleChapterBookHideChapterNum, value); }
		}

		public string PADataVersion
		{
			get { return m_PADataVersion; }
			set { m_PADataVersion = value; SetString(MtData.mtPADataVersion, value); }
		}

		public string PAProgramVersion
		{
			get { return m_PAProgramVersion; }
			set { m_PAProgramVersion = value; SetString(MtData.mtPAProgramVersion, value); }
		}
		public string RequiredIDVersion
		{
			get { return m_IDVersion; }
			set { m_IDVersion = value; SetString(MtData.mtIDVersion, value); }
		}

		public string HeaderConsecutiveSeparator
		{
			get
			{
				return m_HeaderConsecutiveSeparator;
			}
			set
			{
				m_HeaderConsecutiveSeparator = value; SetString(MtData.mtHeaderConsecutiveSeparator, value);
			}
		}

		/// <summary>
		/// These separators are plain auto-properties: setting them changes only this object and
		/// writes nothing to the ini or metadata, unlike HeaderConsecutiveSeparator.
		/// </summary>
		public string HeaderNonConsecutiveSeparator
		{ get; set; }

		public string HeaderNonConsecutiveSeparatorVerseOnly
		{ get; set; }

		public string HeaderChapVerseSeparator
		{ get; set; }

		public string HeaderBookChapterSeparator
		{ get; set; }

		public string PageNumberScriptName
		{
			get { return m_PageNumberScriptName; }
			set { m_PageNumberScriptName = value; SetString(MtData.mtPageNumberScriptName, value); }
		}
		public string ChapterNumberScriptName
		{
			get { return m_ChapterNumberScriptName; }
			set { m_ChapterNumberScriptName = value; SetString(MtData.mtChapterNumberScriptName, value); }
		}
		public string VerseNumberScriptName
		{
			get { return m_VerseNumberScriptName; }
			set { m_VerseNumberScriptName = value; SetString(MtData.mtVerseNumberScriptName, value); }
		}

		/// <summary>
		/// Header and footer setters store the options' GetINICodes text, which loading later turns
		/// back into options through the HeaderContentsOptions constructor.
		/// </summary>
		public HeaderContentsOptions HeaderOutsideLP
		{
			get { return m_HeaderOutsideLP; }
			set { m_HeaderOutsideLP = value; SetString(MtData.mtHeaderOutsideLP, value.GetINICodes()); }
		}
		public HeaderContentsOptions HeaderCenterLP
		{
			get { return m_HeaderCenterLP; }
			set { m_HeaderCenterLP = value; SetString(MtData.mtHeaderCenterLP, value.GetINICodes()); }
		}
		public HeaderContentsOptions HeaderInsideLP
		{
			get { return m_HeaderInsideLP; }
			set { m_HeaderInsideLP = value; SetString(MtData.mtHeaderInsideLP, value.GetINICodes()); }
		}
		public HeaderContentsOptions HeaderOutsideRP
		{
			get { return m_HeaderOutsideRP; }
			set { m_HeaderOutsideRP = value; SetString(MtData.mtHeaderOutsideRP, value.GetINICodes()); }
		}
		public HeaderContentsOptions HeaderCenterRP
		{
			get { return m_HeaderCenterRP; }
			set { m_HeaderCenterRP = value; SetString(MtData.mtHeaderCenterRP, value.GetINICodes()); }
		}
		public HeaderContentsOptions HeaderInsideRP
		{
			get { return m_HeaderInsideRP; }
			set { m_HeaderInsideRP = value; SetString(MtData.mtHeaderInsideRP, value.GetINICodes()); }
		}
		public HeaderContentsOptions FooterOutside
		{
			get { return m_FooterOutside; }
			set { m_FooterOutside = value; SetString(MtData.mtFooterOutside, value.GetINICodes()); }
		}
		public HeaderContentsOptions FooterCenter
		{
			get { return m_FooterCenter; }
			set { m_FooterCenter = value; SetString(MtData.mtFooterCenter, value.GetINICodes()); }
		}
		public HeaderContentsOptions FooterInside
		{
			get { return m_FooterInside; }
			set { m_FooterInside = value; SetString(MtData.mtFooterInside, value.GetINICodes()); }
		}
		public HeaderContentsEnum HeaderReferenceHandling
		{
			get { return m_HeaderReferenceHandling; }
			set { m_HeaderReferenceHandling = value; SetString(MtData.mtHeaderReferenceHandling, value.ToString()); }
		}

		public bool RunningHeaderUseSecondarySource(bool isLeft)
		{
			return UseSecondarySource(DiglotRunningHeaderSource, isLeft);
		}

		public bool PgNumUseSecondarySource(bool isLeft)
		{
			return UseSecondarySource(DiglotPgNumSource, isLeft);
		}

		private bool UseSecondarySource(DiglotRunningHeaderSources source, bool isLeft)
		{
			// SecondaryText always uses the secondary source and PrimaryText never does. For
			// TextInPageOutsideColumn, a layout with primary text in the outside column gives
			// false; any other layout gives true only when isLeft is false, so the left-column
			// layout with isLeft false gives true.
			if (source == DiglotRunningHeaderSources.SecondaryText)
				return true;
			if (source == DiglotRunningHeaderSources.PrimaryText)
				return false;
			if (DiglotColumnLayout == DiglotColumnLayouts.PrimaryTextInOutsideColumn)
				return false;
			return (isLeft == false);
		}

		public bool BreakingChangeValue(BreakingChangesEnum breakingChange)
		{
			return this.BreakingChanges[breakingChange];
		}

		public void BackupOriginalMetadata()
		{
			BackupOriginalMetadata(m_IdDoc);
		}

		public Dictionary<string, string> GetSavedPreferences()
		{
			// Maps each MtData field's parameter name to its current ini value, ignoring metadata,
			// then adds each breaking-change flag through BreakingChanges.SetValue.
			var preferences = new Dictionary<string, string>();
			foreach (MtData value in Enum.GetValues(typeof(MtData)))
				preferences[PAUtilities.ParameterName(value)] = GetValueFromFile(value);
			// Breaking Changes are stored separately from the rest.
			foreach (var breakingChange in BreakingChanges.Keys)
				BreakingChanges.SetValue(preferences, breakingChange, this.BreakingChangeValue(breakingChange));
			return preferences;
		}

		public string GetCallerSequence(string noteType)
		{
			// We could convert "f" and "x" to enum values if they would not be
			// mistaken for hex strings.
			if (noteType == "f") // SFConstants.NoteTypeFootnote
				return FNoteCallerSequence;
			else if (noteType == "x") // SFConstants.NoteTypeCrossRef
				return XRefCallerSequence;
			else if (noteType == "ef") // SFConstants.NoteTypeExtendedFootnote
				return EFNoteCallerSequence;
			// No default:
			throw new NotSupportedException("Only f and x are supported. Not " + noteType);
		}


		#region STATIC Metadata backup routines
		public static void BackupOriginalMetadata(InDesign.Document doc)
		{
			// The marker is slot 1 (mtNumberOfColumns), as in the VB ClsDocPreferences.BackupOriginalMetadata.
			DocumentMetadata originalMD = DocumentMetadata.OriginalMetadata(doc);
			DocumentMetadata md = DocumentMetadata.Metadata(doc);
			if (originalMD[(int)MtData.mtNumberOfColumns] != "")
				return;
			for (int i = ((int)MtData.mtNumberOfColumns + 1); i <= DocumentMetadata.PropertyNames().Length; i++)
				originalMD[i] = md[i];
			string PAVersion = md[(int)MtData.mtNumberOfColumns];
			if (PAVersion == "")
				PAVersion = "1";
			originalMD[(int)MtData.mtNumberOfColumns] = PAVersion;
		}



		/// <summary>
		/// Chosen in GetDocumentPreferences from text labels; empty or unknown labels give
		/// AlignChapters.
		/// </summary>
		public enum DiglotAlignmentOptions
		{
			AlignChapters,
			AlignChaptersAndVerseParagraphs,
			AlignChaptersAndSectionHeads,
			AlignTopOfColumnsOnly,
			None
		}

		#endregion
	}
}
