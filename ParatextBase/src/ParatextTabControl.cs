/*
 * Lets Ctrl+Tab and Ctrl+Shift+Tab cycle through the tabs, wrapping at either end, by turning on
 * the owning form's KeyPreview when the handle is created and handling the form's KeyDown until
 * the handle is destroyed.
 */
using System;
using System.Windows.Forms;

namespace Paratext.Base
{
	public class ParatextTabControl : TabControl
	{
		private static Keys TabForwardShortcut = Keys.Tab | Keys.Control;
		private static Keys TabBackwardShortcut = Keys.Tab | Keys.Shift | Keys.Control;

		private void OffsetTab(int offset)
		{
			if (TabCount == 0)
				return;
			// Adding TabCount keeps the sum non-negative: with three tabs at index 0, an offset of
			// -1 gives (0 - 1 + 3) % 3 = 2.
			SelectedIndex = (SelectedIndex + offset + TabCount) % TabCount;
		}

		private void form_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyData == TabForwardShortcut)
			{
				OffsetTab(1);
				e.Handled = true;
			}
			else if (e.KeyData == TabBackwardShortcut)
			{
				OffsetTab(-1);
				e.Handled = true;
			}
		}
		protected override void OnHandleCreated(EventArgs e)
		{
			base.OnHandleCreated(e);
			var form = FindForm();
			if (form == null)
				return;
			form.KeyPreview = true;
			form.KeyDown += form_KeyDown;
		}
	
		protected override void OnHandleDestroyed(EventArgs e)
		{
			base.OnHandleDestroyed(e);
			var form = FindForm();
			if (form == null)
				return;
			form.KeyDown -= form_KeyDown;
		}
	}
}
