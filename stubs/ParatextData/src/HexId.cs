// Replacement of outside code: the project id type of the translation-project data library,
// written from its callers in this repo (HexId.FromStr, CreateNew, FromInt, Id, MakeDBLId, comparisons, ids given as text).
using System;
using System.Globalization;
using System.Linq;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Paratext.Data
{
	/// <summary>
	/// An identifier written as hexadecimal digits (a project's guid in its settings file).
	/// Ids compare without regard to case. In XML (a job's settings file) an id is written as its digits.
	/// </summary>
	[Serializable]
	public sealed class HexId : IEquatable<HexId>, IComparable<HexId>, IXmlSerializable
	{
		private string id;

		/// <summary>For XmlSerializer only: the digits are read by ReadXml.</summary>
		public HexId()
		{
		}

		private HexId(string id)
		{
			this.id = id.ToLowerInvariant();
		}

		/// <summary>The id's digits (lower case).</summary>
		public string Id => id;

		/// <summary>Makes a new random id of 40 hex digits.</summary>
		public static HexId CreateNew()
		{
			return new HexId((Guid.NewGuid().ToString("N") + Guid.NewGuid().ToString("N")).Substring(0, 40));
		}

		/// <summary>Reads an id; null when the string is empty or holds anything but hex digits.</summary>
		public static HexId FromStr(string str)
		{
			if (string.IsNullOrWhiteSpace(str))
				return null;
			str = str.Trim();
			return str.All(Uri.IsHexDigit) ? new HexId(str) : null;
		}

		/// <summary>Reads an id and throws when it is not one.</summary>
		public static HexId FromStrSafe(string str)
		{
			return FromStr(str) ?? throw new ArgumentException("Not a hexadecimal id: " + str);
		}

		public static HexId FromInt(int value)
		{
			return new HexId(value.ToString("x8", CultureInfo.InvariantCulture));
		}

		/// <summary>The id of an entry of the Digital Bible Library: the first 16 hex digits of this id.</summary>
		public HexId MakeDBLId() => id.Length <= 16 ? this : new HexId(id.Substring(0, 16));

		/// <summary>Reads an id from text (null for null, "" or text that is not an id).</summary>
		public static implicit operator HexId(string str) => FromStr(str);

		public override string ToString() => id;

		public bool Equals(HexId other) => other is object && other.id == id;

		public override bool Equals(object obj) => Equals(obj as HexId);

		public override int GetHashCode() => id.GetHashCode();

		public int CompareTo(HexId other) => string.CompareOrdinal(id, other?.id);

		XmlSchema IXmlSerializable.GetSchema() => null;

		void IXmlSerializable.ReadXml(XmlReader reader)
		{
			id = reader.ReadElementContentAsString().Trim().ToLowerInvariant();
		}

		void IXmlSerializable.WriteXml(XmlWriter writer)
		{
			writer.WriteString(id);
		}

		public static bool operator ==(HexId a, HexId b) => a is null ? b is null : a.Equals(b);

		public static bool operator !=(HexId a, HexId b) => !(a == b);
	}
}
