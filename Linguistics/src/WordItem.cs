/*
 * Catalog item for one word; all its behaviour comes from StringItem, and it serializes as "word".
 */
using System.Xml.Serialization;
using PtxUtils;

namespace Linguistics
{
	[XmlRoot("word")]
	public class WordItem : StringItem
	{
		public WordItem()
		{
		}

		public WordItem(string word) : base(word)
		{

		}
	}
}
