' Loads one InDesign document's layout, running-header, note, diglot, spacing and marginal-verse
' preferences from two stores and writes changes back to both. The two stores are the document's
' metadata and a per-document settings ini file. Init finds and loads the ini, then
' GetDocumentPreferences fills every field through GetString, GetDouble and GetBoolean. Those
' helpers prefer the metadata value and refill a blank (or, on reset, every) metadata entry from
' the ini, falling back to the Paratext project settings for older jobs. Lengths are held in picas
' and converted to the document's ruler units on each read, while setters go through SetString,
' which saves the ini at once and stores a copy in the metadata. A diglot lazily builds a second
' instance for its secondary project that reads only its own ini and never writes metadata.
Option Strict Off

#Region "Includes"
Imports PublishingAssistant.MyExtensions
Imports System.Drawing
Imports InDesign
Imports PublishingAssistant.Utilities
Imports PublishingAssistant.JobSpecs
#End Region
Namespace PublishingAssistant
''' <summary>
''' One instance holds the preferences of one document. For a diglot it also owns a second instance
''' for the secondary project, reached through SecondaryDocPrefs.
''' </summary>
Public Class ClsDocPreferences
    Implements Interfaces.IDocPreferences
    Implements Interfaces.IDocumentHeaderPreferences
    Implements IDocumentNotePreferences
    ''' <summary>
    ''' Read from the ini key ppFontName. DescenderHeight and AscentHeight build a
    ''' System.Drawing.FontFamily from this name and fall back to fixed fractions of the font size
    ''' when it names no installed font.
    ''' </summary>
    Public Property DefaultFontName As String
    ''' <summary>
    ''' Divisor of the default column width. For a concordance book it may be replaced by the ini's
    ''' concordance column count once the general value has been read.
    ''' </summary>
    Public Property NumberOfColumns As Integer
    Public ColumnGutterRule As Boolean
    Public Property VerticalJustify As Boolean
    ''' <summary>
    ''' True only when the stored text is "yes" in any letter case; "true" gives False here, unlike
    ''' the GetBoolean fields.
    ''' </summary>
    Public Property HeaderIncludeVerseNumber As Boolean
    Public Property HeaderPageNumberLocation As String
    Public Property HeaderReferenceLocation As String
    Public Property HeaderUserDefinedStyle As String
    ''' <summary>
    ''' Read with a default of "yes", so a blank ini and metadata entry means the first page shows
    ''' its number; see NeedSpecialFirstPageFooterPageNumbers.
    ''' </summary>
    Public ShowPageNumberFirstPage As Boolean
    Public Property FootnotesOnSeparateLines As Boolean Implements IDocumentNotePreferences.FootnotesOnSeparateLines
    Public Property NoteRule As Boolean Implements IDocumentNotePreferences.NoteRule
    Public Property NoteFrameStyle As NoteFrameStylesEnum Implements IDocumentNotePreferences.NoteFrameStyle
    Public NoteGutterRule As Boolean
    Public Property SpaceBetweenFtAndXt As Boolean Implements IDocumentNotePreferences.SpaceBetweenFNoteAndXRef
    ''' <summary>
    ''' The three renumbering fields are parsed by putting "0" in front of the stored text, so a
    ''' blank entry becomes "0". Example: "3" becomes "03", which is 3. Text that is not a number is
    ''' logged and gives 0.
    ''' </summary>
    Public FnoteRenumberingOptions As NoteRenumberingOptions
    Public EFnoteRenumberingOptions As NoteRenumberingOptions
    Public XrefRenumberingOptions As NoteRenumberingOptions
    Public Property MergeFnotesAndXrefs As Boolean Implements IDocumentNotePreferences.MergeFNotesAndXRefs
    Public Property Diglot As Boolean
    ''' <summary>
    ''' Set only by InitBase. When true, every Get helper reads the ini alone and skips the document
    ''' metadata.
    ''' </summary>
    Private isSecondaryProjectPrefs As Boolean
    ''' <summary>
    ''' The opposite of isSecondaryProjectPrefs once InitBase has run. SetMetaData writes only while
    ''' this is true, so a secondary instance never changes the document metadata.
    ''' </summary>
    Private hasMetadata As Boolean = False
    Public DiglotSecondaryProjectName As String
    Public DiglotSecondaryProjectGuid As String
    Public DiglotFnFrameAtBottom As Boolean
    ''' <summary>
    ''' Unknown or blank stored text maps to AlignChapters, the same as "Align Chapters".
    ''' </summary>
    Public DiglotAlignmentOption As DiglotAlignmentOptions
    Public Property DiglotRunningHeaderSource As DiglotRunningHeaderSources
    Public Property DiglotPgNumSource As DiglotRunningHeaderSources
    Public Property DiglotColumnLayout As DiglotColumnLayouts
    ''' <summary>
    ''' Read from the ini or metadata only when the alignment is by chapters and verse paragraphs;
    ''' for every other alignment it is forced to False.
    ''' </summary>
    Public DiglotRespectVersification As Boolean
    Public Concordance As Boolean
    Public ConcordanceContinueKeyword As Boolean
    Public ConcordanceContinuationChar As String
    Public ConcordanceContinuationCharBefore As Boolean
    Public TypesetFNotes As Boolean
    Public TypesetXRefs As Boolean
    Public DefaultComposer As String
    ''' <summary>
    ''' Besides the layout itself, this decides whether a right-to-left page binding is kept. Only
    ''' Vertical keeps it, unless IDME is required.
    ''' </summary>
    Public Property CJKLayout As CJKLayoutEnum
    Public CJKInlineNotes As Boolean

    Public ProjectName As String
    Public ProjectGuid As String
    Public StudyBible As Boolean
    Public PODCover As Boolean
    Public PODPages As Integer

    Public Property OMA As Boolean
    Public Property RTL As Boolean
    Public Property RequiresIDME As Boolean
    Public Property RTLPageBinding As Boolean
    Public ParagraphJustification As String
    ''' <summary>
    ''' The letter spacing values are held in em, converted by PercentToEm. Word spacing and glyph
    ''' scaling stay in percent.
    ''' </summary>
    Public Property SpacingLetterBasic As Double
    Public SpacingLetterSquash As Double
    Public Property SpacingLetterStretch As Double
    Public Property SpacingWordBasic As Double
    Public SpacingWordSquash As Double
    Public Property SpacingWordStretch As Double
    ''' <summary>
    ''' Read only to check the glyph scale set. If it is 0, or if either the squash or stretch value
    ''' is 0, all three glyph scale values become 100.
    ''' </summary>
    Private SpacingGlyphScaleBasic As Double
    Public SpacingGlyphScaleSquash As Double
    Public SpacingGlyphScaleStretch As Double

    Public ChapterNumber As String
    Public PsalmsChapterNumber As String


    ''' <summary>
    ''' The document whose metadata is read and written. Every length getter converts into this
    ''' document's ruler units.
    ''' </summary>
    Private m_IdDoc As InDesign.Document
    ''' <summary>
    ''' Indexed by MtData. For a primary instance this is the store that values are read from. The
    ''' ini supplies blanks and, on reset, every value.
    ''' </summary>
    Private metadata As DocumentMetadata
    Private m_Scr As Paratext.Data.ScrText
    ''' <summary>
    ''' Stays Nothing until InitBase finds a settings file. GetParameterValue and SetParameterValue
    ''' check for Nothing, and SecondaryDocPrefs rebuilds a secondary instance whose ini is missing.
    ''' </summary>
    Private iniFile As PtxUtils.EscapedIniFile = Nothing
    ''' <summary>
    ''' Each m_ length field below holds picas, as GetDouble returns them after converting from
    ''' millimetres or points. The matching public property converts it to ruler units on every
    ''' read.
    ''' </summary>
    Private m_TopMargin As Double
    Private m_BottomMargin As Double
    Private m_InsideMargin As Double
    Private m_OutsideMargin As Double
    Private m_PageHeight As Double
    Private m_PageWidth As Double
    Private m_DefaultFontSize As Double
    Private m_DefaultNoteFontSize As Double
    Private m_NoteLineSize As Double
    Private m_NoteFrameBottomInsetSpacing As Double
    ''' <summary>
    ''' True when the note frame bottom inset is blank or negative. NoteFrameBottomInsetSpacing then
    ''' throws, so callers must check this first.
    ''' </summary>
    Private m_NoteFrameBottomInsetSpacingDefault As Boolean
    Private m_BodyLineSize As Double
    Private m_ColumnGutter As Double
    ''' <summary>
    ''' Cached descender height in picas. 0 means not yet computed, and a computed 0 is recomputed
    ''' on the next read.
    ''' </summary>
    Private m_DescenderHeight As Double = 0
    Private m_NoteFrameGutterWidth As Double
    ''' <summary>
    ''' Cached ascent height in picas, with the same 0-means-not-computed rule as m_DescenderHeight.
    ''' </summary>
    Private m_AscentHeight As Double
    ''' <summary>
    ''' Computed from page width, margins, gutter and column count, not read from the ini or
    ''' metadata. It is recomputed when the concordance column count replaces NumberOfColumns.
    ''' </summary>
    Private m_DefaultColWidth As Double
    Private m_HeaderSpaceBelow As Double
    Private m_ColumnGutterRuleTopOffset As Double
    Private m_ColumnGutterRuleBottomOffset As Double
    ''' <summary>
    ''' Kept as the text read from the ini or metadata, without unit conversion; the setter writes
    ''' that text back unchanged.
    ''' </summary>
    Private m_DiglotSecondaryProjectColWidth As String
    ''' <summary>
    ''' Lazily built by SecondaryDocPrefs. It is rebuilt when it or its ini is Nothing, and set back
    ''' to Nothing when the data update for it fails.
    ''' </summary>
    Private m_SecondaryDocPrefs As ClsDocPreferences = Nothing
    ''' <summary>
    ''' Used for the ini file name, for BookId and for GuessBookNum, so it must keep the document's
    ''' file name, book number and id.
    ''' </summary>
    Protected M_DocName As String = ""
    ''' <summary>
    ''' May be Nothing. InitBase then uses fixed import paths, and GetParameterValue falls back to
    ''' Paratext settings for every blank value.
    ''' </summary>
    Private m_Job As Job

    ''' <summary>
    ''' Leaves everything unset. Init, or InitSecondary for a diglot's second project, must run
    ''' before any property is read, because the lengths, header slots and ini all come from it.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Entry point for a document's own preferences. With resetPreferences True, every value read
    ''' from the ini overwrites the document metadata.
    ''' </summary>
    Public Sub Init(ByVal scrTextValue As Paratext.Data.ScrText, ByVal idDoc As InDesign.Document, ByVal resetPreferences As Boolean, ByVal docName As String, ByVal jobValue As Job)
        InitBase(scrTextValue, idDoc, resetPreferences, docName, False, jobValue)
    End Sub

    ''' <summary>
    ''' Entry point for a diglot's secondary project. It never resets, and it marks the instance so
    ''' that it reads only the ini and writes no metadata.
    ''' </summary>
    Private Sub InitSecondary(ByVal scrTextValue As Paratext.Data.ScrText, ByVal idDoc As InDesign.Document, ByVal docName As String, ByVal jobValue As Job)
        InitBase(scrTextValue, idDoc, False, docName, True, jobValue)
    End Sub

    ''' <summary>
    ''' Shared setup, in this order: store the document, project, name and mode; choose the import
    ''' folder; find the settings file; load it and its breaking-change flags; then read every
    ''' preference. Each later step needs the earlier ones.
    ''' </summary>
    Private Sub InitBase(ByVal scrText_ As Paratext.Data.ScrText, ByVal idDoc As InDesign.Document, ByVal resetPreferences As Boolean, ByVal docName As String, ByVal isSecondaryProjectPrefs_ As Boolean, ByVal job_ As Job)
        m_IdDoc = idDoc
        metadata = DocumentMetadata.Metadata(idDoc)
        m_Scr = scrText_
        M_DocName = docName
        isSecondaryProjectPrefs = isSecondaryProjectPrefs_
        ' The secondary instance is created on the primary's InDesign document (see
        ' SecondaryDocPrefs). So hasMetadata stays False for it, and SetMetaData skips every write
        ' that would touch that document's metadata.
        hasMetadata = Not isSecondaryProjectPrefs_

        Dim importPath As String
        If Not IsNothing(job_) Then
            m_Job = job_
            ' The secondary project of a diglot has its own import folder in the job, so its ini
            ' is looked up there.
            If isSecondaryProjectPrefs_ Then
                importPath = job_.ImportPathDiglot
            Else
                importPath = job_.ImportPath
            End If
        Else
            ' Without a job this reports the problem once and then carries on with fixed relative
            ' import folders.
            If PtxUtils.ErrorUtils.IsFirstTime() Then
                Trace.Fail("Expected job to be instantiated")
            End If
            If isSecondaryProjectPrefs_ Then
                importPath = "\InDesign\ImportDiglot"
            Else
                importPath = "\InDesign\Import"
            End If
        End If

        ' The settings file is looked up first by document name, then by book number and id, under the
        ' names the job's document creation (Job.AddDocsToJob) gives them. Example: document "41MAT.indd"
        ' gives "41MAT.ini". The fallback is built from GuessBookNum and BookId in the same way.
        Dim iniFileName As String = System.IO.Path.Combine(importPath, System.IO.Path.GetFileNameWithoutExtension(docName) & ".ini")
        If Not System.IO.File.Exists(iniFileName) Then
            Dim iniFileName2 As String = System.IO.Path.Combine(importPath, GuessBookNum.ToString & BookId & ".ini")
            If System.IO.File.Exists(iniFileName2) Then
                iniFileName = iniFileName2
            Else
                ' When neither the name-based nor the book-based file exists, the document is
                ' refused with NotPAFileException. The exception carries the first file name tried
                ' and the document name without extension.
                If metadata(MtData.mtPADataVersion) = "" Then
                    Throw New NotPAFileException(iniFileName, System.IO.Path.GetFileNameWithoutExtension(docName))
                Else
                    Throw New NotPAFileException(iniFileName, System.IO.Path.GetFileNameWithoutExtension(docName))
                End If
            End If
        End If

        iniFile = New PtxUtils.EscapedIniFile(iniFileName)
        iniFile.AlternateFunctionality = True

        ' Loaded before the preferences are read, because GetParameterValue reads from this file
        ' for every blank or reset value.
        iniFile.Load()

        ' The breaking-change flags come from the same settings file; BreakingChangeValue looks
        ' them up later.
        breakingChanges.LoadValues(iniFile)

        ' Must come last: the Get helpers need metadata, the mode flags and the loaded ini, which
        ' the steps above set.
        GetDocumentPreferences(resetPreferences)
    End Sub

    ''' <summary>
    ''' Returns the same instance as SecondaryDocPrefs, typed as the interface, and throws the same
    ''' exception for a document that is not a diglot.
    ''' </summary>
    Private ReadOnly Property SecondaryDocPrefsInterface As Interfaces.IDocPreferences

        Get
            Return Me.SecondaryDocPrefs
        End Get

    End Property

    ''' <summary>
    ''' Builds the secondary project's preferences on first use and caches them. It is only valid
    ''' while Diglot is True.
    ''' </summary>
    Public ReadOnly Property SecondaryDocPrefs As ClsDocPreferences
        Get
            If Not Me.Diglot Then
                Throw New InvalidOperationException("Only diglots have secondary doc preferences.")
            End If

            ' A cached instance is reused only while it still has an ini. Otherwise a new one is
            ' built from scratch.
            If IsNothing(m_SecondaryDocPrefs) OrElse IsNothing(m_SecondaryDocPrefs.iniFile) Then
                m_SecondaryDocPrefs = New ClsDocPreferences()
                ' The secondary project is found by the name stored in DiglotSecondaryProjectName.
                ' The new instance shares this document, its name and this job, so it reads the
                ' diglot import folder's ini of the same name.
                m_SecondaryDocPrefs.InitSecondary(Paratext.Data.ScrTextCollection.Get(DiglotSecondaryProjectName, False, False), m_IdDoc,
                    m_IdDoc.Name, Me.Job)

                ' When the data update for the secondary's ini succeeds, the file is loaded again
                ' to pick up what the update wrote. When it fails, Nothing is returned and the
                ' next read tries the whole build again.
                If DataVersionUpdate.UpdateSecondaryDocPrefs(m_SecondaryDocPrefs, m_SecondaryDocPrefs.iniFile.Filename) Then
                    m_SecondaryDocPrefs.iniFile.Load()
                Else
                    m_SecondaryDocPrefs = Nothing
                End If
            End If

            Return Me.m_SecondaryDocPrefs
        End Get
    End Property

    ''' <summary>
    ''' Both gutter rule offsets are stored in picas and rounded through ConvertUnits with the same
    ''' vertical setting as the margins.
    ''' </summary>
    Public ReadOnly Property ColumnGutterRuleTopOffset As Double
        Get
            Return UnitUtilities.ConvertUnits(m_ColumnGutterRuleTopOffset, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
        End Get
    End Property
    Public ReadOnly Property ColumnGutterRuleBottomOffset As Double
        Get
            Return UnitUtilities.ConvertUnits(m_ColumnGutterRuleBottomOffset, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
        End Get
    End Property

    ''' <summary>
    ''' Taken from the document's file name, not from the ini; the concordance check and the
    ''' fallback ini name depend on it.
    ''' </summary>
    Public ReadOnly Property BookId As String
        Get
            Return IDUtilities.BookIdFromFileName(Me.M_DocName)
        End Get
    End Property

    ''' <summary>
    ''' Footers have one set of inside, centre and outside slots that serve both page sides, so no
    ''' page side is asked for.
    ''' </summary>
    Public ReadOnly Property FooterContainsPageNumber As Boolean
        Get
            Return FooterCenter.ContainsPageNumber() OrElse FooterInside.ContainsPageNumber() OrElse FooterOutside.ContainsPageNumber()
        End Get
    End Property

    ''' <summary>
    ''' True when page numbers appear somewhere (in a header), the first page should show one, and
    ''' the footer has none. Example: page number in the outside header, first page wanted, plain
    ''' footer gives True. If the footer already holds the page number, it gives False.
    ''' </summary>
    Public ReadOnly Property NeedSpecialFirstPageFooterPageNumbers() As Boolean
        Get
            Return ShowingPageNumbers AndAlso ShowPageNumberFirstPage AndAlso Not FooterContainsPageNumber
        End Get
    End Property

    ''' <summary>
    ''' Headers have separate inside, centre and outside slots for left-hand and right-hand pages;
    ''' any other page side value is treated as right-hand.
    ''' </summary>
    Private ReadOnly Property HeaderContainsPageNumber(ByVal pageSide As idPageSideOptions) As Boolean
        Get
            If pageSide = idPageSideOptions.idLeftHand Then
                Return HeaderInsideLP.ContainsPageNumber() OrElse HeaderCenterLP.ContainsPageNumber() OrElse HeaderOutsideLP.ContainsPageNumber()
            Else
                Return HeaderInsideRP.ContainsPageNumber() OrElse HeaderCenterRP.ContainsPageNumber() OrElse HeaderOutsideRP.ContainsPageNumber()
            End If
        End Get
    End Property

    ''' <summary>
    ''' Checks the footer first, then both header sides, stopping at the first slot that contains a
    ''' page number.
    ''' </summary>
    Private ReadOnly Property ShowingPageNumbers() As Boolean
        Get
            Return FooterContainsPageNumber OrElse HeaderContainsPageNumber(idPageSideOptions.idLeftHand) OrElse HeaderContainsPageNumber(idPageSideOptions.idRightHand)
        End Get
    End Property


    ''' <summary>
    ''' For footers the pageSide argument is ignored, since the three footer slots serve both sides.
    ''' </summary>
    Public ReadOnly Property ShowingHeaderFooterVerses(ByVal isHeader As Boolean, ByVal pageSide As idPageSideOptions) As Boolean
        Get
            If Not isHeader Then
                Return FooterInside.ContainsVerseNumber() OrElse FooterCenter.ContainsVerseNumber() OrElse FooterOutside.ContainsVerseNumber()
            Else
                If pageSide = idPageSideOptions.idLeftHand Then
                    Return HeaderInsideLP.ContainsVerseNumber() OrElse HeaderCenterLP.ContainsVerseNumber() OrElse HeaderOutsideLP.ContainsVerseNumber()
                Else
                    Return HeaderInsideRP.ContainsVerseNumber() OrElse HeaderCenterRP.ContainsVerseNumber() OrElse HeaderOutsideRP.ContainsVerseNumber()
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same slot selection as ShowingHeaderFooterVerses, asking each slot whether it holds a
    ''' scripture reference.
    ''' </summary>
    Public Function ShowingHeaderFooterReferences(ByVal isHeader As Boolean, ByVal pageSide As idPageSideOptions) As Boolean
        If Not isHeader Then
            Return FooterInside.ContainsReference() OrElse FooterCenter.ContainsReference() OrElse FooterOutside.ContainsReference()
        Else
            If pageSide = idPageSideOptions.idLeftHand Then
                Return HeaderInsideLP.ContainsReference() OrElse HeaderCenterLP.ContainsReference() OrElse HeaderOutsideLP.ContainsReference()
            Else
                Return HeaderInsideRP.ContainsReference() OrElse HeaderCenterRP.ContainsReference() OrElse HeaderOutsideRP.ContainsReference()
            End If
        End If
    End Function

    ''' <summary>
    ''' Same slot selection again, asking each slot for user-defined data.
    ''' </summary>
    Public Function ShowingHeaderFooterUserData(ByVal isHeader As Boolean, ByVal pageSide As idPageSideOptions) As Boolean
        If Not isHeader Then
            Return FooterInside.ContainsUserData() OrElse FooterCenter.ContainsUserData() OrElse FooterOutside.ContainsUserData()
        Else
            If pageSide = idPageSideOptions.idLeftHand Then
                Return HeaderInsideLP.ContainsUserData() OrElse HeaderCenterLP.ContainsUserData() OrElse HeaderOutsideLP.ContainsUserData()
            Else
                Return HeaderInsideRP.ContainsUserData() OrElse HeaderCenterRP.ContainsUserData() OrElse HeaderOutsideRP.ContainsUserData()
            End If
        End If
    End Function

    ''' <summary>
    ''' True when the footer or the header of the given side has any content.
    ''' </summary>
    Public ReadOnly Property ShowingHeaderOrFooter(ByVal pageSide As idPageSideOptions) As Boolean
        Get
            Return Me.FooterNotEmpty OrElse Me.HeaderNotEmpty(pageSide)
        End Get
    End Property

    ''' <summary>
    ''' A page side's header is empty only when all three of its slots are empty.
    ''' </summary>
    Public Function HeaderEmpty(ByVal pageSide As idPageSideOptions) As Boolean
        If pageSide = idPageSideOptions.idLeftHand Then
            Return HeaderInsideLP.Empty() AndAlso HeaderCenterLP.Empty() AndAlso HeaderOutsideLP.Empty()
        Else
            Return HeaderInsideRP.Empty() AndAlso HeaderCenterRP.Empty() AndAlso HeaderOutsideRP.Empty()
        End If
    End Function

    Private ReadOnly Property HeaderNotEmpty(ByVal pageSide As idPageSideOptions) As Boolean
        Get
            Return Not HeaderEmpty(pageSide)
        End Get
    End Property

    ''' <summary>
    ''' Built from each slot's own NotEmpty test rather than by negating FooterEmpty.
    ''' </summary>
    Public ReadOnly Property FooterNotEmpty As Boolean
        Get
            Return FooterInside.NotEmpty() OrElse FooterCenter.NotEmpty() OrElse FooterOutside.NotEmpty()
        End Get
    End Property

    Public ReadOnly Property FooterEmpty() As Boolean
        Get
            Return FooterInside.Empty() AndAlso FooterCenter.Empty() AndAlso FooterOutside.Empty()
        End Get
    End Property

    ''' <summary>
    ''' Both page sides must have empty headers.
    ''' </summary>
    Private ReadOnly Property HeadersEmpty As Boolean
        Get
            Return HeaderEmpty(idPageSideOptions.idLeftHand) AndAlso HeaderEmpty(idPageSideOptions.idRightHand)
        End Get
    End Property

    Public ReadOnly Property HeadersFootersEmpty As Boolean
        Get
            Return Me.HeadersEmpty AndAlso Me.FooterEmpty
        End Get
    End Property

    ''' <summary>
    ''' Joins the codes of the six header slots, removes every "&lt;p&gt;" token, and checks that
    ''' nothing is left. Example: codes "&lt;p&gt;" and "&lt;p&gt;" give "", so True; any other code
    ''' gives False. Footers are not looked at, and headers with no codes at all also give True.
    ''' </summary>
    Public ReadOnly Property HeadersContainOnlyPageNumbers As Boolean
        Get
            Dim allSFMCodes As String = Me.HeaderOutsideLP.GetCodes & Me.HeaderCenterLP.GetCodes & Me.HeaderInsideLP.GetCodes &
                Me.HeaderOutsideRP.GetCodes & Me.HeaderCenterRP.GetCodes & Me.HeaderInsideRP.GetCodes
            allSFMCodes = allSFMCodes.Replace("<p>", "")
            Return allSFMCodes = ""
        End Get
    End Property

    ''' <summary>
    ''' Each of the nine slots, left-page headers first, then right-page headers, then footers,
    ''' appends its codes to one shared list.
    ''' </summary>
    Public ReadOnly Property SFMCodes As List(Of String)
        Get
            Dim allSFMCodes As New List(Of String)
            Me.HeaderInsideLP.SFMCodes(allSFMCodes)
            Me.HeaderCenterLP.SFMCodes(allSFMCodes)
            Me.HeaderOutsideLP.SFMCodes(allSFMCodes)
            Me.HeaderInsideRP.SFMCodes(allSFMCodes)
            Me.HeaderCenterRP.SFMCodes(allSFMCodes)
            Me.HeaderOutsideRP.SFMCodes(allSFMCodes)
            Me.FooterInside.SFMCodes(allSFMCodes)
            Me.FooterCenter.SFMCodes(allSFMCodes)
            Me.FooterOutside.SFMCodes(allSFMCodes)
            Return allSFMCodes
        End Get
    End Property

    ''' <summary>
    ''' The length getters pass 2 for vertical measures (heights, top and bottom margins, line and
    ''' font sizes) and 1 for horizontal ones (widths, inside and outside margins, gutters).
    ''' </summary>
    Public ReadOnly Property TopMargin As Double
        Get
            Return UnitUtilities.ConvertUnits(m_TopMargin, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
        End Get
    End Property

    Public ReadOnly Property BottomMargin As Double
        Get
            Return UnitUtilities.ConvertUnits(m_BottomMargin, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
        End Get
    End Property

    Public ReadOnly Property InsideMargin As Double
        Get
            Return UnitUtilities.ConvertUnits(m_InsideMargin, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 1, m_IdDoc)
        End Get
    End Property

    Public ReadOnly Property OutsideMargin As Double
        Get
            Return UnitUtilities.ConvertUnits(m_OutsideMargin, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 1, m_IdDoc)
        End Get
    End Property

    Public ReadOnly Property PageHeight As Double
        Get
            Return UnitUtilities.ConvertUnits(m_PageHeight, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
        End Get
    End Property

    Public ReadOnly Property PageWidth As Double
        Get
            Return UnitUtilities.ConvertUnits(m_PageWidth, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 1, m_IdDoc)
        End Get
    End Property

    Public ReadOnly Property DefaultFontSize As Double
        Get
            Return UnitUtilities.ConvertUnits(m_DefaultFontSize, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
        End Get
    End Property

    Public ReadOnly Property DefaultNoteFontSize As Double
        Get
            Return UnitUtilities.ConvertUnits(m_DefaultNoteFontSize, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
        End Get
    End Property

    Public ReadOnly Property NoteLineSize As Double
        Get
            Return UnitUtilities.ConvertUnits(m_NoteLineSize, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
        End Get
    End Property

    ''' <summary>
    ''' Callers must read this before NoteFrameBottomInsetSpacing, which has no value when this is
    ''' True.
    ''' </summary>
    Public ReadOnly Property NoteFrameBottomInsetSpacingDefault As Boolean
        Get
            Return m_NoteFrameBottomInsetSpacingDefault
        End Get
    End Property

    ''' <summary>
    ''' Throws NotImplementedException when the default inset applies (blank or negative stored
    ''' value); otherwise converts the stored picas to ruler units.
    ''' </summary>
    Public ReadOnly Property NoteFrameBottomInsetSpacing As Double
        Get
            If m_NoteFrameBottomInsetSpacingDefault Then
                Throw New NotImplementedException()
            End If
            Return UnitUtilities.ConvertUnits(m_NoteFrameBottomInsetSpacing, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
        End Get
    End Property

    Public ReadOnly Property BodyLineSize As Double Implements Interfaces.IDocPreferences.BodyLineSize
        Get
            Return UnitUtilities.ConvertUnits(m_BodyLineSize, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
        End Get
    End Property

    Public ReadOnly Property ColumnGutter As Double
        Get
            Return UnitUtilities.ConvertUnits(m_ColumnGutter, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 1, m_IdDoc)
        End Get
    End Property

    Public ReadOnly Property NoteFrameGutterWidth As Double
        Get
            Return UnitUtilities.ConvertUnits(m_NoteFrameGutterWidth, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 1, m_IdDoc)
        End Get
    End Property

    ''' <summary>
    ''' Width of one body column in ruler units, derived rather than stored; see the calculation in
    ''' GetDocumentPreferences.
    ''' </summary>
    Public ReadOnly Property DefaultColWidth As Double
        Get
            Return UnitUtilities.ConvertUnits(m_DefaultColWidth, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 1, m_IdDoc)
        End Get
    End Property

    ''' <summary>
    ''' Descent of the default font scaled to the default font size. It is computed once from the
    ''' installed font and cached in picas, and each read converts it to ruler units.
    ''' </summary>
    Public ReadOnly Property DescenderHeight As Double
        Get
            If Me.m_DescenderHeight = 0 Then
                Dim family As System.Drawing.FontFamily

                Try
                    family = New System.Drawing.FontFamily(DefaultFontName)
                Catch ex As ArgumentException
                    ' Example: a 12 pt font is 1 pica, so a font name that cannot be loaded gives
                    ' 0.3 pica as the descender.
                    m_DescenderHeight = 0.3 * Me.m_DefaultFontSize ' Deal with bogus font names in old PA page create.
                    Return UnitUtilities.ConvertUnits(m_DescenderHeight, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                End Try
                Try
                ' Tries the font styles from Regular to Strikeout as numbers 0 to 8, combined
                ' values such as Bold and Italic included, and uses the first style the family
                ' has.
                For style As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular To System.Drawing.FontStyle.Strikeout
                    If family.IsStyleAvailable(style) Then
                        ' Cell descent over em height is the descent as a fraction of the em,
                        ' scaled to the font size. Example: descent 434 of an em of 2048 at 1 pica
                        ' gives about 0.212 pica.
                        Me.m_DescenderHeight = family.GetCellDescent(style) / family.GetEmHeight(style) * Me.m_DefaultFontSize
                        Return UnitUtilities.ConvertUnits(m_DescenderHeight, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                    End If
                Next
                ' A family with none of these styles available is reported as bad document data,
                ' with English and localized text.
                Dim message As String = String.Format("Could not find an available font style for {0}.", Me.DefaultFontName)
                Dim messageTranslated As String = String.Format(NetLoc.Localizer.Str("Could not find an available font style for {0}."), DefaultFontName)
                Throw New InvalidPADataException(message, messageTranslated)
                Finally
                    ' The family is disposed on every path out of the style search, including the
                    ' exception.
                    family.Dispose()
                End Try
            End If

            Return UnitUtilities.ConvertUnits(m_DescenderHeight, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
        End Get
    End Property

    ''' <summary>
    ''' Same scheme as DescenderHeight, using the cell ascent and a fallback of 0.7 of the font
    ''' size. ImageToCaptionSpace uses it when no caption space is set.
    ''' </summary>
    Private ReadOnly Property AscentHeight As Double
        Get
            If Me.m_AscentHeight = 0 Then
                Dim family As System.Drawing.FontFamily

                Try
                    family = New System.Drawing.FontFamily(DefaultFontName)
                Catch ex As ArgumentException
                    m_AscentHeight = 0.7 * Me.m_DefaultFontSize ' Deal with bogus font names in old PA page create.
                    Return UnitUtilities.ConvertUnits(m_AscentHeight, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                End Try

                Try
                For style As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular To System.Drawing.FontStyle.Strikeout
                    If family.IsStyleAvailable(style) Then
                        Me.m_AscentHeight = family.GetCellAscent(style) / family.GetEmHeight(style) * Me.m_DefaultFontSize
                        Return UnitUtilities.ConvertUnits(m_AscentHeight, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
                    End If
                Next
                Dim message As String = String.Format("Could not find an available font style for {0}. You could try installing the font again.", Me.DefaultFontName)
                Dim messageTranslated As String = String.Format(NetLoc.Localizer.Str("Could not find an available font style for {0}. You could try installing the font again."), DefaultFontName)
                Throw New InvalidPADataException(message, messageTranslated)
                Finally
                    family.Dispose()
                End Try
            End If

            Return UnitUtilities.ConvertUnits(m_AscentHeight, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
        End Get
    End Property

    ''' <summary>
    ''' Defaults to the body line size when the stored value is blank; see GetDocumentPreferences.
    ''' </summary>
    Public ReadOnly Property HeaderSpaceBelow As Double
        Get
            Return UnitUtilities.ConvertUnits(m_HeaderSpaceBelow, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
        End Get
    End Property

    ''' <summary>
    ''' The setter writes the text to both the ini and the metadata through SetString; the getter
    ''' returns only the cached text.
    ''' </summary>
    Public Property DiglotSecondaryProjectColWidth As String
        Get
            Return m_DiglotSecondaryProjectColWidth
        End Get
        Set(ByVal Value As String)
            m_DiglotSecondaryProjectColWidth = Value
            SetString(MtData.mtDiglotSecondaryProjectColWidth, Value)
        End Set
    End Property

    Private m_ShowFigReference As Boolean
    ''' <summary>
    ''' The getter returns the cached value. The setter also stores "Yes" or "No" through
    ''' SetBoolean.
    ''' </summary>
    Public Property ShowFigReference As Boolean
        Get
            Return m_ShowFigReference
        End Get
        Set(ByVal Value As Boolean)
            m_ShowFigReference = Value
            SetBoolean(MtData.mtShowFigReference, Value)
        End Set
    End Property

    ''' <summary>
    ''' Worked out from the document name. InitBase uses it, with BookId, to build the fallback ini
    ''' name.
    ''' </summary>
    Public ReadOnly Property GuessBookNum() As Integer
        Get
            Return PAUtilities.GuessBookNum(M_DocName)
        End Get
    End Property

    Public ReadOnly Property Job As Job Implements Interfaces.IDocPreferences.Job
        Get
            Return m_Job
        End Get
    End Property

    ''' <summary>
    ''' Filled from the settings file in InitBase. Until then, BreakingChangeValue answers from an
    ''' empty set.
    ''' </summary>
    Protected breakingChanges As New BreakingChanges

    Public ReadOnly Property ScrText() As Paratext.Data.ScrText
        Get
            Return m_Scr
        End Get
    End Property

#Region "Spacing"

    ''' <summary>
    ''' A negative stored space means none was set, and then the space equals the default font's
    ''' ascent height. Otherwise the stored picas are converted like the other vertical lengths.
    ''' </summary>
    Public ReadOnly Property ImageToCaptionSpace As Double Implements Interfaces.IDocPreferences.ImageToCaptionSpace
        Get
            If m_ImageToCaptionSpaceInPicas < 0 Then
                Return AscentHeight
            Else
                Return UnitUtilities.ConvertUnits(m_ImageToCaptionSpaceInPicas, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, m_IdDoc)
            End If
        End Get
    End Property
#End Region


    ''' <summary>
    ''' 0 means not yet worked out. The getter fills it on the first read and keeps the result.
    ''' </summary>
    Private m_PACreationVersion As JobCreatedTypes = 0
    ''' <summary>
    ''' Determines what version of PA that the current job was created with.
    ''' This is a convenience wrapper around Job.JobCreationPaVersion that also has a fallback mechanism.
    ''' Consider calling Job.JobCreationPaVersion directly.
    ''' </summary>
    Public ReadOnly Property PACreationVersion As JobCreatedTypes
        Get
            ' Three sources are tried in turn: the group of the stored data version, then files in
            ' the project's InDesign folder, and then the job's own value.
            Dim dataVersion As String = m_PADataVersion
            If m_PACreationVersion = 0 Then
                If dataVersion <> "" Then
                    ' The data version must contain a dot. Its group is the text before the first
                    ' dot, so "4.2.1" gives "4". Versions 5 and 6 both count as PA6.
                    Dim dataVersionGroup As String = dataVersion.Substring(0, dataVersion.IndexOf(".", StringComparison.Ordinal))
                    ' Example: data version "3.1" gives group "3", so PA3. A group such as "7" is
                    ' not recognised and leaves the value at 0, so the file checks below decide.
                    Select Case dataVersionGroup
                        Case "2"
                            m_PACreationVersion = JobCreatedTypes.PA2
                        Case "3"
                            m_PACreationVersion = JobCreatedTypes.PA3
                        Case "4"
                            m_PACreationVersion = JobCreatedTypes.PA4
                        Case "5", "6"
                            m_PACreationVersion = JobCreatedTypes.PA6
                        Case Else
                            ' Not enough information to distinguish creation versions
                            m_PACreationVersion = 0
                    End Select
                End If
            End If

            ' These checks need both ScrText and Job. A job file with the .indb extension named
            ' after the job means PA2. Otherwise the job's JobSpecs.ini decides between PA4 and
            ' PA3. With neither file, PA3 is assumed.
            If m_PACreationVersion = 0 Then
                If System.IO.File.Exists(System.IO.Path.Combine(Me.ScrText.Directory, "InDesign", Me.Job.JobName & ".indb")) Then
                    m_PACreationVersion = JobCreatedTypes.PA2
                ElseIf System.IO.File.Exists(System.IO.Path.Combine(Me.ScrText.Directory, "InDesign", Me.Job.JobName, "JobSpecs.ini")) Then
                    Dim jobSpecsIniText As String = System.IO.File.ReadAllText(System.IO.Path.Combine(Me.ScrText.Directory, "InDesign", Me.Job.JobName, "JobSpecs.ini"))
                    ' A plain text search of the whole file for the exact entry "ppPA4Job=True";
                    ' any other spelling or letter case counts as PA3.
                    If jobSpecsIniText.Contains("ppPA4Job=True") Then
                        m_PACreationVersion = JobCreatedTypes.PA4
                    Else
                        m_PACreationVersion = JobCreatedTypes.PA3
                    End If
                Else
                    m_PACreationVersion = JobCreatedTypes.PA3
                End If
            End If

            If m_PACreationVersion = 0 Then
                m_PACreationVersion = Job.JobCreationPaVersion
            End If

            Return m_PACreationVersion
        End Get
    End Property

    ''' <summary>
    ''' Reads every preference through the Get helpers, converting units and normalising text
    ''' values. With resetPreferences True, each value is first copied from the ini over the
    ''' metadata. Some invalid values are also rewritten to both stores.
    ''' </summary>
    Private Sub GetDocumentPreferences(ByVal resetPreferences As Boolean)
        ' Margins and page size are stored in millimetres and converted to picas; the line sizes
        ' below are stored in points.
        m_TopMargin = GetDouble(MtData.mtTopMargin, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas)
        m_BottomMargin = GetDouble(MtData.mtBottomMargin, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas)
        m_InsideMargin = GetDouble(MtData.mtInsideMargin, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas)
        m_OutsideMargin = GetDouble(MtData.mtOutsideMargin, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas)
        m_PageWidth = GetDouble(MtData.mtPageWidth, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas)
        m_PageHeight = GetDouble(MtData.mtPageHeight, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas)
        m_NoteLineSize = GetDouble(MtData.mtNoteLineSize, resetPreferences, MeasuringUnits.MuPoints, MeasuringUnits.MuPicas)
        m_BodyLineSize = GetDouble(MtData.mtBodyLineSize, resetPreferences, MeasuringUnits.MuPoints, MeasuringUnits.MuPicas)
        ' The column count is read as a unitless number and rounded by CInt, which rounds halves
        ' to even. Example: "2.5" gives 2 and "3.5" gives 4.
        Me.NumberOfColumns = CInt(GetDouble(MtData.mtNumberOfColumns, resetPreferences, MeasuringUnits.MuNone, MeasuringUnits.MuNone))
        m_ColumnGutter = GetDouble(MtData.mtColumnGutter, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas)
        Me.ColumnGutterRule = GetBoolean(MtData.mtColumnGutterRule, resetPreferences)
        Me.VerticalJustify = GetBoolean(MtData.mtVerticalJustify, resetPreferences)
        Me.HeaderIncludeVerseNumber = GetString(MtData.mtHeaderIncludeVerseNumber, resetPreferences).ToLowerInvariant = "yes"
        Me.HeaderReferenceLocation = GetString(MtData.mtHeaderReferenceLocation, resetPreferences)
        Me.HeaderPageNumberLocation = GetString(MtData.mtHeaderPageNumberLocation, resetPreferences)
        ' Each of the nine header and footer slots is parsed from its stored code string; the
        ' matching setters write GetINICodes back in the same form.
        m_HeaderInsideLP = New Headers.HeaderContentsOptions(GetString(MtData.mtHeaderInsideLP, resetPreferences))
        m_HeaderInsideRP = New Headers.HeaderContentsOptions(GetString(MtData.mtHeaderInsideRP, resetPreferences))
        m_HeaderCenterLP = New Headers.HeaderContentsOptions(GetString(MtData.mtHeaderCenterLP, resetPreferences))
        m_HeaderCenterRP = New Headers.HeaderContentsOptions(GetString(MtData.mtHeaderCenterRP, resetPreferences))
        m_HeaderOutsideLP = New Headers.HeaderContentsOptions(GetString(MtData.mtHeaderOutsideLP, resetPreferences))
        m_HeaderOutsideRP = New Headers.HeaderContentsOptions(GetString(MtData.mtHeaderOutsideRP, resetPreferences))
        m_FooterInside = New Headers.HeaderContentsOptions(GetString(MtData.mtFooterInside, resetPreferences))
        m_FooterCenter = New Headers.HeaderContentsOptions(GetString(MtData.mtFooterCenter, resetPreferences))
        m_FooterOutside = New Headers.HeaderContentsOptions(GetString(MtData.mtFooterOutside, resetPreferences))
        ' The value is the enum's name (as the job's document creation writes it) or its number; a blank value gives 0.
        [Enum].TryParse(GetString(MtData.mtHeaderReferenceHandling, resetPreferences), m_HeaderReferenceHandling)
        ' This text also drives PACreationVersion, whose version group is the part before its
        ' first dot.
        m_PADataVersion = GetString(MtData.mtPADataVersion, resetPreferences)
        m_PageNumberScriptName = GetString(MtData.mtPageNumberScriptName, resetPreferences)
        m_ChapterNumberScriptName = GetString(MtData.mtChapterNumberScriptName, resetPreferences)
        m_VerseNumberScriptName = GetString(MtData.mtVerseNumberScriptName, resetPreferences)
        ' A default of "yes" means a blank entry shows the page number on the first page, and
        ' GetBoolean writes that default into the metadata.
        Me.ShowPageNumberFirstPage = GetBoolean(MtData.mtShowPageNumberFirstPage, resetPreferences, "yes")

        ' Note that we need to default to the same value as m_BodyLineSize to please the idml files, 
        ' even if the contents of docpref.ini is blank.
        If String.IsNullOrWhiteSpace(GetString(MtData.mtHeaderSpaceBelow, resetPreferences)) Then
            m_HeaderSpaceBelow = m_BodyLineSize
        Else
            m_HeaderSpaceBelow = GetDouble(MtData.mtHeaderSpaceBelow, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas)
        End If

        ' XRefsOnSeparateLines reads and writes this same property, so footnotes and cross
        ' references share one setting.
        Me.FootnotesOnSeparateLines = GetBoolean(MtData.mtNoteOnNewline, resetPreferences)
        Me.NoteRule = GetBoolean(MtData.mtNoteRule, resetPreferences)
        m_NoteFrameGutterWidth = GetDouble(MtData.mtNoteFrameGutterWidth, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas)

        Dim renumberOptionsStr As String
        ' Example: a blank entry becomes "0", so 0. "abc" becomes "0abc", which CInt rejects; that
        ' is logged and gives 0.
        renumberOptionsStr = "0" & GetString(MtData.mtFnoteRenumberingOptions, resetPreferences)
        Try
            Me.FnoteRenumberingOptions = CInt(renumberOptionsStr)
        Catch ex As System.InvalidCastException
            PtxUtils.ErrorUtils.LogException(ex)
            Me.FnoteRenumberingOptions = 0
        End Try

        renumberOptionsStr = "0" & GetString(MtData.mtEFnoteRenumberingOptions, resetPreferences)
        Try
            Me.EFnoteRenumberingOptions = CInt(renumberOptionsStr)
        Catch ex As System.InvalidCastException
            PtxUtils.ErrorUtils.LogException(ex)
            Me.EFnoteRenumberingOptions = 0
        End Try

        renumberOptionsStr = "0" & GetString(MtData.mtXrefRenumberingOptions, resetPreferences)
        Try
            Me.XrefRenumberingOptions = CInt(renumberOptionsStr)
        Catch ex As System.InvalidCastException
            PtxUtils.ErrorUtils.LogException(ex)
            Me.XrefRenumberingOptions = 0
        End Try

        Me.MergeFnotesAndXrefs = GetBoolean(MtData.mtMergeFnotesAndXrefs, resetPreferences)
        Me.DefaultFontName = GetString(MtData.mtDefaultFontName, resetPreferences)
        ' Both font sizes are stored in points and held in picas; 12 pt becomes 1 pica.
        m_DefaultFontSize = GetDouble(MtData.mtDefaultFontSize, resetPreferences, MeasuringUnits.MuPoints, MeasuringUnits.MuPicas)
        m_DefaultNoteFontSize = GetDouble(MtData.mtFontSizeNotes, resetPreferences, MeasuringUnits.MuPoints, MeasuringUnits.MuPicas)
        Me.SpacingLetterBasic = UnitUtilities.PercentToEm(GetDouble(MtData.mtSpacingLetterBasic, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent))
        Me.SpacingLetterSquash = UnitUtilities.PercentToEm(GetDouble(MtData.mtSpacingLetterSquash, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent))
        Me.SpacingLetterStretch = UnitUtilities.PercentToEm(GetDouble(MtData.mtSpacingLetterStretch, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent))
        Me.SpacingWordBasic = GetDouble(MtData.mtSpacingWordBasic, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent)
        Me.SpacingWordSquash = GetDouble(MtData.mtSpacingWordSquash, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent)
        Me.SpacingWordStretch = GetDouble(MtData.mtSpacingWordStretch, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent)
        Me.SpacingGlyphScaleBasic = GetDouble(MtData.mtSpacingGlyphScaleBasic, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent)
        Me.SpacingGlyphScaleSquash = GetDouble(MtData.mtSpacingGlyphScaleSquash, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent)
        Me.SpacingGlyphScaleStretch = GetDouble(MtData.mtSpacingGlyphScaleStretch, resetPreferences, MeasuringUnits.MuPercent, MeasuringUnits.MuPercent)
        ' Example: basic 100, squash 0, stretch 105 resets all three to 100, as does basic 0 with
        ' any other values. Only a set with all three nonzero is kept.
        If Not (Me.SpacingGlyphScaleStretch <> 0 AndAlso Me.SpacingGlyphScaleSquash <> 0) OrElse Me.SpacingGlyphScaleBasic = 0 Then
            Me.SpacingGlyphScaleBasic = 100
            Me.SpacingGlyphScaleSquash = 100
            Me.SpacingGlyphScaleStretch = 100
        End If

        ' A blank separator between chapter and verse becomes "."; the value is not written back.
        Me.HeaderChapVerseSeparator = GetString(MtData.mtHeaderChapVerseSeparator, resetPreferences)
        If Me.HeaderChapVerseSeparator = "" Then Me.HeaderChapVerseSeparator = "."

        ' A blank consecutive separator becomes ","; the words "emdash", "endash" and
        ' "figurespace" in it are replaced by their characters.
        m_HeaderConsecutiveSeparator = GetString(MtData.mtHeaderConsecutiveSeparator, resetPreferences)
        If m_HeaderConsecutiveSeparator = "" Then m_HeaderConsecutiveSeparator = ","
        m_HeaderConsecutiveSeparator = m_HeaderConsecutiveSeparator.Replace("emdash", "—", True)
        m_HeaderConsecutiveSeparator = m_HeaderConsecutiveSeparator.Replace("endash", "–", True)
        m_HeaderConsecutiveSeparator = m_HeaderConsecutiveSeparator.Replace("figurespace", ChrW(&H2007), True)

        ' A blank separator becomes an em dash; the same three words are then replaced by their
        ' characters.
        Me.HeaderNonConsecutiveSeparator = GetString(MtData.mtHeaderNonConsecutiveSeparator, resetPreferences)
        If Me.HeaderNonConsecutiveSeparator = "" Then Me.HeaderNonConsecutiveSeparator = "—"
        Me.HeaderNonConsecutiveSeparator = Me.HeaderNonConsecutiveSeparator.Replace("emdash", "—", True)
        Me.HeaderNonConsecutiveSeparator = Me.HeaderNonConsecutiveSeparator.Replace("endash", "–", True)
        Me.HeaderNonConsecutiveSeparator = Me.HeaderNonConsecutiveSeparator.Replace("figurespace", ChrW(&H2007), True)

        ' A blank verse-only separator copies the separator just worked out, so it already has the
        ' characters in place of the words.
        Me.HeaderNonConsecutiveSeparatorVerseOnly = GetString(MtData.mtHeaderNonConsecutiveSeparatorVerseOnly, resetPreferences)
        If Me.HeaderNonConsecutiveSeparatorVerseOnly = "" Then Me.HeaderNonConsecutiveSeparatorVerseOnly = Me.HeaderNonConsecutiveSeparator
        Me.HeaderNonConsecutiveSeparatorVerseOnly = Me.HeaderNonConsecutiveSeparatorVerseOnly.Replace("emdash", "—", True)
        Me.HeaderNonConsecutiveSeparatorVerseOnly = Me.HeaderNonConsecutiveSeparatorVerseOnly.Replace("endash", "–", True)
        Me.HeaderNonConsecutiveSeparatorVerseOnly = Me.HeaderNonConsecutiveSeparatorVerseOnly.Replace("figurespace", ChrW(&H2007), True)

        Me.HeaderUserDefinedStyle = GetString(MtData.mtHeaderUserDefinedStyle, resetPreferences)

        Dim tempStr As String = GetString(MtData.mtCJKLayout, resetPreferences)
        ' No layout (0) is a document that is not Chinese or Japanese. The job's document creation
        ' (Job.AddDocsToJob) writes every job's documents horizontal: that is a CJK layout in a CJK grid job only.
        Select Case LCase(tempStr)
            Case "horizontal"
                ' The job type must equal "CJKGrid" exactly for a horizontal layout to count as
                ' CJK.
                CJKLayout = If(GetString(MtData.mtJobType, resetPreferences) = "CJKGrid", CJKLayoutEnum.Horizontal, Nothing)
            Case "vertical"
                CJKLayout = CJKLayoutEnum.Vertical
            Case Else
                CJKLayout = Nothing
        End Select
        tempStr = GetString(MtData.mtCJKNoteStyle, resetPreferences)
        ' True only for "inline" in any letter case.
        Me.CJKInlineNotes = (LCase(tempStr) = "inline")
        Me.Concordance = GetBoolean(MtData.mtConcordance, resetPreferences)
        Me.ConcordanceContinueKeyword = GetBoolean(MtData.mtConcContinueKeyword, resetPreferences)
        Me.ConcordanceContinuationChar = GetString(MtData.mtConcContinuationChar, resetPreferences)
        ' True only for the exact text "Before".
        Me.ConcordanceContinuationCharBefore = GetString(MtData.mtConcContinuationCharLocation, resetPreferences) = "Before"
        Me.StudyBible = GetBoolean(MtData.mtStudyBibleLayout, resetPreferences)
        Me.PODCover = GetBoolean(MtData.mtPODCover, resetPreferences)
        ' The page count is read without units and rounded by CInt, with halves going to the even
        ' number.
        Me.PODPages = CInt(GetDouble(MtData.mtPODPages, resetPreferences))
        Me.OMA = GetBoolean(MtData.mtOMA, resetPreferences)
        Me.RTL = GetBoolean(MtData.mtRTL, resetPreferences)
        Me.RequiresIDME = GetBoolean(MtData.mtRequiresIDME, resetPreferences)
        ' True only for the exact text "Right to Left".
        Me.RTLPageBinding = GetString(MtData.mtPageBinding, resetPreferences) = "Right to Left"
        ' A right-to-left binding is kept only for a vertical CJK layout or when IDME is required.
        ' Otherwise it is turned off and "Left to Right" is written to the ini and the metadata.
        If RTLPageBinding AndAlso Me.CJKLayout <> CJKLayoutEnum.Vertical AndAlso Not RequiresIDME Then
            RTLPageBinding = False
            SetString(MtData.mtPageBinding, "Left to Right")
        End If
        Me.ParagraphJustification = GetString(MtData.mtParaJust, resetPreferences)
        Me.TypesetFNotes = GetBoolean(MtData.mtTypesetFNotes, resetPreferences, "yes")
        Me.TypesetXRefs = GetBoolean(MtData.mtTypesetXrefs, resetPreferences, "yes")
        m_DefaultHeader = GetString(MtData.mtDefaultHeader, resetPreferences)
        ' SecondaryDocPrefs refuses to work unless this is True.
        Me.Diglot = GetBoolean(MtData.mtDiglot, resetPreferences)
        Me.DiglotFnFrameAtBottom = GetBoolean(MtData.mtDiglotFnFrameAtBottom, resetPreferences)
        Me.DiglotSecondaryProjectName = GetString(MtData.mtDiglotSecondaryProject, resetPreferences)
        Me.DiglotSecondaryProjectGuid = GetString(MtData.mtDiglotSecondaryProjectGuid, resetPreferences)
        m_DiglotSecondaryProjectColWidth = GetString(MtData.mtDiglotSecondaryProjectColWidth, resetPreferences)
        tempStr = GetString(MtData.mtDiglotAlignmentOptions, resetPreferences)
        ' The stored text must match one of these phrases exactly. Anything else, blank included,
        ' means align chapters.
        Select Case tempStr
            Case "Align Chapters"
                DiglotAlignmentOption = ClsDocPreferences.DiglotAlignmentOptions.AlignChapters
            Case "Align Chapters and Verse Paragraphs"
                DiglotAlignmentOption = ClsDocPreferences.DiglotAlignmentOptions.AlignChaptersAndVerseParagraphs
            Case "Align Chapters and Section Breaks"
                DiglotAlignmentOption = ClsDocPreferences.DiglotAlignmentOptions.AlignChaptersAndSectionHeads
            Case "Align Top of Columns"
                DiglotAlignmentOption = ClsDocPreferences.DiglotAlignmentOptions.AlignTopOfColumnsOnly
            Case "None"
                DiglotAlignmentOption = ClsDocPreferences.DiglotAlignmentOptions.None
            Case Else
                DiglotAlignmentOption = ClsDocPreferences.DiglotAlignmentOptions.AlignChapters
        End Select
        If DiglotAlignmentOption = ClsDocPreferences.DiglotAlignmentOptions.AlignChaptersAndVerseParagraphs Then
            DiglotRespectVersification = GetBoolean(MtData.mtDiglotRespectVersification, resetPreferences)
        Else
            DiglotRespectVersification = False
        End If

        tempStr = GetString(MtData.mtDiglotRunningHeaderSource, resetPreferences)
        ' Blank text leaves the property as it was, which is the enum's first value on a new
        ' instance. Unknown text shows a message and uses the primary text, but the stored text
        ' stays the same, so the next load reports it again.
        Select Case tempStr
            Case "Primary Text"
                DiglotRunningHeaderSource = DiglotRunningHeaderSources.PrimaryText
            Case "Secondary Text"
                DiglotRunningHeaderSource = DiglotRunningHeaderSources.SecondaryText
            Case "Text In Page Outside Column"
                DiglotRunningHeaderSource = DiglotRunningHeaderSources.TextInPageOutsideColumn
            Case ""
                ' Do nothing
            Case Else
                InvalidPreference(MtData.mtDiglotRunningHeaderSource, tempStr, "Primary Text")
                DiglotRunningHeaderSource = DiglotRunningHeaderSources.PrimaryText
        End Select

        tempStr = GetString(MtData.mtDiglotColumnLayout, resetPreferences)
        ' Text that matches neither phrase leaves the column layout as it was.
        Select Case tempStr
            Case "Primary Text in left column"
                DiglotColumnLayout = DiglotColumnLayouts.PrimaryTextInLeftColumn
            Case "Primary Text in outside column"
                DiglotColumnLayout = DiglotColumnLayouts.PrimaryTextInOutsideColumn
        End Select

        tempStr = GetString(MtData.mtDiglotPgNumSource, resetPreferences)
        ' Same handling as the running header source, but only primary and secondary text are
        ' valid here.
        Select Case tempStr
            Case "Primary Text"
                DiglotPgNumSource = DiglotRunningHeaderSources.PrimaryText
            Case "Secondary Text"
                DiglotPgNumSource = DiglotRunningHeaderSources.SecondaryText
            Case ""
                ' Do nothing
            Case Else
                InvalidPreference(MtData.mtDiglotPgNumSource, tempStr, "Primary Text")
                DiglotPgNumSource = DiglotRunningHeaderSources.PrimaryText
        End Select

        tempStr = GetString(MtData.mtNoteFrameStyle, resetPreferences)
        ' "none" and blank both mean a page-wide single column. Any other text that matches no
        ' phrase leaves the style as it was.
        If tempStr = "none" OrElse tempStr = "" Then tempStr = "1 Column - Page Wide"
        Select Case tempStr
            Case "1 Column - Page Wide"
                NoteFrameStyle = NoteFrameStylesEnum.Nf1ColPageWide
            Case "2 Columns - Page Wide"
                NoteFrameStyle = NoteFrameStylesEnum.Nf2ColPageWide
            Case "1 Column - Left"
                NoteFrameStyle = NoteFrameStylesEnum.NfLeftCol
            Case "1 Column - Right"
                NoteFrameStyle = NoteFrameStylesEnum.NfRightCol
            Case "1 Column - Inside"
                NoteFrameStyle = NoteFrameStylesEnum.NfInsideCol
            Case "1 Column - Outside"
                NoteFrameStyle = NoteFrameStylesEnum.NfOutsideCol
        End Select
        Me.NoteGutterRule = GetBoolean(MtData.mtNoteGutterRule, resetPreferences)
        Me.SpaceBetweenFtAndXt = GetBoolean(MtData.mtSpaceBetweenFNoteAndXRef, resetPreferences)

        ' A blank, whitespace-only or negative stored inset turns on the default flag. The value
        ' is then not read through NoteFrameBottomInsetSpacing.
        If String.IsNullOrWhiteSpace(GetString(MtData.mtNoteFrameBottomInsetSpacing, resetPreferences)) Then
            ' Apply default value.
            m_NoteFrameBottomInsetSpacingDefault = True
        Else
            m_NoteFrameBottomInsetSpacingDefault = False
            m_NoteFrameBottomInsetSpacing = UnitUtilities.ConvertStringValueToUnits(GetString(MtData.mtNoteFrameBottomInsetSpacing, resetPreferences), MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas)
            If m_NoteFrameBottomInsetSpacing < 0 Then
                m_NoteFrameBottomInsetSpacingDefault = True
            End If
        End If

        ' Example in picas: page 30, inside 3, outside 3, gutter 1, 2 columns gives (30 - 3 - 3 -
        ' 1) / 2 = 11.5. With 0 columns the Double division gives infinity or NaN rather than an
        ' exception.
        m_DefaultColWidth = (
            m_PageWidth - m_InsideMargin - m_OutsideMargin - (m_ColumnGutter * (Me.NumberOfColumns - 1))) /
            Me.NumberOfColumns
        Me.ChapterNumber = GetString(MtData.mtChapterNumber, resetPreferences)
        Me.PsalmsChapterNumber = GetString(MtData.mtPsalmsChapterNumber, resetPreferences)
        m_IDVersion = GetString(MtData.mtIDVersion, resetPreferences)
        m_ColumnGutterRuleTopOffset = GetDouble(MtData.mtColumnGutterRuleTopOffset, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas)
        m_ColumnGutterRuleBottomOffset = GetDouble(MtData.mtColumnGutterRuleBottomOffset, resetPreferences, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPicas)

        ' For a concordance book such as "CNC" or "NDX", when the general column count is above 0,
        ' the ini's concordance column count replaces it. That count is written back to both
        ' stores, and the column width is worked out again with it.
        If Me.Concordance AndAlso "CNC.NDX".Contains(Me.BookId) AndAlso GetDouble(MtData.mtNumberOfColumns, resetPreferences, MeasuringUnits.MuNone, MeasuringUnits.MuNone) > 0 Then
            ' The number of columns for the concordance is stored in the ini file.
            Me.NumberOfColumns = Convert.ToInt32(Me.iniFile.Read("Settings", "ppconcnumberofcolumns", Me.NumberOfColumns.ToString))

            ' Need to update the metadata
            SetString(MtData.mtNumberOfColumns, Me.NumberOfColumns.ToString)

            m_DefaultColWidth = (
            m_PageWidth - m_InsideMargin - m_OutsideMargin - (m_ColumnGutter * (Me.NumberOfColumns - 1))) /
            Me.NumberOfColumns
        End If

        Me.DefaultComposer = GetString(MtData.mtDefaultComposer, resetPreferences)

        ' Book names are always read without reset, so a reset keeps the book names already in the
        ' metadata unless that entry is blank.
        Dim unpackedbookNames As String = GetString(MtData.mtBookName, False)
        m_DocBookNameInfos = New DocBookNameData()
        m_DocBookNameInfos.UnpackDocBookNamesMetaData(unpackedbookNames)

        tempStr = GetString(MtData.mtSingleChapterBookHideChapterNum, resetPreferences)
        ' Only the two phrases are accepted, in any letter case. Anything else, blank included,
        ' becomes "Hide Chapter Number" and is written to both stores.
        If tempStr.ToLowerInvariant() <> "hide chapter number" AndAlso tempStr.ToLowerInvariant() <> "show chapter number" Then
            tempStr = "Hide Chapter Number"
            SetString(MtData.mtSingleChapterBookHideChapterNum, tempStr)
        End If
        ' After the check above, the text is one of the two phrases, so its first word decides.
        m_SingleChapterBookHideChapterNumber = tempStr.StartsWith("hide", StringComparison.InvariantCultureIgnoreCase)
        m_ShowFigReference = GetBoolean(MtData.mtShowFigReference, resetPreferences)

        Me.MarginalAnchoredVerses = GetBoolean(MtData.mtMarginalVerses, resetPreferences)
        Me.MarginalVersesLocation = GetString(MtData.mtMarginalVersesLocation, resetPreferences)
        ' Free text is reduced to one keyword by the first match in this order. Example: "Outside
        ' margin" gives "outside", and "Left inside" gives "inside". Text with none of the words
        ' is kept as it is.
        If Me.MarginalVersesLocation.ToLowerInvariant().Contains("outside") Then
            Me.MarginalVersesLocation = "outside"
        ElseIf Me.MarginalVersesLocation.ToLowerInvariant().Contains("inside") Then
            Me.MarginalVersesLocation = "inside"
        ElseIf Me.MarginalVersesLocation.ToLowerInvariant().Contains("left") Then
            Me.MarginalVersesLocation = "left"
        ElseIf Me.MarginalVersesLocation.ToLowerInvariant().Contains("right") Then
            Me.MarginalVersesLocation = "right"
        End If
        Me.MarginalVersesAnchoredInsetSpacing = GetString(MtData.mtMarginalVersesOffset, resetPreferences)
        Me.MarginalVersesHideInBody = GetBoolean(MtData.mtMarginalVersesHideInBody, resetPreferences)
        Me.MarginalVersesTextMarker = GetString(MtData.mtMarginalVersesTextMarker, resetPreferences)
        Me.MarginalVersesToShow = GetString(MtData.mtMarginalVersesToShow, resetPreferences)
        ' The verses-to-show and poetry-marker values are reduced the same way: "all" is checked
        ' before "middle", and other text is kept.
        If Me.MarginalVersesToShow.ToLowerInvariant().Contains("all") Then
            Me.MarginalVersesToShow = "all"
        ElseIf Me.MarginalVersesToShow.ToLowerInvariant().Contains("middle") Then
            Me.MarginalVersesToShow = "middle"
        End If
        Me.MarginalVersesPoetryMarkers = GetString(MtData.mtMarginalVersesPoetryMarkers, resetPreferences)
        If Me.MarginalVersesPoetryMarkers.ToLowerInvariant().Contains("all") Then
            Me.MarginalVersesPoetryMarkers = "all"
        ElseIf Me.MarginalVersesPoetryMarkers.ToLowerInvariant().Contains("middle") Then
            Me.MarginalVersesPoetryMarkers = "middle"
        End If

        tempStr = GetString(MtData.mtImageToCaptionSpace, resetPreferences)
        ' A blank caption space is held as -1, which ImageToCaptionSpace reads as "use the ascent
        ' height".
        If tempStr = "" Then
            Me.m_ImageToCaptionSpaceInPicas = -1
        Else
            Me.m_ImageToCaptionSpaceInPicas = UnitUtilities.ConvertStringValueToUnits(
                tempStr,
                MeasuringUnits.MuPoints,
                MeasuringUnits.MuPicas)
        End If

        Me.HideFnoteCallee = GetBoolean(MtData.mtHideFnoteCallee, resetPreferences)
        Me.HideXrefCallee = GetBoolean(MtData.mtHideXrefCallee, resetPreferences)
        Me.ProjectName = GetString(MtData.mtProjectName, resetPreferences)
        Me.ProjectGuid = GetString(MtData.mtProjectGuid, resetPreferences)
    End Sub

    ''' <summary>
    ''' Shows the problem in a message box with English and localized text. The stored value is not
    ''' changed; the caller assigns the replacement to the property.
    ''' </summary>
    Private Shared Sub InvalidPreference(ByVal mtData As MtData, ByVal value As String, ByVal defaultValue As String)
        Dim localMessage As String = String.Format(NetLoc.Localizer.Str("The metadata field, {0}, has an invalid value ""{1}"". ""{2}"" will be used instead."),
                                                    mtData.ToString, value, defaultValue)
        Dim englishMessage As String = String.Format("The metadata field, {0}, has an invalid value ""{1}"". ""{2}"" will be used instead.",
                                                    mtData.ToString, value, defaultValue)
        UI.TestableMessageBox(englishMessage,
                             localMessage, "Metadata Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Reads a yes/no field. A secondary instance reads the ini alone. A primary instance keeps the
    ''' metadata in step with the ini and falls back to the default when both are blank. Only "yes"
    ''' or "true", in any letter case, give True, and a few other spellings are handled below.
    ''' </summary>
    Private Function GetBoolean(ByVal datatype As MtData, ByVal resetPreferences As Boolean, Optional ByVal defaultValue As String = "no") As Boolean
        Dim l_Temp As String
        Dim result As Boolean
        ' Secondary instance: a blank ini value takes the default, and anything other than yes or
        ' true means False.
        If isSecondaryProjectPrefs Then
            l_Temp = GetParameterValue(datatype)
            If Len(l_Temp) = 0 Then l_Temp = defaultValue
            result = (LCase(l_Temp) = "yes" OrElse LCase(l_Temp) = "true")
        Else
            ' On reset, the ini value (or the default when it is blank) is copied over the
            ' metadata before the usual read.
            If resetPreferences Then
                l_Temp = GetParameterValue(datatype)
                TempCheckValue(defaultValue, l_Temp)
                If Len(l_Temp) = 0 Then
                    l_Temp = defaultValue
                    TempCheckValue(defaultValue, l_Temp)
                End If
                SetMetaData(datatype, l_Temp)
                TempCheckValue(defaultValue, l_Temp)
            End If
            TempCheckValue(defaultValue, metadata(datatype))

            ' A blank metadata entry is filled in lower case from the ini or, when that is blank
            ' too, from the default. So "No" as a default is stored as "no".
            If metadata(datatype) = "" Then
                If LCase(GetParameterValue(datatype)) = "" Then
                    SetMetaData(datatype, LCase(defaultValue))
                Else
                    SetMetaData(datatype, LCase(GetParameterValue(datatype)))
                End If
            End If
            TempCheckValue(defaultValue, metadata(datatype))
            result = (LCase(metadata(datatype)) = "yes" OrElse LCase(metadata(datatype)) = "true")
            ' A value that is none of yes, no, true or false is reported once. "sí" counts as
            ' True; other text goes to CBool, which accepts numeric strings and throws
            ' InvalidCastException for words such as "maybe".
            If Not result AndAlso LCase(metadata(datatype)) <> "no" AndAlso LCase(metadata(datatype)) <> "false" Then
                If PtxUtils.ErrorUtils.IsFirstTime() Then
                    Trace.Fail("clsDocPreferences 998")
                End If
                If LCase(metadata(datatype)) = "sí" Then
                    result = True
                Else
                    result = CBool(LCase(metadata(datatype)))
                End If
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Only logs a stack trace; it never changes a value. It checks only fields whose default is
    ''' "no", and then logs any text other than yes, no, true, false or blank.
    ''' </summary>
    Private Sub TempCheckValue(ByVal defaultValue As String, ByVal actualValue As String)
        If defaultValue.ToLowerInvariant() = "no" Then
            Select Case actualValue.ToLowerInvariant()
                Case "yes", "no", "true", "false", ""
                    ' Proper yes/no value
                Case Else
                    PtxUtils.ErrorUtils.LogStackTrace("Actual value: " & actualValue)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reads a number with an optional unit change. A secondary instance reads the trimmed ini
    ''' value; a primary instance fills or resets the metadata from the ini first. Blank becomes
    ''' "0", and ConvertStringValueToUnits turns the text from the field's default unit into the
    ''' wanted one.
    ''' </summary>
    Private Function GetDouble(ByVal datatype As MtData, ByVal resetPreferences As Boolean, Optional ByVal defaultMeasureSys As MeasuringUnits = MeasuringUnits.MuNone, Optional ByVal returnMeasureSys As MeasuringUnits = MeasuringUnits.MuNone) As Double
        Dim sTemp As String
        If isSecondaryProjectPrefs Then
            sTemp = Trim(GetParameterValue(datatype))
        Else
            If resetPreferences Then SetMetaData(datatype, GetParameterValue(datatype))
            If metadata(datatype) = "" Then SetMetaData(datatype, GetParameterValue(datatype))
            sTemp = Trim(metadata(datatype))
        End If

        ' So a missing entry gives 0 in every unit, which the column count, glyph scale and page
        ' count checks rely on.
        If sTemp = "" Then
            sTemp = "0"
        End If

        Dim returnDbl As Double
        returnDbl = UnitUtilities.ConvertStringValueToUnits(sTemp, defaultMeasureSys, returnMeasureSys)

        Return returnDbl
    End Function

    ''' <summary>
    ''' Reads text. A secondary instance reads the ini. A primary instance reads the metadata,
    ''' filling it from the ini when it is blank or on reset.
    ''' </summary>
    Private Function GetString(ByVal datatype As MtData, ByVal resetPreferences As Boolean) As String
        Dim l_Temp As String
        If isSecondaryProjectPrefs Then
            l_Temp = GetParameterValue(datatype)
        Else
            If resetPreferences Then SetMetaData(datatype, GetParameterValue(datatype))
            If metadata(datatype) = "" Then SetMetaData(datatype, GetParameterValue(datatype))
            l_Temp = metadata(datatype)
            ' SetString stores at most 501 characters in the metadata. So a value over 500
            ' characters there may be cut short, and the full value is read from the ini instead.
            If l_Temp.Length > 500 Then l_Temp = GetParameterValue(datatype)
        End If
        Return l_Temp
    End Function

    ''' <summary>
    ''' Stores "Yes" or "No". GetBoolean compares in lower case, so both read back correctly.
    ''' </summary>
    Private Sub SetBoolean(ByVal datatype As MtData, ByVal value As Boolean)
        Dim s As String = "Yes"
        If Not value Then
            s = "No"
        End If
        SetString(datatype, s)
    End Sub

    ''' <summary>
    ''' Every setter comes here. The full value goes to the ini, which is saved at once. The
    ''' metadata gets at most its first 501 characters, which GetString recognises as too long and
    ''' reads from the ini.
    ''' </summary>
    Private Sub SetString(ByVal datatype As MtData, ByVal value As String)
        SetParameterValue(datatype, value)
        SetMetaData(datatype, StringUtilities.Left(value, 501))
    End Sub

    ''' <summary>
    ''' Writes nothing for a secondary instance. Being Overridable, a derived class can change where
    ''' metadata goes.
    ''' </summary>
    Protected Overridable Sub SetMetaData(ByVal datatype As MtData, ByVal data As String)
        If Me.hasMetadata Then
            metadata(datatype) = data
        End If
    End Sub

    ''' <summary>
    ''' Reads the ini entry in the Settings section under the lower-case parameter name and strips
    ''' one pair of enclosing braces. Example: "{2 Columns}" gives "2 Columns".
    ''' </summary>
    Private Function GetParameterValue(ByVal datatype As MtData) As String
        Dim l_Temp As String = ""
        If Not IsNothing(iniFile) Then
            l_Temp = iniFile.Read("Settings", Me.ParameterName(datatype).ToLowerInvariant(), "")

            If l_Temp.StartsWith("{") AndAlso l_Temp.EndsWith("}") Then
                ' Remove curly braces around INI values.
                l_Temp = l_Temp.Substring(1, l_Temp.Length - 2)
            End If
        End If

        If Len(l_Temp) = 0 Then
            'Don't try to access scripture settings if not needed (such as tests that create diglot jig projects 
            'but don't initialize a Paratext project)
            If Me.Job Is Nothing OrElse Me.Job.JobCreationPaVersion < JobCreatedTypes.PA3 Then
                ' Paratext project settings are looked up with the mixed-case name, while the ini
                ' key above is lower-cased.
                Return m_Scr.Settings.GetSetting(ParameterName(datatype), "")
            End If
        End If
        Return l_Temp
    End Function

    ''' <summary>
    ''' Each call saves the whole file, so a setter's change is on disk before it returns.
    ''' </summary>
    Private Sub SetParameterValue(ByVal datatype As MtData, ByVal value As String)
        If Not IsNothing(iniFile) Then
            iniFile.Write("Settings", Me.ParameterName(datatype).ToLowerInvariant(), value)
            iniFile.Save()
        End If
    End Sub

    ''' <summary>
    ''' Maps a metadata field to its ini and Paratext setting name. Most names are the field name
    ''' with "mt" replaced by "pp"; the fields listed here have names that do not follow that rule.
    ''' </summary>
    Private Function ParameterName(ByVal datatype As MtData) As String
        If datatype = MtData.mtHeaderChapVerseSeparator Then
            Return "ppRunningHeaderChapterVerseSeparator"
        ElseIf datatype = MtData.mtHeaderConsecutiveSeparator Then
            Return "ppRunningHeaderConsecutiveSeparator"
        ElseIf datatype = MtData.mtHeaderIncludeVerseNumber Then
            Return "ppRunningHeaderIncludeVerses"
        ElseIf datatype = MtData.mtHeaderNonConsecutiveSeparator Then
            Return "ppRunningHeaderNonConsecutiveSeparator"
        ElseIf datatype = MtData.mtHeaderNonConsecutiveSeparatorVerseOnly Then
            Return "ppRunningHeaderNonConsecutiveSeparatorVerseOnly"
        ElseIf datatype = MtData.mtHeaderPageNumberLocation Then
            Return "ppRunningHeaderPageNumberLocation"
        ElseIf datatype = MtData.mtHeaderReferenceLocation Then
            Return "ppRunningHeaderReferenceLocation"
        ElseIf datatype = MtData.mtHeaderSpaceBelow Then
            Return "ppRunningHeaderSpaceBelow"
        ElseIf datatype = MtData.mtFnoteRenumberingOptions Then
            Return "ppFnoteNumbering"
        ElseIf datatype = MtData.mtXrefRenumberingOptions Then
            Return "ppXrefNumbering"
        ElseIf datatype = MtData.mtEFnoteRenumberingOptions Then
            Return "ppEFnoteNumbering"
        ElseIf datatype = MtData.mtDefaultFontName Then
            Return "ppFontName"
        ElseIf datatype = MtData.mtDefaultFontSize Then
            Return "ppFontSize"
        ElseIf datatype = MtData.mtNoteOnNewline Then
            Return "ppNoteOnNewline"
        ElseIf datatype = MtData.mtCJKLayout Then
            Return "ppChineseJapaneseLayout"
        ElseIf datatype = MtData.mtConcContinuationCharLocation Then
            Return "ppConcContinuationCharLoc"
        ElseIf datatype = MtData.mtStudyBibleLayout Then
            Return "ppStudyBible"
        ElseIf datatype = MtData.mtRequiresIDME Then
            Return "ppIDME"
        ElseIf datatype = MtData.mtParaJust Then
            Return "ppParagraphJustification"
        ElseIf datatype = MtData.mtDefaultComposer Then
            Return "ppNRComposer"
        ElseIf datatype = MtData.mtNoteLineSize Then
            Return "ppSpacingInterlineNotes"
        ElseIf datatype = MtData.mtBodyLineSize Then
            Return "ppSpacingInterline"
        ElseIf datatype = MtData.mtTopMargin Then
            Return "ppMarginTop"
        ElseIf datatype = MtData.mtBottomMargin Then
            Return "ppMarginBottom"
        ElseIf datatype = MtData.mtInsideMargin Then
            Return "ppMarginInside"
        ElseIf datatype = MtData.mtOutsideMargin Then
            Return "ppMarginOutside"
        ElseIf datatype = MtData.mtNoteFrameBottomInsetSpacing Then
            Return "ppNoteframeBIS"
        Else
            ' Example: mtRTL gives "ppRTL" and mtDiglot gives "ppDiglot". Every "mt" in the name
            ' is replaced, not only the first.
            Return datatype.ToString.Replace("mt", "pp")
        End If
    End Function

    Private m_PageNumberScriptName As String
    Private m_ChapterNumberScriptName As String
    Private m_VerseNumberScriptName As String
    Private m_IDVersion As String
    Private m_PADataVersion As String ' Includes version and indesign script version used to create the pages, also custom job
    Private m_DocBookNameInfos As DocBookNameData
    ''' <summary>
    ''' The setter packs the book name data into one string for both stores; GetDocumentPreferences
    ''' unpacks it the same way when loading.
    ''' </summary>
    Public Property BookNameInfos() As DocBookNameData Implements Interfaces.IDocPreferences.BookNameInfos
        Get
            Return (m_DocBookNameInfos)
        End Get
        Set(ByVal Value As DocBookNameData)
            m_DocBookNameInfos = Value
            SetString(MtData.mtBookName, Value.PackForDocBookNamesMetaData)
        End Set
    End Property
    Private m_DefaultHeader As String
    Public Property DefaultHeader() As String
        Get
            Return m_DefaultHeader
        End Get
        Set(ByVal Value As String)
            m_DefaultHeader = Value
            SetString(MtData.mtDefaultHeader, Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when no book names were loaded; otherwise the lookup by code is left to the
    ''' book name data.
    ''' </summary>
    Public Function BookNameInfo(ByVal code As String) As DocBookNameInfo
        If m_DocBookNameInfos.Count > 0 Then
            Return m_DocBookNameInfos.BookNameInfo(code)
        Else
            Return Nothing
        End If
    End Function

    Private m_SingleChapterBookHideChapterNumber As Boolean
    ''' <summary>
    ''' Write-only: the stored flag is read by ShowSingleChapterNumber, and the setter stores one of
    ''' the two phrases that loading accepts.
    ''' </summary>
    Public WriteOnly Property SingleChapterBookHideChapterNum() As Boolean
        Set(ByVal value As Boolean)
            m_SingleChapterBookHideChapterNumber = value
            If value Then
                SetString(MtData.mtSingleChapterBookHideChapterNum, "Hide Chapter Number")
            Else
                SetString(MtData.mtSingleChapterBookHideChapterNum, "Show Chapter Number")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting this stores the version in both places. PACreationVersion reads the field only while
    ''' its own cached value is still 0.
    ''' </summary>
    Public Property PADataVersion() As String
        Get
            Return (m_PADataVersion)
        End Get
        Set(ByVal Value As String)
            m_PADataVersion = Value
            SetString(MtData.mtPADataVersion, Value)
        End Set
    End Property

    ''' <summary>
    ''' Loaded from the mtIDVersion field and written back through SetString like the other text
    ''' settings.
    ''' </summary>
    Public Property RequiredIDVersion() As String
        Get
            Return (m_IDVersion)
        End Get
        Set(ByVal Value As String)
            m_IDVersion = Value
            SetString(MtData.mtIDVersion, Value)
        End Set
    End Property

    Private m_HeaderConsecutiveSeparator As String
    ''' <summary>
    ''' The setter stores the value exactly as given. Example: an em dash is stored as the
    ''' character, while loading changes only the words "emdash", "endash" and "figurespace".
    ''' </summary>
    Public Property HeaderConsecutiveSeparator() As String Implements Interfaces.IDocumentHeaderPreferences.HeaderConsecutiveSeparator
        Get
            Return m_HeaderConsecutiveSeparator
        End Get
        Set(ByVal Value As String)
            m_HeaderConsecutiveSeparator = Value
            SetString(MtData.mtHeaderConsecutiveSeparator, Value)
        End Set
    End Property

    ''' <summary>
    ''' Unlike HeaderConsecutiveSeparator, these three are plain auto properties: assigning them
    ''' changes only this instance and writes nothing to the ini or metadata.
    ''' </summary>
    Public Property HeaderNonConsecutiveSeparator() As String Implements Interfaces.IDocumentHeaderPreferences.HeaderNonConsecutiveSeparator
    Public Property HeaderNonConsecutiveSeparatorVerseOnly() As String Implements Interfaces.IDocumentHeaderPreferences.HeaderNonConsecutiveSeparatorVerseOnly
    Public Property HeaderChapVerseSeparator() As String Implements Interfaces.IDocumentHeaderPreferences.HeaderChapVerseSeparator
    ''' <summary>Between the book name and the chapter in running headers: a figure space, as the older rules always give.</summary>
    Public Property HeaderBookChapterSeparator As String = ChrW(&H2007) Implements Interfaces.IDocumentHeaderPreferences.HeaderBookChapterSeparator
    ''' <summary>Cross references follow the one notes-on-separate-lines setting.</summary>
    Private Property XRefsOnSeparateLines As Boolean Implements IDocumentNotePreferences.XRefsOnSeparateLines
        Get
            Return FootnotesOnSeparateLines
        End Get
        Set(value As Boolean)
            FootnotesOnSeparateLines = value
        End Set
    End Property

    ''' <summary>
    ''' The three script name properties keep the loaded text and write any new value through
    ''' SetString.
    ''' </summary>
    Public Property PageNumberScriptName() As String
        Get
            Return m_PageNumberScriptName
        End Get
        Set(ByVal Value As String)
            m_PageNumberScriptName = Value
            SetString(MtData.mtPageNumberScriptName, Value)
        End Set
    End Property

    Public Property ChapterNumberScriptName() As String
        Get
            Return m_ChapterNumberScriptName
        End Get
        Set(ByVal Value As String)
            m_ChapterNumberScriptName = Value
            SetString(MtData.mtChapterNumberScriptName, Value)
        End Set
    End Property

    Public Property VerseNumberScriptName() As String
        Get
            Return m_VerseNumberScriptName
        End Get
        Set(ByVal Value As String)
            m_VerseNumberScriptName = Value
            SetString(MtData.mtVerseNumberScriptName, Value)
        End Set
    End Property

    ''' <summary>
    ''' The nine slots are created from stored code strings in GetDocumentPreferences, and the query
    ''' members above read them. Before loading they are Nothing.
    ''' </summary>
    Private m_HeaderInsideLP As Headers.HeaderContentsOptions
    Private m_HeaderCenterLP As Headers.HeaderContentsOptions
    Private m_HeaderOutsideLP As Headers.HeaderContentsOptions
    Private m_HeaderInsideRP As Headers.HeaderContentsOptions
    Private m_HeaderCenterRP As Headers.HeaderContentsOptions
    Private m_HeaderOutsideRP As Headers.HeaderContentsOptions
    Private m_FooterInside As Headers.HeaderContentsOptions
    Private m_FooterCenter As Headers.HeaderContentsOptions
    Private m_FooterOutside As Headers.HeaderContentsOptions
    ''' <summary>
    ''' Each slot's setter replaces the slot and stores its codes through GetINICodes, the same form
    ''' that loading parses.
    ''' </summary>
    Public Property HeaderOutsideLP As Headers.HeaderContentsOptions
        Get
            Return m_HeaderOutsideLP
        End Get
        Set(ByVal Value As Headers.HeaderContentsOptions)
            m_HeaderOutsideLP = Value
            SetString(MtData.mtHeaderOutsideLP, Value.GetINICodes())
        End Set
    End Property
    Public Property HeaderCenterLP As Headers.HeaderContentsOptions
        Get
            Return m_HeaderCenterLP
        End Get
        Set(ByVal Value As Headers.HeaderContentsOptions)
            m_HeaderCenterLP = Value
            SetString(MtData.mtHeaderCenterLP, Value.GetINICodes())
        End Set
    End Property
    Public Property HeaderInsideLP As Headers.HeaderContentsOptions
        Get
            Return m_HeaderInsideLP
        End Get
        Set(ByVal Value As Headers.HeaderContentsOptions)
            m_HeaderInsideLP = Value
            SetString(MtData.mtHeaderInsideLP, Value.GetINICodes())
        End Set
    End Property
    Public Property HeaderOutsideRP As Headers.HeaderContentsOptions
        Get
            Return m_HeaderOutsideRP
        End Get
        Set(ByVal Value As Headers.HeaderContentsOptions)
            m_HeaderOutsideRP = Value
            SetString(MtData.mtHeaderOutsideRP, Value.GetINICodes())
        End Set
    End Property
    Public Property HeaderCenterRP As Headers.HeaderContentsOptions
        Get
            Return m_HeaderCenterRP
        End Get
        Set(ByVal Value As Headers.HeaderContentsOptions)
            m_HeaderCenterRP = Value
            SetString(MtData.mtHeaderCenterRP, Value.GetINICodes())
        End Set
    End Property
    Public Property HeaderInsideRP As Headers.HeaderContentsOptions
        Get
            Return m_HeaderInsideRP
        End Get
        Set(ByVal Value As Headers.HeaderContentsOptions)
            m_HeaderInsideRP = Value
            SetString(MtData.mtHeaderInsideRP, Value.GetINICodes())
        End Set
    End Property
    Public Property FooterOutside As Headers.HeaderContentsOptions
        Get
            Return m_FooterOutside
        End Get
        Set(ByVal Value As Headers.HeaderContentsOptions)
            m_FooterOutside = Value
            SetString(MtData.mtFooterOutside, Value.GetINICodes())
        End Set
    End Property
    Public Property FooterCenter As Headers.HeaderContentsOptions
        Get
            Return m_FooterCenter
        End Get
        Set(ByVal Value As Headers.HeaderContentsOptions)
            m_FooterCenter = Value
            SetString(MtData.mtFooterCenter, Value.GetINICodes())
        End Set
    End Property
    Public Property FooterInside As Headers.HeaderContentsOptions
        Get
            Return m_FooterInside
        End Get
        Set(ByVal Value As Headers.HeaderContentsOptions)
            m_FooterInside = Value
            SetString(MtData.mtFooterInside, Value.GetINICodes())
        End Set
    End Property

    Private m_HeaderReferenceHandling As HeaderContentsEnum
    ''' <summary>
    ''' The setter stores the enum's number as text. Example: a value of 2 is stored as "2", which
    ''' the Enum.TryParse in GetDocumentPreferences reads back.
    ''' </summary>
    Public Property HeaderReferenceHandling As HeaderContentsEnum
        Get
            Return m_HeaderReferenceHandling
        End Get
        Set(ByVal Value As HeaderContentsEnum)
            m_HeaderReferenceHandling = Value
            SetString(MtData.mtHeaderReferenceHandling, CInt(Value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' Applies the running header source rule below to one page side.
    ''' </summary>
    Public Function RunningHeaderUseSecondarySource(ByVal isLeft As Boolean) As Boolean
        Return Me.UseSecondarySource(Me.DiglotRunningHeaderSource, isLeft)
    End Function
    ''' <summary>
    ''' Applies the same rule with the page number source, which can only be primary or secondary
    ''' text once loaded.
    ''' </summary>
    Public Function PgNumUseSecondarySource(ByVal isLeft As Boolean) As Boolean
        Return Me.UseSecondarySource(Me.DiglotPgNumSource, isLeft)
    End Function
    ''' <summary>
    ''' An explicit secondary or primary source decides the answer. For any other source, primary
    ''' text in the outside column keeps the primary; otherwise right-hand pages use the secondary.
    ''' Example: text from the page's outside column, left-column layout, right page gives True.
    ''' </summary>
    Private ReadOnly Property UseSecondarySource(ByVal source As DiglotRunningHeaderSources, ByVal isLeft As Boolean) As Boolean
        Get
            If source = DiglotRunningHeaderSources.SecondaryText Then
                Return True
            ElseIf source = DiglotRunningHeaderSources.PrimaryText Then
                Return False
            ElseIf Me.DiglotColumnLayout = DiglotColumnLayouts.PrimaryTextInOutsideColumn Then
                Return False
            Else
                Return Not isLeft
            End If
        End Get
    End Property

    ''' <summary>
    ''' Answers from the flags loaded from the settings file in InitBase.
    ''' </summary>
    Public Function BreakingChangeValue(ByVal breakingChange As BreakingChangesEnum) As Boolean Implements Interfaces.IDocPreferences.BreakingChangeValue
        Return breakingChanges(breakingChange)
    End Function

    Private m_MarginalAnchoredVerses As Boolean
    ''' <summary>
    ''' Held in memory only; the setter writes nothing back, unlike most persisted settings here.
    ''' </summary>
    Public Property MarginalAnchoredVerses As Boolean
        Get
            Return m_MarginalAnchoredVerses
        End Get
        Set(ByVal Value As Boolean)
            m_MarginalAnchoredVerses = Value
        End Set
    End Property
    ''' <summary>
    ''' The marginal verse fields are loaded in GetDocumentPreferences. Location, verses to show and
    ''' poetry markers are reduced to single keywords where the text contains one.
    ''' </summary>
    Public MarginalVersesLocation As String
    Public MarginalVersesAnchoredInsetSpacing As String
    Public MarginalVersesToShow As String
    Public MarginalVersesHideInBody As Boolean
    Public MarginalVersesPoetryMarkers As String
    Public MarginalVersesTextMarker As String
    Public HideFnoteCallee As Boolean
    Public HideXrefCallee As Boolean

    ''' <summary>
    ''' Caption space in picas, or -1 when none is set.
    ''' </summary>
    Private m_ImageToCaptionSpaceInPicas As Double

#Region "Interface definitions"
    ''' <summary>
    ''' Showing is the answer whenever hiding is off. Otherwise a book shows its chapter number only
    ''' when its versification has more than one chapter. Example: a book whose last chapter is 1
    ''' gives False, so the number is hidden.
    ''' </summary>
    Public Function ShowSingleChapterNumber(ByVal id As String) As Boolean Implements Interfaces.IDocumentHeaderPreferences.ShowSingleChapterNumber
        If Not m_SingleChapterBookHideChapterNumber Then
            Return True
        End If
        Dim bookNum As Integer = SIL.Scripture.Canon.BookIdToNumber(id, True)
        ' A book id that gives no positive book number never shows the number.
        If bookNum <= 0 Then
            Return False
        End If
        ' Without a Paratext project in test mode, a fixed list of single-chapter books stands in
        ' for the versification lookup.
        If IsNothing(m_Scr) AndAlso UI.TestMode Then
            ' For unit tests - assume we want to match usual publications
            Return id <> "OBA" AndAlso id <> "PHM" AndAlso id <> "2JN" AndAlso id <> "3JN" AndAlso id <> "JUD"
        Else
            Return m_Scr.Settings.Versification.GetLastChapter(bookNum) <> 1
        End If
    End Function

#End Region

#Region "Backup, reset, and expert properties"

    ''' <summary>
    ''' Copies the current metadata into the document's backup store once. Slot 1 of the backup
    ''' serves as the done-marker and is written last, so a nonblank slot 1 means the copy has
    ''' finished.
    ''' </summary>
    Public Sub BackupOriginalMetadata()
        Dim metadataBackup As DocumentMetadata = DocumentMetadata.OriginalMetadata(m_IdDoc)
        If metadataBackup(1) <> "" Then
            Exit Sub
        End If
        Dim LastMd As Integer = DocumentMetadata.PropertyNames.Length
        ' Copies slots 2 to the number of property names, inclusive; slot 1 is handled after the
        ' loop.
        For index As Integer = 2 To LastMd
            metadataBackup(index) = metadata(index)
        Next
        ' A blank slot 1 is stored as "1", so the marker is nonblank even when the metadata had
        ' nothing there.
        Dim s As String = metadata(1)
        If s = "" Then
            s = "1"
        End If
        metadataBackup(1) = s
    End Sub

    ''' <summary>
    ''' Collects each metadata field's parameter name and its ini value, or the Paratext setting for
    ''' older or job-less documents. The document metadata is not used. A name shared by two fields
    ''' keeps the later value.
    ''' </summary>
    Public Function GetSavedPreferences() As System.Collections.Specialized.NameValueCollection
        Dim col As New System.Collections.Specialized.NameValueCollection()
        For Each e As MtData In [Enum].GetValues(GetType(MtData))
            col.Set(ParameterName(e), GetParameterValue(e))
        Next
        Return col
    End Function

#End Region

    ''' <summary>
    ''' The order matters: AlignChapters is the enum's default value, and the loading code maps the
    ''' stored phrases to these members by name.
    ''' </summary>
    Public Enum DiglotAlignmentOptions
        AlignChapters
        AlignChaptersAndVerseParagraphs
        AlignChaptersAndSectionHeads
        AlignTopOfColumnsOnly
        None
    End Enum

    ''' <summary>
    ''' Cache for the widening conversion below, created on the first conversion and reused after
    ''' that.
    ''' </summary>
    Private m_PADocPreferences As PADocPreferences

    ''' <summary>A CJK grid job (the program's preferences decide it; they throw when InDesign is not the CJK one).</summary>
    Public ReadOnly Property IsCJKJob As Boolean
        Get
            ' Converts this instance, creating its PADocPreferences on first use, and asks that
            ' object.
            Return CType(Me, PADocPreferences).IsCJKJob
        End Get
    End Property

    ''' <summary>
    ''' The program's members that work on a document's preferences take them as PADocPreferences:
    ''' they get the same document's preferences, read from the same metadata and ini file.
    ''' </summary>
    Public Shared Widening Operator CType(docPrefs As ClsDocPreferences) As PADocPreferences
        ' Nothing converts to Nothing.
        If docPrefs Is Nothing Then Return Nothing
        ' Created once with reset off, so building it does not copy ini values over the metadata
        ' again. It takes this instance's project, document, secondary flag and job.
        If docPrefs.m_PADocPreferences Is Nothing Then
            docPrefs.m_PADocPreferences = New PADocPreferences(docPrefs.m_Scr, docPrefs.m_IdDoc, False, docPrefs.isSecondaryProjectPrefs, docPrefs.m_Job)
        End If
        Return docPrefs.m_PADocPreferences
    End Operator
End Class
End Namespace
