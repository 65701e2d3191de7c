/*
 * Exposes a Gecko HTML element through the IHTMLInputElement interface. The type and name members
 * read and write element attributes. The value, checked and select members cast the wrapped
 * element to GeckoInputElement. The maxLength member parses the maxlength attribute, and
 * createTextRange hands out a range adaptor bound to this input and the editor. Every other
 * member, and the type setter, throws, so callers can rely only on those listed members.
 */
using System;
using System.Runtime.InteropServices;
using quavitra;
using Gecko;
using Gecko.DOM;

namespace Adaptor
{
	public class HTMLInputAdaptor : HTMLElementAdaptor, IHTMLInputElement
	{
		internal HTMLInputAdaptor(FirefoxHtmlEditor adaptor, GeckoHtmlElement wrappedElement)
			: base(adaptor, wrappedElement)
		{
		}

		/// <summary>
		/// The cast throws InvalidCastException when the wrapped element is not a
		/// GeckoInputElement, so value can only be used on elements created as inputs.
		/// </summary>
		private GeckoInputElement GetInputElement()
		{
			return (GeckoInputElement)m_wrappedElement;
		}

		#region IHTMLInputElement Members

		public string type
		{
			// Reads the markup attribute as written, not a normalized input type.
			get
			{
				return m_wrappedElement.GetAttribute("type");
			}
			// Any assignment fails with a COMException, so the type of a wrapped input cannot be
			// changed through this adaptor.
			set
			{
				// maybe this can be supported, but we don't need it
				throw new COMException("Command Not Supported");
			}
		}

		public string value
		{
			// Unlike type and name, this goes through the GeckoInputElement object rather than the
			// attribute.
			get
			{
				return GetInputElement().Value;
			}
			set
			{
				GetInputElement().Value = value;
			}
		}

		public string name
		{
			get
			{
				return m_wrappedElement.GetAttribute("name");
			}
			set
			{
				m_wrappedElement.SetAttribute("name", value);
			}
		}

		public bool status
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public bool disabled
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public object form
		{
			get { throw new NotImplementedException(); }
		}

		public int size
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public int maxLength
		{
			// When GetAttribute returns null the result is -1, which
			// HtmlFormCopyPasteImplementation.Paste reads as no limit; "10" gives 10. A value that
			// is not an integer makes int.Parse throw FormatException.
			get
			{
				string value = m_wrappedElement.GetAttribute("maxlength");
				return (value == null) ? -1 : int.Parse(value);
			}
			// Writes the decimal text, e.g. 20 becomes "20"; assigning -1 writes "-1", which the
			// getter reads back as -1.
			set
			{
				m_wrappedElement.SetAttribute("maxlength", value.ToString());
			}
		}

		/// <summary>
		/// Same cast as GetInputElement, with the same requirement on the wrapped element.
		/// </summary>
		public void select()
		{
			((GeckoInputElement)m_wrappedElement).Select();
		}

		public object onchange
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public object onselect
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public string defaultValue
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public object readOnly
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		/// <summary>
		/// Builds a new range adaptor on each call. HtmlFormCopyPasteImplementation uses these
		/// ranges to read, replace and clear input text.
		/// </summary>
		public IHTMLTxtRange createTextRange()
		{
			return new HtmlInputRangeObjectAdaptor(m_firefoxHtmlEditor, this);
		}

		public bool indeterminate
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public bool defaultChecked
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public bool @checked
		{
			// Read straight from the Gecko input's Checked state, not from the checked attribute.
			get
			{
				return ((GeckoInputElement)m_wrappedElement).Checked;
			}
			set
			{
				((GeckoInputElement)m_wrappedElement).Checked = value;
			}
		}

		public object border
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public int vspace
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public int hspace
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public string alt
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public string src
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public string lowsrc
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public string vrml
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public string dynsrc
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public string readyState
		{
			get { throw new NotImplementedException(); }
		}

		public bool complete
		{
			get { throw new NotImplementedException(); }
		}

		public object loop
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public string align
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public object onload
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public object onerror
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public object onabort
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public int width
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		public int height
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		#endregion

		#region IHTMLInputElement Members

		/// <summary>
		/// This second region also has only a throwing member.
		/// </summary>
		public string start
		{
			get
			{
				throw new NotImplementedException();
			}
			set
			{
				throw new NotImplementedException();
			}
		}

		#endregion
	}
}
