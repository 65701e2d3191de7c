using System;
using System.Text.RegularExpressions;

using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;

using static PublishingAssistant.Utilities.IllustrationUtilities;

using BookNames = Paratext.Data.BookNames;

namespace PublishingAssistant.Documents
{
	/// <summary>
	/// Wraps a sidebar note frame and puts its illustrations into it.
	/// </summary>
	public class ESBNote
	{
		private IDTextFrame IDTextFrame { get; }

		private PADocPreferences DocPrefs
		{
			get
			{
				return this.ParentSBPage.DocPrefs;
			}
		}

		private Job Job { get; }

		private BreakingChanges BreakingChanges { get;  }

		private InDesign.TextFrame TextFrame
		{
			get
			{
				return (InDesign.TextFrame)this.IDTextFrame.GetBackingTextFrame();
			}
		}

		private StudyBible.SBPage ParentSBPage { get; }

		public ESBNote(IDTextFrame textFrame, Job job, StudyBible.SBPage parentSBPage, BreakingChanges breakingChanges)
		{
			this.IDTextFrame = textFrame;
			this.ParentSBPage = parentSBPage;
			this.Job = job;
			this.BreakingChanges = breakingChanges;
		}

		private InDesign.Group InsertIllustrationGroupIntoNoteFrame(InDesign.Group illustrationGroup)
		{
			// Each illustration is anchored at the first insertion point, so a later insert lands
			// ahead of earlier ones.
			var firstEverInsertionPoint = this.TextFrame.InsertionPoints.IDFirst();

			// InsertAtPoint which is embedded seems to split rather than join.
			// There doesn't seem to be a GroupSettings property on the group like there is for anchoredObjectSettings :(
			// Inline has the effect of reducing the size of the image.
			illustrationGroup.AnchoredObjectSettings.InsertAnchoredObject(firstEverInsertionPoint);
			return illustrationGroup;
		}

		/// <summary>
		/// When you create and add an image as a note illustration it needs to be anchored to the page rather than to anything else so it can be cut-pasted between the text frame and the page.
		/// This needs to be done later to prevent weirdness with the initial placement of the rectangle and provide better control over its size.
		/// </summary>
		/// <returns>true iff the illustration was added.</returns>
		private bool AddIllustration(Illustrations.Illustration illustration, OperationOptions options)
		{
			var illustrationGroup = ParentSBPage.AddFigToPage(illustration, options);
			illustrationGroup = InsertIllustrationGroupIntoNoteFrame(illustrationGroup);

			return illustrationGroup != null;
		}

		/// <summary>
		/// Gathers figure fields from this frame and passes AddIllustration to place each one.
		/// </summary>
		public Tuple<InDesign.Page, bool> InsertIllustrations(OperationOptions options)
        {
			var seFrameFigFields = IllustrationUtilities.GatherFigFieldsInObject(this.IDTextFrame, this.Job, this.BreakingChanges, this.DocPrefs);

            return IllustrationUtilities.InsertIllustrationsOnPage(seFrameFigFields, this.ParentSBPage, AddIllustration, options);
		}
	}
}
