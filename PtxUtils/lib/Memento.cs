using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;

namespace PtxUtils
{
	/// <summary>Thrown when XML cannot be read as the type asked for.</summary>
	public class CorruptXMLException : Exception
	{
		public CorruptXMLException(string message, Exception inner) : base(message, inner)
		{
		}
	}

	/// <summary>
	/// Saves and restores objects as XML: in files (whole, gzipped, or as a named section of a
	/// file) or in the settings' MementoData (DataSettings&lt;IPtxUtilsSettings&gt;) under a type key.
	/// </summary>
	public static class Memento
	{
		private const string sectionsRoot = "MementoSections";
		private static readonly Dictionary<Type, XmlSerializer> serializers = new Dictionary<Type, XmlSerializer>();

		/// <summary>A serializer for the type, made once and kept (serializers are costly to make).</summary>
		public static XmlSerializer CreateXmlSerializer(Type type)
		{
			lock (serializers)
			{
				if (!serializers.TryGetValue(type, out XmlSerializer serializer))
					serializers[type] = serializer = new XmlSerializer(type);
				return serializer;
			}
		}

		/// <summary>The object kept under the key type by Set, or null when there is none.</summary>
		public static T Get<T>(Type key) where T : class => Get<T>(key.FullName);

		/// <summary>The object kept under the key name, or null when there is none.</summary>
		internal static T Get<T>(string keyName) where T : class
		{
			var data = DataSettings<IPtxUtilsSettings>.Default.MementoData;
			if (data == null || !data.TryGetValue(keyName, out string xml))
				return null;
			return FromXmlString<T>(xml);
		}

		/// <summary>Keeps the object under the key type in the settings and saves them.</summary>
		public static void Set(Type key, object value) => Set(key.FullName, value);

		/// <summary>Keeps the object under the key name in the settings and saves them.</summary>
		internal static void Set(string keyName, object value)
		{
			var settings = DataSettings<IPtxUtilsSettings>.Default;
			if (settings.MementoData == null)
				settings.MementoData = new SerializableStringDictionary();
			if (value == null)
				settings.MementoData.Remove(keyName);
			else
				settings.MementoData[keyName] = ToXmlString(value);
			settings.SafeSave();
		}

		/// <summary>Reads the object from the file (or the file's section); null when the file does not exist.</summary>
		public static T GetXml<T>(string fileName, string section = null) where T : class
		{
			if (!File.Exists(fileName))
				return null;
			if (section == null)
				return GetXml<T>(File.ReadAllBytes(fileName));
			var element = LoadSections(fileName).Elements(section).FirstOrDefault()?.Elements().FirstOrDefault();
			return element == null ? null : FromXmlString<T>(element.ToString());
		}

		public static T GetXml<T>(byte[] xml) where T : class
		{
			using (var stream = new MemoryStream(xml))
				return Deserialize<T>(stream);
		}

		/// <summary>Writes the object to the file, or to a section of the file keeping its other sections.</summary>
		public static void SetXml(object value, string fileName, string section = null)
		{
			if (section == null)
			{
				using (var writer = new StreamWriter(fileName, false, new UTF8Encoding(false)))
					CreateXmlSerializer(value.GetType()).Serialize(writer, value);
				return;
			}
			var root = File.Exists(fileName) ? LoadSections(fileName) : new XElement(sectionsRoot);
			root.Elements(section).Remove();
			root.Add(new XElement(section, XElement.Parse(ToXmlString(value))));
			root.Save(fileName);
		}

		public static void SetGZipXml(object value, string fileName)
		{
			using (var file = File.Create(fileName))
			using (var zip = new GZipStream(file, CompressionMode.Compress))
				CreateXmlSerializer(value.GetType()).Serialize(zip, value);
		}

		public static T GetGZipXml<T>(string fileName) where T : class
		{
			if (!File.Exists(fileName))
				return null;
			using (var file = File.OpenRead(fileName))
			using (var zip = new GZipStream(file, CompressionMode.Decompress))
				return Deserialize<T>(zip);
		}

		/// <summary>The object as XML, with no declaration and no namespace attributes.</summary>
		public static string ToXmlString(this object value)
		{
			var namespaces = new XmlSerializerNamespaces();
			namespaces.Add("", "");
			var output = new StringWriter();
			using (var writer = XmlWriter.Create(output, new XmlWriterSettings { OmitXmlDeclaration = true }))
				CreateXmlSerializer(value.GetType()).Serialize(writer, value, namespaces);
			return output.ToString();
		}

		/// <summary>
		/// The object that the XML holds; for an empty text (nothing kept yet, as in a setting's
		/// default), a new, empty one.
		/// </summary>
		public static T FromXmlString<T>(this string xml) where T : class
		{
			if (string.IsNullOrEmpty(xml))
				return (T)Activator.CreateInstance(typeof(T));
			using (var reader = new StringReader(xml))
			{
				try
				{
					return (T)CreateXmlSerializer(typeof(T)).Deserialize(reader);
				}
				catch (InvalidOperationException e)
				{
					throw new CorruptXMLException("The XML is not a " + typeof(T).Name + ": " + e.Message, e);
				}
			}
		}

		/// <summary>True when the two objects serialize to the same XML.</summary>
		public static bool DeepCompare(object a, object b)
		{
			if (a == null || b == null)
				return a == b;
			return ToXmlString(a) == ToXmlString(b);
		}

		/// <summary>A deep copy of the object, made through XML.</summary>
		public static T Clone<T>(T value) where T : class
		{
			return value == null ? null : (T)FromXmlString(value.GetType(), ToXmlString(value));
		}

		private static object FromXmlString(Type type, string xml)
		{
			using (var reader = new StringReader(xml))
				return CreateXmlSerializer(type).Deserialize(reader);
		}

		private static T Deserialize<T>(Stream stream) where T : class
		{
			try
			{
				return (T)CreateXmlSerializer(typeof(T)).Deserialize(stream);
			}
			catch (InvalidOperationException e)
			{
				throw new CorruptXMLException("The XML is not a " + typeof(T).Name + ": " + e.Message, e);
			}
		}

		private static XElement LoadSections(string fileName)
		{
			// An empty or non-XML file holds no sections yet.
			try
			{
				var root = XElement.Load(fileName);
				return root.Name == sectionsRoot ? root : new XElement(sectionsRoot);
			}
			catch (XmlException)
			{
				return new XElement(sectionsRoot);
			}
		}
	}
}
