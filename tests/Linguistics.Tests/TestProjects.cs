using System;
using System.IO;
using System.Linq;
using Paratext.Data;
using Paratext.Data.ProjectSettingsAccess;

namespace Linguistics.Tests
{
	/// <summary>
	/// A projects folder in the temp folder holding small projects (Settings.xml and USFM books), loaded
	/// as the projects of ScrTextCollection; deleted on Dispose.
	/// </summary>
	internal sealed class TestProjects : IDisposable
	{
		public readonly string Folder = Path.Combine(Path.GetTempPath(), "ptxprojects" + Guid.NewGuid().ToString("N"));

		public TestProjects()
		{
			Directory.CreateDirectory(Folder);
		}

		/// <summary>Adds a project; each book is USFM starting with its \id line. Extra settings are XML elements.</summary>
		public ScrText Add(string name, string languageCode, string extraSettings, params string[] books)
		{
			string dir = Path.Combine(Folder, name);
			Directory.CreateDirectory(dir);
			File.WriteAllText(Path.Combine(dir, ProjectSettings.FileName),
				"<ScriptureText><Name>" + name + "</Name><Guid>" + HexId.CreateNew().Id + "</Guid><LanguageIsoCode>" +
				languageCode + ":::</LanguageIsoCode><Versification>4</Versification><Encoding>65001</Encoding>" +
				extraSettings + "<Naming PrePart=\"\" PostPart=\"" + name + ".SFM\" BookNameForm=\"MAT\" /></ScriptureText>");
			foreach (string book in books)
				File.WriteAllText(Path.Combine(dir, book.Substring(4, 3) + name + ".SFM"), book);
			ScrTextCollection.Initialize(Folder);
			return ScrTextCollection.Get(name);
		}

		/// <summary>A book of one chapter whose verses are the given texts.</summary>
		public static string Book(string id, params string[] verses) =>
			"\\id " + id + "\n\\c 1\n\\p\n" + string.Concat(verses.Select((v, i) => "\\v " + (i + 1) + " " + v + "\n"));

		public void Dispose()
		{
			ScrTextCollection.Initialize(null);
			try { Directory.Delete(Folder, true); } catch (IOException) { }
		}
	}
}
