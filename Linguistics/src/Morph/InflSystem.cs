/*
 * Declares the prefix and suffix kinds, written as "prefix" and "suffix" in XML, and a morphology
 * contract: parse a word into candidate analyses, narrow the inflections and roots used, and
 * report minimum connectivity thresholds.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using JetBrains.Annotations;

namespace Linguistics.Morph
{
	/// <summary>
	/// Types of affixes
	/// </summary>
	public enum MorphemeType
	{
		/// <summary>Prefix type</summary>
		[XmlEnum("prefix")]
		[UsedImplicitly]
		Prefix,

		/// <summary>Suffix type</summary>
		[XmlEnum("suffix")]
		[UsedImplicitly]
		Suffix
	}

	public interface InflSystem
	{
		List<ParsedWord> ParseWord(string word);
		void LimitInfls(IEnumerable<Infl> infls);
		void LimitRoots(IEnumerable<Root> roots);

		int MinRootConnectivity { get; }
		int MinInflConnectivity { get; }
	}
}
