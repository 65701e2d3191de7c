/*
 * Abstract base for an inflection that requires value equality from subclasses, so infls work in
 * hash sets and in InflSet comparisons; XmlInclude lets XmlSerializer write both derived types.
 */
using System.Xml.Serialization;

namespace Linguistics.Morph
{
	[XmlRoot("infl")]
	[XmlInclude(typeof(SuffixInfl))]
	[XmlInclude(typeof(PrefixInfl))]
	public abstract class Infl
	{
		public abstract override bool Equals(object obj);

		public abstract override int GetHashCode();
	}
}
