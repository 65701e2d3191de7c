using System;
using System.Xml.Linq;

namespace Paratext.Base.Archiving
{
	/// <summary>
	/// A checksum with the size of the bytes it was computed from.
	/// </summary>
	public interface IChecksumSize
	{
		string Checksum { get; }
		long Size { get; }
	}

	/// <summary>
	/// One file listed in the manifest of a bundle's metadata.
	/// </summary>
	public interface IManifestResource : IChecksumSize
	{
		string Uri { get; }
		string MimeType { get; }
	}

	/// <summary>
	/// A manifest resource; two resources are equal when uri, size, checksum and MIME type are,
	/// which is what tells whether a manifest has changed.
	/// </summary>
	public class ManifestResource : IManifestResource, IEquatable<ManifestResource>
	{
		public ManifestResource(string uri, long size, string checksum, string mimeType)
		{
			Uri = uri;
			Size = size;
			Checksum = checksum;
			MimeType = mimeType;
		}

		/// <summary>
		/// Reads a resource element of the metadata manifest; a missing size becomes -1.
		/// </summary>
		public ManifestResource(XElement resource)
			: this(resource.Attribute("uri")?.Value,
				long.Parse(resource.Attribute("size")?.Value ?? "-1"),
				resource.Attribute("checksum")?.Value,
				resource.Attribute("mimeType")?.Value)
		{
		}

		public string Uri { get; }
		public long Size { get; }
		public string Checksum { get; }
		public string MimeType { get; }

		public bool Equals(ManifestResource other)
		{
			return other != null && Uri == other.Uri && Size == other.Size &&
				string.Equals(Checksum, other.Checksum, StringComparison.OrdinalIgnoreCase) &&
				MimeType == other.MimeType;
		}

		public override bool Equals(object obj) => Equals(obj as ManifestResource);

		public override int GetHashCode() => (Uri ?? "").GetHashCode() ^ Size.GetHashCode();

		public override string ToString() => $"{Uri} ({Size} bytes, {Checksum})";
	}
}
