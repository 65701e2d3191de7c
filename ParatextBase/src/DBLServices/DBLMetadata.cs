using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using System.Xml.Linq;
using System.Xml.XPath;
using Paratext.Base.Archiving;

namespace Paratext.Base.DBLServices
{
    /// <summary>
    /// Allow to access a DBL metadata XML structure
    /// </summary>
    public class DBLMetadata
    {
        public const string versionBestCompatibility = "2.2.1";
        public const string bundleReleaseFolder = "release";
        public const string bundleSourceFolder = "source";
        public const string sourceZipRole = "sourceZip";
        public const string sourceFileRole = "sourceFile";

        public const string typeMediumParatextZipResource = "paratextZipResource";
        public const string typeMediumText = "text";
        public const string typeMediumAudio = "audio";
        public const string typeMediumPrint = "print";

        protected XDocument metadata;
        protected XmlDocument doc;

        /// <summary>
        /// The legacy (pre-v0.5) canon prefix for a DBL compatible publication.
        /// This is the publication property that denotes how a Bundle's DBL
        /// compatible publication represents the included scripture.  This can no
        /// longer be used to filter DBL publication to those that we can default
        /// to as we are able to support additional types of publications.
        /// </summary>
        public const string dblCompatiblePublicationCanonPrefix = "p";


        /// <summary>
        /// Create a DBL metadata structure from a DBL metadata XML stored as a XElement
        /// </summary>
        /// <param name="metadata">XML stored as an XElement</param>
        /// <returns>DBL metadata structure, or a TextDBLMetadata structure if it is a text based resource</returns>
        public static DBLMetadata Create(XElement metadata)
        {
            return Create(metadata.ToString());
        }

        /// <summary>
        /// Create a DBL metadata structure from a DBL metadata XML stored as a XDocument
        /// </summary>
        /// <param name="metadata">XML stored as a XDocument</param>
        /// <returns>DBL metadata structure, or a TextDBLMetadata structure if it is a text based resource</returns>
        public static DBLMetadata Create(XDocument metadata)
        {
            return Create(metadata.ToString());
        }

        /// <summary>
        /// Create a DBL metadata structure from a DBL metadata XML stored as a XmlDocument
        /// </summary>
        /// <param name="metadata">XML stored as a XmlDocument</param>
        /// <returns>DBL metadata structure, or a TextDBLMetadata structure if it is a text based resource</returns>
        public static DBLMetadata Create(XmlDocument metadata)
        {
            return Create(metadata.OuterXml);
        }

        /// <summary>
        /// Create a DBL metadata structure from a DBL metadata XML stored as a string
        /// </summary>
        /// <param name="metadata">XML file</param>
        /// <returns>DBL metadata structure, or a TextDBLMetadata structure if it is a text based resource</returns>
        public static DBLMetadata Create(string metadata)
        {
            DBLMetadata dblMetadata = new DBLMetadata(metadata);
            // Text bundles get the TextDBLMetadata subtype; any other or missing medium yields the
            // base type.
            if (dblMetadata.TypeMedium == typeMediumText)
            {
                // Parsing happens twice: once here to read the medium and again in the subtype
                // constructor.
                return new TextDBLMetadata(dblMetadata.metadata);
            }
            return dblMetadata;
        }

        /* for internal use only */
        internal DBLMetadata(XDocument metadata) : this(metadata.ToString()) {}
        internal DBLMetadata(XmlDocument metadata) : this(metadata.OuterXml) {}
        internal DBLMetadata(string metadata)
        {
            // The same XML is held both as an XDocument for XPath queries and as an XmlDocument
            // for key lookups, so invalid XML throws from the first parse.
            this.metadata = XDocument.Parse(metadata);
            doc = new XmlDocument();
            doc.LoadXml(metadata);
        }

        public string GetKeyValue(string metadataKey)
        {
            // Returns null when the key service finds no pair for the key.
            return DBLMetadataKeyServices.GetKeyValuePair(doc, metadataKey)?.XPathValue;
        }

        // Identification

        public string Id {get { return GetKeyValue("id"); }}
        /// <summary>
        /// int.Parse throws when the revision is missing or not numeric, since GetKeyValue then
        /// returns null or other text.
        /// </summary>
        public int Revision {get { return int.Parse(GetKeyValue("revision")); }}
        public string IdentificationName {get { return GetKeyValue("nameCommon"); }}
        public string IdentificationSystemIdPtreg {get { return GetKeyValue("idPtreg"); }}
        public string Version
        {
            get { return GetKeyValue("typeVersion"); }
        }

