/*
 * Prefix inflection with value equality on the prefix string, serializable as a "prefix"
 * attribute.
 */
using System.Xml.Serialization;

namespace Linguistics.Morph
{
	[XmlRoot("prefixInfl")]
	public class PrefixInfl : Infl
	{
		[XmlAttribute("prefix")]
		public string Prefix;

		public PrefixInfl()
		{
		}

		public PrefixInfl(string prefix)
		{
			Prefix = prefix;
		}

		public override int GetHashCode()
		{
			return Prefix.GetHashCode();
		}

		/// <summary>
		/// The runtime type must match exactly, so an instance of a subclass never equals a plain
		/// PrefixInfl.
		/// </summary>
		public override bool Equals(object obj)
		{
			PrefixInfl other = obj as PrefixInfl;
			if (other == null)
				return false;
			if (other.GetType() == GetType())
				return other.Prefix.Equals(Prefix);
			return false;
		}

		/// <summary>
		/// An empty prefix, meaning no prefix, prints as "&lt;null&gt;".
		/// </summary>
		public override string ToString()
		{
			return Prefix.Length > 0 ? Prefix : "<null>";
		}
	}
}
