using System.Drawing;
using System.Windows.Forms;
using Paratext.Data;
using Paratext.Data.Users;
using PtxUtils;

namespace Paratext.Base.ScriptureEditor
{
	/// <summary>
	/// A form made of several panes with optional sidebars; the Closed setters collapse a sidebar
	/// when true.
	/// </summary>
	public interface MultipaneForm
    {
        /// <summary>
        /// Collapse/Expand the sidebar, if present.
        /// </summary>
        bool SidebarClosed { set; }
        
        /// <summary>
        /// Collapse/Expand the first (usually Footnotes) preview sidebar, if present.
        /// </summary>
        bool PreviewSidebarClosed { set; }
        
        /// <summary>
        /// Collapse/Expand the preview footnotes/comments sidebar, if present.
        /// </summary>
        bool PreviewFootnotesClosed { set; }
        /// <summary>
        /// The project shown in this form.
        /// </summary>
        ScrText ScriptureText { get; }
        
        /// <summary>
        /// Display the potentially automaximized footnote panel.
        /// </summary>
        void UpdateFootnoteWidget(Rectangle buttonRect, SplitContainer splitContainer, bool toggleOpen);
        
        /// <summary>
        /// Try to close the automaximized footnote panel.
        /// </summary>
        void TryCloseFootnoteWidget();
        
        /// <summary>
        /// Close the automaximized footnote panel.
        /// </summary>
        void CloseFootnotes();
    }
}
