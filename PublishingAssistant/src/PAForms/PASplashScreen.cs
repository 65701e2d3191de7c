/*
 * Shows a borderless 512-pixel splash form holding a copy of a supplied image. The form either
 * blocks as a dialog that closes on click, or stays up until CloseSplashScreen is called. One
 * static field holds the current instance; ShowSplashScreen sets it, and both CloseSplashScreen
 * and the FormClosed handler clear it. Text is painted straight into bitmaps through AddText,
 * which measures the string and lets a pair of position delegates place it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using PublishingAssistant.Utilities;
using NetLoc;

namespace PublishingAssistant.PAForms
{
	public class PASplashScreen : Form
	{
		readonly Bitmap image;
		readonly bool modal;
		static PASplashScreen splashscreen;

		#region generated
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.PictureBox foregroundImage;

		private PASplashScreen(Image image, string title, bool modal)
		{
			InitializeComponent();
			// Copies the image so that text drawn at load changes only this form's bitmap, not the
			// caller's.
			this.image = new Bitmap(image);
			this.modal = modal;
			this.Text = title;
		}
		#endregion

		public static void ShowSplashScreen(Image image, string title, bool modal)
		{
			// A splash already on screen is left in place and the new request is dropped.
			if (splashscreen != null && splashscreen.Visible)
				return;

			if (modal)
			{
				// ShowDialog blocks until the user clicks the form; the using block then disposes
				// it, after FormClosed has already cleared the static field.
				using (splashscreen = new PASplashScreen(image, title, modal))
				{
					splashscreen.ShowDialog();
				}
			}
			else
			{
				splashscreen = new PASplashScreen(image, title, modal);
				splashscreen.Show();
				// Update paints the invalidated area now instead of waiting for a later paint
				// message.
				splashscreen.RepaintDialog();
			}
		}

		/// <summary>
		/// Maps a bitmap dimension and the measured message dimension to one drawing coordinate.
		/// </summary>
		delegate float CalculatePosition(float bitmapSize, float messageSize);

		public static void AddVersionAndUsername(Bitmap bitmap, string version, string username, int bottomOffsetAdjustment)
		{
			using (SolidBrush solidBrush = new SolidBrush(Color.FromArgb(37, 37, 37)))
			{
				using (Font versionFont = new Font(FontFamily.GenericSansSerif, 12, FontStyle.Regular))
				{
					// Example: on a 512-high bitmap with adjustment 0 the text top lands at y =
					// 357; checked throws OverflowException if the sum overflows int.
					AddCenteredBottomText(bitmap, version, versionFont, solidBrush, checked(155 + bottomOffsetAdjustment));
				}

				using (Font usernameFont = new Font(FontFamily.GenericSansSerif, 12, FontStyle.Italic))
				{
					AddLeftBottomText(bitmap, username, usernameFont, solidBrush, 27, 44);
				}
			}
		}

		private static void AddLeftBottomText(Bitmap bitmap, string message, Font font, Brush brush, int leftOffset, int bottomOffset)
		{
			AddText(bitmap,
				message,
				font,
				brush,
				(bW, mW) => leftOffset,
				(bH, mH) => bH - bottomOffset);
		}

		private static void AddRightTopText(Bitmap bitmap, string message, Font font, Brush brush, int rightOffset, int topOffset)
		{
			AddText(bitmap,
				message,
				font,
				brush,
				(bW, mW) => bW - mW - rightOffset,
				(bH, mH) => topOffset);
		}

		private static void AddCenteredBottomText(Bitmap bitmap, string message, Font font, Brush brush, int bottomOffset)
		{
			AddText(bitmap,
				message,
				font,
				brush,
				(bW, mW) => (bW - mW) / 2,
				(bH, mH) => bH - bottomOffset);
		}

		public static void CloseSplashScreen()
		{
			if (splashscreen != null)
				splashscreen.Close();

			// Cleared here as well as in FormClosed, so a later ShowSplashScreen creates a fresh
			// form.
			splashscreen = null;
		}

		private void Splash_Load(object sender, EventArgs e)
		{
			// Only the modal splash gets the close mark and hand cursor, matching Splash_Click,
			// which closes the form only in modal mode.
			if (modal)
			{
				AddHowToCloseMessage(image);
				this.Cursor = Cursors.Hand;
			}
			foregroundImage.Image = image;
		}

		private void Splash_Click(object sender, EventArgs e)
		{
			if (this.modal)
				this.Close();
		}

		private void SplashScreen_FormClosed(object sender, FormClosedEventArgs e)
		{
			splashscreen = null;
		}

		static void AddHowToCloseMessage(Bitmap splash)
		{
			using (Font closingFont = new Font(FontFamily.GenericSansSerif, 12, FontStyle.Regular))
			{
				AddRightTopText(splash, "\u2715", closingFont, Brushes.DimGray, 5, 11);
			}
		}

		static void AddText(Bitmap bitmap, string message, Font font, Brush brush, CalculatePosition calcX, CalculatePosition calcY)
		{
			using (Graphics g = Graphics.FromImage(bitmap))
			{
				// Rescales the point size by 96/DpiX so text keeps the same pixel size whatever
				// the bitmap resolution; at 144 DPI a 12-point font becomes 8 points.
				Font fontDpi = new Font(font.FontFamily, (float)(font.Size * 96f / (float)g.DpiX), font.Style);
				var stringSize = g.MeasureString(message, fontDpi);
				float messageWidth = stringSize.Width;
				float messageHeight = stringSize.Height;
				// X and Y come from the caller's delegates; for example, AddCenteredBottomText on
				// a 512-wide bitmap with a 100-wide message gives x = 206.
				var point = new PointF(calcX(bitmap.Width, messageWidth), calcY(bitmap.Height, messageHeight));

				g.DrawString(message, fontDpi, brush, point);
			}
		}

		void RepaintDialog()
		{
			this.Update();
		}

		#region generated
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Fixes the client area at 512 by 512 without autoscaling, centered and borderless, and
		/// routes clicks on both the form and the picture box to Splash_Click.
		/// </summary>
		private void InitializeComponent()
		{
			this.foregroundImage = new System.Windows.Forms.PictureBox();
			((System.ComponentModel.ISupportInitialize)(this.foregroundImage)).BeginInit();
			this.SuspendLayout();
			// 
			// foregroundImage
			// 
			this.foregroundImage.Dock = System.Windows.Forms.DockStyle.Fill;
			this.foregroundImage.Location = new System.Drawing.Point(0, 0);
			this.foregroundImage.Margin = new System.Windows.Forms.Padding(0);
			this.foregroundImage.Name = "foregroundImage";
			this.foregroundImage.Size = new System.Drawing.Size(512, 512);
			this.foregroundImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
			this.foregroundImage.TabIndex = 0;
			this.foregroundImage.TabStop = false;
			this.foregroundImage.Click += new System.EventHandler(this.Splash_Click);
			// 
			// PASplashScreen
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
			this.BackColor = System.Drawing.SystemColors.Control;
			this.ClientSize = new System.Drawing.Size(512, 512);
			this.ControlBox = false;
			this.Controls.Add(this.foregroundImage);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "PASplashScreen";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "#Replace at runtime (do not localize)";
			this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.SplashScreen_FormClosed);
			this.Load += new System.EventHandler(this.Splash_Load);
			this.Click += new System.EventHandler(this.Splash_Click);
			((System.ComponentModel.ISupportInitialize)(this.foregroundImage)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion

	}
}
