/*
 * Stores per-language-pair gloss corrections, each mapping a source item to a replacement target
 * item with a score. The corrections are read from and written to XML in the glossing directory.
 * GlossCorrectionList keeps one correction per source item in a dictionary and exposes it to
 * XmlSerializer through the GlossCorrections array property.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using PtxUtils;

namespace Linguistics
{
	[XmlRoot("glossCorrection")]
	public class GlossCorrection
	{
		[XmlElement("srcItem")]
		public Item SrcItem;
		[XmlElement("trgtItem")]
		public Item TrgtItem;
		[XmlElement("score")]
		public double Score = 1.0;

		public GlossCorrection()
		{
		}

		public GlossCorrection(Item srcItem, Item trgtItem, double score)
		{
			SrcItem = srcItem;
			TrgtItem = trgtItem;
			Score = score;
		}
	}

	[XmlRoot("glossCorrectionList")]
	public class GlossCorrectionList
	{
		/// <summary>
		/// Keyed by SrcItem, so lookups depend on the item type's Equals and GetHashCode.
		/// </summary>
		private readonly Dictionary<Item, GlossCorrection> glossCorrection;

		[XmlAttribute("srcLanguage")]
		public string SrcLanguage;
		[XmlAttribute("trgtLanguage")]
		public string TrgtLanguage;

		public GlossCorrectionList()
		{
			glossCorrection = new Dictionary<Item, GlossCorrection>();
		}

		public GlossCorrectionList(string srcLanguage, string trgtLanguage)
		{
			SrcLanguage = srcLanguage;
			TrgtLanguage = trgtLanguage;
			glossCorrection = new Dictionary<Item, GlossCorrection>();
		}

		public GlossCorrection this[Item srcItem]
		{
			get
			{
				// Yields null when no correction exists for srcItem.
				GlossCorrection gc;
				glossCorrection.TryGetValue(srcItem, out gc);
				return gc;
			}
		}

		[XmlElement("glossCorrections")]
		public GlossCorrection[] GlossCorrections
		{
			get { return glossCorrection.Values.ToArray(); }
			// Used during deserialization; unlike Add, a repeated SrcItem here throws, because
			// Dictionary.Add rejects duplicate keys.
			set
			{
				glossCorrection.Clear();
				if (value == null)
					return;

				foreach (GlossCorrection glossCorrection in value)
					this.glossCorrection.Add(glossCorrection.SrcItem, glossCorrection);
			}
		}

		public void Add(GlossCorrection item)
		{
			// Replaces any existing correction for the same source item.
			glossCorrection[item.SrcItem] = item;
		}

		public void Remove(Item srcItem)
		{
			glossCorrection.Remove(srcItem);
		}

		public static string GetGlossCorrectionPath(string srcLanguage, string trgtLanguage)
		{
			// For languages "a" and "b" the file is "Corrections a-b.xml" in the glossing
			// directory.
			return Path.Combine(global::Paratext.Data.ScrTextCollection.GlossingDirectory,
				$"Corrections {srcLanguage}-{trgtLanguage}.xml");
		}

		public static GlossCorrectionList LoadGlossCorrectionList(string srcLanguage, string trgtLanguage)
		{
			try
			{
				XmlSerializer s = Memento.CreateXmlSerializer(typeof(GlossCorrectionList));
				using (TextReader r = new StreamReader(GetGlossCorrectionPath(srcLanguage, trgtLanguage)))
					return (GlossCorrectionList) s.Deserialize(r);
			}
			catch (IOException)
			{
				return new GlossCorrectionList(srcLanguage, trgtLanguage);
			}
		}

		public void SaveGlossCorrectionList()
		{
			XmlSerializer s = Memento.CreateXmlSerializer(typeof(GlossCorrectionList));
			TextWriter w = new StreamWriter(GetGlossCorrectionPath(SrcLanguage, TrgtLanguage));
			s.Serialize(w, this);
			w.Close();
		}
	}
}
