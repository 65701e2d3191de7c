/*
 * Ordered group of infls attached to one parse, serializable through XmlSerializer.
 */
using System.Xml.Serialization;

namespace Linguistics.Morph
{
	[XmlRoot("inflSet")]
	public class InflSet
	{
		[XmlElement("infls")]
		public Infl[] Infls;

		public InflSet()
		{
		}

		public InflSet(params Infl[] infls)
		{
			Infls = infls;
		}

		/// <summary>
		/// Equality is element by element and order-sensitive, so prefix+suffix never equals
		/// suffix+prefix.
		/// </summary>
		public override bool Equals(object obj)
		{
			InflSet other = obj as InflSet;
			if (other == null)
				return false;

			if (other.Infls.Length != Infls.Length)
				return false;

			for (int i = 0; i < Infls.Length; i++)
			{
				if (!Infls[i].Equals(other.Infls[i]))
					return false;
			}

			return true;
		}

		/// <summary>
		/// XOR ignores order, so sets equal under Equals still hash alike. Two identical infls
		/// cancel to 0.
		/// </summary>
		public override int GetHashCode()
		{
			int code = 0;
			foreach (Infl infl in Infls)
				code ^= infl.GetHashCode();
			return code;
		}

		/// <summary>
		/// Infls[0] is read unconditionally, so at least one infl is expected. A prefix "un" with
		/// an empty suffix prints "un+&lt;null&gt;".
		/// </summary>
		public override string ToString()
		{
			string str = Infls[0].ToString();
			for (int i = 1; i < Infls.Length; i++)
				str += "+" + Infls[i];
			return str;
		}
	}
}
