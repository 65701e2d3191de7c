using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace PtxUtils.UI
{
	/// <summary>An item of a list control: the text it shows and the value it stands for.</summary>
	public class DisplayValue
	{
		public DisplayValue(string display, object value)
		{
			Display = display;
			Value = value;
		}

		public string Display { get; }

		public object Value { get; }

		public override string ToString() => Display;
	}

	/// <summary>Items for a combo box, whose indexes match the box's once they are added to it.</summary>
	public class DisplayValueList : List<DisplayValue>
	{
		/// <summary>Fills the combo box with the items, first sorting them by their text when asked.</summary>
		public void AddToComboBox(ComboBox comboBox, bool sort)
		{
			if (sort)
				Sort((a, b) => string.Compare(a.Display, b.Display, System.StringComparison.CurrentCulture));
			comboBox.Items.AddRange(this.Cast<object>().ToArray());
		}

		/// <summary>The index of the item that stands for the value; -1 when none does.</summary>
		public int LookupValueIndex(object value) => FindIndex(item => Equals(item.Value, value));
	}
}
