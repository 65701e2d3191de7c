using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using PublishingAssistant.Utilities;
using SIL.Scripture;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// Names the Paratext project the job's documents are exported into (Export to Paratext): full
	/// and short name, the copyright shown (editable when asked), and — when export options are
	/// shown — only the active document, or only some books (book ids separated by spaces; empty: all).
	/// </summary>
	public class ProjectNameForm : Form
	{
		private readonly TextBox uiFullName = new TextBox { Width = 320 };
		private readonly TextBox uiShortName = new TextBox { Width = 120 };
		private readonly TextBox uiCopyright = new TextBox { Width = 320 };
		private readonly CheckBox uiOnlyActive = new CheckBox { Text = "Only the active document", AutoSize = true };
		private readonly TextBox uiBooks = new TextBox { Width = 320 };

		public ProjectNameForm(string fullName, string shortName, string copyright, bool editCopyright, bool showExportOptions)
		{
			Text = "New Paratext Project";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = MinimizeBox = false;
			StartPosition = FormStartPosition.CenterParent;
			AutoSize = true;
			AutoSizeMode = AutoSizeMode.GrowAndShrink;
			var table = new TableLayoutPanel { ColumnCount = 2, AutoSize = true, Padding = new Padding(8) };
			void Row(string label, Control control)
			{
				table.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left });
				table.Controls.Add(control);
			}
			Row("Full name:", uiFullName);
			Row("Short name:", uiShortName);
			Row("Copyright:", uiCopyright);
			if (showExportOptions)
			{
				Row("", uiOnlyActive);
				Row("Books (empty: all):", uiBooks);
			}
			var ok = new Button { Text = "OK" };
			// Cancel closes the dialog through its DialogResult without any checks; OK has no
			// DialogResult, so only Ok_Click can close with OK.
			var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
			var buttons = new FlowLayoutPanel { AutoSize = true, FlowDirection = FlowDirection.RightToLeft, Dock = DockStyle.Fill };
			buttons.Controls.Add(cancel);
			buttons.Controls.Add(ok);
			table.Controls.Add(buttons);
			table.SetColumnSpan(buttons, 2);
			Controls.Add(table);
			AcceptButton = ok;
			CancelButton = cancel;
			ok.Click += Ok_Click;
			ParatextLocalizer.Ctrl(this);
			Icon = ResourceUtilities.GetIconResource(ResourceUtilities.ICON_RESOURCE_NAME);

			uiFullName.Text = fullName;
			uiShortName.Text = shortName;
			uiCopyright.Text = copyright ?? "";
			uiCopyright.ReadOnly = !editCopyright;
		}

		public string FullName => uiFullName.Text.Trim();
		public string ShortName => uiShortName.Text.Trim();
		public string Copyright => uiCopyright.Text;
		public bool OnlyActive => uiOnlyActive.Checked;

		/// <summary>The books asked for; null for all.</summary>
		public BookSet BooksToExport
		{
			get
			{
				// Spaces, commas and semicolons all separate ids, so "gen, exo;lev" gives GEN,
				// EXO, LEV. A blank box, or a hidden one that was never filled, gives no ids and
				// therefore null, meaning all books.
				var ids = uiBooks.Text.Split(new[] { ' ', ',', ';' }, StringSplitOptions.RemoveEmptyEntries).Select(b => b.ToUpperInvariant()).ToList();
				return ids.Count == 0 ? null : new BookSet(ids);
			}
		}

		private void Ok_Click(object sender, EventArgs e)
		{
			// The name check comes first, so only one message is shown. A book id such as "GNE"
			// maps to a number of zero or less and is rejected, while an empty book box skips the
			// id check.
			string problem = ShortName.Length == 0 || FullName.Length == 0 ? Localizer.Str("Please enter both a full name and a short name.")
				: BooksToExport != null && uiBooks.Text.Split(new[] { ' ', ',', ';' }, StringSplitOptions.RemoveEmptyEntries).Any(b => Canon.BookIdToNumber(b.ToUpperInvariant()) <= 0)
					? Localizer.Str("Please enter the books as book ids (GEN EXO ...).") : null;
			if (problem != null)
			{
				MessageBox.Show(this, problem, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return;
			}
			// Setting DialogResult closes the modal dialog with OK.
			DialogResult = DialogResult.OK;
		}
	}
}
