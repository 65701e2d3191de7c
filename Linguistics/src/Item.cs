using System;
using System.Xml.Serialization;

namespace Linguistics
{
	/// <summary>	Base class for all items. </summary>
	[XmlRoot("item")]
	[XmlInclude(typeof(WordItem))]
	[XmlInclude(typeof(StemItem))]
	[XmlInclude(typeof(LemmaItem))]
	[XmlInclude(typeof(PhraseItem))]
	[XmlInclude(typeof(Morph.SemanticItem))]
	[XmlInclude(typeof(Morph.MorphGroup))]
	public abstract class Item
	{
		#region Public interface

		/// <summary>	Convert this object into a string representation. </summary>
		/// <returns>	A string that represents this object. </returns>
		public virtual string ToSimpleString()
		{
			// Defaults to ToString; subclasses may override it to give a shorter form.
			return this.ToString();
		}
		#endregion
	}
}
