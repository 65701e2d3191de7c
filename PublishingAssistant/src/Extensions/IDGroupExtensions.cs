/*
 * Helpers for InDesign groups: reading geometric bounds as doubles or as a Bounds value, adding,
 * moving and restyling groups through IDO, and checking whether an anchored group sits inside a
 * labelled note frame. Both frame checks go through FindContainingFrameByLabels, which looks only
 * when the group's parent is a text character, that is, when the group is anchored in text, and
 * compares each parent text frame's label with the given list.
 */
using InDesign;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;
using System.Linq;

namespace PublishingAssistant.Extensions
{
    public static class IDGroupExtensions
    {
        public static double IDGeometricBound(this Group o, int direction) => o.GeometricBounds.DoubleArray()[direction];

        public static double[] IDGeometricBounds(this Group o) => o.GeometricBounds.DoubleArray();

        public static Geometry.Bounds GetBounds(this Group o) => Geometry.Bounds.FromIDBounds(o.IDGeometricBounds());

        public static Group IDAdd(this Groups o, params object[] items) => (Group)IDO.GroupAdd(o, items);

        public static bool InESBNoteFrame(this Group group) => FindContainingESBNoteFrame(group) != null;

        /// <summary>
        /// The EF check takes its frame labels from the page definition, whereas the ESB check uses
        /// the fixed label "sbar".
        /// </summary>
        public static bool InEFNoteFrame(this Group group, SBPageDefinition sbPageDefinition)
            => FindContainingEFNoteFrame(group, sbPageDefinition) != null;

        private static IDTextFrame FindContainingFrameByLabels(this Group group, params string[] labels)
        {
            if (group.Parent is Character character)
            {
                foreach (var tf in character.IDParentTextFrames())
                {
                    // Returns the first parent frame whose label is in the list; a group whose
                    // parent is not a character gives null.
                    if (labels.Contains(tf.Label)) return tf;
                }
            }
            return null;
        }

        public static IDTextFrame FindContainingESBNoteFrame(this Group group)
            => FindContainingFrameByLabels(group, "sbar");

        public static IDTextFrame FindContainingEFNoteFrame(this Group group, SBPageDefinition sbPageDefinition)
            => FindContainingFrameByLabels(group, sbPageDefinition.EFNoteFrameNames);

        /// <summary>
        /// Reapplies the group's own applied object style through IDO.ApplyObjectStyle.
        /// </summary>
        public static void ClearOverrides(this Group o) => IDO.ApplyObjectStyle(o, o.AppliedObjectStyle, true, false);

        public static ObjectStyle IDAppliedObjectStyle(this Group o) => (ObjectStyle)o.AppliedObjectStyle;

        public static Group MoveToPage(this Group group, Page page, bool rtl)
            => (Group)IDO.MoveToPage(group, page, rtl);
    }
}
