using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace PublishingAssistant.PAForms.Controls
{
    /// <summary>
    /// Inherits Checkbox. Overrides paint
    /// </summary>
    public class OptimizeCheckBox : CheckBox
    {
        private IContainer components;

        /// <summary>
        /// A shared static brush that is never disposed, so one instance serves all check boxes for
        /// the life of the process.
        /// </summary>
        private static readonly Brush checkedBrush =
            new SolidBrush(Color.FromArgb(0, 95, 184));

        public OptimizeCheckBox()
        {
            InitializeComponent();
            NetLoc.ParatextLocalizer.Ctrl(this);
        }

        protected override void OnPaint(PaintEventArgs pevent)
        {
            // Clears the whole control first, because everything below is drawn by hand with no
            // base painting.
            pevent.Graphics.Clear(BackColor);

            using (var brush = new SolidBrush(ForeColor))
            {
                // Starts at x = 27 so the label clears the 16-pixel box drawn at the origin.
                pevent.Graphics.DrawString(Text, Font, brush, 27, 4);
            }

            const int steadyStatePosX = 0;
            const int steadyStatePosY = 0;
            var myPoint = new Point(steadyStatePosX, steadyStatePosY);
            var recCheck = new Rectangle(myPoint, new Size(16, 16));
            // The box is filled with the same color whether checked or not; only the mark drawn
            // below shows the state.
            pevent.Graphics.FillRectangle(Checked ? checkedBrush : checkedBrush, recCheck);

            if (Checked)
            {
                using (var brush = new SolidBrush(Color.White))
                using (Font font = new Font("Wingdings", 12))
                {
                    // The glyph is drawn in Wingdings at a small negative offset so it sits inside
                    // the 16-pixel square.
                    pevent.Graphics.DrawString("ü", font, brush, -2, 0);
                }
            }

            // if focused, draw a dotted border
            var drawRectangle = ClientRectangle;
            if (Focused)
            {
                // Shrunk by one pixel on each side so the dotted border's right and bottom edges
                // fall inside the client area.
                drawRectangle.Inflate(-1, -1);
                using (var pen = new Pen(Brushes.Gray) {DashStyle = System.Drawing.Drawing2D.DashStyle.Dot})
                    pevent.Graphics.DrawRectangle(pen, drawRectangle);
            }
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
