/*
 * Shows a dialog with the name and description of the old language, read-only, beside editable
 * boxes for a new language. The form works on copies of the dictionaries passed in. The
 * constructor fills both columns from them, with empty text where a language has no entry, and
 * sets each column's direction from its language id. Only the OK click runs Store, which writes
 * the new language's entries into the copies, so callers read Names and Descriptions once the
 * dialog has closed.
 */
using System.Drawing;
using System.Windows.Forms;
using NetLoc;
using PtxUtils;

namespace Paratext.Base.ProjectProgress
{
	/// <summary>
	/// Asks for the name and description in a newly chosen language, showing those of the
	/// language being left beside them.
	/// </summary>
	public class LocalizeNameAndDescriptionForm : Form
	{
		private readonly string newLanguageId;
		private readonly TextBox newName = new TextBox { Dock = DockStyle.Fill };
		private readonly TextBox newDescription = new TextBox { Dock = DockStyle.Fill, Multiline = true, ScrollBars = ScrollBars.Vertical };

		public LocalizeNameAndDescriptionForm(string oldLanguageId, string newLanguageId,
			SerializableStringDictionary names, SerializableStringDictionary descriptions)
		{
			this.newLanguageId = newLanguageId;
			// Copies mean the caller's dictionaries are never changed by this form, and a null
			// dictionary becomes an empty one.
			Names = Copy(names);
			Descriptions = Copy(descriptions);
			Text = Localizer.Str("Edit Names and Descriptions");
			ClientSize = new Size(620, 300);
			StartPosition = FormStartPosition.CenterParent;
			ShowInTaskbar = false;

			var oldName = new TextBox { Dock = DockStyle.Fill, ReadOnly = true, Text = Get(names, oldLanguageId) };
			var oldDescription = new TextBox { Dock = DockStyle.Fill, ReadOnly = true, Multiline = true,
				ScrollBars = ScrollBars.Vertical, Text = Get(descriptions, oldLanguageId) };
			newName.Text = Get(names, newLanguageId);
			newDescription.Text = Get(descriptions, newLanguageId);
			SetLanguageDirection(oldName, oldDescription, oldLanguageId);
			SetLanguageDirection(newName, newDescription, newLanguageId);

			// The first column sizes itself to the row labels, and the two language columns share
			// the rest of the width equally; the third row takes all remaining height, so the
			// description boxes grow with the window.
			var table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 3, RowCount = 3 };
			table.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
			table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50));
			table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50));
			table.RowStyles.Add(new RowStyle(SizeType.AutoSize));
			table.RowStyles.Add(new RowStyle(SizeType.AutoSize));
			table.RowStyles.Add(new RowStyle(SizeType.Percent, 100));
			// The empty label fills the top-left cell so that the two language ids sit above their
			// own columns.
			table.Controls.Add(new Label(), 0, 0);
			table.Controls.Add(new Label { Text = oldLanguageId, AutoSize = true }, 1, 0);
			table.Controls.Add(new Label { Text = newLanguageId, AutoSize = true }, 2, 0);
			table.Controls.Add(new Label { Text = Localizer.Str("Name"), AutoSize = true }, 0, 1);
			table.Controls.Add(oldName, 1, 1);
			table.Controls.Add(newName, 2, 1);
			table.Controls.Add(new Label { Text = Localizer.Str("Description"), AutoSize = true }, 0, 2);
			table.Controls.Add(oldDescription, 1, 2);
			table.Controls.Add(newDescription, 2, 2);

			var ok = new Button { Text = Localizer.Str("OK"), DialogResult = DialogResult.OK };
			var cancel = new Button { Text = Localizer.Str("Cancel"), DialogResult = DialogResult.Cancel };
			// Store is wired only to OK, so Cancel leaves the copies exactly as they were copied.
			ok.Click += (s, e) => Store();
			var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
			// With right-to-left flow the first control added is placed rightmost, so Cancel ends
			// up on the right and OK to its left.
			buttons.Controls.AddRange(new Control[] { cancel, ok });
			Controls.Add(table);
			Controls.Add(buttons);
			AcceptButton = ok;
			CancelButton = cancel;
		}

		/// <summary>Names by language id, with the new language's as entered (none when left empty).</summary>
		public SerializableStringDictionary Names { get; }

		/// <summary>Descriptions by language id, with the new language's as entered.</summary>
		public SerializableStringDictionary Descriptions { get; }

		private void Store()
		{
			// A blank name such as "   " is not stored, so the new language keeps its copied name
			// or has none. The description is stored untrimmed, even when empty.
			if (newName.Text.Trim() != "")
				Names[newLanguageId] = newName.Text.Trim();
			Descriptions[newLanguageId] = newDescription.Text;
		}

		/// <summary>
		/// Sets both boxes right to left when the language is written that way.
		/// </summary>
		public static void SetLanguageDirection(TextBox name, TextBox description, string languageId)
		{
			var direction = IsRightToLeft(languageId) ? RightToLeft.Yes : RightToLeft.No;
			name.RightToLeft = direction;
			description.RightToLeft = direction;
		}

		private static bool IsRightToLeft(string languageId)
		{
			try
			{
				// A null id counts as left to right. An id that CultureInfo does not know throws
				// CultureNotFoundException, which is caught and also treated as left to right.
				return languageId != null && new System.Globalization.CultureInfo(languageId).TextInfo.IsRightToLeft;
			}
			catch (System.Globalization.CultureNotFoundException)
			{
				return false;
			}
		}

		/// <summary>
		/// Returns "" when the id or the dictionary is null or has no entry, so the text boxes
		/// never receive null.
		/// </summary>
		private static string Get(SerializableStringDictionary values, string languageId) =>
			languageId != null && values != null && values.TryGetValue(languageId, out var value) ? value : "";

		private static SerializableStringDictionary Copy(SerializableStringDictionary values)
		{
			var copy = new SerializableStringDictionary();
			if (values != null)
				foreach (var pair in values)
					copy[pair.Key] = pair.Value;
			return copy;
		}
	}
}
