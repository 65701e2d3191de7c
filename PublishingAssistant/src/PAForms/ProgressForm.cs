using System;
using System.Drawing;
using System.Windows.Forms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// The small window that shows how far a long operation has got, with a Cancel button that
	/// sets CancelUtilities.ProgressCancel. One instance lives in PAGlobal.ProgressForm;
	/// Reinitialize makes a fresh one when it was closed.
	/// </summary>
	public class ProgressForm : Form
	{
		public readonly ProgressBarEx pbar = new ProgressBarEx { Dock = DockStyle.Top, Height = 20 };
		public readonly Button cmdCancel = new Button { Text = "Cancel", Anchor = AnchorStyles.Bottom | AnchorStyles.Right, Size = new System.Drawing.Size(75, 23) };
		public readonly Label Label = new Label { Dock = DockStyle.Top, Height = 36 };
		/// <summary>Moves the glow of the bar while it runs.</summary>
		public readonly Timer Timer1 = new Timer { Interval = 100 };

		public ProgressForm()
		{
			Text = "Publishing Assistant";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterScreen;
			ControlBox = false;
			ShowInTaskbar = false;
			TopMost = true;
			ClientSize = new System.Drawing.Size(360, 100);
			Padding = new Padding(8);
			cmdCancel.Location = new System.Drawing.Point(ClientSize.Width - 83, ClientSize.Height - 31);
			cmdCancel.Click += (sender, e) => CancelUtilities.ProgressCancel = true;
			Timer1.Tick += (sender, e) => pbar.GlowPosition = (pbar.GlowPosition + 1) % 100;
			Controls.Add(cmdCancel);
			Controls.Add(pbar);
			Controls.Add(Label);
			FormClosed += (sender, e) => Timer1.Enabled = false;
		}

		/// <summary>The shared progress form, made anew when the last one was closed.</summary>
		public static ProgressForm Reinitialize()
		{
			if (PAGlobal.ProgressForm == null || PAGlobal.ProgressForm.IsDisposed)
				PAGlobal.ProgressForm = new ProgressForm();
			CancelUtilities.ProgressCancel = false;
			return PAGlobal.ProgressForm;
		}

		/// <summary>Starts a new count up to max with a message; a max below 0 means "no count known".</summary>
		public void ProgressSetMax(int max, string englishMessage, string localizedMessage = null)
		{
			Label.Text = localizedMessage ?? englishMessage;
			pbar.MinValue = 0;
			pbar.Animate = max < 0;
			pbar.MaxValue = Math.Max(max, 1);
			pbar.Value = 0;
			Timer1.Enabled = pbar.Animate;
			Refresh();
		}

		public void ProgressSetValue(int value, bool hideCancelButton = false)
		{
			cmdCancel.Visible = !hideCancelButton;
			if (value >= 0)
				pbar.Value = value;
			Refresh();
		}

		public void ProgressIncrementValue() => ProgressSetValue(pbar.Value + 1);
	}

	/// <summary>
	/// The progress form's bar: a WinForms ProgressBar with the value range, glow and colour that
	/// the program sets on it. Values out of the range are clamped.
	/// </summary>
	public class ProgressBarEx : ProgressBar
	{
		public int MinValue { get => Minimum; set => Minimum = value; }
		public int MaxValue { get => Maximum; set => Maximum = value; }
		public new int Value { get => base.Value; set => base.Value = Math.Max(Minimum, Math.Min(Maximum, value)); }
		public int GlowPosition { get; set; }
		public bool Animate { get => Style == ProgressBarStyle.Marquee; set => Style = value ? ProgressBarStyle.Marquee : ProgressBarStyle.Continuous; }
		public Color EndColor { get => ForeColor; set => ForeColor = value; }
	}
}
