/*
 * Pairs a frame name with a spacing string as one grow-to target of a frame. It has content-based
 * equality, a copy method, and XML reading and writing of two child elements in a fixed order.
 */
using System;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using JetBrains.Annotations;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.StudyBible
{
	public class SBGrowToFrameItem : IXmlSerializable
	{
		#region Properties

		public string GrowToFrameName = "";
		public string GrowToSpace = "";

		#endregion Properties

		#region Constructors

		public SBGrowToFrameItem(string growToFrameName, string growToSpace)
		{
			GrowToFrameName = growToFrameName;
			GrowToSpace = growToSpace;
		}
		public SBGrowToFrameItem([NotNull] XmlReader reader)
		{
			ReadXml(reader);
		}

		#endregion Constructors

		#region Clone

		/// <summary>
		/// Strings are immutable, so passing the same references gives an independent copy.
		/// </summary>
		public SBGrowToFrameItem Clone()
		{
			return new SBGrowToFrameItem(GrowToFrameName, GrowToSpace);
		}

		#endregion Clone

		#region Object overrides

		private bool Equals(SBGrowToFrameItem other)
		{
			return string.Equals(GrowToFrameName, other.GrowToFrameName) && string.Equals(GrowToSpace, other.GrowToSpace);
		}

		public override bool Equals(object obj)
		{
			if (ReferenceEquals(null, obj))
				return false;
			if (ReferenceEquals(this, obj))
				return true;
			if (obj.GetType() != GetType())
				return false;
			return Equals((SBGrowToFrameItem)obj);
		}

		/// <summary>
		/// Uses the same 397 multiply-and-XOR mix as the frame properties, with a null field
		/// counting as 0.
		/// </summary>
		public override int GetHashCode()
		{
			unchecked
			{
				return ((GrowToFrameName != null ? GrowToFrameName.GetHashCode() : 0) * 397) ^ (GrowToSpace != null ? GrowToSpace.GetHashCode() : 0);
			}
		}

		#endregion

		#region XmlSerializable Members

		public XmlSchema GetSchema()
		{
			return null;
		}

		/// <summary>
		/// Consumes the wrapper element, then needs GrowToFrameName before GrowToSpace, the order
		/// WriteXml uses.
		/// </summary>
		public void ReadXml(XmlReader reader)
		{
			reader.ReadStartElement();
			GrowToFrameName = reader.ReadElementContentAsString("GrowToFrameName", "");
			GrowToSpace = reader.ReadElementContentAsString("GrowToSpace", "");
			reader.ReadEndElement();
		}
		/// <summary>
		/// Writes only the two children, and the enclosing element comes from the caller.
		/// </summary>
		public void WriteXml(XmlWriter writer)
		{
			writer.WriteElementString("GrowToFrameName", GrowToFrameName);
			writer.WriteElementString("GrowToSpace", GrowToSpace);
		}

		#endregion
	}
}
