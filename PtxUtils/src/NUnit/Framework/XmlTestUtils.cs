/*
 * Test helpers that put XML strings into a comparable form by cutting out the declaration and the
 * xs namespace attributes, or by re-serializing through XmlDocument with a writer that gives every
 * element an explicit end tag.
 */
using System.Text;
using System.Xml;

namespace NUnit.Framework
{
	public static class XmlTestUtils
	{
		public static string RemoveDeclaration(this string xml)
		{
			int startIndex = xml.IndexOf("<?xml", System.StringComparison.Ordinal);
			int endIndex = xml.IndexOf("?>", System.StringComparison.Ordinal);
			if (startIndex != -1 && endIndex != -1)
				return xml.Remove(startIndex, endIndex - startIndex);

			return xml;
		}

		public static string RemoveNamespaces(this string xml)
		{
			int startIndex = xml.IndexOf(" xmlns:xs", System.StringComparison.Ordinal);
			if (startIndex == -1)
				return xml;

			int endIndex = xml.IndexOf(">", startIndex, System.StringComparison.Ordinal);
			if (endIndex != -1)
				return RemoveNamespaces(xml.Remove(startIndex + 1, endIndex - startIndex));

			return xml;
		}

		public static string NormalizeEmptyXmlElements(this string xml)
		{
			var document = new XmlDocument();
			try
			{
				document.LoadXml(xml);
			}
			catch (XmlException)
			{
				// The data may be a fragment instead of an XML document.
				document.LoadXml("<document/>");
				var fragment = document.CreateDocumentFragment();
				fragment.InnerXml = xml;
				// The fragment's nodes go under the wrapper root, so the output includes that
				// document element around them.
				document.DocumentElement.AppendChild(fragment);
			}
			document.Normalize();

			var sb = new StringBuilder();
			using (var writer = new TestXmlWriter(sb))
				document.WriteTo(writer);

			return sb.ToString();
		}

		private class TestXmlWriter : XmlTextWriter
		{
			public TestXmlWriter(StringBuilder sb) : base(new System.IO.StringWriter(sb))
			{
			}

			public override void WriteEndElement()
			{
				// Empty elements come out as <a></a> rather than <a/>.
				WriteFullEndElement();
			}
		}
	}
}
