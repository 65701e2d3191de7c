using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;
using Newtonsoft.Json.Linq;
using Paratext.Base.DBLServices;
using Paratext.Data;
using SmartFormat;

namespace Paratext.Base.Archiving
{
	/// <summary>
	/// Helpers for the JSON objects that archive metadata is assembled from.
	/// </summary>
	public static class JsonServices
	{
		/// <summary>
		/// Something that gives string values by key.
		/// </summary>
		public interface IGetString
		{
			string GetString(string key);
		}

		/// <summary>
		/// Merges the objects in the order given into a new object: a later object's value
		/// replaces an earlier one's under the same key, arrays included. Null objects are
		/// skipped.
		/// </summary>
		public static JObject CreateWithMergeReplacements(params JObject[] parts)
		{
			var result = new JObject();
			var settings = new JsonMergeSettings { MergeArrayHandling = MergeArrayHandling.Replace };
			foreach (var part in parts.Where(p => p != null))
				result.Merge(part, settings);
			return result;
		}

		/// <summary>
		/// The array under the key; empty when there is none.
		/// </summary>
		public static JArray GetArray(JObject jo, string key)
		{
			return jo?[key] as JArray ?? new JArray();
		}

		/// <summary>
		/// The value under the key as a string, or the default when there is none.
		/// </summary>
		public static string GetString(this JObject jo, string key, string defaultValue = null)
		{
			var token = jo?[key];
			return token == null || token.Type == JTokenType.Null ? defaultValue : (string)token;
		}

		/// <summary>
		/// Whether the value under the key is true or "true".
		/// </summary>
		public static bool GetBool(JObject jo, string key)
		{
			var token = jo?[key];
			return token != null && string.Equals(token.ToString(), "true", StringComparison.OrdinalIgnoreCase);
		}
	}

	/// <summary>
	/// Makes the SmartFormat formatter the metadata templates are applied with.
	/// </summary>
	public static class MetadataTemplateServices
	{
		/// <summary>The template that lays out the JSON model of a metadata document.</summary>
		public const string ModelTemplateName = "dblMetadataModelJson";

		public static SmartFormatter CreateSmartFormatter()
		{
			return Smart.CreateDefaultSmartFormat();
		}
	}

	/// <summary>
	/// Builds the parts of the JSON model of an entry's metadata. The model is flat: a key names
	/// the place of a value in the metadata document, the element names joined by '_' (e.g.
	/// "archiveStatus_comments"); a key starting with '@' is an attribute of the root; an array
	/// holds repeated elements, each an object whose string values are attributes, whose
	/// objects and arrays are child elements and whose "#text" is the element's text.
	/// </summary>
	public static class DBLMetadataJsonModelServices
	{
		public static JObject CreateDBLRootAttributes(HexId id)
		{
			return new JObject { ["@id"] = id.ToString(), ["@revision"] = "0" };
		}

		public static JObject CreateArchivistComments(string comments)
		{
			return new JObject { ["archiveStatus_comments"] = comments };
		}

		/// <summary>
		/// A relation of the entry to another entry, e.g. the text entry it was made from.
		/// </summary>
		public static JObject CreateRelationships(string id, int revision, string type, string relationType)
		{
			return new JObject
			{
				["relationships_relation"] = new JArray(new JObject
				{
					["id"] = id, ["revision"] = revision.ToString(), ["type"] = type, ["relationType"] = relationType
				})
			};
		}

		/// <summary>
		/// The program and version that made the bundle.
		/// </summary>
		public static string GetBundleProducerValue()
		{
			return Application.ProductName + "/" + Application.ProductVersion;
		}

		public static JObject ExportBooksToNames(Dictionary<string, BookNameInfo> bookNames)
		{
			return new JObject
			{
				["names_name"] = new JArray(bookNames.Select(n => new JObject
				{
					["id"] = "book-" + n.Key.ToLowerInvariant(),
					["abbr"] = new JObject { ["#text"] = n.Value.Abbreviation },
					["short"] = new JObject { ["#text"] = n.Value.ShortName },
					["long"] = new JObject { ["#text"] = n.Value.LongName },
				}))
			};
		}

		public static JObject ExportManifestResources(IList<IManifestResource> resources)
		{
			return new JObject
			{
				["manifest_resource"] = new JArray(resources.Select(r => new JObject
				{
					["uri"] = r.Uri, ["size"] = r.Size.ToString(), ["checksum"] = r.Checksum, ["mimeType"] = r.MimeType
				}))
			};
		}

