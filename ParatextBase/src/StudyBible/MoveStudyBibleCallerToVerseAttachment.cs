using System;
using NetLoc;
using Paratext.Data.StudyBible;
using Paratext.InternalShared.ScriptureEditor;

namespace Paratext.Base.StudyBible
{
    /// <summary>
    /// Move the selected StudyBible attachment to the start or end of its verse.
    /// </summary>
    public class MoveStudyBibleCallerToVerseAttachment : BaseStudyBibleCaller
    {
        private readonly bool _start;

        /// <summary>
        /// Create a MoveStudyBibleCaller to go to the start or end of a verse
        /// </summary>
        /// <param name="start">True to move to the start of the verse, false to move to the end of the verse</param>
        public MoveStudyBibleCallerToVerseAttachment(bool start)
        {
            _start = start;
        }

        /// <summary>
        /// Text to display in the right-click menu
        /// </summary>
        public override string Text
        {
            get { return string.Format(Localizer.Str("Attach Caller to {0} of Verse"), _start ? Localizer.Str("Start") : Localizer.Str("End")); }
        }

        /// <summary>
        /// Gets a value indicating whether this menu item is enabled.
        /// </summary>
        public override bool Enabled { get { return true; } }

        /// <summary>
        /// Gets a value indicating whether this menu item is visible.
        /// </summary>
        public override bool Visible
        {
            get
            {
                // Hidden when the caller already sits at the requested end, so the start item
                // never appears on a VerseStart caller.
                if (_cachedAddition != null)
                {
                    // Allow this on callers with a word attachment,
                    // or on callers attached to the other end of the verse
                    return _cachedAddition.Attachment.Type == AttachmentType.Word
                        || _cachedAddition.Attachment.Type == AttachmentType.VerseStart && !_start
                        || _cachedAddition.Attachment.Type == AttachmentType.VerseEnd && _start;
                }
                return false;
            }
        }

        /// <summary>
        /// Returns the parent or other name of this menu item to determine the placement.
        /// Return null for default, or a menu item name to place it in a submenu.
        /// </summary>
        public override string Name { get { return string.Format("AttachCallerTo{0}OfVerse", _start ? "Start" : "End"); } }

        /// <summary>
        /// Execute implementation
        /// </summary>
        /// <param name="o">Windows argument</param>
        /// <param name="ev">Windows argument</param>
        public override void Execute(object o, EventArgs ev)
        {
            if (_cachedAddition == null)
                return;

            // Stops before any change when the text is read-only; the warning is shown by that
            // call.
            if (_context.ScriptureEditorControl.ShowNotEditableWarningIfNeeded())
                return;

            StudyBibleSourceObject studyBibleSource = (StudyBibleSourceObject)_context.ScriptureEditorControl.UsfmPane.Usfm;
            var additions = studyBibleSource.Additions;
            // Get new selected attachment info
            UsfmModify newModify = _cachedAddition.DeepClone(true);
            // Verse-start and verse-end attachments do not use word contexts or duplicate counts,
            // so all of these are cleared.
            newModify.Attachment.BeforeContext = null;
            newModify.Attachment.AfterContext = null;
            newModify.Attachment.Type = _start ? AttachmentType.VerseStart : AttachmentType.VerseEnd;
            newModify.Attachment.DuplicatesTotals = null;
            newModify.Attachment.DuplicatesIndexs = null;

            StudyBibleUtils.Replace(additions, newModify, _cachedAddition);

            // Raise event to force Scripture Editor refresh
            StudyBibleSourceObject newSource = new StudyBibleSourceObject(studyBibleSource.ToString(), additions);
            _context.ScriptureEditorControl.UsfmPane.Usfm = newSource;
        }
    }
}
