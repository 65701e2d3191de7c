/*
 * Lets XmlSerializer write and read a dictionary. WriteXml emits one item element per pair, with
 * key and value each serialized by Memento.CreateXmlSerializer, and ReadXml reads that same shape
 * back.
 */
using System.Collections.Generic;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PtxUtils
{
	/// <summary>
	/// A dictionary that XmlSerializer can write and read, as &lt;item&gt;&lt;key/&gt;&lt;value/&gt;&lt;/item&gt; elements.
	/// </summary>
	[XmlRoot("dictionary")]
	public class SerializableDictionary<TKey, TValue> : Dictionary<TKey, TValue>, IXmlSerializable
	{
		public XmlSchema GetSchema() => null;

		public void ReadXml(XmlReader reader)
		{
			var keySerializer = Memento.CreateXmlSerializer(typeof(TKey));
			var valueSerializer = Memento.CreateXmlSerializer(typeof(TValue));
			// The flag must be taken before Read() moves past the start tag, because an empty
			// dictionary element has no end tag to consume.
			bool empty = reader.IsEmptyElement;
			reader.Read();
			if (empty)
				return;
			while (reader.NodeType != XmlNodeType.EndElement && !reader.EOF)
			{
				// Skips white space, comments and other non-element nodes between items.
				if (reader.NodeType != XmlNodeType.Element)
				{
					reader.Read();
					continue;
				}
				reader.ReadStartElement("item");
				reader.ReadStartElement("key");
				var key = (TKey)keySerializer.Deserialize(reader);
				reader.ReadEndElement();
				reader.ReadStartElement("value");
				var value = (TValue)valueSerializer.Deserialize(reader);
				reader.ReadEndElement();
				reader.ReadEndElement();
				// Assigning through the indexer means a key repeated in the XML keeps its last
				// value instead of throwing.
				this[key] = value;
				reader.MoveToContent();
			}
			// Consumes the dictionary's own end tag, leaving the reader past this element for the
			// caller.
			reader.ReadEndElement();
		}

		public void WriteXml(XmlWriter writer)
		{
			var keySerializer = Memento.CreateXmlSerializer(typeof(TKey));
			var valueSerializer = Memento.CreateXmlSerializer(typeof(TValue));
			foreach (var pair in this)
			{
				writer.WriteStartElement("item");
				writer.WriteStartElement("key");
				keySerializer.Serialize(writer, pair.Key);
				writer.WriteEndElement();
				writer.WriteStartElement("value");
				valueSerializer.Serialize(writer, pair.Value);
				writer.WriteEndElement();
				writer.WriteEndElement();
			}
		}
	}

	/// <summary>A string to string dictionary that XmlSerializer (and so the settings) can keep.</summary>
	[XmlRoot("dictionary")]
	public class SerializableStringDictionary : SerializableDictionary<string, string>
	{
	}
}
