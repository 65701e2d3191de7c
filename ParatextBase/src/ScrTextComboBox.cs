using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using Paratext.Data;

namespace Paratext.Base
{
	/// <summary>
	/// A combo box whose items are projects; ScrTextName is the chosen project's short name.
	/// </summary>
	public class ScrTextComboBox : ComboBox
	{
		/// <summary>
		/// The short name of the selected project (the typed text when none is selected);
		/// setting it selects the project of that name.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public string ScrTextName
		{
			get => SelectedItem is ScrText scrText ? scrText.Name : Text;
			set
			{
				var match = Items.OfType<ScrText>().FirstOrDefault(s => s.Name == value);
				if (match != null)
					SelectedItem = match;
				else
					Text = value;
			}
		}
	}
}
