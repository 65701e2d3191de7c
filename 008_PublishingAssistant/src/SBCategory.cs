/*
 * Holds one category's settings and converts them between a pipe-delimited text record and XML.
 * Parse reads the record after its '=' and overwrites the fields in a fixed order, and
 * FormattedString writes the fields back in that same order. ReadXml and WriteXml use named child
 * elements instead. Only the XML form carries UseAsRestrictedToFrames.
 */
using System;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using System.Collections.Generic;
using JetBrains.Annotations;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
    public class SBCategory : IXmlSerializable
    {
        #region enum SBCategoryImageTypes

        public enum SBCategoryImageTypes
        {
            None = 0,
            AboveNote = 1,
            Inline = 2,
            Frame = 3,
            Page = 4
        }

        #endregion // enum SBCategoryImageTypes

        public bool UseCategorySettings { get; set; }
        public string Name = "";
        public string ImageFileName { get; set; } = "";
        public SBCategoryImageTypes CategoryImageType;
        public bool UseCatStyles;
        public List<string> UseAsRestrictedToFrames = new List<string>();

        public SBCategory(string name)
        {
            Name = name;
        }

        public SBCategory()
        {
        }

        [UsedImplicitly]
        public SBCategory(XmlReader reader)
        {
            ReadXml(reader);
        }

        /// <summary>
        /// The spec must contain '=', because parts[1] is read. Its five '|' fields are read in the
        /// order Name, image type, image file, UseCatStyles, UseCategorySettings.
        /// </summary>
        public bool Parse(string spec)
        {
            var parts = spec.Split(new[] {"="}, StringSplitOptions.None);
            Name = StringUtilities.NextDelimiter(ref parts[1], "|");
            // The field is a number cast to the enum, so "2" becomes Inline.
            CategoryImageType = (SBCategoryImageTypes)Convert.ToInt32(StringUtilities.NextDelimiter(ref parts[1], "|"));
            ImageFileName = StringUtilities.NextDelimiter(ref parts[1], "|");
            // Only the exact text "True" sets the flag, which is the form bool.ToString writes in
            // FormattedString.
            UseCatStyles = (StringUtilities.NextDelimiter(ref parts[1], "|") as string == "True");
            UseCategorySettings = (StringUtilities.NextDelimiter(ref parts[1], "|") as string == "True");
            // A category with no image type keeps no image file name, even if the record had one.
            if (CategoryImageType == SBCategoryImageTypes.None)
            {
                ImageFileName = "";
            }
            return true;
        }

        public string FormattedString()
        {
            // For example, "#CategoryDef=Notes|2|pic.png|True|False".
            return "#CategoryDef=" + Name + "|" + (int)CategoryImageType + "|" + ImageFileName + "|" + UseCatStyles + "|" + UseCategorySettings ;
        }

        public override string ToString()
        {
            // Gives the same fields as FormattedString but without the "#CategoryDef=" prefix.
            return Name + '|' + (int)CategoryImageType + "|" + ImageFileName + "|" + UseCatStyles + "|" + UseCategorySettings ;
        }

        #region IXmlSerializable members

        public XmlSchema GetSchema()
        {
            return null;
        }

        public void ReadXml(XmlReader reader)
        {
            // The elements are read in sequence, so they must come in the order WriteXml writes
            // them.
            reader.ReadStartElement();
            Name = reader.ReadElementContentAsString("Name", "");
            // The enum is stored by name, for example "Frame", to match WriteXml.
            CategoryImageType = (SBCategoryImageTypes)Enum.Parse(typeof (SBCategoryImageTypes), reader.ReadElementContentAsString("CategoryImageType", ""));
            ImageFileName = reader.ReadElementContentAsString("ImageFileName", "");
            UseCatStyles = reader.ReadElementContentAsBoolean("UseCategoryStyles", "");
            UseCategorySettings = reader.ReadElementContentAsBoolean("UseCategorySettings", "");
            UseAsRestrictedToFrames = reader.ReadElementContentAsStringList("UseAsRestrictedToFrames", "Frame");
            reader.ReadEndElement();
        }

        public void WriteXml(XmlWriter writer)
        {
            writer.WriteElementString("Name", Name);
            writer.WriteElementString("CategoryImageType", CategoryImageType.ToString());
            writer.WriteElementString("ImageFileName", ImageFileName);
            // Written in lower case because xs:boolean, which ReadElementContentAsBoolean uses,
            // rejects "True".
            writer.WriteElementString("UseCategoryStyles", UseCatStyles.ToString().ToLowerInvariant());
            writer.WriteElementString("UseCategorySettings", UseCategorySettings.ToString().ToLowerInvariant());
            writer.WriteElementStringList("UseAsRestrictedToFrames", "Frame", UseAsRestrictedToFrames);
        }

        #endregion
    }
}
