using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;

namespace PublishingAssistant.NumberScripts
{
	/// <summary>
	/// The data of an XML number script (NumberScripts folder): its name and the character that
	/// stands for each digit.
	/// </summary>
	[XmlRoot("NumberScript")]
	public class NumberScript
	{
		public class Substitution
		{
			[XmlAttribute] public string Input;
			[XmlAttribute] public string Output;
		}

		public string Name;

		[XmlArrayItem("Substitution")]
		public List<Substitution> Substitutions = new List<Substitution>();

		public static NumberScript Load(string fileName)
		{
			using (var reader = File.OpenText(fileName))
				return (NumberScript)new XmlSerializer(typeof(NumberScript)).Deserialize(reader);
		}
	}
}
