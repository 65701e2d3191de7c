/*
 * A small dialog whose designer-built controls are localized when it is created. Close simply
 * closes it.
 */
using System;
using System.Windows.Forms;
using NetLoc;

namespace PublishingAssistant
{
	public partial class PALoggingForm : Form
	{
		public PALoggingForm()
		{
            InitializeComponent();
			// Localization runs after InitializeComponent because the controls must exist first.
			ParatextLocalizer.Ctrl(this);
        }

        private void cmdClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }
	}
}
