/*
 * A StringItem for semantic entries, shown in brackets by ToString and bare by ToSimpleString.
 */
using System.Xml.Serialization;

namespace Linguistics.Morph
{
    [XmlRoot("semantic")]
    public class SemanticItem : StringItem
    {
        public SemanticItem()
        {
        }

        public SemanticItem(string name)
            : base(name)
        {
        }

        public override string ToString()
        {
            return "[" + Str + "]";
        }

        public override string ToSimpleString()
        {
            return Str;
        }
    }
}
