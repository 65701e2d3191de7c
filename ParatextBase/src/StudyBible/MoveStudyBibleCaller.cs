using System;
using NetLoc;
using Paratext.Data.StudyBible;
using Paratext.InternalShared.ScriptureEditor;

namespace Paratext.Base.StudyBible
{
    /// <summary>
    /// Move the selected StudyBible attachment into or out of selected words.
    /// </summary>
    public class MoveStudyBibleCaller : BaseStudyBibleCaller
    {
        /// <summary>
        /// Text to display in the right-click menu
        /// </summary>
        public override string Text => string.Format(Localizer.Str("Move Caller to {0} of Selection"),
            _footnoteIsRightOfContext ? Localizer.Str("Left") : Localizer.Str("Right"));

        /// <summary>
        /// Gets a value indicating whether this menu item is enabled.
        /// </summary>
        public override bool Enabled => true;

        /// <summary>
        /// Gets a value indicating whether this menu item is visible.
        /// </summary>
        public override bool Visible => _cachedAddition != null;

        /// <summary>
        /// Returns the parent or other name of this menu item to determine the placement.
        /// Return null for default, or a menu item name to place it in a submenu.
        /// </summary>
        public override string Name => "StudyBibleFlipCallerToOtherSideOfAttachedWords";

        /// <summary>
        /// Execute implementation
        /// </summary>
        /// <param name="o">Windows argument</param>
        /// <param name="ev">Windows argument</param>
        public override void Execute(object o, EventArgs ev)
        {
            if (_cachedAddition == null)
                return;

            if (_context.ScriptureEditorControl.ShowNotEditableWarningIfNeeded())
                return;

            StudyBibleSourceObject studyBibleSource = (StudyBibleSourceObject)_context.ScriptureEditorControl.UsfmPane.Usfm;
            var additions = studyBibleSource.Additions;
            // Get new selected attachment info
            UsfmModify newModify = _cachedAddition.DeepClone(true);
            // Flipping swaps which context the caller is bound to: a caller right of its words
            // becomes left of them, and the reverse.
            if (_footnoteIsRightOfContext)
            {
                // The same words stay attached; only the side changes, and exactly one of the two
                // contexts remains set.
                newModify.Attachment.AfterContext = newModify.Attachment.BeforeContext;
                newModify.Attachment.BeforeContext = null;
            }
            else
            {
                newModify.Attachment.BeforeContext = newModify.Attachment.AfterContext;
                newModify.Attachment.AfterContext = null;
            }
            // Replace must get the original cached instance so the matching entry in the list is
            // swapped.
            StudyBibleUtils.Replace(additions, newModify, _cachedAddition);

            // Raise event to force Scripture Editor refresh
            StudyBibleSourceObject newSource = new StudyBibleSourceObject(studyBibleSource.ToString(), additions);
            _context.ScriptureEditorControl.UsfmPane.Usfm = newSource;
        }
    }
}
