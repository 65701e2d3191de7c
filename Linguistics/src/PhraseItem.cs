using System;
using System.Linq.Expressions;
using System.Xml.Serialization;
using PtxUtils;
using SIL.Scripture;

namespace Linguistics
{
	/// <summary>
	/// A phrase is an ordered sequence of word items; order matters for equality.
	/// </summary>
	[XmlRoot("phrase")]
	public class PhraseItem : Item
	{
		[XmlElement("words")]
		public WordItem[] Items;

		#region Constructors
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Initializes a new instance of the <see cref="PhraseItem"/> class.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		public PhraseItem()
		{
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Initializes a new instance of the <see cref="PhraseItem"/> class.
		/// </summary>
		/// <param name="items">The array of word items.</param>
		/// ------------------------------------------------------------------------------------
		public PhraseItem(WordItem[] items)
		{
			Items = items;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Initializes a new instance of the <see cref="PhraseItem"/> class.
		/// </summary>
		/// <param name="phrase">A string representing the phrase.</param>
		/// ------------------------------------------------------------------------------------
		public PhraseItem(string phrase)
		{
			// Splits on single spaces only, so double spaces produce empty word items.
			string[] parts = phrase.Split(new[] { ' ' });
			Items = new WordItem[parts.Length];
			for (int i = 0; i < parts.Length; i++)
				Items[i] = new WordItem(parts[i]);
		}
		#endregion

		#region Overridden methods
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Returns a <see cref="System.String"/> that represents this instance.
		/// </summary>
		/// <returns>
		/// A <see cref="System.String"/> that represents this instance.
		/// </returns>
		/// ------------------------------------------------------------------------------------
		public override string ToString()
		{
			// Throws on an empty Items array; a phrase needs at least one word.
			string str = Items[0].ToString();
			for (int i = 1; i < Items.Length; i++)
				str += "-" + Items[i];
			return str;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Gets an unprefixed simple string that represents this instance.
		/// </summary>
		/// <returns>An unprefixed <see cref="System.String"/> that represents this
		/// instance.
		/// </returns>
		/// ------------------------------------------------------------------------------------
		public override string ToSimpleString()
		{
			string str = Items[0].ToSimpleString();
			for (int i = 1; i < Items.Length; i++)
				str += " " + Items[i].ToSimpleString();
			return str;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Determines whether the specified <see cref="T:System.Object"/> is equal to this instance.
		/// </summary>
		/// <param name="obj">The <see cref="T:System.Object"/> to compare with this instance.</param>
		/// <returns>
		/// 	<c>true</c> if the specified <see cref="T:System.Object"/> is equal to this instance;
		/// otherwise, <c>false</c>.
		/// </returns>
		/// ------------------------------------------------------------------------------------
		public override bool Equals(object obj)
		{
			PhraseItem phraseItem = obj as PhraseItem;
			if (phraseItem == null)
				return false;

			if (phraseItem.Items.Length != Items.Length)
				return false;

			for (int i = 0; i < Items.Length; i++)
				if (!phraseItem.Items[i].Equals(Items[i]))
					return false;

			return true;
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Gets the hash code for the entire phrase item.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		public override int GetHashCode()
		{
			// XOR ignores word order, so "a b" and "b a" share a hash code and a phrase with a
			// repeated pair of equal words cancels out; Equals still tells them apart.
			int result = 0;
			for (int i = 0; i < Items.Length; i++)
				result ^= (Items[i]).GetHashCode();

			return result;
		}
		#endregion
	}
}
