/*
 * XmlSerializer shapes for a word-form inventory: each word form lists analyses, each analysis a
 * sequence of morphemes, and each morpheme one realization typed by MorphemeType.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Linguistics.Morph
{
	[XmlRoot("wordform-inventory-interchange")]
	public class WordFormInventoryInterchange
	{
		[XmlElement("wordforms")]
		public List<WordFormInfo> WordForms;
	}

	[XmlRoot("wordform-info")]
	public class WordFormInfo
	{
		[XmlElement("wordform")]
		public string WordForm { get; set; }
		[XmlElement("analyses")] 
		public List<WordFormAnalysis> Analyses;
	}

	[XmlRoot("analysis")]
	public class WordFormAnalysis
	{
		[XmlElement("morpheme-sequence")]
		public List<WordFormMorpheme> MorphemeSequence;
	}

	[XmlRoot("morpheme")]
	public class WordFormMorpheme
	{
		/// <summary>
		/// Having no attribute, this member serializes under its member name "Realization".
		/// </summary>
		public WordFormRealization Realization;
	}

	[XmlRoot("realization")]
	public class WordFormRealization
	{
		[XmlAttribute("morphType")]
		public MorphemeType MorphemeType { get; set; }

		/// <summary>
		/// The realization string is written as element text, with the type as an attribute beside
		/// it.
		/// </summary>
		[XmlText]
		public string Realization { get; set; }
	}
}
