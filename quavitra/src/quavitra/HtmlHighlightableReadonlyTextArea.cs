using System;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using System.Security;

using Gecko;
using Gecko.DOM;
using Gecko.Events;

using Adaptor;
using System.Linq;
using PtxUtils;
using PtxUtils.CSS;

namespace quavitra
{
	/// <summary>
	/// A multi-line read-only HTML text area that supports text wrapping and highlighting.
	/// </summary>
	public class HtmlHighlightableReadonlyTextArea : ContainerControl
	{
		protected HightLightDetails _cachedHightlight;

		private HtmlEditorAdaptor _htmlEditor;
		private string _cachedText;
		private Font _cachedFont;
		private RightToLeft? _cachedRightToLeft;
		public string PreloadedJavascript;

		private const string _htmlPage = "<body id=\"textbox\"></body>";

		public HtmlHighlightableReadonlyTextArea()
		{
			CreateHtmlControl();
		}

		/// <summary>
		/// changes the background color of the currently highlighted text.
		/// </summary>
		/// <param name="pos"> starting position of highlight</param>
		/// <param name="length"> length of highlight</param>
		/// <param name="color"> A color to set the highlights background color to.</param>
		public void HighlightText(int pos, int length, string color)
		{
			if (!ControlReady)
			{
				// Only the last highlight requested before the document is ready is kept.
				_cachedHightlight = new HightLightDetails
					{
						Pos = pos,
						Length = length,
						Color = color
					};
				return;
			}

			var range = CreateRange(pos, length);

			// The selected range is wrapped in a colored span. This alters the DOM, so later
			// character offsets count the same text, but the earlier markup stays in place.
			range.pasteHTML(String.Format("<span style=\"background-color: {0};\">{1}</span>", color, range.htmlText));
		}

		#region TextBox Overrides

		public override String Text
		{
			get
			{
				// Text is read as plain text but written as escaped HTML, so reading back what was
				// written round-trips the characters.
				if (ControlReady)
					return GetBodyElement().innerTextLegacy;

				return _cachedText ?? String.Empty;
			}
			set
			{
				if (ControlReady)
					GetBodyElement().innerHTML = SecurityElement.Escape(value);
				else
					_cachedText = value;
			}
		}

		public override Font Font
		{
			get { return _cachedFont ?? base.Font; }
			set
			{
				_cachedFont = value;

				if (!ControlReady)
					return;

				WriteFontFaceBlock(value.Name);
				GetBodyElement().style.SetFontSize(value.SizeInPoints + "pt");
				GetBodyElement().style.SetFontFamily(String.Format("'{0}'", value.Name));
			}
		}

		public void Select(int start, int length)
		{
			HighlightText(start, length, "LightBlue");
		}

		public override RightToLeft RightToLeft
		{
			get { return _cachedRightToLeft ?? RightToLeft.No; }
			set
			{
				if (!ControlReady)
				{
					_cachedRightToLeft = value;
					return;
				}

				// The direction is written only once ready. The getter still returns the cached
				// value, which is null after load if nothing was cached.
				GetBodyElement().SetAttribute("DIR", value == RightToLeft.Yes ? "RTL" : "LTR");
			}
		}

		public bool Multiline { get; set; }

		public ScrollBars ScrollBars { get; set; }

		public bool HideSelection
		{
			get { return false; }
			set { }
		}

		public virtual bool ReadOnly
		{
			get { return true; }
			set { }
		}

		#endregion //TextBox Overrides

		protected void CreateHtmlControl()
		{
			_htmlEditor = new HtmlEditorAdaptor
			{
				IsDesignMode = false,
				Dock = DockStyle.Fill,
				IsContextMenuEnabled = false
			};

			_htmlEditor.LoadDocument(_htmlPage);

			// Required events for postponed work if we wait for control to become ready e.g. after page finishes loading.
			_htmlEditor.ReadyStateChanged += HtmlHighlightableReadonlyTextArea_ReadyStateChanged;
			Controls.Add(_htmlEditor);
		}

