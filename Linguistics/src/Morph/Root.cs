/*
 * Abstract base for a word's root that forces value equality on subclasses, with a serialized Type
 * tag the subclass sets.
 */
using System.Xml.Serialization;

namespace Linguistics.Morph
{
	[XmlRoot("root")]
	[XmlInclude(typeof(StemRoot))]
	public abstract class Root
	{
		[XmlAttribute("type")]
		public string Type;

		public abstract override bool Equals(object obj);

		public abstract override int GetHashCode();
	}
}
