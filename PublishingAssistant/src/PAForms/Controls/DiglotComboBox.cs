using NetLoc;
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace PublishingAssistant.PAForms.Controls
{
	/// <summary>
	/// A combo box that is setup specifically for the Diglot's combo boxes.
	/// </summary>
	public class DiglotComboBox : ComboBoxWithMemory
	{
		private IContainer components;

		/// <summary>
		/// A smaller margin is used for these controls.
		/// </summary>
		protected override int DropDownWidthMargin { get { return 20; } }
		/// <summary>
		/// Calls the default constructor and also applies the dynamic dropdown width behavior that is specific to this control, and localizes the control.
		/// </summary>
		public DiglotComboBox()
		{
			InitializeComponent();
			// DropDownList stops free typing, so Text always matches an item or is empty.
			DropDownStyle = ComboBoxStyle.DropDownList;
			ParatextLocalizer.Ctrl(this);
		}

		/// <summary>
		/// Adjusts the dronwdown width so that the longest item is never cut off due to insufficient width, but also does not take up extra space because of a static width.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnDropDown(EventArgs e)
		{
			// Width is recomputed on every opening, before the base handler shows the list, so
			// items added since the last opening are measured; the cast to int drops the fraction,
			// for example 142.4 becomes 142.
			DropDownWidth = (int)CalculateWidthOfLongestItemInPixels();
			base.OnDropDown(e);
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