		protected internal bool ControlReady
		{
			get
			{
				if (_htmlEditor == null)
					return false;

				// While browser is navigating, GetBodyElement() will return null while things load
				if (!_htmlEditor.IsReady)
					return false;

				// Now check higher level DOM elements as they become available
				if (_htmlEditor.DocumentHTML == null)
					return false;

				return (_htmlEditor.DocumentHTML.GetElementByID("textbox") != null);
			}
		}

		protected IHTMLElement GetBodyElement()
		{
			if (_htmlEditor == null)
				return null;

			// While browser is navigating, GetBodyElement() will return null while things load
			if (_htmlEditor.HtmlDocument2 == null)
				return null;

			return (_htmlEditor.HtmlDocument2.GetBody());
		}

		private void HtmlHighlightableReadonlyTextArea_ReadyStateChanged(object sender, ReadyStateChangedEventArgs readyStateChangedEventArgs)
		{
			if (readyStateChangedEventArgs.ReadyState == "complete")
				OnDocumentReady();
		}

		protected virtual void OnDocumentReady()
		{
			if (!Multiline)
				throw new NotImplementedException();

			if (PreloadedJavascript != null)
			{
				_htmlEditor.PreloadJavascript(PreloadedJavascript);
			}

			if (_cachedText != null)
				Text = _cachedText;

			if (_cachedFont != null)
				Font = _cachedFont;

			if (_cachedRightToLeft != null)
				RightToLeft = _cachedRightToLeft.Value;

			// The highlight is applied last, after text and font, because the range offsets need
			// the final text.
			if (_cachedHightlight != null)
				HighlightText(_cachedHightlight.Pos, _cachedHightlight.Length, _cachedHightlight.Color);

			// We need to remove the ready state change handler to avoid a memory leak.
			_htmlEditor.ReadyStateChanged -= HtmlHighlightableReadonlyTextArea_ReadyStateChanged;
		}

		/// <summary>
		/// Gets a range for the specified start and end position.
		/// </summary>
		internal IHTMLTxtRange CreateRange(int start, int length)
		{
			var body = (IHTMLBodyElement)_htmlEditor.HtmlDocument2.GetBody();
			var textRange = body.createTextRange();

			// Moving a collapsed range by start characters puts it at offset start. With a length
			// of zero or less the range stays collapsed.
			textRange.move("character", start);

			if (length > 0)
				textRange.moveEnd("character", length);

			return textRange;
		}

		protected override void OnHandleCreated(EventArgs e)
		{
			// This is an optimization to avoid creating the underlying HTML
			// document until the handle is finally created.
			if (_htmlEditor == null)
				CreateHtmlControl();
			base.OnHandleCreated(e);
		}

		protected override void OnHandleDestroyed(EventArgs e)
		{
			// Forces a Dispose of the Gecko elements under our control.
			_htmlEditor.Dispose();
			_htmlEditor = null;
			base.OnHandleDestroyed(e);
		}

		internal void WriteFontFaceBlock(string fontname)
		{
			var element = _htmlEditor.DocumentHTML.GetElementByID("inlineFontFaceStyle");
			if (element != null)
				((IHTMLDOMNode)_htmlEditor.HtmlDocument2.GetBody()).removeChild((IHTMLDOMNode)element);

			var fontStyleElementHtml = new StringBuilder();
			fontStyleElementHtml.Append("<style id='inlineFontFaceStyle'>");
			StringBuilderUtils.AppendCssFontFace(fontStyleElementHtml, fontname, FontFamily.Families.Select(x => x.Name));
			fontStyleElementHtml.Append("</style>");
			// Appending to innerHTML re-parses the whole body, which may discard ranges and spans
			// that are still held.
			_htmlEditor.HtmlDocument2.GetBody().innerHTML += fontStyleElementHtml.ToString();
		}

		protected class HightLightDetails
		{
			public int Pos;
			public int Length;
			public string Color;
		}
	}
}
