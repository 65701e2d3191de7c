using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using Paratext.Data;

namespace Paratext.Base
{
	/// <summary>
	/// The list of software updates that the update server offers, as read from its update
	/// information file, and the products installed here that they may apply to.
	/// </summary>
	[XmlRoot("UpdateInfo")]
	public class UpdateInfo
	{
		/// <summary>
		/// How urgent an update is; a query asks for updates of at least a given priority.
		/// </summary>
		public enum Priorities
		{
			Any,
			Normal,
			High
		}

		[XmlElement("Update")]
		public List<Update> Updates { get; set; }

		/// <summary>
		/// An update of one product from a range of versions to a new version.
		/// </summary>
		public class Update
		{
			[XmlAttribute] public string Product { get; set; }
			/// <summary>lowest installed version the update applies to; empty for any</summary>
			[XmlAttribute] public string FromVersion { get; set; }
			[XmlAttribute] public string ToVersion { get; set; }
			[XmlAttribute] public Priorities Priority { get; set; } = Priorities.Normal;
			[XmlElement] public string Description { get; set; }
			[XmlElement("UpdateFile")] public List<UpdateFile> UpdateFile { get; set; } = new List<UpdateFile>();
		}

		/// <summary>
		/// A file to download for an update; Signature is its MD5 when given.
		/// </summary>
		public class UpdateFile
		{
			[XmlAttribute] public string Url { get; set; }
			[XmlAttribute] public string FileName { get; set; }
			[XmlAttribute] public string Signature { get; set; }
		}

		/// <summary>
		/// An installed product and its version.
		/// </summary>
		public class Product
		{
			public Product() { }

			public Product(string name, string version)
			{
				Name = name;
				Version = version;
			}

			public string Name { get; set; }
			public string Version { get; set; }
		}

		public static readonly XmlSerializer Serializer = new XmlSerializer(typeof(UpdateInfo));

		private static string updateInfoUrl;

		public static string AppName { get; private set; }
		public static Product[] CurrentProducts { get; private set; } = new Product[0];

		/// <summary>
		/// Whether the last call of GetUpdates got an answer from the update server.
		/// </summary>
		public static bool LastQuerySuccessful { get; private set; }

		/// <param name="appName">the program's name, shown in messages</param>
		/// <param name="infoUrl">address of the update information file</param>
		/// <param name="downloadFolder">where updates are downloaded; BITSUpdater.Setup is given it too</param>
		/// <param name="products">the installed products</param>
		public static void Setup(string appName, string infoUrl, string downloadFolder, Product[] products)
		{
			AppName = appName;
			updateInfoUrl = infoUrl;
			CurrentProducts = products ?? new Product[0];
		}

		/// <summary>
		/// Asks the update server for its update information and returns the updates of at
		/// least the given priority that apply to the installed products. When the server can't
		/// be reached, the list is empty and LastQuerySuccessful is false.
		/// </summary>
		public static List<Update> GetUpdates(Priorities priority)
		{
			LastQuerySuccessful = false;
			if (string.IsNullOrEmpty(updateInfoUrl))
				return new List<Update>();
			UpdateInfo info;
			try
			{
				int split = updateInfoUrl.LastIndexOf('/') + 1;
				var client = new RESTClient(updateInfoUrl.Substring(0, split), ApplicationProduct.DefaultVersion);
				string xml = client.Get(new RESTClient.CgiCallOptions(), updateInfoUrl.Substring(split));
				using (var reader = new StringReader(xml))
					info = (UpdateInfo)Serializer.Deserialize(reader);
			}
			catch (Exception e)
			{
				Trace.TraceWarning("Update information could not be read from {0}: {1}", updateInfoUrl, e.Message);
				return new List<Update>();
			}
			LastQuerySuccessful = true;
			return (info.Updates ?? new List<Update>())
				.Where(u => u.Priority >= priority && CurrentProducts.Any(p => DoesUpdateApply(u, p))).ToList();
		}

		/// <summary>
		/// An update applies to a product of its name whose version is below the update's and
		/// not below its FromVersion.
		/// </summary>
		public static bool DoesUpdateApply(Update update, Product product)
		{
			return update.Product == product.Name &&
				CompareVersions(product.Version, update.ToVersion) < 0 &&
				(string.IsNullOrEmpty(update.FromVersion) || CompareVersions(product.Version, update.FromVersion) >= 0);
		}

		/// <summary>
		/// Compares dotted version numbers part by part as numbers; a missing part counts as 0,
		/// so "6.2" equals "6.2.0.0" and "6.10" is above "6.9".
		/// </summary>
		public static int CompareVersions(string version1, string version2)
		{
			var parts1 = (version1 ?? "").Split('.');
			var parts2 = (version2 ?? "").Split('.');
			for (int i = 0; i < Math.Max(parts1.Length, parts2.Length); i++)
			{
				int.TryParse(i < parts1.Length ? parts1[i] : "0", out int n1);
				int.TryParse(i < parts2.Length ? parts2[i] : "0", out int n2);
				if (n1 != n2)
					return n1.CompareTo(n2);
			}
			return 0;
		}
	}
}
