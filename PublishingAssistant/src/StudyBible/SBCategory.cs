/*
 * Holds one study-bible category (name, image type, image file and two flags) and converts it to
 * and from two forms: a pipe-separated "#CategoryDef=" text line and XML through IXmlSerializable.
 * Parse reads the text fields in the order FormattedString writes them. ReadXml expects elements
 * in the order WriteXml emits them. The frame list travels only through XML.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Serialization;
using System.Xml.Schema;
using PublishingAssistant.Utilities;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.StudyBible
{
	public class SBCategory : IXmlSerializable
	{
		private SBCategoryImageTypes categoryImageType = SBCategoryImageTypes.None;
		public String Name = "";
		public string ImageFileName { get; set; } = "";
		public SBCategoryImageTypes CategoryImageType
		{
			get
			{
				return categoryImageType;
			}
			set
			{
				// Values not defined in the enum fall back to None, so Parse given an image type
				// of "99" stores None.
				this.categoryImageType = Enum.IsDefined(typeof(SBCategoryImageTypes), value) ? value : SBCategoryImageTypes.None;
			}
		}
		public bool UseCategorySettings { get; set; }
		public bool UseCatStyles;
		public List<String> UseAsRestrictedToFrames = new List<String>();

		public SBCategory(String name)
		{
			this.Name = name;
		}
		public SBCategory()
		{
		}

		public SBCategory(XmlReader reader)
		{
			this.ReadXml(reader);
		}
		public bool Parse(string spec)
		{
			// parts[1] is the text between the first and second "=", so spec must contain at least
			// one "=".
			string[] parts = spec.Split(new string[] { "=" }, StringSplitOptions.None);

			// Each call gets parts[1] by reference. The fields come in this order: name, image
			// type, file name, UseCatStyles, UseCategorySettings.
			this.Name = StringUtilities.TextToNextDelimiter(ref parts[1], "|");

			this.CategoryImageType = (SBCategoryImageTypes)Convert.ToInt32(StringUtilities.TextToNextDelimiter(ref parts[1], "|"));
			this.ImageFileName = StringUtilities.TextToNextDelimiter(ref parts[1], "|");
			
			// Only the exact text "True", as bool.ToString produces, sets a flag.
			this.UseCatStyles = StringUtilities.TextToNextDelimiter(ref parts[1], "|") == "True";
			this.UseCategorySettings = StringUtilities.TextToNextDelimiter(ref parts[1], "|") == "True";

			// Guarantee that ImageFileName is cleared out if there's no image
			if (CategoryImageType == SBCategoryImageTypes.None)
				this.ImageFileName = "";
			return true;
		}
		public String FormattedString()
		{
			return "#CategoryDef=" + this.Name + "|" +
				((int)this.CategoryImageType).ToString() + "|" + this.ImageFileName + "|" +
				this.UseCatStyles.ToString() + "|" + this.UseCategorySettings.ToString();
		}
		/// <summary>
		/// Same fields as FormattedString, without the "#CategoryDef=" prefix.
		/// </summary>
		public override string ToString()
		{
			return this.Name + "|" +
				((int)this.CategoryImageType).ToString() + "|" + this.ImageFileName + "|" +
				this.UseCatStyles.ToString() + "|" +
				this.UseCategorySettings.ToString();
		}
		public XmlSchema GetSchema()
		{
			return null;
		}
		public void ReadXml(XmlReader reader)
		{
			// Consumes the wrapper element that XmlSerializer writes around WriteXml's output.
			reader.ReadStartElement();
			this.Name = reader.ReadElementContentAsString("Name", "");
			this.CategoryImageType = (SBCategoryImageTypes)Enum.Parse(typeof(SBCategoryImageTypes), reader.ReadElementContentAsString("CategoryImageType", ""));
			this.ImageFileName = reader.ReadElementContentAsString("ImageFileName", "");
			this.UseCatStyles = reader.ReadElementContentAsBoolean("UseCategoryStyles", "");
			this.UseCategorySettings = reader.ReadElementContentAsBoolean("UseCategorySettings", "");
			this.UseAsRestrictedToFrames = reader.ReadElementContentAsStringList("UseAsRestrictedToFrames", "Frame");
			reader.ReadEndElement();
		}
		public void WriteXml(XmlWriter writer)
		{
			writer.WriteElementString("Name", this.Name);
			writer.WriteElementString("CategoryImageType", this.CategoryImageType.ToString());
			writer.WriteElementString("ImageFileName", this.ImageFileName);
			// Lowercased because ReadElementContentAsBoolean follows XML Schema booleans, which
			// reject "True".
			writer.WriteElementString("UseCategoryStyles", this.UseCatStyles.ToString().ToLowerInvariant());
			writer.WriteElementString("UseCategorySettings", this.UseCategorySettings.ToString().ToLowerInvariant());
			writer.WriteElementStringList("UseAsRestrictedToFrames", "Frame", this.UseAsRestrictedToFrames);
		}
	}
}
