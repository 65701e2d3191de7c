namespace Paratext.Base
{
	public partial class MissingProjectRibbonMessage
	{
		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
					components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			this.SuspendLayout();

			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion
	}
}
