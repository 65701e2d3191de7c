using PtxUtils;
using System.Windows.Forms;

namespace Paratext.Base.MegaMenu
{
    /// <summary>
    /// Whether a window layout arranges windows in columns or in rows.
    /// </summary>
    public enum Orientation
    {
        Column,
        Row,
    }

    public interface IWindowLayoutHandler
    {
        /// <summary>
        /// Given an Orientation and a number, perform action.
        /// </summary>
        void LayoutWindows(Orientation orientation, int number);
    }
}
