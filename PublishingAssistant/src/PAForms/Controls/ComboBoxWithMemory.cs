using NetLoc;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace PublishingAssistant.PAForms.Controls
{
	/// <summary>
	/// A combo box that remembers its current state when it changes.
	/// </summary>
	public class ComboBoxWithMemory : ComboBox
	{
		/// <summary>
		/// The text of the combo box as it was when the selected index last changed.
		/// </summary>
		public string PreviousText;

		private IContainer components;

		/// <summary>
		/// This is the margin that gets added to the longest item so that there is space between the longest item and the arrow button.
		/// </summary>
		protected virtual int DropDownWidthMargin { get { return 30; } }

		/// <summary>
		/// This is the width that gets applied if the width calculation is 0 for some reason.
		/// </summary>
		protected int DefaultWidth { get { return 150; } }

		private Graphics graphics { get; }
		/// <summary>
		/// Sometimes you need to apply SelectedItem.ToString.Trim()
		/// That only works if ToString is called on Something.
		/// </summary>
		protected object SelectedItemNotNull { get { return SelectedItem ?? ""; } }

		/// <summary>
		/// The default constructor for the ComboBoxWithMemory
		/// </summary>
		public ComboBoxWithMemory()
		{
			InitializeComponent();
			ParatextLocalizer.Ctrl(this);
			// The Graphics is created once here and reused for every measurement, so widths follow
			// the control's Font at measuring time but use this one device context.
			graphics = this.CreateGraphics();
			PreviousText = null;
		}

		/// <summary>
		/// This method runs when a new item is selected or the Selected Index is changed.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnSelectedIndexChanged(EventArgs e)
		{
			base.OnSelectedIndexChanged(e);
			// Runs after the base handler, so SelectedIndexChanged subscribers still read the text
			// from before this change in PreviousText.
			PreviousText = this.Text;
		}

		/// <summary>
		/// A list of all the names from the Items collection cast to string lists. This list is trimmed.
		/// </summary>
		/// <returns></returns>
		private IEnumerable<string> GetCurrentItemsAsStrings()
		{
			// Every item must give a non-null ToString, because Trim is called on the result.
			return from item in this.Items.Cast<object>() select item.ToString().Trim();
		}

		/// <summary>
		/// Gets the longest item measured in characters not pixels
		/// </summary>
		/// <returns></returns>
		protected string GetLongestItemInCharacters()
		{
			// Sorting is stable, so among items of equal length the last one in the Items
			// collection wins; an empty list gives "" rather than null.
			return GetCurrentItemsAsStrings().OrderBy(name => name.Length).ToList().LastOrDefault() ?? "";
		}

		/// <summary>
		/// Gets the widths of all the list items in pixels, using the graphics that already exist in the current ComboBoxWithMemory
		/// </summary>
		/// <returns>An IEnumerable<float> containing all the widths of the items</returns>
		protected IEnumerable<float> GetWidthsOfAllItems()
		{
			// Each entry is trimmed before measuring, so leading or trailing spaces never widen
			// the drop-down.
			return GetCurrentItemsAsStrings().Select(item => graphics.MeasureString(item, this.Font).Width);
		}

		/// <summary>
		/// This calculates the width of the currently selected item in pixels plus the margin value.
		/// </summary>
		/// <returns>A double containing the calculated width</returns>
		protected double CalculateWidthOfCurrentlySelectedItem()
		{
			// With nothing selected, this measures an empty string, so the result is just the
			// margin, for example 30 pixels.
			return graphics.MeasureString(SelectedItemNotNull.ToString(), this.Font).Width + DropDownWidthMargin;
		}

		/// <summary>
		/// This calculates the width of the longest item measured in characters plus the margin value.
		/// </summary>
		/// <returns></returns>
		protected double CalculateWidthOfLongestItemInCharacters()
		{
			return graphics.MeasureString(GetLongestItemInCharacters(), this.Font).Width + DropDownWidthMargin;
		}

		/// <summary>
		/// This calculates the width of the longest item measured in pixels plus the margin value.
		/// Because this is the longest pixelwise width, it might not be the same item as the longest item in characters.
		/// </summary>
		/// <returns></returns>
		protected double CalculateWidthOfLongestItemInPixels()
		{
			// An empty list or a widest entry of 0 pixels falls back to DefaultWidth with no
			// margin added; otherwise the result is widest width plus margin, for example 112.4 +
			// 30 = 142.4.
			return Items.Count <= 0 ? DefaultWidth : GetWidthsOfAllItems().Max() is 0 ? DefaultWidth : GetWidthsOfAllItems().Max() + DropDownWidthMargin;
		}

		/// <summary>
		/// The default disposing method for this control.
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
