/*
 * Converts help answers between wiki markup and XML wrapped in an Answer element. The wiki-to-XML
 * direction applies ordered regex and replacement pairs loaded from the embedded WikiRegex.txt,
 * then checks that the result parses. The XML-to-wiki direction runs the embedded
 * HelpXmlToWiki.xslt. The constructor loads the regexes and the XSLT once, and both directions
 * reuse them.
 */
using System.Text;
using System.Xml;
using System.Xml.Xsl;
using PtxUtils;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Collections.Generic;
using System;

namespace HelpSystem
{
	public class WikiXmlConverter
	{
		readonly XslCompiledTransform helpXslRev;
		readonly Regex[] wikiRegex;
		readonly string[] wikiReplaceText;

		public WikiXmlConverter()
		{
			TextReader reader =
				new StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(GetType(), "WikiRegex.txt"));
			var strings = new List<string>();
			string line;
			while ((line = reader.ReadLine()) != null)
			{
				strings.Add(line);
			}
			// The file alternates pattern lines and replacement lines, so lines are taken in
			// pairs; an odd final line is ignored, and 7 lines give 3 pairs.
			wikiRegex = new Regex[strings.Count / 2];
			wikiReplaceText = new string[strings.Count / 2];
			for (int i = 0; i < strings.Count / 2; i++)
			{
				wikiRegex[i] = new Regex(strings[i * 2], RegexOptions.Compiled | RegexOptions.Singleline);
				// A literal \n or \r in a replacement line becomes a real newline or carriage
				// return.
				wikiReplaceText[i] = strings[i * 2 + 1].Replace(@"\n", "\n").Replace(@"\r", "\r");
			}
			helpXslRev = new XslCompiledTransform();
			helpXslRev.Load(XmlReader.Create(Assembly.GetExecutingAssembly().GetManifestResourceStream(GetType(), "HelpXmlToWiki.xslt")));
		}

		public string ConvertToXml(string wiki)
		{
			string result = wiki;
			if (Platform.IsLinux)
			{
				// .NET on Mono uses \n as a new line delimiter, but strings read from XML always have newlines as \r\n, so this works.
				var newLines = new Regex("(?<!\r)\n");
				result = newLines.Replace(result, "\r\n");
			}
			// An escaped \& is kept as a raw ampersand, and every other & becomes &amp;, so 'a & b
			// \&lt;' turns into 'a &amp; b &lt;'.
			result = result.Replace(@"\&", "(an ampersand to be replaced)");
			result = result.Replace("&", "&amp;");
			result = result.Replace("(an ampersand to be replaced)", "&");

			for (int i = 0; i < wikiRegex.Length; i++)
			{
				result = wikiRegex[i].Replace(result, wikiReplaceText[i]);
			}
			result = StringUtils.NormalizeSpaces(result);
			result = "<Answer>" + result + "</Answer>";
			var reader = XmlReader.Create(new StringReader(result));	// look for things that aren't well-formed XML
			// Reading the whole document raises any parse error. Instead of throwing, the method
			// then returns an Answer holding an error element with the parser message.
			try
			{
				while (reader.Read())
				{
				}
			}
			catch (Exception e)
			{
				var sb = new StringBuilder();
				var settings = new XmlWriterSettings {OmitXmlDeclaration = true, NewLineChars = "\r\n"};
				var writer = XmlWriter.Create(sb, settings);
				writer.WriteStartElement("Answer");
				writer.WriteElementString("error", e.Message);
				writer.WriteEndElement();
				writer.Flush();
				return sb.ToString();
			}
			finally
			{
				reader.Close();
			}
			return result;
		}

		public string ConvertToWiki(string xml)
		{
			var xslArgs = new XsltArgumentList();
			var sb = new StringBuilder();
			var settings = new XmlWriterSettings { OmitXmlDeclaration = true, NewLineChars = "\r\n" };
			var writer = XmlWriter.Create(sb, settings);
			// Newlines become spaces, and the listed entities are hidden behind a placeholder.
			// Afterwards the placeholder turns into \&, the escape that ConvertToXml reverses.
			xml = xml.Replace("\r", "").Replace("\n", " ");
			xml = xml.Replace("&gt;", "(ampersand placeholder)gt;").Replace("&lt;", "(ampersand placeholder)lt;").Replace("&#35;", "(ampersand placeholder)#35;").Replace("&amp;", "(ampersand placeholder)amp;");
			try
			{
				helpXslRev.Transform(XmlReader.Create(new StringReader(xml)), xslArgs, writer);
			}
			catch (Exception e)
			{
				Trace.TraceError(e.Message);
				return "";
			}
			writer.Flush();
			// The Answer wrapper tags, including an empty <Answer/>, are stripped from the output.
			return sb.ToString().Replace("(ampersand placeholder)", @"\&").Replace("<Answer>", "").Replace("<Answer/>", "").Replace("</Answer>", "").Trim();
		}
	}
}
