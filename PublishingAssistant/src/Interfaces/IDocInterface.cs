/*
 * Declares the layout operations a particular kind of document supplies, from creating, appending
 * and closing the InDesign document to adjusting pages, placing notes and illustrations,
 * rebuilding rules and headers, and reporting white space; most page operations take a start page
 * and a onePageOnly flag.
 */
namespace PublishingAssistant.Interfaces
{
	/// <summary>
	/// The page-layout work of one kind of document in the VB program (ClsBBDocument,
	/// ClsBBVDocument, ClsDGDocument, ClsSBDocument, ClsCONCDocument).
	/// </summary>
	public interface IDocInterface
	{
		/// <summary>
		/// Takes in one call the InDesign document, preferences, Paratext text, adjustment
		/// settings, program document, book and job that ICommonDocumentProcedures exposes as
		/// properties.
		/// </summary>
		void Init(InDesign.Document idDoc, IDocPreferences docPreferences, Paratext.Data.ScrText scrText, AdjustmentProperties adjustmentProperties,
			IDocument doc, InDesign.Book idBook, Job job);
		bool Create(string docName);
		bool Append(string docName);
		void Close();
		void AddPage(bool adjAfterInsert, bool useLibraryContent);
		bool AdjustPage(InDesign.Page startPage, bool onePageOnly, bool handleHeaders, bool resetPagesFirst, bool doNotShrink);
		bool AdjustText(AdjustTextTypes adjustType, bool oneLineOnly);
		void ApplyDefaultMasterToAllPages();
		void MoveNote(IDTextFrame tf, InDesign.InsertionPoint idSel);
		void SplitNotesFrame(IDTextFrame tf, bool unSplit);
		void SaveNoteEdits(InDesign.Page pg, bool allPages, int totalDocs, int currentDoc);
		void SaveCaptionEdits();
		void InsertIllustrations(InDesign.Page startPage);
		void PlaceNotesOnPages(InDesign.Page startPage, bool onePageOnly, bool validate);
		void SetupObjectStyles();
		bool ValidatePages(InDesign.Page startPage, bool onePageOnly, bool validateColumns);
		bool RebuildGutterRules(InDesign.Page startPage, bool onePageOnly);
		void RebuildMarginalVerses(InDesign.Page startPage, bool onePageOnly);
		bool UpdateHeaders(InDesign.Page startPage, bool onePageOnly, bool withProgressBar);
		void ShowLibraryManager();
		string HarvestFigureInformation();
		/// <summary>
		/// Eight ref doubles in two sets of four, primary then secondary, so the implementation can
		/// update the caller's totals in place.
		/// </summary>
		void WhiteSpaceReport(ref double totalBodyPrimary, ref double totalFootnotePrimary, ref double extraBodySpacePrimary,
			ref double footNoteSpacePrimary, ref double totalBodySecondary, ref double totalFootnoteSecondary,
			ref double extraBodySpaceSecondary, ref double footNoteSpaceSecondary);
	}
}
