/*
 * Reads and writes lists as XML with one fixed shape: a list element holds item elements, and each
 * item is an IXmlSerializable object, a string, or a pair of strings held as two child elements. A
 * list of pair lists nests this shape one level deeper. Every reader goes through the non-generic
 * ReadElementContentAsList, which steps over the list tags and calls a callback once per item. The
 * writers produce the same shape, so a list read back with the tag names it was written with comes
 * out the same.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Xml;
using System.Xml.Serialization;

namespace PublishingAssistant.Extensions
{
	public static class XmlSerializableExtensions
	{
		public static List<T> ReadElementContentAsList<T>(this XmlReader reader, string listTag, string itemTag) where T : IXmlSerializable
		{
			var result = new List<T>();
			// T must declare a public constructor that takes an XmlReader; it is looked up once
			// and invoked for each item, with the reader standing on that item's start tag.
			var constructorInfo = typeof (T).GetConstructor(new[] {typeof (XmlReader)});
			ReadElementContentAsList(reader, listTag, itemTag, () =>
			{
				var item = (T)constructorInfo.Invoke(new object[] { reader });
				result.Add(item);
			});
			return result;
		}

		/// <summary>
		/// Each call of processAction must consume one whole item element, because the loop only
		/// checks where the reader now stands; a callback that leaves the reader in place would
		/// repeat forever. The loop ends at the first node that is not an element named itemTag,
		/// and ReadEndElement then expects the list's closing tag.
		/// </summary>
		public static void ReadElementContentAsList(this XmlReader reader, string listTag, string itemTag, Action processAction)
		{
			// An empty element such as <list/> has no end tag, so only the start element is read
			// and the result stays empty.
			if (reader.IsEmptyElement)
			{
				reader.ReadStartElement(listTag);
				return;
			}
			
			reader.ReadStartElement(listTag);
			while (reader.NodeType == XmlNodeType.Element && reader.Name == itemTag)
			{
				processAction();
			}
			reader.ReadEndElement();
		}

		public static List<string> ReadElementContentAsStringList(this XmlReader reader, string listTag, string itemTag)
		{
			var result = new List<string>();
			ReadElementContentAsList(reader, listTag, itemTag, () =>
			{
				result.Add(reader.ReadElementContentAsString(itemTag, ""));
			});
			return result;
		}


		public static List<Tuple<string, string>> ReadElementContentAsStringStringTupleList(this XmlReader reader, string listTag, string itemTag, string item1Tag, string item2Tag)
		{
			var result = new List<Tuple<string, string>>();
			ReadElementContentAsList(reader, listTag, itemTag, () =>
			{
				// The two values are read in a fixed order, item1Tag then item2Tag, the same order
				// WriteElementStringStringTupleList writes them in.
				reader.ReadStartElement(itemTag);
				var item1 = reader.ReadElementContentAsString(item1Tag, "");
				var item2 = reader.ReadElementContentAsString(item2Tag, "");
				reader.ReadEndElement();
				result.Add(new Tuple<string, string>(item1, item2));
			});
			return result;
		}

		public static List<List<Tuple<string, string>>> ReadElementContentAsStringStringTupleListList(this XmlReader reader, string outerListTag, string innerListTag, string itemTag, string item1Tag, string item2Tag)
		{
			var result = new List<List<Tuple<string, string>>>();
			// Each inner list element acts as one item of the outer list and is read as a whole
			// pair list.
			ReadElementContentAsList(reader, outerListTag, innerListTag, () =>
			{
				result.Add(ReadElementContentAsStringStringTupleList(reader, innerListTag, itemTag, item1Tag, item2Tag));
			});
			return result;
		}

		
		public static void WriteElementList<T>(this XmlWriter writer, string listTag, string itemTag, IEnumerable<T> items) where T : IXmlSerializable
		{
			WriteElementList(writer, listTag, itemTag, items, item => item.WriteXml(writer));
		}

		/// <summary>
		/// Wraps each item in its own itemTag element, so process writes only the item's content;
		/// an empty sequence still writes the list element.
		/// </summary>
		private static void WriteElementList<T>(this XmlWriter writer, string listTag, string itemTag, IEnumerable<T> items, Action<T> process)
		{
			writer.WriteStartElement(listTag);
			foreach (var item in items)
			{
				writer.WriteStartElement(itemTag);
				process(item);
				writer.WriteEndElement();
			}
			writer.WriteEndElement();
		}

		public static void WriteElementStringList(this XmlWriter writer, string listTag, string itemTag, IEnumerable<string> list)
		{
			writer.WriteStartElement(listTag);
			foreach (var item in list)
			{
				writer.WriteElementString(itemTag, item);
			}
			writer.WriteEndElement();
		}

		public static void WriteElementStringStringTupleList(this XmlWriter writer, string listTag, string itemTag, string item1Tag, string item2Tag, IEnumerable<Tuple<string, string>> list)
		{
			writer.WriteElementList(listTag, itemTag, list, item =>
			{
				writer.WriteElementString(item1Tag, "", item.Item1);
				writer.WriteElementString(item2Tag, "", item.Item2);
			});
		}

		public static void WriteElementStringStringTupleListList(this XmlWriter writer, string outerListTag, string innerListTag, string itemTag, string item1Tag, string item2Tag, IEnumerable<List<Tuple<string, string>>> list)
		{
			writer.WriteStartElement(outerListTag);
			foreach (var item in list)
			{
				writer.WriteElementStringStringTupleList(innerListTag, itemTag, item1Tag, item2Tag, item);
			}
			writer.WriteEndElement();
		}
	}
}
