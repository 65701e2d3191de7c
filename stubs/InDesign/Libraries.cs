// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization.Formatters.Binary;

namespace InDesign
{
	/// <summary>The application's panels: those of its open libraries among them.</summary>
	public partial class Panels
	{
		internal override IList<Panel> Items =>
			Owner is Application application ? base.Items.Concat(application.Libraries.Items.Select(l => l.AssociatedPanel)).ToList() : base.Items;
	}

	public partial class Libraries
	{
		/// <summary>Opens the library file, or makes it when there is none (or gives the library already open).</summary>
		public Library Add(string FullName)
		{
			var path = Path.GetFullPath(FullName);
			var open = Items.FirstOrDefault(l => l.FullName == path);
			if (open != null)
				return open;
			Library library;
			if (File.Exists(path))
			{
				using (var stream = File.OpenRead(path))
					library = (Library)new BinaryFormatter().Deserialize(stream);
			}
			else
				library = new Library();
			library.Set(path, nameof(Library.FullName));
			AddNew(library).Write();
			return library;
		}
	}

	/// <summary>A library file of assets: stored copies of page items, placed again as copies. It is written at each change.</summary>
	public partial class Library
	{
		public string FullName => Get<string>();
		public string FilePath => Path.GetDirectoryName(FullName);
		public string Name => Path.GetFileName(FullName);

		/// <summary>The library's panel, made on first use.</summary>
		public LibraryPanel AssociatedPanel
		{
			get
			{
				if (!TryGetValue(nameof(AssociatedPanel), out var panel))
				{
					panel = new LibraryPanel { Owner = this, Name = Path.GetFileNameWithoutExtension(Name) };
					((LibraryPanel)panel).AssociatedLibrary = this;
					Set(panel);
				}
				return (LibraryPanel)panel;
			}
		}

		/// <summary>Stores a copy of page items (one, a list, or another library's asset) as a new asset.</summary>
		public Asset Store(object Using, object WithProperties = null)
		{
			var asset = new Asset();
			var holder = new Document { Owner = asset };
			holder.SetUpDefaults();
			var page = holder.Pages.Items.First();
			var items = Using is Asset other ? other.Items : Using is PageItem item ? new[] { item } : ((IEnumerable)Using).OfType<PageItem>();
			foreach (var pageItem in items.ToList())
				pageItem.CopyTo(page);
			asset.Set(holder, nameof(Asset.Items));
			asset.Name = Using is Asset named ? named.Name : NameOf(items.FirstOrDefault() ?? (object)"") ?? "";
			Assets.AddNew(asset);
			Write();
			return asset;
		}

		public void Close()
		{
			Write();
			(Owner as Application)?.Libraries.Remove(this);
		}

		internal void Write()
		{
			using (var stream = File.Create(FullName))
				new BinaryFormatter().Serialize(stream, this);
		}
	}

	public partial class Asset
	{
		/// <summary>The library that holds the asset.</summary>
		public new Library Parent => Owner as Library;

		/// <summary>The stored page items, kept on the page of a document of their own.</summary>
		internal System.Collections.Generic.IEnumerable<PageItem> Items =>
			PageItemTree.Direct(Get<Document>(nameof(Items)).Pages.Items.First()).OfType<PageItem>();

		/// <summary>Places copies of the stored items on the document's first page; it answers them (a list, as the host does).</summary>
		public object PlaceAsset(Document On)
		{
			var page = On.Pages.Items.First();
			return Objects.Of(Items.Select(item => (object)item.CopyTo(page)).ToArray());
		}

		/// <summary>A change to an asset is written to its library's file.</summary>
		protected internal override void Set(object value, [CallerMemberName] string name = null)
		{
			base.Set(value, name);
			(Owner as Library)?.Write();
		}

		public override void Delete()
		{
			var library = Owner as Library;
			base.Delete();
			library?.Write();
		}
	}
}
