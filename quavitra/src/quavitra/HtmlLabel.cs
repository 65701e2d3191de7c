using Gecko;
using System;
using Gecko.Events;
using Adaptor;
using PtxUtils;
using PtxUtils.CSS;
using PtxUtils.UI;
using System.Windows.Forms;
using System.Drawing;

namespace quavitra
{
	/// <summary>
	/// A label that uses HTML in place of text.
	/// </summary>
	public class HtmlLabel : HtmlBaseControl
	{
		/// <summary>
		/// Text prior to document load
		/// </summary>
		protected string _cachedText;

		/// <summary>
		/// Font prior to document load
		/// </summary>
		protected Font _cachedFont;

		private ToolTip _toolTip;

		protected bool IsLabelReady
		{
			get
			{
				// Ready means three things: an adaptor exists, its document has loaded, and the
				// container div is present. The document loads asynchronously after construction.
				return (_htmlEditor != null &&
				        _htmlEditor.IsDocumentLoaded &&
				        GetTextContainerElement() != null);
			}
		}

		private readonly string _htmlPage = @"<html>
				<head>
				<style>
					body.fillpage
					{
						width: 100%; 
						height: 100%; 
						padding: 0 0 0 0; 
						margin: 0 0 0 0;
						background-color:" + Colors.ConvertToRgbString(DefaultBackColor) + @";
                        overflow: hidden;
					}
                    div.overflowclip
                    {
                        font-family: Arial, sans-serif;
                        text-overflow: clip;
                        white-space: nowrap;
                        width:100%; 
                        overflow:hidden;
                    }
                    div.overflowellipsis
                    {   
                        font-family: Arial, sans-serif;
                        text-overflow: ellipsis;
                        white-space: nowrap;
                        width:100%;
                        overflow:hidden; 
                    }
                    div.autosize
                    {
						font-family: Arial, sans-serif;
                        width: 100%;
                    }
				</style>
				</head>
				<body contentEditable=""false"" class=""fillpage"" tabindex=""-1""><div id=""textContainer"" class=""overflowellipsis""></div></body></html>";

		public HtmlLabel()
		{
			_toolTip = new ToolTip();

			// The adaptor is expected to be created by the base control before this constructor
			// body runs. If it is null, nothing is loaded or added.
			if (_htmlEditor == null)
				return;

			_htmlEditor.LoadDocument(_htmlPage);
			Controls.Add(_htmlEditor);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (_toolTip != null)
					_toolTip.Dispose();
				if (_htmlEditor != null)
					_htmlEditor.Dispose();
			}
			base.Dispose(disposing);
		}

		protected override void CreateHtmlEditorAdaptor()
		{
			if (ReallyInDesignMode)
			{
				base.CreateHtmlEditorAdaptor();
				return;
			}

			_htmlEditor = new HtmlEditorAdaptor
				{
					IsDesignMode = false,
					Dock = DockStyle.Fill,
					IsContextMenuEnabled = false
				};
		}

		protected override void OnControlReady()
		{
			// Values set before the document loaded were only cached. They are replayed here
			// through the property setters, which now write to the DOM.
			if (_cachedText != null)
				Text = _cachedText;

			if (_cachedFont != null)
				Font = _cachedFont;

			_htmlEditor.Width = Width;
			_htmlEditor.Height = Height;
			// A zero width is skipped so the div is not pinned to 0px.
			if (Width > 0)
				GetTextContainerElement().style.SetWidth(string.Format("{0}px",Width));

			// AutoSize takes precedence over AutoEllipsis. The page's default class is
			// overflowellipsis, so ellipsis needs no change.
			if (AutoSize)
				GetTextContainerElement().className = "autosize";
			else if (!AutoEllipsis)
				GetTextContainerElement().className = "overflowclip";

			// When the Html in the textContainer div is too large to fit, the text will be
			// clipped as if it were a fixed width control. To support this, we show a
			// tooltip with the whole text.
			GetTextContainerElement().SetAttribute("title", Text);
		}

		#region Text

		private IHTMLElement GetTextContainerElement()
		{
			if (_htmlEditor == null)
				return null;

			if (_htmlEditor.DocumentHTML == null)
				return null;

			return _htmlEditor.DocumentHTML.GetElementByID("textContainer");
		}

		// Not the mechanism of HtmlLabel autosizing the control, which uses DOM
		// measurement and applies it to the size the control (not the containing div)
		protected void AutoSizeControl()
		{
			if (!AutoSize)
				return;

			// This assumes the label is ready. Callers reach it only inside IsLabelReady branches.
			var width = GetTextContainerElement().offsetWidth;
			var height = GetTextContainerElement().offsetHeight;
			Size = new Size(width, height);
		}

		public bool AutoEllipsis
		{ get; set; }

		public virtual ContentAlignment TextAlign
		{ get; set; }

		public override string Text
		{
			get
			{
				// When the document is available return the contents of the innerHtml
				// of the text container element.
				if (IsLabelReady)
					return GetTextContainerElement().innerHTML ?? _cachedText;

				return _cachedText ?? string.Empty;
			}
			set
			{
				if (IsLabelReady)
				{
					GetTextContainerElement().innerHTML = value;
					// The tooltip is refreshed so that clipped text stays fully visible on hover.
					GetTextContainerElement().SetAttribute("title", Text);
					AutoSizeControl();
				}
				else
				{
					_cachedText = value;
				}
			}
		}

		protected override void OnResize(EventArgs e)
		{
			if (IsLabelReady)
				GetTextContainerElement().style.SetWidth(string.Format("{0}px", Width));
			base.OnResize(e);
		}
		#endregion Text

		#region Font

		// Cached font before document ready and to avoid marshalling calls
		public override Font Font
		{
			get
			{
				return base.Font;
			}
			set
			{
				if (IsLabelReady)
				{
					GetTextContainerElement().style.SetFontSize(value.SizeInPoints + "pt");
					GetTextContainerElement().style.SetFontFamily(value.FontFamily.Name);
					GetTextContainerElement().style.SetFontWeight(value.Bold ? "bold" : "normal");

					WriteFontFaceBlock(value.Name);
					AutoSizeControl();
				}
				else
				{
					_cachedFont = value;
				}

				// The base font is always set, so the getter reflects the value even before load.
				base.Font = value;
			}
		}

		/// <summary>
		/// HTML ignorse autosize, so in place of this, use AutoSizeControl
		/// </summary>
		public override bool AutoSize
		{ get; set; }

		#endregion //Font
	}
}
