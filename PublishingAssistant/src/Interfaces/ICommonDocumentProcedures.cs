/*
 * Declares what every kind of document shares: read-only access to its program document, InDesign
 * document, book, job, Paratext text and settings, plus set-up steps and page operations taking a
 * start page and onePageOnly flag.
 */
namespace PublishingAssistant.Interfaces
{
	/// <summary>
	/// The work that all kinds of documents of the VB program share (its
	/// ClsCommonDocumentProcedures), as the pages reach it.
	/// </summary>
	public interface ICommonDocumentProcedures
	{
		IDocument Doc { get; }
		string DocName { get; }
		IDocPreferences DocPrefs { get; }
		/// <summary>
		/// The InDesign document itself, separate from Doc, the program's own IDocument.
		/// </summary>
		InDesign.Document IdDoc { get; }
		InDesign.Book IdBook { get; }
		Job Job { get; }
		Paratext.Data.ScrText ScrText { get; }
		AdjustmentProperties AdjustmentProps { get; }
		bool Create(string docName);
		bool AdjustText(AdjustTextTypes adjustType, bool oneLineOnly);
		void ApplyDefaultMasterToAllPages();
		void SetupObjectStyles();
		void SetupMasterPages();
		void SetupDocumentPreferences();
		void LoadAllStyles(string stylesFileName);
		void LabelBodyFrames(InDesign.Page page);
		string HarvestFigureInformation();
		/// <summary>
		/// Unlike the other page operations it takes an allPages flag plus this document's count
		/// and position among several.
		/// </summary>
		void SaveNoteEdits(InDesign.Page pg, bool allPages, int totalDocs, int currentDoc);
		void PlaceNotesOnPages(InDesign.Page startPage, bool onePageOnly, bool validate);
		bool ValidatePages(InDesign.Page startPage, bool onePageOnly, bool validateColumns);
		bool RebuildGutterRules(InDesign.Page startPage, bool onePageOnly);
		void RebuildMarginalVerses(InDesign.Page startPage, bool onePageOnly);
	}
}
