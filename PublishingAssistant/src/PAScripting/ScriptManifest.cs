using System;
using System.IO;
using System.Xml.Serialization;

namespace PublishingAssistant.PAScripting
{
	/// <summary>
	/// The ScriptManifest.xml of a script project (ScriptProject): the project's name and the
	/// script file it starts from.
	/// </summary>
	public class ScriptManifest
	{
		public string Name { get; set; }
		public string EntryPoint { get; set; }

		/// <summary>A new project's manifest: it starts from "name.csx".</summary>
		public static ScriptManifest Default(string name) => new ScriptManifest { Name = name, EntryPoint = name + ".csx" };

		public static ScriptManifest Load(string path)
		{
			using (var reader = File.OpenText(path))
				return (ScriptManifest)new XmlSerializer(typeof(ScriptManifest)).Deserialize(reader);
		}

		public void Save(string path)
		{
			using (var writer = File.CreateText(path))
				new XmlSerializer(typeof(ScriptManifest)).Serialize(writer, this);
		}

		/// <summary>True when the file is a manifest naming an entry point; else false, or an error when throwErrors.</summary>
		public static bool ValidateXml(string path, bool throwErrors)
		{
			try
			{
				if (!string.IsNullOrEmpty(Load(path).EntryPoint))
					return true;
			}
			catch (Exception e) when (e is IOException || e is InvalidOperationException || e is UnauthorizedAccessException)
			{
				if (throwErrors)
					ScriptUtilities.ThrowInvalidPADataException("Manifest file {0} could not be read: {1}", path, e.Message);
				return false;
			}
			if (throwErrors)
				ScriptUtilities.ThrowInvalidPADataException("Manifest file {0} names no entry point", path);
			return false;
		}
	}
}
