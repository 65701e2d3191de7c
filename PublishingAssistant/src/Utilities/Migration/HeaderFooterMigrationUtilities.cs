/*
 * Builds header and footer text frames on an InDesign page for single-text and diglot layouts by
 * delegating frame creation to PAPage. Header builders return the new frame unchanged, while
 * footer builders then pass the frame's paragraph style to AdjustFooterLeading so the text fits
 * the frame.
 */
using PublishingAssistant.Documents;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.Utilities.Migration
{
    static class HeaderFooterMigrationUtilities
    {

        public static IDTextFrame CreateBB70HeaderFrame(InDesign.Page pg, InDesign.Document doc, PADocPreferences docPrefs)
        {
            IDTextFrame result = PAPage.CreateHeaderFrame(pg, doc, docPrefs, false, "");
            return result;
        }

        public static IDTextFrame CreateBB70FooterFrame(InDesign.Page pg, InDesign.Document doc, PADocPreferences docPrefs)
        {
            IDTextFrame result = PAPage.CreateFooterFrame(pg, doc, docPrefs, false);
            AdjustFooterLeading(doc, result, result.ParentStory.IDAppliedParagraphStyle());
            return result;
        }

        /// <summary>
        /// Changes the paragraph style itself, not just this frame, so every paragraph using that
        /// style gets the new leading.
        /// </summary>
        private static void AdjustFooterLeading(InDesign.Document doc, IDTextFrame result, InDesign.ParagraphStyle ps)
        {
            double[] bounds1 = result.IDGeometricBounds();
            double actualLeading = UnitUtilities.ConvertUnits(ps.IDActualLeading(),
                MeasuringUnits.MuPoints,
                MeasuringUnits.MuRulerUnits,
                2,
                doc);
            // The frame height must exceed 3 points and be no more than the style's leading. For
            // example, a 10pt frame with 12pt leading and a 10pt font qualifies, so leading
            // becomes 7pt.
            if ((UnitUtilities.ConvertUnits(bounds1[2] - bounds1[0],
                    MeasuringUnits.MuRulerUnits,
                    MeasuringUnits.MuPoints,
                    2,
                    doc) > 3) &&
                bounds1[2] - bounds1[0] <= actualLeading)
            {
                // Make sure there will be room even if the user makes the fonts big
                ps.Leading = ps.IDPointSize() * 0.7;
            }
        }

        public static IDTextFrame CreateDG70HeaderFrame(InDesign.Page pg, InDesign.Document doc, PADocPreferences primaryDocPrefs)
        {
            IDTextFrame result = PAPage.CreateHeaderFrame(pg, doc, primaryDocPrefs, false, "");
            return result;
        }

        public static IDTextFrame CreateDG70FooterFrame(InDesign.Page pg, InDesign.Document doc, PADocPreferences primaryDocPrefs)
        {
            IDTextFrame result = PAPage.CreateFooterFrame(pg, doc, primaryDocPrefs, false);
            InDesign.ParagraphStyle ps;
            // When page numbers come from the secondary text, the footer uses that text's style,
            // and a missing style stops creation with a user-facing error.
            if (primaryDocPrefs.DiglotPgNumSource == DiglotRunningHeaderSources.SecondaryText)
            {
                ps = doc.ParagraphStyles.IDItemOrNull("foot_Diglot");
                if (ps == null)
                {
                    throw new InvalidPADataException("Your secondary text is missing the \"foot\" style. Create it again with a current version of Publishing Assistant.",
                        NetLoc.Localizer.Str(
                            "Your secondary text is missing the \"foot\" style. Create it again with a current version of Publishing Assistant.", "", "", ""));
                }
            }
            else
            {
                ps = doc.ParagraphStyles.IDItem("foot");
            }

            result.ParentStory.AppliedParagraphStyle = ps;

            // Runs after the style is applied, so the leading check uses the style the footer
            // actually shows.
            AdjustFooterLeading(doc, result, ps);

            return result;
        }
    }
}
