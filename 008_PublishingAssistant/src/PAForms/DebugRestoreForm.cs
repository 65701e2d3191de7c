/*
 * Dialog of restore options shown as checkboxes; its two buttons close it through their
 * designer-set DialogResult values, with no click handlers.
 */
using NetLoc;
using System.Windows.Forms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
    public partial class DebugRestoreForm : Form
    {
        public DebugRestoreForm()
        {
            InitializeComponent();
            ParatextLocalizer.Ctrl(this);
            Icon = ResourceUtilities.GetIconResource("PA6");
        }
    } // DebugRestoreForm
}
