/*
 * A Windows Forms control that imitates a DataGridView by drawing its columns and rows as an HTML
 * table of text inputs. The table lives in an embedded HTML editor loaded from an embedded page
 * resource. Columns and Rows hold the model. When the control becomes ready, OnControlReady checks
 * that only supported grid settings are used, writes the header and body markup and runs a page
 * script that makes the columns resizable. An edit is reported as a navigation to textchanged.php
 * with the column and row in the query: the handler copies the input's value back into the
 * matching cell and raises CellTextChanged. Keys and the context menu arrive through the edit
 * designer interface and move focus between inputs whose ids encode column and row.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Adaptor;
using Gecko;
using Gecko.DOM;
using NetLoc;
using PtxUtils;
using PtxUtils.UI;
using PtxUtils.UI.Winforms;

namespace quavitra
{
    public class HtmlDataGridView : HtmlBaseControl, IHtmlControlEditDesignerTarget
    {
        /// <summary>
        /// Used both as the inputs' CSS min-height and as the only RowTemplate.Height that
        /// OnControlReady accepts.
        /// </summary>
        private const int RowHeightPixels = 24;
        /// <summary>
        /// Pending widths in pixels, set through ColumnWidths. SetTableHeader uses them once and
        /// then resets the field to null; RefreshColumnWidths applies them to the live header
        /// without clearing them.
        /// </summary>
        private int[] columnWidths = null;

        public bool AllowUserToDeleteRows { get; set; }
        public bool AllowUserToAddRows { get; set; }
        public DataGridViewAutoSizeRowsMode AutoSizeRowsMode { get; set; }
        public DataGridViewColumnHeadersHeightSizeMode ColumnHeadersHeightSizeMode { get; set; }
        public DataGridViewEditMode EditMode { get; set; }
        public bool RowHeadersVisible { get; set; }
        public DataGridViewRow RowTemplate { get; set; }

        public HtmlDataGridViewColumnCollection Columns { get; private set; }
        public HtmlDataGridViewRowCollection Rows { get; private set; }

        /// <summary>
        /// The getter does not return the stored field: it measures the current offsetWidth of
        /// every th element in document order. The result is null when there is no document or no
        /// header cells yet. The setter only stores pending widths.
        /// </summary>
        public int[] ColumnWidths
        {
            get
            {
                int i = 0;
                var widths = new int[Columns.Count];
                if (_htmlEditor.DocumentHTML == null)
                    return null;
                IHTMLElementCollection headers = _htmlEditor.DocumentHTML.GetElementsByTagName("th");
                if (headers.length == 0)
                    return null;
                foreach (IHTMLElement header in headers)
                {
                    widths[i++] = header.offsetWidth;
                }
                return widths;
            }
            set { columnWidths = value; }
        }

        /// <summary>
        /// Starts with a no-op handler so OnCellTextChanged can invoke it without a null check.
        /// </summary>
        public event Action<IHtmlDataGridCellState, int, int> CellTextChanged = new Action<IHtmlDataGridCellState, int, int>((a, b, c) => { });

        public HtmlDataGridView()
        {
            Columns = new HtmlDataGridViewColumnCollection(this);
            Rows = new HtmlDataGridViewRowCollection(this);
            RowTemplate = new DataGridViewRow();

            // In design mode the page is never loaded and no handlers are attached, but the editor
            // control is still added to Controls.
            if (!this.ReallyInDesignMode)
            {
                // Reads the resource named HtmlDataGridView.html in the namespace of this type.
                var text = new StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(typeof(HtmlDataGridView), "HtmlDataGridView.html")).ReadToEnd();
                _htmlEditor.LoadDocument(text);
                _htmlEditor.BeforeNavigate += HtmlEditor_BeforeNavigate;
                _htmlEditor.HtmlEvent += HtmlEditor_HtmlEvent;

            }
            Controls.Add(_htmlEditor as Control);
        }

        /// <summary>
        /// Rebuilds only the body rows from the model; the header is left alone. Before the control
        /// is ready this does nothing, and OnControlReady renders the rows later anyway.
        /// </summary>
        public void ApplyChanges()
        {
            if (!ControlReady)
                return;

            SetTableContent(Rows);
        }

        public void EndEdit()
        {
        }

        /// <summary>
        /// Wraps the inline style of the input at that column and row. Returns null when the
        /// control is not ready or no such input exists.
        /// </summary>
        public ICellStyle GetCellStyle(int col, int row)
        {
            if (!ControlReady)
                return null;

            var element = GetTextBox(col, row);
            return element == null ? null : new CellStyle(element);
        }

        /// <summary>
        /// Gives each th its pending width and gives the table their sum; for example, {100, 150}
        /// sets the table to 250px. It does nothing while no widths are pending, which is also the
        /// case once SetTableHeader has used and cleared them.
        /// </summary>
        public void RefreshColumnWidths()
        {
            IHTMLElement table = _htmlEditor?.DocumentHTML?.GetElementByID("table");
            if (columnWidths == null || table == null)
                return;
            IHTMLElementCollection headers = _htmlEditor.DocumentHTML.GetElementsByTagName("th");
            int i = 0;
            foreach (IHTMLElement header in headers)
            {
                header.style.SetWidth(columnWidths[i++] + "px");
            }
            int totalWidth = columnWidths.Sum();
            table.style.SetWidth(totalWidth + "px");
        }

        /// <summary>
        /// Outside design mode it builds a non-design-mode Firefox adaptor with white-space
        /// pre-wrap off, its own copy/paste handler and the editor's context menu turned off.
        /// ShowContextMenu supplies the menu instead.
        /// </summary>
        protected override void CreateHtmlEditorAdaptor()
        {
            if (ReallyInDesignMode)
            {
                base.CreateHtmlEditorAdaptor();
                return;
            }

            // Disable all edit context menu functions.
            var copyPaste = new HtmlDataGridViewCopyPasteImplementation(this);

            var options = new FirefoxHtmlEditorOptions { WhiteSpacePreWrap = false, CopyPasteImplementation = copyPaste };
            var htmladaptor = new HtmlEditorAdaptorOptions { FirefoxOptions = options };

            _htmlEditor = new HtmlEditorAdaptor(htmladaptor) { IsDesignMode = false, Dock = DockStyle.Fill, IsContextMenuEnabled = false };
            // The copy/paste handler gets the browser only when the underlying control really is a
            // FirefoxHtmlEditor.
            var uiHtmlEditor = ((IHtmlEditorAdaptor)_htmlEditor).Control as FirefoxHtmlEditor;
            if (uiHtmlEditor != null)
                copyPaste.SetBrowser(uiHtmlEditor);
        }

        protected override void OnControlReady()
        {
            // Each check throws for a grid setting the HTML rendering does not support. Both Allow
            // flags and RowHeadersVisible must be false; the sizing modes must be AllCells and
            // AutoSize; EditMode must be EditOnEnter.
            if (AllowUserToDeleteRows)
                throw new NotImplementedException("AllowUserToDeleteRows != false");
            if (AllowUserToAddRows)
                throw new NotImplementedException("AllowUserToAddRows != false");
            if (AutoSizeRowsMode != DataGridViewAutoSizeRowsMode.AllCells)
                throw new NotImplementedException("AutoSizeRowsMode != DataGridViewAutoSizeRowsMode.AllCells");
            if (ColumnHeadersHeightSizeMode != DataGridViewColumnHeadersHeightSizeMode.AutoSize)
                throw new NotImplementedException("ColumnHeadersHeightSizeMode != DataGridViewColumnHeadersHeightSizeMode.AutoSize");
            if (EditMode != DataGridViewEditMode.EditOnEnter)
                throw new NotImplementedException("EditMode != DataGridViewEditMode.EditOnEnter");
            if (RowHeadersVisible)
                throw new NotImplementedException("RowHeadersVisible != false");
            if (RowTemplate.Height != RowHeightPixels)
                throw new NotImplementedException("RowTemplate.Height != " + RowHeightPixels);

            // The designer is attached before the table is built, and the header and body must
            // exist before createResizableColumns runs, since that script works on them.
            _htmlEditor.SetEditDesigner(new HtmlControlEditDesigner(this));
            SetTableHeader(Columns);
            SetTableContent(Rows);

            _htmlEditor.ExecuteJavascript("createResizableColumns();");
        }

        protected virtual void OnCellTextChanged(IHtmlDataGridCellState cell, int col, int row)
        {
            CellTextChanged(cell, col, row);
        }

        /// <summary>
        /// Reacts only to navigations whose target matches textchanged.php. Under Firefox the
        /// navigation is cancelled; otherwise it is allowed to proceed.
        /// </summary>
        void HtmlEditor_BeforeNavigate(object s, BeforeNavigateEventArgs e)
        {
            var target = e.Target;
            string query;
            if (StringUtils.ParseUrl(target, "textchanged.php", out query))
            {
                e.Cancel = IsFirefox;

                // Throw the query information away - use the ids to get the original string.
                var queryParts = query.Split(new[] { '&' }, StringSplitOptions.RemoveEmptyEntries);
                // A two-part query is padded with an empty first entry, so column and row are
                // always at indexes 1 and 2. For example, "5&3" becomes ["", "5", "3"]: column 5,
                // row 3. With three parts the first part is ignored.
                if (queryParts.Length == 2)
                    queryParts = new[] { string.Empty }.Concat(queryParts).ToArray();

                var col = int.Parse(queryParts[1]);
                var row = int.Parse(queryParts[2]);

                // Store back the replaced text.
                Rows[row].Cells[col].Value = GetTextBox(col, row).Value;

                OnCellTextChanged(new HtmlDataGridCellStateGeckoInputElementAdaptor(GetTextBox(col, row)), col, row);
            }
        }

        /// <summary>
        /// A focusin event with no source element returns focus to the editor control itself; every
        /// other event is ignored.
        /// </summary>
        void HtmlEditor_HtmlEvent(object o, HtmlEventArgs htmlEventArgs)
        {
            if (htmlEventArgs.Event.EventType != "focusin")
                return;
            if (htmlEventArgs.Event.SrcElement != null)
                return;
            _htmlEditor.Focus();
        }

        /// <summary>
        /// The length of the selection in the focused input, or 0 when no input has focus.
        /// </summary>
        private int SelectionLength
        {
            get
            {
                var inputElement = GetCurrentSelectedTextBox();
                return inputElement == null ? 0 : (int)(inputElement.SelectionEnd - inputElement.SelectionStart);
            }
        }

        /// <summary>
        /// True when no input has focus as well as when the focused input is read-only, so Cut and
        /// Paste are disabled in both cases.
        /// </summary>
        private bool ReadOnly
        {
            get
            {
                var inputElement = GetCurrentSelectedTextBox();
                return inputElement == null || inputElement.ReadOnly;
            }
        }

        private void SetTableHeader(HtmlDataGridViewColumnCollection columns)
        {
            var tableHeaderElement = GetTableHeaderElement();
            var builder = new StringBuilder();

            // With no usable pending widths each column gets an equal share of the viewport width;
            // for example, 4 columns get 25vw each.
            double percentagePerCell = 100.0 / columns.Count;

            builder.Append("<tr>");

            // Pending widths are used only when they exist and the first one is non-zero. They are
            // cleared after use, so later header rebuilds fall back to equal shares.
            if (columnWidths == null || columnWidths.Length == 0 || columnWidths[0] == 0)
            {
                foreach (DataGridViewColumn column in columns)
                {
                    builder.AppendFormat("<th style='width: {1}vw;'>{0}</th>", column.HeaderText, percentagePerCell);
                }
            }
            else
            {
                int i = 0;
                foreach (DataGridViewColumn column in columns)
                {
                    builder.AppendFormat("<th style='width: {1}px;'>{0}</th>", column.HeaderText, columnWidths[i++]);
                }
                columnWidths = null;
            }
            builder.Append("</tr>\n");

            tableHeaderElement.InnerHtml = builder.ToString();
        }

        private void SetTableContent(HtmlDataGridViewRowCollection rows)
        {
            var tableBodyElement = GetTableBodyElement();
            var builder = new StringBuilder();

            // Counts rendered rows, giving each row's index for its input ids and the row
            // attribute.
            int totalRows = 0;
            foreach (DataGridViewRow row in rows)
            {
                builder.Append("<tr>");
                int i = 0;
                foreach (DataGridViewCell cell in row.Cells)
                {
                    // Each cell's Tag must be a bool read-only flag, as
                    // HtmlDataGridViewRowCollection.Add sets it, because it is cast below.
                    var font = cell.Style.Font;
                    var fontFamily = (font != null ? font.FontFamily.Name : string.Empty);
                    // Without a cell font the font family is empty and the size defaults to 10pt.
                    var fontSize = (font != null ? font.SizeInPoints : 10);
                    // A colour equal to default(Color), whose ARGB value is 0, produces an empty
                    // CSS value, so the page's own style applies.
                    string bgColor = cell.Style.BackColor.ToArgb() != default(Color).ToArgb() ? Colors.ConvertToRgbString(cell.Style.BackColor) : string.Empty;
                    string foreColor = cell.Style.ForeColor.ToArgb() != default(Color).ToArgb() ? Colors.ConvertToRgbString(cell.Style.ForeColor) : string.Empty;

                    var disabledColor = Colors.ConvertToRgbString(ColorTranslator.FromHtml("#8C8C8C")); //Gray
                    // Direction comes from the column's default cell style: MiddleRight gives rtl
                    // and every other alignment gives ltr.
                    var isRTL = Columns[i].DefaultCellStyle.Alignment == DataGridViewContentAlignment.MiddleRight;

                    // Read-only cells get a readonly input with no script handlers and gray text.
                    // Enabled cells wire focus, mouse and click handlers, and send blur, keyup and
                    // input events to OnInput with their column and row. The value is
                    // HTML-escaped.
                    builder.AppendFormat((bool)cell.Tag ?

                        // Disabled.
                        "<td class='readonly'><input id='{7}' col='{4}' row='{5}' type='text' value='{0}' style='min-height: {3}px; font-family: {1}; font-size: {2}pt; background-color: {8}; color: {9};' dir={6} readonly=readonly></td>" :

                        // Enabled.
                        "<td><input id='{7}' col='{4}' row='{5}' type='text' value='{0}' style='min-height: {3}px; font-family: {1}; font-size: {2}pt; background-color: {8}; color: {9};' dir={6} onfocus=OnFocus(this) onmouseup=OnMouseUp(this) onclick=OnClick(this) onblur='OnInput(event, {4}, {5})' onkeyup='OnInput(event, {4}, {5})' oninput='OnInput(event, {4}, {5})'></td>", 
                        StringUtils.EscapeHtml(cell.Value.ToString(), true),
                        fontFamily,
                        (int)fontSize,
                        RowHeightPixels,
                        i,  // col
                        totalRows,  // row
                        isRTL ? "rtl" : "ltr",
                        GetTextBoxId(i, totalRows),
                        bgColor,
                        (bool)cell.Tag ? disabledColor : foreColor);
                    // The cell position doubles as the column index into Columns, so a row may not
                    // have more cells than there are columns.
                    i++;
                }
                builder.Append("</tr>\n");
                totalRows++;
            }
            tableBodyElement.InnerHtml = builder.ToString();
        }

        /// <summary>
        /// These helpers unwrap the Gecko element behind the adaptor for the page's table,
        /// tablebody and fixedHeader ids.
        /// </summary>
        protected GeckoHtmlElement GetTableElement() => ((HTMLElementAdaptor)GetElementById("table")).m_wrappedElement;

        protected GeckoHtmlElement GetTableBodyElement() => ((HTMLElementAdaptor)GetElementById("tablebody")).m_wrappedElement;

        protected GeckoHtmlElement GetTableHeaderElement() => ((HTMLElementAdaptor)GetElementById("fixedHeader")).m_wrappedElement;

        /// <summary>
        /// In non-DEBUG builds every call to this method is removed, including the call from the
        /// context menu item.
        /// </summary>
        [Conditional("DEBUG")]
        private void OpenInSystemBrowser()
        {
            // The page is written to a temporary file with .html appended to its name. That file
            // is deleted only when the application exits, and any errors while deleting are
            // ignored.
            string temp = Path.GetTempFileName() + ".html";
            try
            {
                File.WriteAllText(temp, _htmlEditor.HtmlDocument2.GetBody().parentElement.outerHTML);
                ProcessExtensions.OpenLinkInSystemBrowser(UriHelper.CreateAbsoluteUri(temp).AbsolutePath);
            }
            finally
            {
                Application.ApplicationExit += (sender, args) =>
                {
                    try { File.Delete(temp); }
                    catch { }
                };
            }
        }
        #region Context Menu

        /// <summary>
        /// Blurring the focused input fires its onblur handler, which reports the changed text
        /// through OnInput.
        /// </summary>
        private void Cut(object sender, EventArgs e)
        {
            _htmlEditor.Cut();
            ((GeckoHtmlElement)GetCurrentSelectedTextBox()).Blur();
        }

        private void Copy(object sender, EventArgs e)
        {
            _htmlEditor.Copy();
        }

        /// <summary>
        /// As with Cut, the blur makes the page report the pasted text.
        /// </summary>
        private void Paste(object sender, EventArgs e)
        {
            _htmlEditor.Paste();
            ((GeckoHtmlElement)GetCurrentSelectedTextBox()).Blur();
        }

        private void Delete(object sender, EventArgs e)
        {
            _htmlEditor.DeleteSelection();
        }

        /// <summary>
        /// Selects the whole value of the focused input; does nothing when no input has focus.
        /// </summary>
        private void SelectAll(object sender, EventArgs e)
        {
            GeckoInputElement inputElement = GetCurrentSelectedTextBox();
            if (inputElement == null)
                return;
            inputElement.SelectionStart = 0;
            inputElement.SelectionEnd = (uint)inputElement.Value.Length;
        }

        #endregion

        /// <summary>
        /// Returns null when the active element is not an input.
        /// </summary>
        internal GeckoInputElement GetCurrentSelectedTextBox()
        {
            var activeElem = _htmlEditor.HtmlDocument2.GetActiveElement();
            var element = ((HTMLElementAdaptor)activeElem).m_wrappedElement;
            return element as GeckoInputElement;
        }

        /// <summary>
        /// For example, column 2 and row 5 give "id-2-5", the id that SetTableContent writes.
        /// </summary>
        internal string GetTextBoxId(int col, int row)
        {
            return string.Format("id-{0}-{1}", col, row);
        }

        /// <summary>
        /// Looks for "id-{0}-{1}", as given by GetTextBoxId(col, row).
        /// 0='column'
        /// 1='row'
        /// </summary>
        internal GeckoInputElement GetTextBox(int col, int row)
        {
            var cell = (HTMLElementAdaptor)_htmlEditor.DocumentHTML.GetElementByID(GetTextBoxId(col, row));
            return cell == null ? null : (cell.m_wrappedElement as GeckoInputElement);
        }

        #region IHtmlControlEditDesignerTarget implementation

        /// <summary>
        /// Cut needs an editable input with a selection. Paste needs only an editable input. Copy
        /// and Delete need a selection. Select All needs a focused input with some text still
        /// unselected.
        /// </summary>
        void IHtmlControlEditDesignerTarget.ShowContextMenu()
        {
            var dropDownItems = new List<ToolStripMenuItem>();
            int selLength = SelectionLength;

            dropDownItems.Add(CreateToolStripMenuItem(Localizer.Str("Cut"), null, Cut, (!ReadOnly) && (selLength != 0)));
            dropDownItems.Add(CreateToolStripMenuItem(Localizer.Str("Copy"), null, Copy, selLength != 0));
            dropDownItems.Add(CreateToolStripMenuItem(Localizer.Str("Paste"), null, Paste, (!ReadOnly) && true));
            dropDownItems.Add(CreateToolStripMenuItem(Localizer.Str("Delete"), null, Delete, selLength != 0));

            dropDownItems.Add(CreateToolStripMenuItem("-", null, null, true));

            dropDownItems.Add(CreateToolStripMenuItem(Localizer.Str("Select All"), null, SelectAll, (GetCurrentSelectedTextBox() != null) && (selLength < GetCurrentSelectedTextBox().Value.Length)));
            
            // An extra debug item is added only while Shift is the sole modifier held.
            if (ControlExtensions.PortableModifierKeys == Keys.Shift)
            {
                dropDownItems.Add(CreateToolStripMenuItem("-", null, null, true));
                dropDownItems.Add(CreateToolStripMenuItem(Localizer.Str("Open In System Browser"), null,
                    (s, e) => OpenInSystemBrowser(), true));
            }

            DisplaySubMenu(dropDownItems);
        }

        /// <summary>
        /// Reads the col and row attributes written by SetTableContent; X is the column and Y is
        /// the row.
        /// </summary>
        private Point GetIndex(GeckoInputElement inputElement)
        {
            if (inputElement == null)
                throw new ArgumentNullException("inputElement");

            return new Point(
                short.Parse(inputElement.GetAttribute("col")),
                short.Parse(inputElement.GetAttribute("row"))
            );
        }

        private void SelectCell(int col, int row)
        {
            SelectCell(new Point(col, row));
        }

        private void SelectCell(Point p)
        {
            // Every input must carry parseable col and row attributes. Coordinates that match no
            // input, such as row -1, leave focus where it is.
            var matchedInput = _htmlEditor.DocumentHTML.GetElementsByTagName("input")
                              .Cast<HTMLElementAdaptor>()
                              .Select(x => new
                              {
                                  Element = x.m_wrappedElement,
                                  Col = short.Parse(x.m_wrappedElement.GetAttribute("col")),
                                  Row = short.Parse(x.m_wrappedElement.GetAttribute("row"))
                              })
                              .FirstOrDefault(x => x.Col == p.X && x.Row == p.Y);
            if (matchedInput == null)
                return;
            matchedInput.Element.Focus();
        }

        /// <summary>
        /// Moves to the same column in the next row. It returns true whenever an input had focus,
        /// even if there is no row below.
        /// </summary>
        bool IHtmlControlEditDesignerTarget.EnterPressed()
        {
            var elem = GetCurrentSelectedTextBox();
            if (elem == null)
                return false;
            var index = GetIndex(elem);
            SelectCell(index.X, index.Y + 1);
            return true;
        }

        /// <summary>
        /// Clicks the form's cancel button if the form has one.
        /// </summary>
        void IHtmlControlEditDesignerTarget.EscapePressed()
        {
            var form = this.FindForm();
            form?.CancelButton?.PerformClick();
        }

        /// <summary>
        /// Wraps across rows. With 3 columns, going forward from column 2 of row 0 reaches column 0
        /// of row 1. Going backward from column 0 of row 0 aims at column 2 of row -1, which does
        /// not exist, so focus stays.
        /// </summary>
        void IHtmlControlEditDesignerTarget.Tab(bool forward)
        {
            var elem = GetCurrentSelectedTextBox();
            if (elem == null)
                return;

            var index = GetIndex(elem);
            int col = index.X;
            int row = index.Y;
            if (forward)
            {
                if (col >= (Columns.Count - 1))
                {
                    col = 0;
                    row++;
                }
                else
                {
                    col++;
                }
            }
            else
            {
                if (col == 0)
                {
                    col = Columns.Count - 1;
                    row--;
                }
                else
                {
                    col--;
                }
            }
            SelectCell(col, row);
        }

        void IHtmlControlEditDesignerTarget.AltX()
        {
            // Not applicable.
        }

        void IHtmlControlEditDesignerTarget.ZoomLarger()
        {
            // Not implemented.
        }

        void IHtmlControlEditDesignerTarget.ZoomSmaller()
        {
            // Not implemented.
        }

        void IHtmlControlEditDesignerTarget.ZoomActual()
        {
            // Not implemented.
        }

        #endregion IHtmlControlEditDesignerTarget implementation

        /// <summary>
        /// Returns true when it handled the key. Left and Right leave the cell only when the caret
        /// is at that edge or the input is read-only; otherwise they return false, so the input
        /// moves its own caret.
        /// </summary>
        public bool CursorKey(Direction keydirection)
        {
            var elem = GetCurrentSelectedTextBox();
            if (elem == null)
                return false;
            var index = GetIndex(elem);
            switch (keydirection)
            {
                case Direction.Up:
                    SelectCell(index.X, index.Y - 1);
                    return true;

                case Direction.Down:
                    SelectCell(index.X, index.Y + 1);
                    return true;

                case Direction.Left:
                    if (elem.SelectionStart == 0 || elem.ReadOnly)
                    {
                        ((IHtmlControlEditDesignerTarget)this).Tab(false);
                        return true;
                    }
                    return false;

                case Direction.Right:
                    if ((int)elem.SelectionStart == elem.Value.Length || elem.ReadOnly)
                    {
                        ((IHtmlControlEditDesignerTarget)this).Tab(true);
                        return true;
                    }
                    return false;
            }
            return false;
        }
    }

    /// <summary>
    /// Keeps columns in the order they were added; that order supplies the column indexes used in
    /// the markup and ids.
    /// </summary>
    public class HtmlDataGridViewColumnCollection : IEnumerable<DataGridViewColumn>
    {
        HtmlDataGridView _htmldatagridview;
        List<DataGridViewColumn> _columnList = new List<DataGridViewColumn>();

        public HtmlDataGridViewColumnCollection(HtmlDataGridView grid)
        {
            _htmldatagridview = grid;
        }

        public virtual void AddRange(params DataGridViewColumn[] dataGridViewColumns)
        {
            _columnList.AddRange(dataGridViewColumns);
        }

        public IEnumerator<DataGridViewColumn> GetEnumerator()
        {
            return _columnList.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        public DataGridViewColumn this[int i] { get { return _columnList[i]; } }
        public int Count { get { return _columnList.Count; } }
    }

    /// <summary>
    /// Holds the row model; changes reach the page only through ApplyChanges or OnControlReady.
    /// </summary>
    public class HtmlDataGridViewRowCollection : IEnumerable<DataGridViewRow>
    {
        HtmlDataGridView _htmldatagridview;
        List<DataGridViewRow> _rowList = new List<DataGridViewRow>();

        public HtmlDataGridViewRowCollection(HtmlDataGridView grid)
        {
            _htmldatagridview = grid;
        }

        public IEnumerator<DataGridViewRow> GetEnumerator()
        {
            return _rowList.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        public void Clear()
        {
            _rowList.Clear();
        }

        /// <summary>
        /// Add a row to the collection.
        /// </summary>
        /// <returns>The row number that has been added.</returns>
        public int Add()
        {
            // Creates one text cell per current column, with Tag holding that column's ReadOnly
            // flag, so columns must be added before rows. The result is the new row's index: the
            // second Add returns 1.
            DataGridViewRow row = new DataGridViewRow();
            foreach (DataGridViewColumn column in _htmldatagridview.Columns)
            {
                row.Cells.Add(new DataGridViewTextBoxCell { Tag = column.ReadOnly });
            }
            _rowList.Add(row);
            return _rowList.Count - 1;
        }

        public DataGridViewRow this[int i] { get { return _rowList[i]; } }

        public int Count { get { return _rowList.Count; } }
    }

    /// <summary>
    /// Reads and writes the live input element directly, converting between the element's unsigned
    /// selection offsets and int.
    /// </summary>
    class HtmlDataGridCellStateGeckoInputElementAdaptor : IHtmlDataGridCellState
    {
        GeckoInputElement _element;

        public HtmlDataGridCellStateGeckoInputElementAdaptor(GeckoInputElement element)
        {
            _element = element;
        }

        public string Text
        {
            get { return _element.Value; }
            set { _element.Value = value; }
        }

        public int SelectionStart
        {
            get { return (int)_element.SelectionStart; }
            set { _element.SelectionStart = (uint)value; }
        }

        public int SelectionLength
        {
            get { return (int)(_element.SelectionEnd - _element.SelectionStart); }
            // The end is set relative to the current start, so the start must be set first: start
            // 2 and length 3 give end 5.
            set { _element.SelectionEnd = _element.SelectionStart + (uint)value; }
        }
    }

    /// <summary>
    /// Reads and writes the input's inline color and background-color style properties, converting
    /// between Color values and CSS colour strings.
    /// </summary>
    class CellStyle : ICellStyle
    {
        GeckoInputElement Element { get; set; }

        public CellStyle(GeckoInputElement element)
        {
            this.Element = element;
        }

        public Color Color
        {
            get { return Colors.ConvertFromHtmlColorString(this.Element.Style.GetPropertyValue("color")); }
            set { this.Element.Style.SetPropertyValue("color", Colors.ConvertToRgbString(value)); }
        }

        public Color BackgroundColor
        {
            get { return Colors.ConvertFromHtmlColorString(this.Element.Style.GetPropertyValue("background-color")); }
            set { this.Element.Style.SetPropertyValue("background-color", Colors.ConvertToRgbString(value)); }
        }
    }
}
