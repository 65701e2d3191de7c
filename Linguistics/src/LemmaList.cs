using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Text;
using Paratext.Data;

namespace Linguistics
{
	/// <summary>
	/// Lemmas list class. This class supports a text file that can be put into the project
	/// directory. The file should be named LemmaList.txt and must be a valid UTF8 text file.
	/// The file should have each lemma on a separate line; the lemmas can be followed by a
	/// list of the forms using that lemma, all separated from the lemma and each other by
	/// commas, colons, periods, or spaces.
	/// </summary>
	public class LemmaList
	{
		/// <summary>
		/// Only the project's own folder is searched for this name; the built-in lists for a few
		/// languages are used when it is absent.
		/// </summary>
		private const string fileName = "LemmaList.txt";
		private readonly Dictionary<string, string> wordToLemma;

		#region Constructor
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Initializes a new instance of the <see cref="LemmaList"/> class.
		/// </summary>
		/// <param name="sr">The TextReader containing the lemma list</param>
		/// ------------------------------------------------------------------------------------
		public LemmaList(TextReader sr)
		{
			// Maps each lemma and each inflected form on its line to that lemma, so looking up
			// the lemma itself returns the lemma.
			wordToLemma = new Dictionary<string, string>();

			string line;
			while ((line = sr.ReadLine()) != null)
			{
				// Consecutive separators yield empty strings, so "go,  went" also maps an empty
				// form to "go"; a form listed under two lemmas keeps the last one read.
				string[] inflections = line.Split(" ,.:".ToCharArray());
				for (int i = 0; i < inflections.Length; i++)
					wordToLemma[inflections[i].Normalize()] = inflections[0].Normalize();
			}
		}
		#endregion

		#region Properties
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Gets a string representing the lemma. If the lemma list does not contain the word
		/// passed into this property, then null is returned.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		public string this[string word]
		{
			get
			{
				string lemma;
				// TryGetValue leaves lemma null on a miss, which is the documented null result.
				wordToLemma.TryGetValue(word, out lemma);
				return lemma;
			}
		}
		#endregion

		#region Methods
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Loads the lemma list.
		/// </summary>
		/// <param name="scrText">The PT scripture text</param>
		/// ------------------------------------------------------------------------------------
		public static LemmaList LoadLemmaList(ScrText scrText)
		{
			LemmaList lemmaList = Load(scrText);
			// if no lemma list exists in the project then use the default lemma list if one is available
			if (lemmaList != null)
				return lemmaList;
			// A project file always wins over these built-in lists; the language code must match
			// exactly, so a tagged code such as "en-US" gets no fallback.
			if (scrText.Settings.LanguageID.Code == "en")
				return Load(Assembly.GetExecutingAssembly().GetManifestResourceStream("Linguistics.LemmaListEnglish.txt"));
			if (scrText.Settings.LanguageID.Code == "es")
				return Load(Assembly.GetExecutingAssembly().GetManifestResourceStream("Linguistics.LemmaListSpanish.txt"));
			if (scrText.Settings.LanguageID.Code == "fr")
				return Load(Assembly.GetExecutingAssembly().GetManifestResourceStream("Linguistics.LemmaListFrench.txt"));
			if (scrText.Settings.LanguageID.Code == "grc")
				return Load(Assembly.GetExecutingAssembly().GetManifestResourceStream("Linguistics.LemmaListGreek.txt"));
			if (scrText.Settings.LanguageID.Code == "hbo")
				return Load(Assembly.GetExecutingAssembly().GetManifestResourceStream("Linguistics.LemmaListHebrew.txt"));

			return null;
		}

		private static LemmaList Load(ScrText scrText)
		{
			if (!scrText.FileManager.Exists(fileName))
				return null;

			// The reader is disposed when the list is built, because the constructor reads every
			// line eagerly.
			using (TextReader tr = scrText.FileManager.OpenFileForRead(fileName, null))
			{
				return new LemmaList(tr);
			}
		}

		private static LemmaList Load(Stream stream)
		{
			// Resource files are read as UTF-8; a missing resource name gives a null stream, which
			// StreamReader rejects.
			using (StreamReader tr = new StreamReader(stream, Encoding.UTF8))
			{
				return new LemmaList(tr);
			}
		}
		#endregion
	}
}
