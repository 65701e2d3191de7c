using System.Linq;
using PublishingAssistant.DocumentNotes;
using PublishingAssistant.Extensions;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Illustrations
{
	/// <summary>
	/// An illustration (\fig) of the text with what the layout needs of it: its label in the
	/// document ("fig" + its link id, as IllustrationUtilities keys it), where its hidden text stands and how wide it is set.
	/// </summary>
	public class IllustrationInfo : Illustration
	{
		private readonly BreakingChanges breakingChanges;

		public IllustrationInfo(string id, string figText, Job job) : base(id, figText, job)
		{
			breakingChanges = new BreakingChanges(job.JobSpecs.GetSavedSpecs());
		}

		public IllustrationInfo(TextMetadata illustrationTextMetadata, Job job) : base(illustrationTextMetadata, job)
		{
			breakingChanges = new BreakingChanges(job.JobSpecs.GetSavedSpecs());
		}

		/// <summary>The label of the illustration's group and image in the document.</summary>
		public string FullLinkID => "fig" + LinkID;

		public bool HasCaption => !string.IsNullOrWhiteSpace(Caption);

		/// <summary>"col" sets the illustration in a column; any other size spans the columns.</summary>
		public new IllustrationSize Size => base.Size == "col" ? IllustrationSize.Col : IllustrationSize.Span;

		/// <summary>The paragraph that holds the illustration's hidden text.</summary>
		public InDesign.Paragraph ContainingParagraph => illustrationTextMetadata?.StartOffset.Paragraphs.IDFirst();

		/// <summary>The line that holds the illustration's hidden text.</summary>
		public InDesign.Line ContainingLine => illustrationTextMetadata?.StartOffset.Lines.IDFirst();

		/// <summary>The category ("\cat") of the note that holds the illustration, or null.</summary>
		public string FindCategoryLabel(EFNotesFrame notesFrame)
		{
			var paragraph = ContainingParagraph;
			if (paragraph == null)
				return null;
			return paragraph.ExtractTextMetadata("HiddenCategory", breakingChanges).FirstOrDefault(tm => tm.Type == "Cat")?.Subtype;
		}

		/// <summary>The width of the illustration on the page (see IllustrationUtilities.CalculateIllustrationWidth).</summary>
		public double CalculateWidth(InDesign.Page page, IDTextFrame textFrame, string objectStyleName, SBPageDefinition sbPageDefs) =>
			IllustrationUtilities.CalculateIllustrationWidth(this, page, sbPageDefs);

		/// <summary>The width of one column of the frame.</summary>
		public static double CalculateColWidth(IDTextFrame textFrame, SBPageDefinition SBPageDefs) =>
			textFrame.TextFramePreferences.IDTextColumnFixedWidth();
	}
}
