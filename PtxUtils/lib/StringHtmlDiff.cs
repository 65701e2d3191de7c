using System.IO;
using System.Xml;

namespace PtxUtils
{
	/// <summary>
	/// Shows the difference between two texts as two XHTML fragments: when the texts differ, the
	/// old one is marked removed (class "diffremove") and the new one added (class "diffadd").
	/// </summary>
	public class StringHtmlDiff
	{
		public void Diff(string before, string after, out string outBefore, out string outAfter)
		{
			bool same = before == after;
			outBefore = Fragment("div", before, same ? null : "diffremove");
			outAfter = Fragment("diff", after, same ? null : "diffadd");
		}

		private static string Fragment(string rootName, string text, string spanClass)
		{
			var output = new StringWriter();
			using (var writer = XmlWriter.Create(output))
			{
				writer.WriteStartElement(rootName);
				if (spanClass != null)
				{
					writer.WriteStartElement("span");
					writer.WriteAttributeString("class", spanClass);
				}
				writer.WriteString(text ?? "");
				if (spanClass != null)
					writer.WriteEndElement();
				writer.WriteEndElement();
			}
			return output.ToString();
		}
	}
}
