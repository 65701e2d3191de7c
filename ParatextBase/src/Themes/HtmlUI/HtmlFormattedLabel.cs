using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using quavitra;

namespace Paratext.Base.Themes.HtmlUI
{
	/// <summary>
	/// A label drawn as HTML from spans; clicking one of its links raises LinkClicked with the
	/// link's target instead of navigating.
	/// </summary>
	public class HtmlFormattedLabel : HtmlBaseControl
	{
		private List<ILabelSpan> spans = new List<ILabelSpan>();
		private string backColorName;
		private Padding labelPadding;

		public event Action<string> LinkClicked;

		protected override void CreateHtmlEditorAdaptor()
		{
			if (ReallyInDesignMode)
				return;
			_htmlEditor = new HtmlEditorAdaptor { Dock = DockStyle.Fill, IsDesignMode = false };
			_htmlEditor.BeforeNavigate += HtmlEditor_BeforeNavigate;
			Controls.Add(_htmlEditor);
		}

		/// <summary>The theme colour the label is drawn on; null for the control's BackColor.</summary>
		[DefaultValue(null)]
		public string BackColorName
		{
			get => backColorName;
			set { backColorName = value; Render(); }
		}

		/// <summary>Space around the text.</summary>
		public Padding LabelPadding
		{
			get => labelPadding;
			set { labelPadding = value; Render(); }
		}

		/// <summary>
		/// Shows the spans in place of the ones shown before.
		/// </summary>
		public void SetSpans(IEnumerable<ILabelSpan> newSpans)
		{
			spans = newSpans.ToList();
			Render();
		}

		private string GetHtml()
		{
			var css = new StringBuilder();
			string back = backColorName != null ? TextStyle.HtmlColor(backColorName)
				: $"#{BackColor.R:X2}{BackColor.G:X2}{BackColor.B:X2}";
			css.Append($"body {{ margin:0; padding:{labelPadding.Top}px {labelPadding.Right}px {labelPadding.Bottom}px {labelPadding.Left}px; " +
				$"background:{back}; font-family:'{Font.FontFamily.Name}'; font-size:{Font.SizeInPoints}pt; }}\r\n");
			var body = new StringBuilder();
			foreach (var span in spans)
			{
				span.AddExtraCSS(css);
				span.AddHtml(body);
			}
			return "<html><head><meta charset='utf-8'/><style>" + css + "</style></head><body>" + body + "</body></html>";
		}

		private void Render()
		{
			if (_htmlEditor != null && IsHandleCreated)
				_htmlEditor.LoadDocument(GetHtml());
		}

		protected override void OnHandleCreated(EventArgs e)
		{
			base.OnHandleCreated(e);
			Render();
		}

		private void HtmlEditor_BeforeNavigate(object sender, BeforeNavigateEventArgs e)
		{
			if (string.IsNullOrEmpty(e.Target))
				return;
			e.Cancel = true;
			LinkClicked?.Invoke(e.Target);
		}
	}
}
