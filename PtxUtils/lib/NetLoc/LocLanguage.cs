using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Serialization;

namespace NetLoc
{
	/// <summary>
	/// One translated string of a language file.
	/// </summary>
	public class LocLanguageEntry
	{
		[XmlAttribute("Path")]
		public string Path { get; set; }

		[XmlText]
		public string Value { get; set; }
	}

	/// <summary>
	/// The translations of one user interface language, as kept in a file "&lt;id&gt;.xml" of the
	/// localization data folder.
	/// </summary>
	[XmlRoot("LocLanguage")]
	public class LocLanguage
	{
		private static readonly XmlSerializer serializer = new XmlSerializer(typeof(LocLanguage));
		private Dictionary<string, string> index;
		private LocLanguageEntry[] entries = new LocLanguageEntry[0];

		[XmlAttribute("Id")]
		public string Id { get; set; }

		[XmlAttribute("Name")]
		public string Name { get; set; }

		[XmlAttribute("RightToLeft")]
		public bool RightToLeft { get; set; }

		/// <summary>Font name for the user interface in this language (empty for the default).</summary>
		[XmlAttribute("Font")]
		public string FontName { get; set; }

		[XmlElement("Entry")]
		public LocLanguageEntry[] Entries
		{
			get => entries;
			set
			{
				entries = value ?? new LocLanguageEntry[0];
				index = null;
			}
		}

		/// <summary>The translation stored under the path, or null when there is none.</summary>
		[XmlIgnore]
		public string this[string path]
		{
			get
			{
				if (index == null)
				{
					index = new Dictionary<string, string>();
					foreach (var e in entries.Where(e => e.Path != null))
						index[e.Path] = e.Value;
				}
				return index.TryGetValue(path, out string text) ? text : null;
			}
			set
			{
				var entry = entries.FirstOrDefault(e => e.Path == path);
				if (value == null)
					Entries = entries.Where(e => e.Path != path).ToArray();
				else if (entry != null)
					entry.Value = value;
				else
					Entries = entries.Concat(new[] { new LocLanguageEntry { Path = path, Value = value } }).ToArray();
				index = null;
			}
		}

		public static LocLanguage Load(string file)
		{
			using (var stream = File.OpenRead(file))
				return (LocLanguage)serializer.Deserialize(stream);
		}

		public void Save(string file)
		{
			using (var writer = new StreamWriter(file, false, System.Text.Encoding.UTF8))
				serializer.Serialize(writer, this);
		}
	}
}
