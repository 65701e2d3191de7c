/*
 * A component holds file-dialog settings as plain properties and shows a dialog built from them.
 * ShowDialog asks the subclass for a new OpenFileDialog or SaveFileDialog and copies the settings
 * onto it. It then shows the dialog modally, keeps the chosen FileName only on OK, and disposes
 * the dialog. The two subclasses differ only in the dialog they create.
 */
using System.ComponentModel;
using System.Windows.Forms;

namespace PtxUtils.UI
{
	/// <summary>
	/// A component standing for a file dialog on a form: it keeps the settings and makes and
	/// shows the real dialog when ShowDialog is called, then keeps the chosen file name.
	/// </summary>
	public abstract class FileDialogAdapter : Component
	{
		public string DefaultExt { get; set; } = "";
		public string FileName { get; set; } = "";
		public string Filter { get; set; } = "";
		public string InitialDirectory { get; set; } = "";
		public string Title { get; set; } = "";
		public bool AddExtension { get; set; } = true;
		public bool CheckFileExists { get; set; }
		public bool RestoreDirectory { get; set; }

		protected abstract FileDialog CreateDialog();

		public DialogResult ShowDialog(IWin32Window owner = null)
		{
			using (var dialog = CreateDialog())
			{
				dialog.DefaultExt = DefaultExt;
				dialog.FileName = FileName;
				dialog.Filter = Filter;
				dialog.InitialDirectory = InitialDirectory;
				dialog.Title = Title;
				dialog.AddExtension = AddExtension;
				dialog.RestoreDirectory = RestoreDirectory;
				// CheckFileExists is only ever switched on here, so when it is false the dialog
				// keeps its own type's default.
				if (CheckFileExists)
					dialog.CheckFileExists = true;
				var result = owner == null ? dialog.ShowDialog() : dialog.ShowDialog(owner);
				// On Cancel, FileName keeps its earlier value, so the next call starts from the
				// last accepted file.
				if (result == DialogResult.OK)
					FileName = dialog.FileName;
				return result;
			}
		}
	}

	public class OpenFileDialogAdapter : FileDialogAdapter
	{
		public OpenFileDialogAdapter()
		{
		}

		public OpenFileDialogAdapter(IContainer container)
		{
			// A null container is allowed; otherwise the container disposes the adapter along with
			// the rest of its components.
			container?.Add(this);
		}

		protected override FileDialog CreateDialog() => new OpenFileDialog();
	}

	public class SaveFileDialogAdapter : FileDialogAdapter
	{
		public SaveFileDialogAdapter()
		{
		}

		public SaveFileDialogAdapter(IContainer container)
		{
			container?.Add(this);
		}

		public bool OverwritePrompt { get; set; } = true;

		/// <summary>
		/// OverwritePrompt is read each time a dialog is created, so a change takes effect on the
		/// next ShowDialog.
		/// </summary>
		protected override FileDialog CreateDialog() => new SaveFileDialog { OverwritePrompt = OverwritePrompt };
	}
}