        public string TypeMedium
        {
            get
            {
                // Medium is read by direct path rather than by key, because Create needs it before
                // choosing the subtype.
                var typeMediumElement = metadata.XPathSelectElement("/DBLMetadata/type/medium");
                return typeMediumElement?.Value;
            }
        }

        public string LanguageName { get { return GetKeyValue("languageName"); } }

        public string LanguageIso { get { return GetKeyValue("languageCode"); } }

        public string ArchiveStatusComment
        {
            get { return GetKeyValue("comments"); }
        }

        public string ArchivedDate
        {
            get { return GetKeyValue("dateUpdated"); }
        }

        public IEnumerable<IManifestResource> ManifestResources
        {
            // The descendant axis picks up resources at any depth under manifest, not only direct
            // children.
            get { return metadata.XPathSelectElements("/DBLMetadata/manifest//resource").Select(r => new ManifestResource(r)); }
        }

        /// <summary>
        /// Get the metadata names structures
        /// </summary>
        public IDictionary<string, Name> Names
        {
            get
            {
                // ToDictionary throws on two names with the same Id, and on any Name whose Id is
                // null.
                IDictionary<string, Name> names = metadata.XPathSelectElements("/DBLMetadata/names/name")
                    .Select(n => new Name(n)).ToDictionary(n => n.Id);
                return names;
            }
        }

        public IEnumerable<IPublication> Publications
        {
            get
            {
                // Creates the object
                IEnumerable<IPublication> pub = metadata.XPathSelectElements("/DBLMetadata/publications/publication")
                    .Select(r => new Publication(r));
                return pub;
            }
        }

        public IEnumerable<IRightsholder> AgenciesRightsHolders
        {
            get { return metadata.XPathSelectElements("/DBLMetadata/agencies/rightsHolder").Select(CreateDBLOrg); }
        }

        public IEnumerable<IContributor> AgenciesContributors
        {
            get { return metadata.XPathSelectElements("/DBLMetadata/agencies/contributor").Select(Contributor.Create); }
        }

        private static DBLOrg CreateDBLOrg(XElement rh)
        {
            // Missing child elements leave the matching property null rather than throwing.
            DBLOrg rightsHolder = new DBLOrg()
            {
                Uid = rh.Element("uid")?.Value,
                Abbr = rh.Element("abbr")?.Value,
                Name = rh.Element("name")?.Value,
                NameLocal = rh.Element("nameLocal")?.Value,
                Url = rh.Element("url")?.Value
            };

            return rightsHolder;
        }

        public IDictionary<string, object> DeserializeData()
        {
            return metadata.Root.DeserializeData();
        }

        /// <summary>
        ///  A contributor to a resource container. May be a rightsholder.
        /// </summary>
        public interface IContributor
        {
            string Uid { get; }
            string Name { get; }
            bool Content { get; }
            bool Publication { get; }
            bool Management { get; }
            bool Finance { get; }
            bool Qa { get; }
        }

        /// <summary>
        /// A rightsholder for the resource container and/or its contents.
        /// </summary>
        public interface IRightsholder
        {
            string Uid { get; }
            string Name { get; }
            string NameLocal { get; }
            string Abbr { get; }
            string Url { get; }
        }

        private class Contributor : IContributor
        {
            internal static Contributor Create(XElement contributor)
            {
                return new Contributor()
                {
                    Uid = contributor.Element("uid")?.Value,
                    Name = contributor.Element("name")?.Value,
                    Content = contributor.Element("content")?.Value.ToLowerInvariant()=="true",
                    Publication = contributor.Element("publication")?.Value.ToLowerInvariant()=="true",
                    Management = contributor.Element("management")?.Value.ToLowerInvariant()=="true",
                    Finance = contributor.Element("finance")?.Value.ToLowerInvariant()=="true",
                    Qa = contributor.Element("qa")?.Value.ToLowerInvariant()=="true"
                };
            }

            public string Uid { get; private set; }
            public string Name { get; private set; }
            public bool Content { get; private set; }
            public bool Publication { get; private set; }
            public bool Management { get; private set; }
            public bool Finance { get; private set; }
            public bool Qa { get; private set; }
        }
    }
}
