/*
 * Shows a single HTML select element inside an embedded Gecko browser and gives it a
 * WinForms-style combo box API. Text, items and drop-down width set before the document is ready
 * are kept in fields, and OnControlReady replays them before hooking navigation. When the
 * selection changes, the page's script navigates to a URL containing combochanged.php.
 * HtmlEditor_BeforeNavigate cancels that navigation and raises SelectedIndexChanged instead. The
 * item indexer reads from the cached list, while adds and Text go to the live select once it is
 * ready.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Security;
using System.Windows.Forms;
using Gecko;
using Gecko.DOM;
using Gecko.Events;

namespace quavitra
{
	/// <summary>
	/// This class fails by default for documents containing @font-face definition
	/// and document contains option without value that is equal to text of option..
	/// In FF the select element does not show the current value and the options show
	/// the the element text is used rather than the specified value. However, if you
	/// include html encoded characters such as half-space character then it works.
	/// </summary>
	public class HtmlComboBox : HtmlBaseControl
	{
		/// <summary>
		/// Classes and subclasses are instantiated with a parameter. This should define
		/// a Html page that works with both IE and FF.
		/// </summary>
		private const string _htmlPage = @"<html>
				<head>

				<script type='text/javascript'>

				function OnChange(event) 
				{				
					// TODO - this event/message passing technique will not work with IE. -				
					location.href='http://somehost/combochanged.php?'+ event.target.value;
				}
				</script>
			
				<style>
					body.fillpage
					{
						width: 100%; 
						height: 100%; 
						padding: 0 0 0 0; 
						margin: 0 0 0 0; 
						overflow: hidden;
					}

					select.fillpage
					{
						position:absolute;
						top: 0px;
						left: 0px;
						width: 100%; 
						height: 100%; 
						display: inline;
					}

				</style>
				</head>
				<body contentEditable=""false"" class=""fillpage"" tabindex=""-1""><select class=""fillpage"" id=""combobox"" onchange=""OnChange(event)""></select></body></html>";

		/// <summary>
		/// Applied to the select when the control becomes ready; null means Text was not set before
		/// then, so nothing is replayed.
		/// </summary>
		private string _cachedText;
		/// <summary>
		/// Nullable so that an unset width is told apart from a width of 0.
		/// </summary>
		private int? _cachedDropDownWidth;

		public event EventHandler SelectedIndexChanged;

		/// <summary>
		/// Holds every added item, both before and after readiness; the indexer reads from this
		/// list rather than from the DOM.
		/// </summary>
		private List<string> _cachedItems = new List<string>();

		public HtmlComboBox()
		{
			_htmlEditor.LoadDocument(_htmlPage);
			_htmlEditor.HtmlEvent += HtmlComboBox_HtmlEvent;

			Items = new HtmlComboBoxItems(this);

			Controls.Add(_htmlEditor);
		}

		#region Initialization

		protected override void CreateHtmlEditorAdaptor()
		{
			if (ReallyInDesignMode)
			{
				base.CreateHtmlEditorAdaptor();
				return;
			}

			var editorOptions = new HtmlEditorAdaptorOptions
				{
				};

			// Not editable, docked to fill the control and without a context menu, so the page
			// acts only as a drop-down.
			_htmlEditor = new HtmlEditorAdaptor(editorOptions)
				{
					IsDesignMode = false,
					Dock = DockStyle.Fill,
					IsContextMenuEnabled = false
				};
		}

		private void HtmlComboBox_HtmlEvent(object o, HtmlEventArgs htmlEventArgs)
		{
			var focusIn = htmlEventArgs.Event.EventType == "focusin";
		}

		protected override void OnControlReady()
		{
			foreach (var item in _cachedItems)
				Items.Add(item);

			if (_cachedDropDownWidth != null)
				DropDownWidth = _cachedDropDownWidth.Value;

			if (_cachedText != null)
				Text = _cachedText;

			// Hooked only after the cached values have been replayed.
			_htmlEditor.BeforeNavigate += HtmlEditor_BeforeNavigate;
		}
		#endregion //Initialization

		#region BeforeNavigate

		private void HtmlEditor_BeforeNavigate(object s, BeforeNavigateEventArgs e)
		{
			var target = e.Target;

			string path;
			// Only a target carrying the combochanged.php marker is intercepted; any other
			// navigation goes ahead unchanged.
			if (PtxUtils.StringUtils.ParseUrl(target, "combochanged.php", out path))
			{
				// Cancelling keeps the browser on the combo box page while the change is reported
				// as an event.
				e.Cancel = true;

				if (SelectedIndexChanged != null)
					SelectedIndexChanged(this, EventArgs.Empty);
			}
		}
		#endregion //BeforeNavigate

		private IHTMLElement GetComboBoxElement()
		{
			if (_htmlEditor == null)
				return null;

			if (_htmlEditor.DocumentHTML == null)
				return null;

			return (_htmlEditor.DocumentHTML.GetElementByID("combobox"));
		}

		private GeckoSelectElement GeckoGetComboBox()
		{
			if (!_htmlEditor.IsFirefox)
				throw new ApplicationException("Programmer error: IE should not call this method");
			// Unwraps the adaptor element to reach Gecko's select element, whose Value property
			// Text reads and writes.
			return (GeckoSelectElement)((Adaptor.HTMLElementAdaptor)GetComboBoxElement()).m_wrappedElement;
		}

		public override string Text
		{
			get
			{
				if (!ControlReady)
					return _cachedText ?? string.Empty;
				var combo = GeckoGetComboBox();
				// Value is the selected option's value, and for an option with no value attribute
				// the DOM falls back to its text.
				return combo.Value; // not combo.InnerHtml;
			}
			set
			{
				if (!ControlReady)
				{
					_cachedText = value;
					return;
				}
				var combo = GeckoGetComboBox();
				combo.Value = value;
			}
		}

		public HtmlComboBoxItems Items
		{ get; private set; }

		public class HtmlComboBoxItems
		{
			private HtmlComboBox _parent;

			public HtmlComboBoxItems(HtmlComboBox parent)
			{
				_parent = parent;
			}

			public void Add(string item)
			{
				if (!_parent._htmlEditor.IsFirefox)
					throw new NotImplementedException();

				// Before readiness the item is only cached. OnControlReady later calls Add again
				// for each cached item, and the Contains check below then keeps the list from
				// growing twice.
				if (!_parent.ControlReady)
				{
					_parent._cachedItems.Add(item);
					return;
				}

				if (!_parent._cachedItems.Contains(item))
				{
					_parent._cachedItems.Add(item);
				}

				var combo = _parent.GeckoGetComboBox();
				// Escape turns characters such as < and & into entities, so the item "a<b" is
				// written as the option text a&lt;b and not as markup.
				combo.InnerHtml += string.Format("<option>{0}</option>", SecurityElement.Escape(item));
			}

			public string this[int index]
			{
				get
				{
					return _parent._cachedItems[index];
				}
			}
		}

		public int DropDownWidth
		{
			get { throw new NotImplementedException(); }
			set
			{
				if (!ControlReady)
				{
					_cachedDropDownWidth = value;
					return;
				}

				// A value of 150 sets the attribute to "150px".
				GetComboBoxElement().SetAttribute("Width", value + "px");
			}
		}

		public int MaxDropDownItems
		{ get; set; }
	}
}
