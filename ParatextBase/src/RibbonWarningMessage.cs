using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using NetLoc;
using Paratext.Base.Themes;
using Paratext.Base.Themes.HtmlUI;
using Paratext.Data.Themes;

namespace Paratext.Base
{
	/// <summary>
	/// A banner across the top of a window showing a message made of label spans, with an icon
	/// and, when allowed, a button that dismisses it. It can dismiss itself after a time.
	/// </summary>
	public class RibbonWarningMessage : UserControl
	{
		private readonly HtmlFormattedLabel label = new HtmlFormattedLabel { Dock = DockStyle.Fill };
		private readonly PictureBox iconBox = new PictureBox { Dock = DockStyle.Left, Width = 20, SizeMode = PictureBoxSizeMode.CenterImage };
		private readonly Button dismissButton = new Button { Dock = DockStyle.Right, Width = 24, Text = "×", FlatStyle = FlatStyle.Flat };
		private readonly Timer dismissTimer = new Timer();
		private RibbonIconType icon = RibbonIconType.None;
		private RibbonMessageType messageType;

		/// <summary>Raised with the target of a link clicked in the message.</summary>
		public event Action<string> LinkClicked;

		/// <summary>Raised when the user dismisses the message.</summary>
		public event EventHandler MessageDismissed;

		public RibbonWarningMessage()
		{
			dismissButton.FlatAppearance.BorderSize = 0;
			dismissButton.Click += (s, e) => Dismiss(true);
			dismissTimer.Tick += (s, e) => Dismiss(false);
			label.LinkClicked += target => LinkClicked?.Invoke(target);
			Controls.Add(label);
			Controls.Add(iconBox);
			Controls.Add(dismissButton);
		}

		/// <summary>Decides the banner's colour.</summary>
		public RibbonMessageType MessageType
		{
			get => messageType;
			set
			{
				messageType = value;
				label.BackColorName = value == RibbonMessageType.Error ? "background_error"
					: value == RibbonMessageType.Warning ? "background_warning" : "background_information";
			}
		}

		public RibbonIconType Icon
		{
			get => icon;
			set
			{
				icon = value;
				iconBox.Image = value == RibbonIconType.None ? null
					: ThemeEx.GetImage(Theme.Current, value == RibbonIconType.Confirmation ? "checkmark_black" : value.ToString().ToLowerInvariant());
			}
		}

		[DefaultValue(true)]
		public bool ShowDismissButton
		{
			get => dismissButton.Visible;
			set => dismissButton.Visible = value;
		}

		/// <summary>Whether links are underlined only while the mouse is over them.</summary>
		public bool UnderlineLinksWhenHoverOverLabel { get; set; }

		/// <summary>Milliseconds after which the message hides itself; 0 keeps it up.</summary>
		public int AutoDismissMilliseconds
		{
			get => dismissTimer.Interval;
			set
			{
				dismissTimer.Stop();
				if (value > 0)
				{
					dismissTimer.Interval = value;
					dismissTimer.Start();
				}
			}
		}

		public void SetMessage(params ILabelSpan[] spans)
		{
			SetMessage((IEnumerable<ILabelSpan>)spans);
		}

		public void SetMessage(IEnumerable<ILabelSpan> spans)
		{
			label.SetSpans(spans);
		}

		private void Dismiss(bool byUser)
		{
			dismissTimer.Stop();
			Visible = false;
			if (byUser)
				MessageDismissed?.Invoke(this, EventArgs.Empty);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
				dismissTimer.Dispose();
			base.Dispose(disposing);
		}
	}
}
