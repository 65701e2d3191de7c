using NetLoc;

using PublishingAssistant.Utilities;

using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace PublishingAssistant.PAForms.Controls
{
	/// <summary>
	/// A text box whose font family follows a font family dropdown menu.
	/// </summary>
	public class FontAwareTextBox : TextBox
	{
		private FontFamilyComboBox fontFamilyComboBox;
		bool fontChanging;
		private IContainer components;

		/// <summary>
		/// Makes a new instance of a text box whose font family follows a font family dropdown menu.
		/// </summary>
		public FontAwareTextBox()
		{
			this.InitializeComponent();

			ParatextLocalizer.Ctrl(this);
			this.FontChanged += new System.EventHandler(this.FontTextBox_FontChanged);
		}

		/// <summary>
		/// When the font of this text box changes, reapplies the family chosen in the
		/// font family dropdown, if one has been set.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void FontTextBox_FontChanged(object sender, EventArgs e)
		{
			// Setting Font inside UpdateFont raises FontChanged again; this flag stops that from
			// recursing.
			if (this.fontChanging)
				return;
			this.fontChanging = true;
			if (this.fontFamilyComboBox != null)
				this.UpdateFont();
			this.fontChanging = false;
		}

		/// <summary>
		/// Attaches an event handler to the font family dropdown -- fontFamilyComboBoxValue -- so that
		/// when the dropdown's text changes, the font handler  reads the value and changes the font.
		/// </summary>
		/// <param name="fontFamilyComboBoxValue"></param>
		public void SetFontDropDown(FontFamilyComboBox fontFamilyComboBoxValue)
		{
			this.fontFamilyComboBox = fontFamilyComboBoxValue;
			// Only the event is attached here; the current font is not updated until the dropdown
			// text or this box's font next changes.
			fontFamilyComboBoxValue.TextChanged += new System.EventHandler(this.FontFamilyComboBox_TextChanged);
		}

		/// <summary>
		/// When text in the font family dropdown changes, it calls UpdateFont.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void FontFamilyComboBox_TextChanged(object sender, EventArgs e)
		{
			this.UpdateFont();
		}

		/// <summary>
		/// When text in the font family dropdown changes, it sets a font suitable for the new
		/// font family.
		/// </summary>
		private void UpdateFont()
		{
			// We can only set one font family on a given text box, which might
			// actually use multiple font families for the text, so we
			// preserve the size and change the family.  In practice, the
			// dropdown list contains all the font families in use, so
			// this is the best we can do.

			// Preserve the current size, but change the family.  Also,
			// try to preserve the style.	
			var fontSize = this.Font.Size;
			Font newFont = null;
			// Styles are tried in this order and the first one the family supports is used, so the
			// current style is not kept; a family with only italic gives an italic font.
			foreach (FontStyle style in new FontStyle[] {
				 FontStyle.Regular, FontStyle.Bold, FontStyle.Italic, FontStyle.Bold | FontStyle.Italic })
			{
				try
				{
					newFont = new Font(this.fontFamilyComboBox.Text, fontSize, style);
				}
				catch (ArgumentException)  // Couldn't create font with the specified style.  Try again.
				{
					continue;
				}
				// Success!
				break;
			}
			if (newFont == null)
			{
				// When no style can be created, the existing font is left as it is.
				Trace.TraceError("### The font \"" + this.fontFamilyComboBox.Text + "\" somehow has no valid styles.");
				return;
			}
			this.Font = newFont;
		}

		// Extending the TextBox to handle Alt+X hexa-decimal strings
		//

		/// <summary>
		/// Handles key down events for this form component.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnKeyDown(KeyEventArgs e)
		{
			if (e.KeyData == (Keys.X | Keys.Alt))
			{
				if (this.SelectionLength == 0)
				{	// No selection but maybe there's a hex char sequence to convert...
					int insertionPoint = this.SelectionStart;

					// Needs at least four characters before the caret; the four just before it are
					// replaced with their converted text.
					if (insertionPoint > 3 && this.Text.Substring(insertionPoint - 4, 4).IsHexString())
					{	// Try 4-digit sequences first
						this.Text =
							this.Text.Substring(0, insertionPoint - 4) +
							this.Text.Substring(insertionPoint - 4, 4).FromHexString() +
							this.Text.Substring(insertionPoint);
						// Assumes the four hex digits became one character, so the caret moves to
						// just after it.
						this.SelectionStart = insertionPoint - 3;
					}
					else if (insertionPoint > 0)
					{	// If that failed, convert single character to 4 hex digits
						this.Text =
							this.Text.Substring(0, insertionPoint - 1) +
							this.Text[insertionPoint - 1].ToString().ToHexString() +
							this.Text.Substring(insertionPoint);
						// One character became four hex digits, so the caret moves three places
						// right to stay after them.
						this.SelectionStart = insertionPoint + 3;
					}
				}
				else
				{	// If there's a selection...
					int selMin = this.SelectionStart;
					int selCount = this.SelectedText.Length;
					if (this.SelectedText.IsHexString())
					{	// If it looks like hex, convert it to characters
						this.Text =
							this.Text.Substring(0, selMin) +
							this.SelectedText.FromHexString() +
							this.Text.Substring(selMin + selCount);
						// Assumes every four hex digits make one character; for example, a
						// selection of 8 digits selects 2 characters.
						this.Select(selMin, selCount / 4);
					}
					else
					{	// Else assume it's plain text and convert to hex
						this.Text =
							this.Text.Substring(0, selMin) +
							this.SelectedText.ToHexString() +
							this.Text.Substring(selMin + selCount);
						// Assumes each character became four hex digits; for example, 3 selected
						// characters become a selection of 12.
						this.Select(selMin, selCount * 4);
					}
				}
				// Stops the Alt+X keystroke from also being handled as typed input.
				e.SuppressKeyPress = true;
			}
			base.OnKeyDown(e);
		}

		/// <summary>
		/// Standard dispose function
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Standard Microsoft stuff. This method configures the component.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
		}
	}
}
