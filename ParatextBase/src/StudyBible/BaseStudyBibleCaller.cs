using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using quavitra;
using Paratext.Base.ScriptureEditor;
using Paratext.Data.StudyBible;
using Paratext.FormattedEditor;
using Paratext.InternalShared.ScriptureEditor;

namespace Paratext.Base.StudyBible
{
    /// <summary>
    /// Base class for right-click menu items that modify the study bible caller.
    /// </summary>
    public abstract class BaseStudyBibleCaller : IScriptureEditorRightClickMenuItem
    {
        /// <summary>
        /// Set only by Setup; every property and Execute reads this state, so Setup must run before
        /// the menu item is shown or executed.
        /// </summary>
        protected RightClickMenuItemContext _context;
        protected UsfmModify _cachedAddition;
        protected bool _footnoteIsRightOfContext;

        /// <summary>
        /// Text to display in the right-click menu
        /// </summary>
        public abstract string Text { get; }

        /// <summary>
        /// Gets a value indicating whether this menu item is enabled.
        /// </summary>
        public abstract bool Enabled { get; }

        /// <summary>
        /// Gets a value indicating whether this menu item is visible.
        /// </summary>
        public abstract bool Visible { get; }

        /// <summary>
        /// Returns the parent or other name of this menu item to determine the placement.
        /// Return null for default, or a menu item name to place it in a submenu.
        /// </summary>
        public abstract string Name { get; }

        /// <summary>
        /// Execute implementation
        /// </summary>
        /// <param name="o">Windows argument</param>
        /// <param name="ev">Windows argument</param>
        public abstract void Execute(object o, EventArgs ev);

        /// <summary>
        /// Setup the menu item.
        /// </summary>
        /// <param name="context">Context for setup.</param>
        public void Setup(RightClickMenuItemContext context)
        {
            _context = context;
            // Null here means no menu action applies: additions are off, nothing addressable is
            // selected, or the addition was deleted or is not an AddUsfm.
            _cachedAddition = GetStudyBibleCallerAtSelection();
            if (_cachedAddition != null)
            {
                // With no after-context the caller follows its attached words, so it sits to their
                // right; the flag keeps its old value when no addition is found.
                _footnoteIsRightOfContext = _cachedAddition.Attachment.AfterContext == null;
            }
        }

        private UsfmModify GetStudyBibleCallerAtSelection()
        {
            if (!_context.ScriptureText.Settings.IsStudyBibleAdditions)
                return null;

            var htmlTextRange = _context.HtmlSelection;
            IMarkupPointer selectedElemStart = HtmlUtilities.GetStartPointer(htmlTextRange);
            IHTMLElement selectedElem;
            selectedElemStart.CurrentScope(out selectedElem);
            IHTMLElement currentElement = StudyBibleUtilsUI.GetStudyBibleAdditionElement(selectedElem);
            if (currentElement == null)
                return null;
            // GetAttribute yields DBNull rather than null when the attribute is absent, hence this
            // comparison.
            object identifier = currentElement.GetAttribute("attachmentId", 0);
            if (identifier == DBNull.Value)
                return null;
            Guid guid;
            // Any identifier that does not parse as a Guid is treated as no selection rather than
            // an error.
            if (!Guid.TryParse((string)identifier, out guid))
                return null;

            // The pane is cast directly, so this path assumes the pane holds a
            // StudyBibleSourceObject whenever additions are on.
            StudyBibleSourceObject studyBibleSource = (StudyBibleSourceObject) _context.ScriptureEditorControl.UsfmPane.Usfm;
            var additions = studyBibleSource.Additions;
            // Deleted entries stay in the list with the same Guid, so they are skipped to find the
            // live addition.
            UsfmModify cachedAddition = additions.FirstOrDefault(x => x.Guid == guid && !x.Deleted);
            if (cachedAddition == null)
                return null;
            if (cachedAddition.Type != ModificationType.AddUsfm)
                return null;

            return cachedAddition;
        }

        /// <summary>
        /// Gets the shortcut associated with this menu item. May be Keys.None if none define.
        /// </summary>
        public Keys Shortcut { get { return Keys.None; } }

        /// <summary>
        /// Gets the icon associated with this menu item. May be null if none defined.
        /// </summary>
        public Image Icon { get { return null; } }
    }
}
