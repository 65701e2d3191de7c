/*
 * Item identified by a string; equality needs both the same string and the same runtime type.
 */
using System;
using System.Xml.Serialization;

namespace Linguistics
{
	public class StringItem : Item, IComparable
	{
		[XmlAttribute("str")]
		public string Str;

		public StringItem()
		{
		}

		protected StringItem(string str)
		{
			Str = str;
		}

		public override int GetHashCode()
		{
			return Str.GetHashCode();
		}

		public override bool Equals(object obj)
		{
			var str = obj as StringItem;
			if (str == null)
				return false;

			// Two StringItems of different subclasses with the same Str hash alike but are not
			// equal.
			if (str.GetType() == GetType())
				return str.Str.Equals(Str);
			return false;
		}

		public override string ToString()
		{
			return Str;
		}

		public int CompareTo(object obj)
		{
			var str = obj as StringItem;
			// Ordering compares only Str, using string.CompareTo's culture-sensitive rules, and
			// ignores type.
			if (str != null)
				return Str.CompareTo(str.Str);

			throw new ArgumentException("Object is not a StringItem");
		}
	}
}
