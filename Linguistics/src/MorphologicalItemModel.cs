/*
 * Defines the lemma item, shown in brackets by ToString and bare by ToSimpleString, and the lemma
 * instance, which keeps the word instance it came from.
 */
using System.Xml.Serialization;
using Linguistics;

namespace Linguistics
{
	[XmlRoot("lemma")]
	public class LemmaItem : StringItem
	{
		public LemmaItem()
		{
		}

		public LemmaItem(string word)
			: base(word)
		{
		}

		public override string ToString()
		{
			return $"[{Str}]";
		}

		public override string ToSimpleString()
		{
			return Str;
		}
	}

	public class LemmaInstance : Instance, DerivedInstance
	{
		private readonly Instance wordInstance;

		public LemmaInstance(Entry entry, int index, int length, Instance wordInstance)
			: base(entry, index, length)
		{
			this.wordInstance = wordInstance;
		}

		/// <summary>
		/// GlossingEngine compares this with chosen word instances when swapping in lemmas.
		/// </summary>
		public Instance OriginInstance => wordInstance;
	}
}
