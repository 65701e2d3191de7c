/*
 * Suffix inflection with value equality on the suffix string, serializable as a "suffix"
 * attribute.
 */
using System.Xml.Serialization;

namespace Linguistics.Morph
{
	[XmlRoot("suffixInfl")]
	public class SuffixInfl : Infl
	{
		[XmlAttribute("suffix")]
		public string Suffix;

		public SuffixInfl()
		{
		}

		public SuffixInfl(string suffix)
		{
			Suffix = suffix;
		}

		public override int GetHashCode()
		{
			return Suffix.GetHashCode();
		}

		/// <summary>
		/// The runtime type must match exactly, so a subclass instance never equals a plain
		/// SuffixInfl.
		/// </summary>
		public override bool Equals(object obj)
		{
			SuffixInfl other = obj as SuffixInfl;
			if (other == null)
				return false;
			if (other.GetType() == GetType())
				return other.Suffix.Equals(Suffix);
			return false;
		}

		public override string ToString()
		{
			// An empty suffix, meaning no suffix, prints as "<null>".
			return Suffix.Length > 0 ? Suffix : "<null>";
		}
	}
}
