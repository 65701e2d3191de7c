using System;
using System.Drawing;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using SIL.Scripture;

namespace Paratext.Base.ScriptureEditor
{
	/// <summary>Asks for the picture file and caption of a figure to insert.</summary>
	public class FigurePropertiesForm : ParatextForm
	{
		private readonly TextBox fileBox = new TextBox { Dock = DockStyle.Top };
		private readonly TextBox captionBox = new TextBox { Dock = DockStyle.Top };

		private FigurePropertiesForm()
		{
			Text = Localizer.Str("Insert Figure");
			ClientSize = new Size(360, 130);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			MinimizeBox = MaximizeBox = ShowInTaskbar = false;
			var browse = new Button { Text = Localizer.Str("Browse..."), Dock = DockStyle.Top };
			browse.Click += (s, e) =>
			{
				using (var dialog = new OpenFileDialog { Filter = Localizer.Str("Pictures") + "|*.jpg;*.jpeg;*.png;*.tif;*.tiff;*.gif;*.bmp" })
				{
					if (dialog.ShowDialog(this) == DialogResult.OK)
						fileBox.Text = dialog.FileName;
				}
			};
			var ok = new Button { Text = Localizer.Str("OK"), DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
			var cancel = new Button { Text = Localizer.Str("Cancel"), DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
			Controls.Add(captionBox);
			Controls.Add(new Label { Text = Localizer.Str("Caption:"), Dock = DockStyle.Top, AutoSize = true });
			Controls.Add(browse);
			Controls.Add(fileBox);
			Controls.Add(new Label { Text = Localizer.Str("Picture file:"), Dock = DockStyle.Top, AutoSize = true });
			Controls.Add(cancel);
			Controls.Add(ok);
			AcceptButton = ok;
			CancelButton = cancel;
		}

		/// <summary>
		/// The data of a \fig marker for a picture the user chooses, at the verse (USFM 3: caption, then the
		/// file, size and reference as attributes); null when the user cancels or gives no file.
		/// </summary>
		public static string CreateFigureData(ScrText scrText, VerseRef verseRef)
		{
			using (var form = new FigurePropertiesForm())
			{
				if (form.ShowDialog() != DialogResult.OK || form.fileBox.Text.Trim().Length == 0)
					return null;
				return form.captionBox.Text.Trim() + "|src=\"" + System.IO.Path.GetFileName(form.fileBox.Text.Trim()) +
					"\" size=\"col\" ref=\"" + verseRef.Chapter + scrText.Settings.ChapterVerseSeparator + verseRef.Verse + "\"";
			}
		}
	}
}
