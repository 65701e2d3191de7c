using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Paratext.Base.Archiving
{
	/// <summary>
	/// One item of a publication's structure: a file of the bundle.
	/// </summary>
	public interface IPublicationContent
	{
		string Src { get; }
		string Role { get; }
	}

	public class PublicationContent : IPublicationContent
	{
		public string Src { get; set; }
		public string Role { get; set; }
	}

	/// <summary>
	/// A publication of a bundle: the books it holds and the files that make it up.
	/// </summary>
	public interface IPublication
	{
		string Id { get; }
		string Name { get; }
		bool Default { get; }
		IList<string> CanonicalContentBookCodes { get; }
		IList<IPublicationContent> StructureContent { get; }
	}

	public class Publication : IPublication
	{
		public Publication()
		{
			CanonicalContentBookCodes = new List<string>();
			StructureContent = new List<IPublicationContent>();
		}

		/// <summary>
		/// Reads a publication element of the metadata.
		/// </summary>
		public Publication(XElement publication)
		{
			Id = publication.Attribute("id")?.Value;
			Default = publication.Attribute("default")?.Value == "true";
			Name = publication.Element("name")?.Value;
			CanonicalContentBookCodes = publication.Elements("canonicalContent").Elements("book")
				.Select(b => b.Attribute("code")?.Value).ToList();
			StructureContent = publication.Elements("structure").Descendants("content")
				.Select(c => (IPublicationContent)new PublicationContent
					{ Src = c.Attribute("src")?.Value, Role = c.Attribute("role")?.Value }).ToList();
		}

		public string Id { get; set; }
		public string Name { get; set; }
		public bool Default { get; set; }
		public IList<string> CanonicalContentBookCodes { get; set; }
		public IList<IPublicationContent> StructureContent { get; set; }
	}
}
