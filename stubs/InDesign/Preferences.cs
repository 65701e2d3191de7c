// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;
using System.Globalization;
using System.Linq;

namespace InDesign
{
	public partial class ScriptPreference
	{
		/// <summary>The host's scripts folder: "Scripts" beside the host.</summary>
		public string ScriptsFolder => System.IO.Path.Combine(Application?.FilePath ?? "", "Scripts");

		/// <summary>The scripting version: set as a number or text, read as text such as "19.0".</summary>
		public object Version
		{
			get => Get<string>();
			set => Set(value is string s ? s : System.Convert.ToDouble(value, CultureInfo.InvariantCulture).ToString("0.0##", CultureInfo.InvariantCulture));
		}
	}
}

namespace InDesign
{
	/// <summary>The document's metadata: properties by namespace and path, kept with the document.</summary>
	public partial class MetadataPreference
	{
		private readonly System.Collections.Generic.Dictionary<string, string> properties = new System.Collections.Generic.Dictionary<string, string>();

		/// <summary>A property's value; "" when it has none.</summary>
		public string GetProperty(string NamespaceURI, string Path) =>
			properties.TryGetValue(NamespaceURI + "|" + Path, out var value) ? value : "";

		public void SetProperty(string NamespaceURI, string Path, string Value) => properties[NamespaceURI + "|" + Path] = Value ?? "";

		/// <summary>A container (bag, sequence) needs no room of its own: its items are properties under its path.</summary>
		public void CreateContainerItem(string NamespaceURI, string Path, int Index = 0, idContainerType ContainerType = default) =>
			Record(nameof(CreateContainerItem));
	}
}

namespace InDesign
{
	public partial class DocumentPreference
	{
		/// <summary>A document's page count: setting it adds pages at the end or takes them away from there.</summary>
		public int PagesPerDocument
		{
			get => Owner is Document document ? document.Pages.Count : Get<int>();
			set
			{
				if (!(Owner is Document document))
				{
					Set(value);
					return;
				}
				while (document.Pages.Count < value)
					document.Pages.Add();
				while (document.Pages.Count > Math.Max(value, 1))
					document.Pages.Items.Last().Delete();
			}
		}
	}
}

namespace InDesign
{
	public partial class MarginPreference
	{
		/// <summary>A master page's margins and columns (their positions too) change those of the document pages it is applied to that had its value.</summary>
		protected internal override void Set(object value, [System.Runtime.CompilerServices.CallerMemberName] string name = null)
		{
			var old = Get<object>(name);
			base.Set(value, name);
			if (Owner is Page page && page.Owner is MasterSpread master && page.OwnerDocument is Document document)
				foreach (var applied in document.Pages.Items.Where(p => p.AppliedMaster == master && System.Collections.StructuralComparisons.StructuralEqualityComparer.Equals(p.MarginPreferences.Get<object>(name), old)))
					applied.MarginPreferences.Set(value, name);
		}
	}
}
