/*
 * Data grid whose cells are auto-corrected with the ScrText mapped to their column, or with a
 * default ScrText. When no ScrText applies, the text is left as typed.
 */
using System.Collections.Generic;
using Paratext.Data;
using quavitra;

namespace Paratext.Base.ScriptureEditor
{
    public class HtmlScrDataGridView : HtmlDataGridView
    {
        private Dictionary<int, ScrText> _columnToScrText = new Dictionary<int, ScrText>();
        private ScrText _defaultScrText;

        public void SetDefaultScrText(ScrText scrText)
        {
            _defaultScrText = scrText;
        }

        public void SetColumnScrText(int col, ScrText scrText)
        {
            _columnToScrText[col] = scrText;
        }
		
		/// <summary>
		/// When AutoCorrect reports a change, the cell gets the new text and an empty selection at
		/// the returned caret index. The base handler runs in every case.
		/// </summary>
		protected override void OnCellTextChanged(IHtmlDataGridCellState cell, int col, int row)
		{
			ScrText scrText = _defaultScrText;
			if (_columnToScrText.ContainsKey(col))
				scrText = _columnToScrText[col];

			string text;
			int iSelStart;
			if (scrText != null && scrText.AutoCorrect.AutoCorrect(cell.Text, cell.SelectionStart, out text, out iSelStart))
			{
				cell.Text = text;
				cell.SelectionLength = 0;
				cell.SelectionStart = iSelStart;
			}
			base.OnCellTextChanged(cell, col, row);
		}
    }
}
