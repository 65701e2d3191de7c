/*
 * Root made of a stem string; it compares, hashes and prints as that string.
 */
using System.Xml.Serialization;

namespace Linguistics.Morph
{
	[XmlRoot("stemRoot")]
	public class StemRoot : Root
	{
		[XmlAttribute("Stem")]
		public string Stem;

		/// <summary>
		/// The parameterless constructor serves XmlSerializer and still sets Type, so deserialized
		/// roots carry the tag.
		/// </summary>
		public StemRoot()
		{
			Type = "Stem";
		}

		public StemRoot(string stem)
		{
			Type = "Stem";
			Stem = stem;
		}

		public override string ToString()
		{
			return Stem;
		}

		public override int GetHashCode()
		{
			return Stem.GetHashCode();
		}

		/// <summary>
		/// Exact runtime type match plus ordinal string equality of Stem.
		/// </summary>
		public override bool Equals(object obj)
		{
			StemRoot other = obj as StemRoot;
			if (other == null)
				return false;
			if (other.GetType() == GetType())
				return other.Stem.Equals(Stem);
			return false;
		}
	}
}
