using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using NetLoc;

namespace Paratext.Base
{
	/// <summary>
	/// Shows the software updates that the update server offers and lets the user download them.
	/// </summary>
	public class UpdaterForm : Form
	{
		private readonly List<UpdateInfo.Update> updates;

		private UpdaterForm(List<UpdateInfo.Update> updates)
		{
			this.updates = updates;
			Text = string.Format(Localizer.Str("{0} Updates"), UpdateInfo.AppName);
			Width = 520;
			Height = 320;
			StartPosition = FormStartPosition.CenterScreen;
			var list = new TextBox { Multiline = true, ReadOnly = true, Dock = DockStyle.Fill, ScrollBars = ScrollBars.Vertical };
			list.Text = string.Join(Environment.NewLine + Environment.NewLine,
				updates.Select(u => u.Product + " " + u.ToVersion + ": " + u.Description));
			var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 36 };
			var close = new Button { Text = Localizer.Str("Close"), DialogResult = DialogResult.Cancel };
			var download = new Button { Text = Localizer.Str("Download"), AutoSize = true };
			download.Click += (s, e) => Download();
			buttons.Controls.Add(close);
			buttons.Controls.Add(download);
			Controls.Add(list);
			Controls.Add(buttons);
			CancelButton = close;
		}

		/// <summary>
		/// Opens the download address of each file of the offered updates.
		/// </summary>
		private void Download()
		{
			foreach (var file in updates.SelectMany(u => u.UpdateFile))
				Process.Start(file.Url);
			DialogResult = DialogResult.OK;
		}

		/// <summary>
		/// Checks for updates in the background and shows the updater only when there are some.
		/// </summary>
		public static void CheckForUpdateAsync(UpdateInfo.Priorities priority)
		{
			var context = SynchronizationContext.Current;
			var thread = new Thread(() =>
			{
				var updates = UpdateInfo.GetUpdates(priority);
				if (updates.Count == 0)
					return;
				if (context != null)
					context.Post(s => ShowUpdates(updates), null);
				else
					ShowUpdates(updates);
			});
			thread.IsBackground = true;
			thread.Start();
		}

		/// <summary>
		/// Checks for updates and tells the user the result.
		/// </summary>
		/// <returns>false when the update server could not be asked</returns>
		public static bool CheckForUpdateSync(UpdateInfo.Priorities priority)
		{
			var updates = UpdateInfo.GetUpdates(priority);
			if (!UpdateInfo.LastQuerySuccessful)
				return false;
			if (updates.Count == 0)
				PtxUtils.Alert.Show(string.Format(Localizer.Str("{0} is up-to-date."), UpdateInfo.AppName),
					Localizer.Str("Software Updates"));
			else
				ShowUpdates(updates);
			return true;
		}

		private static void ShowUpdates(List<UpdateInfo.Update> updates)
		{
			using (var form = new UpdaterForm(updates))
				form.ShowDialog();
		}
	}
}
