using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Markdig;
using quavitra;

namespace Paratext.Base.ProjectProgress
{
	/// <summary>
	/// A window showing Markdown text formatted as HTML. Links whose target has a handler run
	/// that handler instead of navigating.
	/// </summary>
	public class MarkdownInfoForm : Form
	{
		private readonly HtmlEditorAdaptor browser = new HtmlEditorAdaptor { Dock = DockStyle.Fill, IsDesignMode = false };
		private readonly Dictionary<string, Action> linkHandlers = new Dictionary<string, Action>();

		public MarkdownInfoForm(string markdown, string title)
		{
			Text = title;
			Width = 520;
			Height = 420;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterParent;
			browser.BeforeNavigate += Browser_BeforeNavigate;
			Controls.Add(browser);
			UpdateContents(markdown);
		}

		/// <summary>
		/// Shows the Markdown text anew.
		/// </summary>
		public void UpdateContents(string markdown)
		{
			browser.LoadDocument("<html><head><meta charset='utf-8'/></head><body>" +
				Markdown.ToHtml(markdown ?? "") + "</body></html>");
		}

		/// <summary>
		/// Runs the action when a link to the target is clicked.
		/// </summary>
		public void AddLinkHandler(string target, Action handler)
		{
			linkHandlers[target] = handler;
		}

		private void Browser_BeforeNavigate(object sender, BeforeNavigateEventArgs e)
		{
			if (e.Target != null && linkHandlers.TryGetValue(e.Target, out var handler))
			{
				e.Cancel = true;
				handler();
			}
		}
	}
}
