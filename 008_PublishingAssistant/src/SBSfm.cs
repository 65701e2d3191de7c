using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using JetBrains.Annotations;
using PublishingAssistant.Extensions;

namespace PublishingAssistant
{
	/// <summary>Represents a SFM that can be given special treatment</summary>
	public class SBSfm : IXmlSerializable
	{
		/// <summary>The name of this SFM</summary>
		public readonly string SFMName;
		/// <summary>The list of categories that this SFM is to be restricted to(an empty list indicates no restrictions)</summary>
		public readonly List<string> RestrictedToCats = new List<string>();
		/// <summary>c'tor</summary>
		public SBSfm(string name)
		{
			SFMName = name;
		}

		/// <summary>Reads an SBSfm from its XML representation</summary>
		[UsedImplicitly]
		public SBSfm(XmlReader reader) // Needed for serialization
		{
			reader.ReadStartElement();
			SFMName = reader.ReadElementContentAsString("SFM", "");
			// Reads the same layout that WriteXml emits: an SFM element, then a
			// RestrictedToCategories list of Category elements, in that order.
			RestrictedToCats = reader.ReadElementContentAsStringList("RestrictedToCategories", "Category");
			reader.ReadEndElement();
		}

		/// <returns>a deep copy of this</returns>
		public SBSfm Clone()
		{
			// The copy gets its own category list, so changes to the clone's restrictions never
			// touch this instance.
			SBSfm ret = new SBSfm(SFMName);
			foreach (string sCat in RestrictedToCats)
				ret.RestrictedToCats.Add(sCat);
			return ret;
		}

		/// <summary>Indicates whether this SBSfm is equal to the specified object</summary>
		/// <param name="o">The object to compare</param>
		/// <returns><c>true</c> if the two SBSfm objects are equal, <c>false</c> otherwise</returns>
		public override bool Equals(object o)
		{
			if (!(o is SBSfm))
				return false;

			SBSfm sfm = (SBSfm)o;
			// Only the name counts; two SBSfms with different category restrictions are equal.
			// GetHashCode hashes the same name so the two stay consistent.
			return SFMName == sfm.SFMName;
		}

		/// <summary>Serves as a hash for this object</summary>
		public override int GetHashCode()
		{
			return SFMName == null ? 0 : SFMName.GetHashCode();
		}

		/// <summary>Gets the string name for this object</summary>
		/// <returns>The name</returns>
		public override string ToString()
		{
			return SFMName;
		}

		/// <summary>Gets the XmlSchema to describe this class</summary>
		public XmlSchema GetSchema()
		{
			return null;
		}

		/// <summary>Not supported; reading is done by the constructor that takes an XmlReader</summary>
		/// <param name="reader"></param>
		public void ReadXml(XmlReader reader)
		{
			// The type is built through its XmlReader constructor so that SFMName and
			// RestrictedToCats can stay readonly.
			throw new NotSupportedException("Use the SBSfm(XmlReader) constructor to read an SBSfm.");
		}

		/// <summary>Produces an XML representation of the specification members</summary>
		/// <param name="writer"></param>
		public void WriteXml(XmlWriter writer)
		{
			writer.WriteElementString("SFM", "", SFMName);
			// The wrapper element is written even when the list is empty, because the reading
			// constructor expects it.
			writer.WriteStartElement("RestrictedToCategories");
			foreach (string s in RestrictedToCats)
				writer.WriteElementString("Category", "", s);
			writer.WriteEndElement();
		}
	}
}
