using System;
using System.Windows.Forms;

namespace Paratext.Base.ParatextWindows
{
	/// <summary>
	/// Tells a toolbar combo box's listener only of changes the user makes: a change of the selected item by code
	/// (through <see cref="SelectedIndex"/>) does not call it.
	/// </summary>
	public class ToolStripComboBoxHelper
	{
		private readonly ToolStripComboBox comboBox;
		private readonly EventHandler changed;
		private bool settingIndex;

		public ToolStripComboBoxHelper(ToolStripComboBox comboBox, EventHandler changed)
		{
			this.comboBox = comboBox;
			this.changed = changed;
			comboBox.SelectedIndexChanged += (s, e) =>
			{
				if (!settingIndex)
					changed(s, e);
			};
		}

		public int SelectedIndex
		{
			get => comboBox.SelectedIndex;
			set
			{
				settingIndex = true;
				try
				{
					comboBox.SelectedIndex = value;
				}
				finally
				{
					settingIndex = false;
				}
			}
		}
	}
}
