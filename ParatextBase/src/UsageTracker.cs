using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using HelpSystem;
using NetLoc;
using Paratext.Data;

namespace Paratext.Base
{
	/// <summary>
	/// Records which features are used, keeps the records in a local file and sends them to the
	/// usage server when asked.
	/// </summary>
	public class UsageTracker
	{
		/// <summary>Address of the usage server, relative to the registry server.</summary>
		private const string usageApi = "api8/usage";

		private readonly object syncHandle = new object();
		private readonly string appName;
		private readonly Localizer localizer;
		private readonly string dataFilePath;
		private readonly bool trackingEnabled;
		private readonly XDocument data;

		/// <summary>
		/// The tracker that TrackUsage writes to; while it is null nothing is recorded.
		/// </summary>
		public static UsageTracker Default { get; set; }

		/// <param name="appName">name and version of the program</param>
		/// <param name="localizer">gives the interface language recorded with each upload</param>
		/// <param name="helpManager">the program's help system; may be null</param>
		/// <param name="dataFilePath">local file that keeps the records not yet sent</param>
		/// <param name="trackingEnabled">whether records are kept at all</param>
		public UsageTracker(string appName, Localizer localizer, HelpManager helpManager, string dataFilePath,
			bool trackingEnabled)
		{
			this.appName = appName;
			this.localizer = localizer;
			this.dataFilePath = dataFilePath;
			this.trackingEnabled = trackingEnabled;
			data = LoadData(dataFilePath);
		}

		private static XDocument LoadData(string path)
		{
			try
			{
				if (path != null && File.Exists(path))
					return XDocument.Load(path);
			}
			catch (Exception e)
			{
				Trace.TraceWarning("Usage data in {0} could not be read: {1}", path, e.Message);
			}
			return new XDocument(new XElement("UsageData"));
		}

		/// <summary>
		/// Records one use of a feature with the default tracker.
		/// </summary>
		public static void TrackUsage(string key, string value, string action, string details = null)
		{
			Default?.Track(key, value, action, details);
		}

		/// <summary>
		/// Records that the given context menu of a window was opened.
		/// </summary>
		public void TrackContextMenu(Control window, ContextMenuStrip menu)
		{
			Track("ContextMenu", window?.GetType().Name, "Open",
				string.Join(",", menu.Items.Cast<ToolStripItem>().Select(i => i.Name)));
		}

		private void Track(string key, string value, string action, string details)
		{
			if (!trackingEnabled)
				return;
			lock (syncHandle)
			{
				var item = new XElement("Usage",
					new XAttribute("key", key ?? ""),
					new XAttribute("value", value ?? ""),
					new XAttribute("action", action ?? ""),
					new XAttribute("date", DateTime.UtcNow.ToString("o")));
				if (details != null)
					item.Add(new XAttribute("details", details));
				data.Root.Add(item);
				Save();
			}
		}

		private void Save()
		{
			if (dataFilePath == null)
				return;
			try
			{
				Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(dataFilePath)));
				data.Save(dataFilePath);
			}
			catch (Exception e)
			{
				Trace.TraceWarning("Usage data could not be saved to {0}: {1}", dataFilePath, e.Message);
			}
		}

		/// <summary>
		/// Sends the kept records to the usage server; they are removed only once the server has
		/// taken them, so records wait for the next upload while it can't be reached.
		/// </summary>
		public void UploadData()
		{
			string payload;
			lock (syncHandle)
			{
				if (!data.Root.HasElements)
					return;
				var upload = new XElement(data.Root);
				upload.SetAttributeValue("application", appName);
				upload.SetAttributeValue("language", localizer?.LanguageId);
				payload = upload.ToString(SaveOptions.DisableFormatting);
			}
			try
			{
				var client = new RESTClient(InternetAccess.RegistryServer, ApplicationProduct.DefaultVersion);
				client.Post(new RESTClient.CgiCallOptions(), usageApi, "data", payload);
			}
			catch (Exception e)
			{
				Trace.TraceInformation("Usage data not uploaded: {0}", e.Message);
				return;
			}
			lock (syncHandle)
			{
				data.Root.RemoveNodes();
				Save();
			}
		}

		/// <summary>
		/// Same as UploadData, for callers that start it on a thread of its own.
		/// </summary>
		public void UploadUsageData()
		{
			UploadData();
		}
	}
}
