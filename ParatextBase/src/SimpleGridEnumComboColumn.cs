/*
 * Fills a grid combo column with one choice per value of its enum value type, showing a localized
 * label while the cell stores the enum value itself, then sizes the column to fit the widest
 * label. LateSetup must run after ValueType is set and the column is attached to a DataGridView,
 * because the width step measures text with that grid's graphics.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Paratext.Base
{
	public class SimpleGridEnumComboColumn : DataGridViewComboBoxColumn, ISimpleGridColumn
	{
		private Type tEnum;
		private Type tItem;
		private Type tItems;

		public void LateSetup()
		{
			// Add the items that make up the list of choices
			if (!ValueType.IsEnum)
			{
				throw new ApplicationException("Programmer error: this column only works for enumerated properties.");
			}
			SetupComboItems();
			SetupColumnWidth();
		}

		private void SetupComboItems()
		{
			tEnum = ValueType;
			// The enum type is only known at run time, so the generic item and list types are
			// closed with reflection and instances are created through Activator.
			tItem = typeof(LocalizedEnum<>).MakeGenericType(tEnum);
			tItems = typeof(BindingList<>).MakeGenericType(tItem);

			// These names must match the Label and Code properties of LocalizedEnum.
			DisplayMember = "Label";
			ValueMember = "Code";

			var theItems = (IBindingList)Activator.CreateInstance(tItems);
			foreach (Enum item in Enum.GetValues(tEnum))
			{
				theItems.Add(Activator.CreateInstance(tItem, item));
			}
			DataSource = theItems;
		}

		private sealed class LocalizedEnum<T>
		{
			private readonly T code;
			private readonly string label;
			public LocalizedEnum(T enumValue)
			{
				code = enumValue;

				var e = enumValue as Enum;
				if (e == null)
				{
					throw new ApplicationException(
						"Programmer error: Expected an enumerated type to initialize this class.");
				}

				label = NetLoc.Localizer.Str(NetLoc.Localizer.EnumToLok(e));
			}

			public string Label => label;

			public T Code => code;

			public override string ToString() => Label;
		}

		private void SetupColumnWidth()
		{
			int maxWidth = 0;
			using (var graphics = DataGridView.CreateGraphics())
			{
				// Measure the items' width
				foreach (var item in Items)
				{
					// ToString returns Label, so this measures the displayed text in the header
					// font.
					int strWidth = (int)graphics.MeasureString(item.ToString(),
						HeaderCell.InheritedStyle.Font).Width;
					maxWidth = (strWidth > maxWidth) ? strWidth : maxWidth;
				}
			}
			// Pad out the width so that there is room for a combo button
			maxWidth += 30;
			// For example, a widest label of 120 pixels gives a minimum width of 150.
			MinimumWidth = maxWidth;
		}
	}
}
