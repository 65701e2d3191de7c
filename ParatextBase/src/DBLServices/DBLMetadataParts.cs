using System.Collections.Generic;
using System.Linq;
using System.Xml;
using System.Xml.Linq;

namespace Paratext.Base.DBLServices
{
	/// <summary>
	/// The metadata of a text entry.
	/// </summary>
	public class TextDBLMetadata : DBLMetadata
	{
		internal TextDBLMetadata(XDocument metadata) : base(metadata) { }
	}

	/// <summary>
	/// A name element of the metadata, e.g. the names of a book.
	/// </summary>
	public class Name
	{
		public Name(XElement name)
		{
			Id = name.Attribute("id")?.Value;
		}

		public string Id { get; }
	}

	/// <summary>
	/// An organisation named in the agencies of the metadata.
	/// </summary>
	public class DBLOrg : DBLMetadata.IRightsholder
	{
		public string Uid { get; set; }
		public string Name { get; set; }
		public string NameLocal { get; set; }
		public string Abbr { get; set; }
		public string Url { get; set; }
	}

	/// <summary>
	/// The value found at the place a metadata key stands for.
	/// </summary>
	public class DBLMetadataKeyValuePair
	{
		public string XPathValue { get; set; }
	}

	/// <summary>
	/// Maps the short keys used to read metadata to their place in a DBL metadata document.
	/// </summary>
	public static class DBLMetadataKeyServices
	{
		private static readonly Dictionary<string, string> keyXPaths = new Dictionary<string, string>
		{
			{ "id", "/DBLMetadata/@id" },
			{ "revision", "/DBLMetadata/@revision" },
			{ "typeVersion", "/DBLMetadata/@version" },
			{ "nameCommon", "/DBLMetadata/identification/name" },
			{ "idPtreg", "/DBLMetadata/identification/systemId[@type='paratext']/@id" },
			{ "languageName", "/DBLMetadata/language/name" },
			{ "languageCode", "/DBLMetadata/language/iso" },
			{ "comments", "/DBLMetadata/archiveStatus/comments" },
			{ "dateUpdated", "/DBLMetadata/archiveStatus/dateUpdated" },
		};

		/// <summary>
		/// Returns the value found at the key's XPath, or null when the key is unknown or
		/// the document has nothing at that place.
		/// </summary>
		public static DBLMetadataKeyValuePair GetKeyValuePair(XmlDocument doc, string key)
		{
			if (!keyXPaths.TryGetValue(key, out var xpath))
				return null;
			var node = doc.SelectSingleNode(xpath);
			if (node == null)
				return null;
			return new DBLMetadataKeyValuePair { XPathValue = node.InnerText };
		}
	}

	public static class DBLMetadataExtensions
	{
		/// <summary>
		/// Turns an element into nested dictionaries: attributes and text-only children become
		/// strings, other children dictionaries, and repeated children lists.
		/// </summary>
		public static IDictionary<string, object> DeserializeData(this XElement element)
		{
			var data = new Dictionary<string, object>();
			foreach (var attribute in element.Attributes())
				data[attribute.Name.LocalName] = attribute.Value;
			foreach (var group in element.Elements().GroupBy(e => e.Name.LocalName))
			{
				var values = group.Select(e => e.HasElements || e.HasAttributes ? (object)e.DeserializeData() : e.Value).ToList();
				data[group.Key] = values.Count == 1 ? values[0] : values;
			}
			return data;
		}
	}
}
