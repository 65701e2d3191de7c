using System.Linq;
using System.Security;
using System.Windows.Forms;
using Adaptor;
using Gecko;

namespace quavitra
{
	/// <summary>
	/// A form whose content is an HTML page: links are reported to OnHtmlLinkClicked instead of being
	/// followed, and the page's buttons with the ids Ok and Cancel close the form.
	/// </summary>
	public class HtmlForm : Form
	{
		private readonly HtmlEditorAdaptor htmlEditor;

		protected HtmlForm() : this(null)
		{
		}

		public HtmlForm(string html)
		{
			htmlEditor = new HtmlEditorAdaptor(new HtmlEditorAdaptorOptions
			{
				FirefoxOptions = new FirefoxHtmlEditorOptions { CopyPasteImplementation = new HtmlFormCopyPasteImplementation() }
			})
			{
				Dock = DockStyle.Fill,
				IsDesignMode = false
			};
			htmlEditor.BeforeNavigate += (s, e) =>
			{
				e.Cancel = true;
				OnHtmlLinkClicked(e.Target);
			};
			htmlEditor.ReadyStateChanged += (s, e) =>
			{
				if (e.ReadyState == "complete")
					OnControlReady();
			};
			htmlEditor.HtmlEvent += HtmlEditor_HtmlEvent;
			Controls.Add(htmlEditor);
			if (html != null)
				htmlEditor.LoadDocument(html);
		}

		protected HtmlEditorAdaptor HtmlEditor => htmlEditor;

		private void HtmlEditor_HtmlEvent(object sender, HtmlEventArgs e)
		{
			if (e.Event.EventType != "click" || e.Event.SrcElement == null)
				return;
			if (e.Event.SrcElement.id == "Ok")
				DialogResult = DialogResult.OK;
			else if (e.Event.SrcElement.id == "Cancel")
				DialogResult = DialogResult.Cancel;
			else
				return;
			Close();
		}

		/// <summary>Called when the page has loaded.</summary>
		protected virtual void OnControlReady()
		{
		}

		/// <summary>Called with the target of a link the user follows.</summary>
		protected virtual void OnHtmlLinkClicked(string href)
		{
		}

		private GeckoHtmlElement Element(string id) => (htmlEditor.DocumentHTML.GetElementByID(id) as HTMLElementAdaptor)?.m_wrappedElement;

		public void SetHtmlControlVisibleState(string id, bool visible)
		{
			Element(id)?.Style.SetPropertyValue("display", visible ? "" : "none");
		}

		public void SetHtmlElementsInnerText(string id, string text)
		{
			var element = Element(id);
			if (element != null)
				element.InnerHtml = SecurityElement.Escape(text ?? "");
		}

		/// <summary>Puts a numbered guide step marker just after the element with the id.</summary>
		public void AddGuideToControl(string controlName, string label)
		{
			var element = Element(controlName);
			if (element?.ParentNode == null)
				return;
			var marker = element.OwnerDocument.CreateElement("guidestep");
			marker.TextContent = label;
			element.ParentNode.InsertBefore(marker, element.NextSibling);
		}

		public void RemoveGuides()
		{
			var document = ((GeckoWebBrowser)((IHtmlEditorAdaptor)htmlEditor).Control).Document;
			if (document == null)
				return;
			foreach (var marker in document.GetElementsByTagName("guidestep").ToList())
				marker.ParentNode.RemoveChild(marker);
		}
	}
}