		/// <summary>
		/// The source of the bundle: the books it holds and its source zip file, with each other
		/// source file too when includeSourceFiles is set.
		/// </summary>
		public static JObject ExportSource(BundleCreator bundleCreator, bool includeSourceFiles)
		{
			var files = new JArray();
			if (!string.IsNullOrEmpty(bundleCreator.SourceZipName))
				files.Add(new JObject
				{
					["src"] = DBLMetadata.bundleSourceFolder + "/" + bundleCreator.SourceZipName,
					["role"] = DBLMetadata.sourceZipRole
				});
			if (includeSourceFiles)
				foreach (var file in bundleCreator.SourceFiles)
					files.Add(new JObject
					{
						["src"] = DBLMetadata.bundleSourceFolder + "/" + System.IO.Path.GetFileName(file),
						["role"] = DBLMetadata.sourceFileRole
					});
			var books = bundleCreator.BooksToIncludeInSource?.SelectedBookIds ?? Enumerable.Empty<string>();
			return new JObject
			{
				["source_canonicalContent_book"] = new JArray(books.Select(b => new JObject { ["code"] = b })),
				["source_content"] = files
			};
		}

		public static JObject ExportPublications(IList<IPublication> publications)
		{
			return new JObject
			{
				["publications_publication"] = new JArray(publications.Select(p => new JObject
				{
					["id"] = p.Id,
					["default"] = p.Default ? "true" : "false",
					["name"] = new JObject { ["#text"] = p.Name },
					["canonicalContent"] = new JObject
					{
						["book"] = new JArray(p.CanonicalContentBookCodes.Select(c => new JObject { ["code"] = c }))
					},
					["structure"] = new JObject
					{
						["content"] = new JArray(p.StructureContent.Select(c => new JObject { ["src"] = c.Src, ["role"] = c.Role }))
					}
				}))
			};
		}

		/// <summary>
		/// The translation stage reached in each book, by book code; null gives none.
		/// </summary>
		public static JObject CreateProgress(IDictionary<string, string> bookStages)
		{
			if (bookStages == null)
				return new JObject();
			return new JObject
			{
				["progress_book"] = new JArray(bookStages.Select(b => new JObject { ["code"] = b.Key, ["stage"] = b.Value }))
			};
		}

		public static JObject CreateFormatPrintOnDemand(string value) => new JObject { ["format_pod"] = value };
		public static JObject CreateFormatPageWidth(string value) => new JObject { ["format_width"] = value };
		public static JObject CreateFormatPageHeight(string value) => new JObject { ["format_height"] = value };
		public static JObject CreateFormatPageOrientation(string value) => new JObject { ["format_orientation"] = value };
		public static JObject CreateFormatScalingFactor(string value) => new JObject { ["format_scale"] = value };
		public static JObject CreateFormatColorEncoding(string value) => new JObject { ["format_color"] = value };
		public static JObject CreateFormatPageCount(int value) => new JObject { ["format_pageCount"] = value.ToString() };
		public static JObject CreateFormatEdgeSpaceTop(string value) => new JObject { ["format_edgeSpace_top"] = value };
		public static JObject CreateFormatEdgeSpaceBottom(string value) => new JObject { ["format_edgeSpace_bottom"] = value };
		public static JObject CreateFormatEdgeSpaceInside(string value) => new JObject { ["format_edgeSpace_inside"] = value };
		public static JObject CreateFormatEdgeSpaceOutside(string value) => new JObject { ["format_edgeSpace_outside"] = value };

		/// <summary>
		/// A font of the print: its name, and its file or style as given.
		/// </summary>
		public static JObject CreateFormatFont(string name, string type)
		{
			return new JObject { ["#text"] = name, ["type"] = type };
		}

		public static JObject CreateFormatFonts(JObject[] fonts)
		{
			return new JObject { ["format_fonts_font"] = new JArray(fonts.Cast<object>().ToArray()) };
		}

		/// <summary>
		/// The model of the entry's metadata: what the source metadata holds, overlaid with the
		/// entry type, template version, revision and archive status, then with the given data.
		/// </summary>
		public static JObject CreateJsonModel(SmartFormatter smartFormatter, string entryType, JObject sourceModel,
			JObject identificationData, JObject languageData, int revision, string bundleProducer, string dateArchived,
			string dateUpdated, string archivistName, JObject agenciesData, JObject archiveData, JObject promotionData)
		{
			var archive = new JObject
			{
				["@version"] = DBLMetadataJsonModelToXmlServices.DBLMetadataTemplateVersion(entryType),
				["type_medium"] = entryType,
				["archiveStatus_archivistName"] = archivistName,
				["archiveStatus_dateArchived"] = dateArchived,
				["archiveStatus_dateUpdated"] = dateUpdated,
				["archiveStatus_bundleProducer"] = bundleProducer,
			};
			if (revision > 0)
				archive["@revision"] = revision.ToString();
			return JsonServices.CreateWithMergeReplacements(sourceModel, identificationData, languageData, archive,
				agenciesData, archiveData, promotionData);
		}
	}

