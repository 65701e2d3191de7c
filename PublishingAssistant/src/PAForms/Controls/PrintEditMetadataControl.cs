/*
 * Builds the metadata editing form for a print submission. It adds page-format fields, plus one
 * field per font, to the inherited fields, and validates the result against the format metadata
 * schema. The constructor records how many fonts the submission's consolidated list holds, and
 * CreateControls uses that count to decide how many font fields to add. Each field is bound to an
 * XPath under /DBLMetadata/format.
 */
using Newtonsoft.Json.Linq;
using NetLoc;
using Paratext.Base.Archiving;
using Paratext.Data.DBLServices;
using PublishingAssistant.Archiving;
using PublishingAssistant.PAForms.Controls;
using PtxUtils;
using System.Collections.Generic;

namespace PublishingAssistant.PAForms.Controls
{
    public class PrintEditMetadataControl : DBLEditMetadataControl
    {
        private readonly int fontCount;

        private PrintEditMetadataControl(DBLUser user, bool isExistingEntry, ProjectWorkspaceManager workspaceManager, Submission submission) : base(user, isExistingEntry, workspaceManager)
        {
            // The count is read once here, so later changes to the submission's fonts do not
            // change the number of font fields.
            fontCount = submission.ConsolidateFontList().Count;
        }

        /// <summary>
        /// The constructor is private, so this factory is the way callers obtain the print control,
        /// typed as the base EditMetadataControl.
        /// </summary>
        public static EditMetadataControl CreateMetadataControl(DBLUser user, bool isExistingEntry, ProjectWorkspaceManager workspaceManager, Submission submission)
        {
            return new PrintEditMetadataControl(user, isExistingEntry, workspaceManager, submission);
        }

        protected override void CreateControls()
        {
            base.CreateControls();
            AddTextField(Localizer.Str("Print On Demand"), "/DBLMetadata/format/pod");
            AddTextField(Localizer.Str("Page Width"), "/DBLMetadata/format/width");
            AddTextField(Localizer.Str("Page Height"), "/DBLMetadata/format/height");
            AddTextField(Localizer.Str("Page Orientation"), "/DBLMetadata/format/orientation");
            AddTextField(Localizer.Str("Scaling Factor"), "/DBLMetadata/format/scale");
            AddTextField(Localizer.Str("Color Encoding"), "/DBLMetadata/format/color");
            AddTextField(Localizer.Str("Page Count"), "/DBLMetadata/format/pageCount");
            AddTextField(Localizer.Str("Top Edge Space"), "/DBLMetadata/format/edgeSpace/top");
            AddTextField(Localizer.Str("Bottom Edge Space"), "/DBLMetadata/format/edgeSpace/bottom");
            AddTextField(Localizer.Str("Inside Edge Space"), "/DBLMetadata/format/edgeSpace/inside");
            AddTextField(Localizer.Str("Outside Edge Space"), "/DBLMetadata/format/edgeSpace/outside");

            // XPath positions start at 1, so the loop runs from 1 to fontCount inclusive; with 2
            // fonts it adds font[1] and font[2], and with 0 fonts it adds none.
            for (int fontNum = 1; fontNum <= fontCount; fontNum++) {
                AddTextField(string.Format(Localizer.Str("Font #{0}"), fontNum), $"/DBLMetadata/format/fonts/font[{fontNum}]");
            }
        }

        protected override List<ValidationError> FindValidationErrors()
        {
            return EntryUtils.ValidateMetadata(metadata.OuterXml, DBLSchemaSelections.FormatMetadata);
        }
    }
}
