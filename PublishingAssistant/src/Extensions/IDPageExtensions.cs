/*
 * Helpers for InDesign pages: finding text frames by label, reading bounds as doubles or as a
 * Bounds value, casting the applied master and parent, and computing the area inside the page
 * margins. GetMarginBounds starts from the page bounds and adjusts one edge per margin preference.
 */
using InDesign;
using PublishingAssistant.Geometry;
using PublishingAssistant.Utilities;
using System.Linq;

namespace PublishingAssistant.Extensions
{
    public static class IDPageExtensions
    {
        public static IDTextFrame GetFrameByLabel(this Page page, string label, bool matchPartialName = true)
            => IDUtilities.GetFrameByLabel(label, page, matchPartialName);

        /// <summary>
        /// Only the page's own TextFrames collection is searched, and labels must match exactly,
        /// unlike GetFrameByLabel, which matches partial names by default.
        /// </summary>
        public static IDTextFrame[] GetNonGroupedFramesByLabels(this Page page, params string[] labels)
            => page.TextFrames.IDToEnumerable().Where(tf => labels.Contains(tf.Label)).ToArray();

        public static MasterSpread IDAppliedMaster(this Page pg) => (MasterSpread)pg.AppliedMaster;

        public static double IDBound(this Page o, int direction) => o.IDBounds()[direction];

        public static double[] IDBounds(this Page o) => o.Bounds.DoubleArray();

        public static Bounds GetBounds(this Page o) => Bounds.FromIDBounds(o.Bounds.DoubleArray());

        public static Objects IDMasterPageItems(this Page o) => (Objects)o.MasterPageItems;

        public static Spread IDParent(this Page o) => (Spread)o.Parent;

        /// <summary>
        /// Returns the id of the parent whether the page sits on a document spread or a master
        /// spread; any other parent throws NotSupportedException.
        /// </summary>
        public static int IDParentID(this Page o)
        {
            var parent = o.Parent;
            if (parent is Spread spread)
                return spread.Id;
            if (parent is MasterSpread masterSpread)
                return masterSpread.Id;
            throw new System.NotSupportedException("Neither Spread nor MasterSpread.");
        }

        public static Bounds GetMarginBounds(this Page page)
        {
            var marginPrefs = page.MarginPreferences;
            Bounds bounds = page.GetBounds();
            // Applies the four margins in turn, one edge per call, each call returning a new
            // Bounds that feeds the next.
            bounds = bounds.WithTop(marginPrefs.IDTop());
            bounds = bounds.MoveLowerEdgeUp(marginPrefs.IDBottom());
            bounds = bounds.WithLeft(marginPrefs.IDLeft());
            return bounds.MoveRightEdge(marginPrefs.IDRight());
        }
    }
}
