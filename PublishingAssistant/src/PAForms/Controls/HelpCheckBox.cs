using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace PublishingAssistant.PAForms.Controls
{
    /// <summary>
    /// A checkbox with an associated Help window activated by clicking the checkbox label
    /// </summary>
    public class HelpCheckBox : CheckBox
    {
        /// <summary>
        /// Clicks and mouse moves with X below this many pixels count as the check box glyph;
        /// everything to the right is the label.
        /// </summary>
        private const int X_LIMIT_OF_CHECKBOX = 16;

        private IContainer components;

        /// <summary>
        /// Constructor.
        /// </summary>
        public HelpCheckBox()
        {
            InitializeComponent();
            NetLoc.ParatextLocalizer.Ctrl(this);
            AutoCheck = false;
            // With AutoCheck off, the space key toggles the box here, as on a plain check box.
            KeyPress += (sender, args) => { if (args.KeyChar == ' ') Checked = !Checked; };
            MouseClick += HelpCheckBox_MouseClick;
            MouseMove += HelpCheckBox_MouseMove;
            MouseLeave += HelpCheckBox_MouseLeave;
        }

        private void HelpCheckBox_MouseLeave(object sender, EventArgs e)
        {
            // Undoes the hover underline so the label does not stay underlined after the pointer
            // leaves.
            if (Font.Underline)
            {
                // Font is replaced with a new object rather than changed, because a Font's style
                // is read-only.
                Font = new Font(Font, FontStyle.Regular);
            }
        }

        private void HelpCheckBox_MouseClick(object sender, MouseEventArgs args)
        {
            if (!Focused)
            {
                // Ignore mouse click unless focused, to prevent accidental checkbox changes when merely
                // intending to click another control
                return;
            }

            // A click on the glyph only toggles Checked and shows no help; a click on the label
            // only shows help and leaves Checked unchanged.
            if (IsOnCheckBox(args))
            {
                Checked = !Checked;
                return;
            }

            // The help text is looked up by the control's Name, so renaming the control changes
            // which message appears.
            string helpMessage = JobSpecificationsFormConfiguration.GetHelpMessage(Name);
            UI.TestableMessageBox(helpMessage, helpMessage, "Help", MessageBoxButtons.OK,
                MessageBoxIcon.Question);
        }

        private void HelpCheckBox_MouseMove(object sender, MouseEventArgs e)
        {
            // Underlines the label only while the pointer is over it, marking the label as
            // clickable for help. The font is replaced only when the style needs to change, so
            // moving the mouse does not create a new Font on every event.
            if (!IsOnCheckBox(e) && !Font.Underline)
            {
                Font = new Font(Font, FontStyle.Underline);
            }
            else if (IsOnCheckBox(e) && Font.Underline)
            {
                Font = new Font(Font, FontStyle.Regular);
            }
        }

        private static bool IsOnCheckBox(MouseEventArgs args)
        {
            // Only the X coordinate is checked, so any height inside the control counts as on the
            // glyph.
            return args.X < X_LIMIT_OF_CHECKBOX;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }

        #endregion
    }
}