	/// <summary>
	/// Writes the JSON model of an entry's metadata as its metadata document.
	/// </summary>
	public static class DBLMetadataJsonModelToXmlServices
	{
		/// <summary>
		/// The version of the metadata template used for entries of the type.
		/// </summary>
		public static string DBLMetadataTemplateVersion(string entryType)
		{
			return DBLMetadata.versionBestCompatibility;
		}

		public static XElement Export(JObject model, SmartFormatter smartFormatter)
		{
			var root = new XElement("DBLMetadata");
			foreach (var property in model.Properties())
			{
				if (property.Name.StartsWith("@", StringComparison.Ordinal))
				{
					root.SetAttributeValue(property.Name.Substring(1), (string)property.Value);
					continue;
				}
				var path = property.Name.Split('_');
				var parent = root;
				for (int i = 0; i < path.Length - 1; i++)
					parent = parent.Element(path[i]) ?? AddChild(parent, path[i]);
				string name = path[path.Length - 1];
				if (property.Value is JArray items)
					foreach (var item in items.OfType<JObject>())
						parent.Add(ItemToElement(name, item));
				else
					(parent.Element(name) ?? AddChild(parent, name)).Value = (string)property.Value ?? "";
			}
			return root;
		}

		private static XElement AddChild(XElement parent, string name)
		{
			var child = new XElement(name);
			parent.Add(child);
			return child;
		}

		private static XElement ItemToElement(string name, JObject item)
		{
			var element = new XElement(name);
			foreach (var property in item.Properties())
			{
				if (property.Name == "#text")
					element.Add(new XText((string)property.Value ?? ""));
				else if (property.Value is JObject child)
					element.Add(ItemToElement(property.Name, child));
				else if (property.Value is JArray children)
					element.Add(children.OfType<JObject>().Select(c => ItemToElement(property.Name, c)));
				else if (property.Value.Type != JTokenType.Null)
					element.SetAttributeValue(property.Name, (string)property.Value);
			}
			return element;
		}
	}

	/// <summary>
	/// Reads a metadata document into the JSON model that DBLMetadataJsonModelServices builds.
	/// </summary>
	public static class DBLMetadataXmlToJsonModelServices
	{
		/// <param name="metadata">the metadata document's root</param>
		/// <param name="smartFormatter">the formatter the template is applied with</param>
		/// <param name="template">the model's template, "{:template(dblMetadataModelJson)}"</param>
		public static JObject Export(XElement metadata, SmartFormatter smartFormatter, string template)
		{
			if (!template.Contains(MetadataTemplateServices.ModelTemplateName))
				throw new ArgumentException("Unknown metadata model template: " + template, nameof(template));
			var model = new JObject();
			foreach (var attribute in metadata.Attributes())
				model["@" + attribute.Name.LocalName] = attribute.Value;
			AddElements(model, "", metadata);
			return model;
		}

		private static void AddElements(JObject model, string prefix, XElement parent)
		{
			foreach (var child in parent.Elements())
			{
				string key = prefix + child.Name.LocalName;
				if (child.HasAttributes)
				{
					if (!(model[key] is JArray items))
						model[key] = items = new JArray();
					items.Add(ElementToItem(child));
				}
				else if (child.HasElements)
					AddElements(model, key + "_", child);
				else
					model[key] = child.Value;
			}
		}

		private static JObject ElementToItem(XElement element)
		{
			var item = new JObject();
			foreach (var attribute in element.Attributes())
				item[attribute.Name.LocalName] = attribute.Value;
			foreach (var group in element.Elements().GroupBy(e => e.Name.LocalName))
			{
				if (group.Count() == 1 && !group.First().HasAttributes)
					item[group.Key] = ElementToItem(group.First());
				else
					item[group.Key] = new JArray(group.Select(ElementToItem));
			}
			if (!element.HasElements && element.Value != "")
				item["#text"] = element.Value;
			return item;
		}
	}

	internal static class XmlConversions
	{
		public static XElement XmlDocumentToXElement(this XmlDocument document)
		{
			return document?.DocumentElement == null ? null : XElement.Parse(document.DocumentElement.OuterXml);
		}

		public static XmlDocument XElementToXmlDocument(this XElement element)
		{
			var document = new XmlDocument();
			document.LoadXml(element.ToString());
			return document;
		}
	}
}
