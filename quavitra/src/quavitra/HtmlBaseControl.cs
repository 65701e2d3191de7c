using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Adaptor;
using Adaptor.GeckoExtensions;
using Gecko;
using PtxUtils.CSS;

namespace quavitra
{
	/// <summary>
	/// Base of the controls drawn with HTML: a subclass creates the editor adaptor, loads its page,
	/// and fills the page in OnControlReady once the document has loaded.
	/// </summary>
	public class HtmlBaseControl : UserControl
	{
		protected HtmlEditorAdaptor _htmlEditor;

		public HtmlBaseControl()
		{
			CreateHtmlEditorAdaptor();
			if (_htmlEditor != null)
				_htmlEditor.ReadyStateChanged += HtmlEditor_ReadyStateChanged;
		}

		/// <summary>True in a forms designer (DesignMode is not yet set while the constructor runs).</summary>
		protected bool ReallyInDesignMode => LicenseManager.UsageMode == LicenseUsageMode.Designtime || DesignMode;

		/// <summary>The browser control the content is drawn in; null in the designer.</summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public HtmlEditorAdaptor HtmlEditor => _htmlEditor;

		public bool IsFirefox => _htmlEditor != null && _htmlEditor.IsFirefox;

		protected internal bool ControlReady => _htmlEditor != null && _htmlEditor.IsReady && _htmlEditor.IsDocumentLoaded;

		/// <summary>Creates _htmlEditor; the designer gets none.</summary>
		protected virtual void CreateHtmlEditorAdaptor()
		{
		}

		/// <summary>Called when the loaded document is ready.</summary>
		protected virtual void OnControlReady()
		{
		}

		private void HtmlEditor_ReadyStateChanged(object sender, ReadyStateChangedEventArgs e)
		{
			if (e.ReadyState == "complete")
				OnControlReady();
		}

		protected IHTMLElement GetElementById(string id) => _htmlEditor?.DocumentHTML?.GetElementByID(id);

		/// <summary>A menu item; the text "-" stands for a separator.</summary>
		protected ToolStripMenuItem CreateToolStripMenuItem(string text, Image image, EventHandler onClick, bool enabled)
		{
			var item = new ToolStripMenuItem(text, image, onClick) { Enabled = enabled };
			return item;
		}

		/// <summary>Shows the items as a context menu at the mouse.</summary>
		protected void DisplaySubMenu(List<ToolStripMenuItem> items)
		{
			var menu = new ContextMenuStrip();
			foreach (var item in items)
				menu.Items.Add(item.Text == "-" ? new ToolStripSeparator() : (ToolStripItem)item);
			menu.Closed += (s, e) => BeginInvoke((Action)menu.Dispose);
			menu.Show(Cursor.Position);
		}

		/// <summary>Puts an @font-face rule for the font into the head of the page, replacing the last one.</summary>
		protected void WriteFontFaceBlock(string fontName)
		{
			var document = ((GeckoWebBrowser)((IHtmlEditorAdaptor)_htmlEditor).Control).GeckoDom();
			var head = document?.Head;
			if (head == null)
				return;
			var style = document.GetElementById("inlineFontFaceStyle") ?? head.AppendChild(document.CreateElement("style"));
			((GeckoElement)style).SetAttribute("id", "inlineFontFaceStyle");
			var css = new StringBuilder();
			StringBuilderUtils.AppendCssFontFace(css, fontName, FontFamily.Families.Select(f => f.Name));
			style.TextContent = css.ToString();
		}
	}
}
