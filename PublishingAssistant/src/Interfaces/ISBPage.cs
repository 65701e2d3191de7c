/*
 * Declares what callers need from a study Bible page: two ways to set it up, access to its
 * InDesign page, body frames and per-name frame properties, and operations that refresh, adjust,
 * validate, resize and reset its frames. Several operations return a bool and hand back further
 * results through ref parameters.
 */
using System.Collections.Generic;

namespace PublishingAssistant.Interfaces
{
	/// <summary>A study Bible page of the VB program (ClsSBPage).</summary>
	public interface ISBPage
	{
		void Init(InDesign.Page pg, InDesign.Document idDoc, IDocPreferences docPreferences, Paratext.Data.ScrText scrText,
			AdjustmentProperties adjustmentProperties, IDocument parentDoc, Job job, ICommonDocumentProcedures commonDocValue,
			IDocPreferences docPreferencesSecondary = null);
		/// <summary>
		/// Unlike Init, this setup also takes the page layout definitions and the study Bible
		/// parent document.
		/// </summary>
		void InitSbClass(InDesign.Document idDoc, InDesign.Page pageValue, object docPreferences, StudyBible.SBPageDefinition sbPageDefinitions,
			AdjustmentProperties adjProperties, Paratext.Data.ScrText scrText, ISBDocument parentDoc, ICommonDocumentProcedures commonDocValue,
			bool createAsPrevPage = false, bool createAsEmptyPage = false);
		StudyBible.SBPageDefinition SBPageDefs { get; set; }
		ICommonDocumentProcedures CommonDoc { get; set; }
		Paratext.Data.ScrText Scr { get; set; }
		ISBDocument ParentSbDoc { get; set; }
		InDesign.Page Page { get; }
		List<IDTextFrame> BodyFrames { get; }
		IDTextFrame BodyFrame { get; }
		StudyBible.SBFrameProperties this[string name] { get; }
		string PageName();
		bool RefreshAllFrames(Dictionary<string, string> externalNotes, bool skipIfBodyHasNotChanged, bool resetValidationStatus);
		void ResetPageToDefaults();
		/// <summary>
		/// bodyFrameBalanceColsSuccess is passed by ref, so the caller can read a second outcome
		/// beside the returned bool.
		/// </summary>
		bool AdjustPage(Dictionary<string, string> externalNotes, ref bool bodyFrameBalanceColsSuccess, bool useLibraryContent, bool nestedCall = false);
		/// <summary>
		/// errorList is passed by ref, so problems found can be handed back with the result.
		/// </summary>
		bool ValidateAllFrames(ref string errorList, bool updateHeader, bool validateHeader);
		bool ShrinkBody();
		bool ShrinkNoteFrame(IDTextFrame tf);
		bool ExpandBody();
		bool ExpandNoteFrame(IDTextFrame tf);
		bool ResetNoteFrame(IDTextFrame tf);
		bool ResetBody();
		void UpdateSBHeader();
		void BracketNotes(object o, InDesign.Page pg);
		/// <summary>
		/// noteid and noteidtext are ref parameters through which the selected note's identity can
		/// be returned with its text.
		/// </summary>
		InDesign.Text SelectEntireNote(IDTextFrame tf, InDesign.InsertionPoint idSel, ref object noteid, ref string noteidtext);
	}
}
