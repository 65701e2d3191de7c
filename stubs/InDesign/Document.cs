// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;

namespace InDesign
{
	/// <summary>
	/// A document. Saving writes the whole object graph to the file; opening reads it back.
	/// </summary>
	public partial class Document
	{
		private static int untitled;
		private readonly string untitledName = "Untitled-" + ++untitled;

		/// <summary>The document's file; a closed document's reference is cut off from it, as the host's is (disconnected).</summary>
		public string FullName => Deleted ? throw new System.Runtime.InteropServices.COMException("The document is closed.", unchecked((int)0x80010108)) : Get<string>();
		public string FilePath => FullName == "" ? "" : Path.GetDirectoryName(FullName);
		public string Name => FullName == "" ? untitledName : Path.GetFileName(FullName);
		public bool Saved => FullName != "";
		public bool Modified { get; internal set; } = true;
		public bool Visible { get; set; } = true;

		/// <summary>
		/// Nothing has been done by hand in the document: its undo history (an array, as the host
		/// gives it) is empty; its rulers start at the page's top left.
		/// </summary>
		protected internal override bool TryInherited(string name, out object value)
		{
			value = name == nameof(ZeroPoint) ? new object[] { 0.0, 0.0 } : new object[0];
			return name == nameof(UndoHistory) || name == nameof(ZeroPoint);
		}

		/// <summary>Saves to the given file, or to the file it came from.</summary>
		public Document Save(object To = null, bool Stationery = false, object VersionComments = null, bool ForceSave = false)
		{
			var path = To as string ?? FullName;
			if (path == "")
				throw new InvalidOperationException("The document has never been saved: give a file name.");
			path = System.IO.Path.GetFullPath(path);
			Write(path);
			Set(path, nameof(FullName));
			Modified = false;
			return this;
		}

		/// <summary>The rulers' origin; the host keeps it as doubles, whatever numbers it is given.</summary>
		public object[] ZeroPoint { get => Get<object[]>(); set => Set(value.Select(v => (object)System.Convert.ToDouble(v)).ToArray()); }

		/// <summary>Writes a copy; a file name without the document extension gets it, as the host gives it.</summary>
		public void SaveACopy(object To, bool Stationery = false) =>
			Write(Path.GetFullPath(Path.GetExtension((string)To).Equals(".indd", StringComparison.OrdinalIgnoreCase) ? (string)To : To + ".indd"));

		/// <summary>
		/// Exports the document. Its markup (IDML) form is the document as saved, which opens
		/// again; other forms need the host's renderer, so the call is recorded.
		/// </summary>
		public void Export(idExportFormat Format, string To, bool ShowingOptions = false, object Using = null, object VersionComments = null, bool ForceSave = false)
		{
			if (Format == idExportFormat.idIDML || Format == idExportFormat.idInDesignMarkup)
				Write(Path.GetFullPath(To));
			else
				Record(nameof(Export) + " " + Format);
		}

		/// <summary>
		/// Loads the object styles of a saved document (or of its markup form, which is the same):
		/// a style of the same name takes the file's settings (the host's overwrite), the others are
		/// added. This document has no table or cell styles, so loading those is recorded.
		/// </summary>
		public void ImportStyles(idImportFormat Format, string From, idGlobalClashResolutionStrategy GlobalStrategy)
		{
			if (Format != idImportFormat.idObjectStylesFormat)
			{
				Record(nameof(ImportStyles));
				return;
			}
			foreach (var style in Load(Path.GetFullPath(From)).ObjectStyles.Items)
			{
				var same = ObjectStyles.Items.FirstOrDefault(s => s.Name == style.Name);
				if (same == null)
					ObjectStyles.Adopt(style.CopyFor(this, this));
				else
					same.TakeSettingsOf(style, this);
			}
		}

		public void Close(idSaveOptions Saving = idSaveOptions.idAsk, object SavingIn = null, object VersionComments = null, bool ForceSave = false)
		{
			if (Saving == idSaveOptions.idYes || SavingIn is string)
				Save(SavingIn);
			(Owner as Application)?.Documents.Remove(this);
		}

		/// <summary>The whole document, without its link to the application, goes to the file (after the host's file header).</summary>
		private void Write(string path)
		{
			using (var stream = File.Create(path))
			{
				FileHeader.Write(stream, "DOCUMENT", (Owner as Application)?.Version);
				new BinaryFormatter().Serialize(stream, this);
			}
		}

		internal static Document Load(string path)
		{
			Document document;
			using (var stream = File.OpenRead(path))
			{
				FileHeader.Skip(stream);
				document = (Document)new BinaryFormatter().Deserialize(stream);
			}
			document.Set(path, nameof(FullName));
			document.Modified = false;
			return document;
		}

		/// <summary>
		/// A handler (a script file) for an event of the document. The stand-in has no user
		/// working in the host, so no event comes: the listener is kept only.
		/// </summary>
		public EventListener AddEventListener(string EventType, object Handler, bool Captures = false)
		{
			var listener = EventListeners.AddNew(new EventListener());
			listener.EventType = EventType;
			listener.Handler = Handler;
			return listener;
		}

		public void RemoveEventListener(string EventType, object Handler, bool Captures = false)
		{
			foreach (var listener in EventListeners.Items.Where(l => Equals(l.Get<object>(nameof(EventListener.EventType)), EventType)
				&& Equals(l.Get<object>(nameof(EventListener.Handler)), Handler)).ToList())
				listener.Delete();
		}

		/// <summary>The paragraph style of that name, made when there is none (as a tagged-text import does).</summary>
		internal ParagraphStyle ParagraphStyleNamed(string name) =>
			ParagraphStyles.Items.FirstOrDefault(s => s.Name == name) ?? ParagraphStyles.AddNew(new ParagraphStyle { Name = name });

		internal CharacterStyle CharacterStyleNamed(string name) =>
			CharacterStyles.Items.FirstOrDefault(s => s.Name == name) ?? CharacterStyles.AddNew(new CharacterStyle { Name = name });
	}

	/// <summary>
	/// The host's file header, from which the program reads the release that saved a document or
	/// book (IDFileVersionChecker): the files' 16-byte mark, an 8-byte hint, the byte order (1:
	/// least significant byte first), 4 bytes, then the host's major and minor version.
	/// </summary>
	internal static class FileHeader
	{
		private static readonly byte[] mark = { 0x06, 0x06, 0xED, 0xF5, 0xD8, 0x1D, 0x46, 0xE5, 0xBD, 0x31, 0xEF, 0xE7, 0xFE, 0x74, 0xB7, 0x1D };
		private const int Length = 16 + 8 + 1 + 4 + 4 + 4;

		internal static void Write(Stream stream, string hint, string version)
		{
			var parts = (version ?? new Application().Version).Split('.');
			var writer = new BinaryWriter(stream);
			writer.Write(mark);
			writer.Write(System.Text.Encoding.ASCII.GetBytes(hint));
			writer.Write((byte)1);
			writer.Write(0);
			writer.Write(int.Parse(parts[0]));
			writer.Write(parts.Length > 1 ? int.Parse(parts[1]) : 0);
			writer.Flush();
		}

		/// <summary>Goes past the header (a file without one is read from its start).</summary>
		internal static void Skip(Stream stream)
		{
			var start = new byte[mark.Length];
			stream.Read(start, 0, start.Length);
			stream.Position = start.SequenceEqual(mark) ? Length : 0;
		}
	}
}
