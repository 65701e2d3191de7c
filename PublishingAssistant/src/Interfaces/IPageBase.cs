using System.Collections.Generic;

namespace PublishingAssistant.Interfaces
{
	/// <summary>A page of a VB program document (ClsPageBase and its kinds).</summary>
	public interface IPageBase
	{
		void Init(InDesign.Page pg, InDesign.Document idDoc, IDocPreferences docPreferences, Paratext.Data.ScrText scr,
			AdjustmentProperties adjustmentProps, IDocument parentDoc, Job job, ICommonDocumentProcedures commonDoc,
			IDocPreferences docPreferencesSecondary = null);
		List<IDTextFrame> BodyFrames { get; }
	}
}
