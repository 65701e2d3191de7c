/*
 * Snapshots editor state for right-click menu items. UsfmSelection, Reference and Selection are
 * fetched from the ScriptureEditorControl on first read and then reused, so later reads see the
 * first values. ScriptureText and HtmlSelection are read live on every access. Setting
 * UsfmSelection writes to the editor but leaves the cached copy unchanged.
 */
using quavitra;
using Paratext.InternalShared.ScriptureEditor;
using SIL.Scripture;

namespace Paratext.Base.ScriptureEditor
{
    public class CachedRightClickMenuItemContext : RightClickMenuItemContext, UsfmSelectable
    {
		private readonly ScriptureEditorControl _scriptureEditorControl;
		private UsfmSelection _cacheUsfmSelection;
        /// <summary>
        /// Nullable so that "not fetched yet" is distinct from every VerseRef value.
        /// </summary>
        private VerseRef? _cacheReference;
        private Data.ScriptureSelection _cachedSelection;

        public CachedRightClickMenuItemContext(ScriptureEditorControl scriptureEditorControl)
        {
            _scriptureEditorControl = scriptureEditorControl;
        }

        public UsfmSelection UsfmSelection
        {
            get { return _cacheUsfmSelection ?? (_cacheUsfmSelection = _scriptureEditorControl.UsfmSelection); }
            set { _scriptureEditorControl.UsfmSelection = value; }
        }

        public Data.ScrText ScriptureText
        {
            get { return _scriptureEditorControl.ScriptureText; }
        }

        public VerseRef Reference
        {
            get
            {
                if (!_cacheReference.HasValue)
                    _cacheReference = _scriptureEditorControl.Reference;
                return _cacheReference.Value;
            }
        }

        public Data.ScriptureSelection Selection
        {
            get { return _cachedSelection ?? (_cachedSelection = _scriptureEditorControl.Selection); }
        }

		public IHTMLTxtRange HtmlSelection
		{
			get { return _scriptureEditorControl.GetTextRangeSelection(); }
		}

		public ScriptureEditorControl ScriptureEditorControl
		{
			get { return _scriptureEditorControl; }
		}
    }
}
