using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace NetLoc
{
	/// <summary>
	/// Lets a developer or translator edit the current language's translations of the texts that
	/// the classes of some namespaces (and the namespaces under them) ask for. Save writes them to
	/// the language's file in the localizer's data folder; an emptied translation is removed.
	/// </summary>
	public class LocDataEditorForm : Form
	{
		private readonly ParatextLocalizer localizer;
		private readonly DataGridView grid;

		public LocDataEditorForm(ParatextLocalizer localizer, IEnumerable<string> namespaces)
		{
			this.localizer = localizer;
			Text = Localizer.Str("Edit Localizations") + " - " + ParatextLocalizer.LanguageIdToFullName(localizer.LanguageId);
			Size = new Size(900, 600);
			StartPosition = FormStartPosition.CenterScreen;

			grid = new DataGridView
			{
				Dock = DockStyle.Fill, AllowUserToAddRows = false, AllowUserToDeleteRows = false,
				AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
			};
			grid.Columns.Add("Path", Localizer.Str("Path"));
			grid.Columns.Add("English", Localizer.Str("English"));
			grid.Columns.Add("Translation", Localizer.Str("Translation"));
			grid.Columns[0].ReadOnly = grid.Columns[1].ReadOnly = true;
			// English is built in: its texts are the ones in the code.
			grid.Columns[2].ReadOnly = localizer.LanguageId == "en";
			var patterns = namespaces.SelectMany(n => new[] { n, n + ".*" });
			foreach (var key in Localizer.FindAllLocKeysInNamespaces(patterns).OrderBy(k => k.Path, StringComparer.Ordinal))
				grid.Rows.Add(key.Path, key.DefaultValue, localizer.LocLanguage?[key.Path]);

			var save = new Button { Text = Localizer.Str("Save"), AutoSize = true };
			save.Click += (s, e) => Save();
			var close = new Button { Text = Localizer.Str("Close"), AutoSize = true, DialogResult = DialogResult.Cancel };
			var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true, FlowDirection = FlowDirection.RightToLeft };
			buttons.Controls.Add(close);
			buttons.Controls.Add(save);
			Controls.Add(grid);
			Controls.Add(buttons);
			CancelButton = close;
		}

		/// <summary>Stores the edited translations in the language and writes its file.</summary>
		public void Save()
		{
			grid.EndEdit();
			var language = localizer.LocLanguage;
			foreach (DataGridViewRow row in grid.Rows)
			{
				var text = row.Cells[2].Value as string;
				language[(string)row.Cells[0].Value] = string.IsNullOrEmpty(text) ? null : text;
			}
			Directory.CreateDirectory(localizer.LocDataPath);
			language.Save(Path.Combine(localizer.LocDataPath, localizer.LanguageId + ".xml"));
		}
	}
}
