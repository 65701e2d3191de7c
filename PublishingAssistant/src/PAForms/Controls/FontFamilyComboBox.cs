using System;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;

namespace PublishingAssistant.PAForms.Controls
{
	public class FontFamilyComboBox : ComboBoxWithMemory
	{
		protected override int DropDownWidthMargin
		{
			get { return 0; }
		}

		private int lastSelectedIndex = -1;
		private bool ignoreChange = false;

		public FontFamilyComboBox()
			: base()
		{
			// This call is required for the Windows.Forms Designer.
			InitializeComponent();

			this.DropDownStyle = ComboBoxStyle.DropDownList;

			NetLoc.ParatextLocalizer.Ctrl(this);
		}

		protected override void OnSelectedIndexChanged(EventArgs e)
		{
			if (ignoreChange)
				return;

			// Separator rows start with a run of equals signs and blank rows are a single space;
			// neither is a real font, so the selection snaps back to the last real choice.
			if (Text.StartsWith("==============", StringComparison.Ordinal) || Text == " ")
			{
				// Setting SelectedIndex below raises this handler again, so the flag stops that
				// nested call from being treated as a new choice.
				ignoreChange = true;
				// If nothing valid was chosen yet this is -1, which clears the selection.
				this.SelectedIndex = lastSelectedIndex;
				ignoreChange = false;
				return;
			}

			// Only real choices are remembered and passed to subscribers, so listeners never see a
			// separator.
			lastSelectedIndex = this.SelectedIndex;
			base.OnSelectedIndexChanged(e);
		}

		protected override void OnDropDownClosed(EventArgs e)
		{
			base.OnDropDownClosed(e);
		}

		protected override void OnMeasureItem(MeasureItemEventArgs e)
		{
			base.OnMeasureItem(e);
		}

		protected override void OnDrawItem(DrawItemEventArgs e)
		{
			base.OnDrawItem(e);
		}

		/// <summary>
		/// Get the Font associated with the Font name passed in.
		/// </summary>
		/// <param name="fontName">The name of the Font used to find the Font</param>
		/// <returns>The Font associated with the Font name passed in</returns>
		private Font SampleFontFromName(string fontName)
		{
			// The match is case-sensitive and ordinal, so a name differing only in case falls
			// through to the trial-and-error branch.
			if (Array.Exists<FontFamily>(FontFamily.Families, s => s.Name.Equals(fontName)))
			{
				// Walks Regular, Bold, Italic, Bold|Italic, Underline and the rest up to
				// Strikeout, and returns the first style the family supports.
				for (FontStyle fs = FontStyle.Regular; fs <= FontStyle.Strikeout; fs++)
				{
					FontFamily fontFamily = new FontFamily(fontName);
					if (fontFamily.IsStyleAvailable(fs))
					{
						return new Font(fontName, 10, fs);
					}
				}
			}
			else
			{
				// Try sample the available font styles until successful.
				for (int i = 1; i <= 3; i++)
				{
					FontStyle fs = FontStyle.Regular;
					switch (i)
					{
						case 1:
							fs = FontStyle.Regular;
							break;
						case 2:
							fs = FontStyle.Bold;
							break;
						case 3:
							fs = FontStyle.Italic;
							break;
					}

					// Returns null when the font cannot be built in this style, so the loop moves
					// on to the next style.
					Font f = CreateFontFromName_ErrorMasked(fontName, fs);
					if (f != null) return f;
				}
			}

			// fallback to sort names like Blackadder ITC
			return new Font("Arial", 10, FontStyle.Regular);
		}

		/// <summary>
		/// Get the Font associated with the Font name passed in.
		/// </summary>
		/// <param name="fontname">The name of the Font used to find the Font</param>
		/// <param name="fs">The FontStyle of the Font used to find the Font</param>
		/// <returns>The Font associated with the Font name passed in</returns>
		[DebuggerNonUserCode]
		private static Font CreateFontFromName_ErrorMasked(string fontname, FontStyle fs)
		{
			try
			{
				return new Font(fontname, 10, fs);
			}
			catch(ArgumentException)
			{
			}
			return null;
		}

		private double longestFontFamilyWidth = 0.0;

		/// <summary>
		/// Update the cached value for the longest FontFamily Name in the list (after the item is rendered)
		///		PERFORMANCE: Only need to do this when the ComboBox is first displayed, after that the combobox item width will start at the biggest size.
		///		One the user starts scrolling down the list, it will expand some more for the longer font names they encounter.
		///		This will also prevent it from shrinking if they select a shorter longFontName
		/// </summary>
		private void UpdateFontFamilyWidthCache()
		{
			// Zero means the cache is still empty, so the full list is measured only once; after
			// that the width can only grow.
			if (longestFontFamilyWidth == 0.0)
				longestFontFamilyWidth = CalculateWidthOfLongestItemInCharacters();

			double newWidth = CalculateWidthOfCurrentlySelectedItem();
			if (longestFontFamilyWidth < newWidth)
				longestFontFamilyWidth = newWidth;
		}

		protected override void OnDropDown(EventArgs e)
		{
			UpdateFontFamilyWidthCache();
			// The fractional part is dropped when the width is converted.
			DropDownWidth = (int)longestFontFamilyWidth;
			base.OnDropDown(e);
		}

		#region Component Designer generated code
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
		}
		#endregion
	}
}
