using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace PtxUtils.UI
{
	/// <summary>Places forms on the screen.</summary>
	public static class DialogState
	{
		/// <summary>
		/// Gives the form the bounds, moved and shrunk where needed to lie within the working
		/// area of the screen they are mostly on, and the window state.
		/// </summary>
		public static void RestoreForm(Form form, Rectangle bounds, FormWindowState state = FormWindowState.Normal)
		{
			var area = Screen.FromRectangle(bounds).WorkingArea;
			int width = Math.Min(bounds.Width, area.Width);
			int height = Math.Min(bounds.Height, area.Height);
			int x = Math.Max(area.Left, Math.Min(bounds.Left, area.Right - width));
			int y = Math.Max(area.Top, Math.Min(bounds.Top, area.Bottom - height));
			form.StartPosition = FormStartPosition.Manual;
			form.WindowState = FormWindowState.Normal;
			form.Bounds = new Rectangle(x, y, width, height);
			form.WindowState = state;
		}
	}

	/// <summary>The place of a form that DialogRestorer keeps between sessions.</summary>
	public class SavedFormPlace
	{
		public int X;
		public int Y;
		public int Width;
		public int Height;
		public bool Maximized;
	}

	/// <summary>
	/// Remembers where the user left a form (in the settings' Memento data, by form class) and
	/// puts it there again the next time it is shown.
	/// </summary>
	/// <summary>
	/// A form of which several can be open at once: DialogRestorer keeps a place for each
	/// instance number (0 for the first).
	/// </summary>
	public interface DialogRestorerInstance
	{
		int InstanceNbr { get; }
	}

	/// <summary>Keeps a form's place and size between sessions (per instance number for a DialogRestorerInstance).</summary>
	public static class DialogRestorer
	{
		public static void Register(Form form)
		{
			string key = form.GetType().FullName;
			if (form is DialogRestorerInstance instance && instance.InstanceNbr > 0)
				key += "#" + instance.InstanceNbr;
			form.Load += (sender, e) =>
			{
				var place = Memento.Get<SavedFormPlace>(key);
				if (place == null)
					return;
				var bounds = new Rectangle(place.X, place.Y, place.Width, place.Height);
				if (form.FormBorderStyle != FormBorderStyle.Sizable && form.FormBorderStyle != FormBorderStyle.SizableToolWindow)
					bounds.Size = form.Size;
				DialogState.RestoreForm(form, bounds, place.Maximized ? FormWindowState.Maximized : FormWindowState.Normal);
			};
			form.FormClosing += (sender, e) =>
			{
				var bounds = form.WindowState == FormWindowState.Normal ? form.Bounds : form.RestoreBounds;
				Memento.Set(key, new SavedFormPlace
				{
					X = bounds.X, Y = bounds.Y, Width = bounds.Width, Height = bounds.Height,
					Maximized = form.WindowState == FormWindowState.Maximized
				});
			};
		}
	}

	/// <summary>
	/// Keeps an auto-sizing form at the size it has once shown: later content changes do not
	/// resize it.
	/// </summary>
	public class DialogResizeStopper
	{
		private readonly Form form;

		public DialogResizeStopper(Form form)
		{
			this.form = form;
			if (form.Visible)
				Stop();
			else
				form.Shown += (sender, e) => Stop();
		}

		private void Stop()
		{
			var size = form.Size;
			form.AutoSize = false;
			form.Size = size;
		}
	}

	/// <summary>Handles the zoom keys: Ctrl and plus, minus or 0.</summary>
	public static class FormZoomer
	{
		public static void KeyDown(KeyEventArgs e, Action larger, Action smaller, Action actual)
		{
			if (!e.Control)
				return;
			switch (e.KeyCode)
			{
				case Keys.Oemplus:
				case Keys.Add:
					larger();
					break;
				case Keys.OemMinus:
				case Keys.Subtract:
					smaller();
					break;
				case Keys.D0:
				case Keys.NumPad0:
					actual();
					break;
				default:
					return;
			}
			e.Handled = true;
			e.SuppressKeyPress = true;
		}
	}

	public static class SystemTools
	{
		/// <summary>Writes the HTML to a temporary file and opens it in the system's browser.</summary>
		public static void OpenInSystemBrowser(string html)
		{
			var file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".html");
			File.WriteAllText(file, html ?? "");
			file.OpenLinkInSystemBrowser();
		}
	}

	/// <summary>
	/// The window-manager class (WM_CLASS on X11) for the windows of a form class: resource name
	/// and class name. With no arguments both are taken from the program's name.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class, Inherited = false)]
	public class WMClassAttribute : Attribute
	{
		public WMClassAttribute() : this(null, null)
		{
		}

		public WMClassAttribute(string resourceName, string className)
		{
			ResourceName = resourceName ?? Path.GetFileNameWithoutExtension(Application.ExecutablePath).ToLowerInvariant();
			ClassName = className ?? Application.ProductName;
		}

		public string ResourceName { get; }

		public string ClassName { get; }

		/// <summary>The attribute of the form's class (or its bases), or null.</summary>
		public static WMClassAttribute Of(Form form) =>
			form.GetType().GetCustomAttributes(typeof(WMClassAttribute), true).Cast<WMClassAttribute>().FirstOrDefault();
	}
}
