using System.ComponentModel;
using System.Windows.Forms;

namespace PublishingAssistant.PAForms.Controls
{
    /// <summary>
    /// A localized label used for help links
    /// </summary>
    public class HelpLinkLabel : Label
    {
        /// <summary>
        /// Holds only the designer's container; the label keeps the base Label behaviour and only
        /// adds localization when constructed.
        /// </summary>
        private IContainer components;

        /// <summary>
        /// Constructor.
        /// </summary>
        public HelpLinkLabel()
        {
            InitializeComponent();
            // Runs after InitializeComponent so the localizer sees the control fully set up.
            NetLoc.ParatextLocalizer.Ctrl(this);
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
