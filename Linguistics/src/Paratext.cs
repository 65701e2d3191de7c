/*
 * Builds a word-segmented corpus from a Paratext project and caches it as a binary file under a
 * cache directory. CreateCorpus reuses the cache only when no book file, Settings.xml or LDML file
 * is newer than it and LoadCorpus succeeds; otherwise it parses every canonical book, seals the
 * corpus and calls SaveCorpus. SaveCorpus and LoadCorpus share one record layout guarded by
 * corpusFileVersion, so a change to one must be mirrored in the other.
 */
using System;
using System.IO;
using System.Diagnostics;
using SIL.IO;
using PtxUtils;
using NetLoc;
using Paratext.Data;
using SIL.Scripture;
using PtxUtils.Progress;

namespace Linguistics
{
	public static class Paratext
	{
		/// <summary>
		/// Written first in the cache file; LoadCorpus rejects any file whose stored value differs,
		/// so changing the layout requires changing this value to force a rebuild.
		/// </summary>
		private const string corpusFileVersion = "1.96";

		/// <summary>
		///  Creates the corpus.
		/// </summary>
		/// <param name="textName">The text name.</param>
		/// <returns></returns>
		public static Corpus CreateCorpus(string textName)
		{
			ScrText scrText = ScrTextCollection.Get(textName);
			return CreateCorpus(scrText, ScrTextCollection.GlossingDirectory);
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Creates the corpus.
		/// </summary>
		/// <returns></returns>
		/// ------------------------------------------------------------------------------------
		public static Corpus CreateCorpus(ScrText scrText, string corpusCacheBasePath)
		{
			// open file containing corpus
			string path = Path.Combine(corpusCacheBasePath, scrText.Name + ".dat");

			// try to load an existing corpus from cache
			if (File.Exists(path))
			{
				// Any project file modified after the cache was written invalidates it;
				// non-canonical books and books whose file is absent are not checked.
				DateTime cacheTime = File.GetLastWriteTime(path);
				bool changed = false;
				foreach (int book in scrText.Settings.BooksPresentSet.SelectedBookNumbers)
				{
					if (!Canon.IsCanonical(book))
						continue;
					string bookFileName = scrText.Settings.BookFileName(book);
					if (!scrText.FileManager.Exists(bookFileName))
						continue;
					if (scrText.FileManager.GetLastWriteTime(bookFileName) > cacheTime)
					{
						changed = true;
						break;
					}
				}
				if (scrText.FileManager.GetLastWriteTime("Settings.xml") > cacheTime)
					changed = true;
				if (scrText.FileManager.GetLastWriteTime(scrText.Settings.LdmlFileName) > cacheTime)
					changed = true;
				if (!changed)
				{
					// A null result (version mismatch, truncated or unreadable file) falls through
					// to a full rebuild.
					Corpus loadedCorpus = LoadCorpus(path);
					if (loadedCorpus != null)
						return loadedCorpus;
				}
			}

			// Create a new corpus from the Paratext text
			VerseParser parser = new VerseParser(scrText);
			Corpus corpus = new Corpus(scrText.Name, scrText.Settings.FullName, scrText.DisplayLanguageName,
				scrText.Language.FontName, scrText.Language.FontSize, DateTime.Now);
			using (IProgressSession progSession = Progress.Mgr.StartTask(0, scrText.Settings.BooksPresentSet.Count,
				Localizer.Str("Loading text...")))
			{
				foreach (int book in scrText.Settings.BooksPresentSet.SelectedBookNumbers)
				{
					if (!Canon.IsCanonical(book))
						continue;
					foreach (VerseText vtext in scrText.Parser.VerseText(book, 0, true))
					{
						// Skips entries whose chapter is negative or whose verse is zero or less,
						// so only numbered verses enter the corpus.
						if (vtext.VerseRef.ChapterNum < 0 || vtext.VerseRef.VerseNum <= 0)
						{
							continue;
						}
						StringRange[] ranges = parser.ParseWords(vtext.Text);
						// A verse bridge such as 3-4 yields one entry per verse, each sharing the
						// same text and word ranges; every reference is converted to English
						// versification so all verse keys use the same scheme.
						foreach (VerseRef vref in vtext.VerseRef.AllVerses())
						{
							if (vref.Versification != ScrVers.English)
								vref.ChangeVersification(ScrVers.English);
							vref.Simplify();
							corpus.AddVerse(vref.ToString(), vtext.Text, ranges);
						}
					}
					progSession.Incr(1);
				}
			}
			// Sealed before saving; LoadCorpus seals the reloaded copy the same way.
			corpus.Seal();
			SaveCorpus(corpus, path);
			return corpus;
		}


		private static void SaveCorpus(Corpus corp, string path)
		{
			BinaryWriter w = null;
			string dir = Path.GetDirectoryName(path);
			if (!Directory.Exists(dir))
				Directory.CreateDirectory(dir);
			try
			{
			// serialize to the path + ".new" and then move over old version when successfully written to disk
				w = new BinaryWriter(new FlushingStream(path + ".new"));
				w.Write(corpusFileVersion);
				w.Write(corp.Id);
				w.Write(corp.Name);
				w.Write(corp.LocalizedLanguage);
				w.Write(corp.FontName);
				w.Write(corp.FontSize);
				w.Write(corp.LastModified.Ticks);
				w.Write(corp.Verses.Count);
				using (IProgressSession progSession = Progress.Mgr.StartTask(0, corp.Verses.Count,
					Localizer.Str("Caching text...")))
				{
					foreach (Verse verse in corp.Verses)
					{
						progSession.Incr(1);
						w.Write((string)verse.VerseRef);
						w.Write(verse.Text);
						w.Write((short)verse.WordRanges.Length);
						foreach (StringRange sr in verse.WordRanges)
						{
							w.Write(sr.Index);
							w.Write(sr.Length);
						}
					}
				}
				w.Close();
				w = null;
				// w is closed and cleared first so the finally block does not close it again; the
				// old cache is replaced only after the new file is fully written, leaving it
				// intact if writing fails.
				if (File.Exists(path))
					RobustFile.Delete(path);
				RobustFile.Move(path + ".new", path);
			}
			catch (IOException e)
			{
				// IO failures are logged and rethrown, so CreateCorpus propagates them even though
				// the corpus was built.
				Trace.TraceError("Failed to serialize. Reason: " + e.Message);
				throw;
			}
			finally
			{
				if (w != null)
					w.Close();
			}
		}

		private static Corpus LoadCorpus(string path)
		{
			if (!File.Exists(path))
				return null;

			FileStream fs = new FileStream(path, FileMode.Open, FileAccess.Read);
			try
			{
				BinaryReader r = new BinaryReader(fs);
				// Fields are read in exactly the order SaveCorpus writes them.
				string version = r.ReadString();
				if (!version.Equals(corpusFileVersion))
					return null;
				string name = r.ReadString();
				string fullName = r.ReadString();
				string localLang = r.ReadString();
				string fontName = r.ReadString();
				float fontSize = r.ReadSingle();
				DateTime lastModified = new DateTime(r.ReadInt64());
				Corpus corp = new Corpus(name, fullName, localLang, fontName, fontSize, lastModified);
				int count = r.ReadInt32();
				using (IProgressSession progSession = Progress.Mgr.StartTask(0, count,
					Localizer.Str("Loading cached text...")))
				{
					for (int i = 0; i < count; i++)
					{
						progSession.Incr(1);
						string verseId = r.ReadString();
						string text = r.ReadString();
						int wordCnt = r.ReadUInt16();
						StringRange[] wordRanges = new StringRange[wordCnt];
						for (int j = 0; j < wordCnt; j++)
						{
							wordRanges[j].Index = r.ReadInt32();
							wordRanges[j].Length = r.ReadInt32();
						}
						corp.AddVerse(verseId, text, wordRanges);
					}
				}
				corp.Seal();
				return corp;
			}
			catch (EndOfStreamException e)
			{
				// End-of-stream, IO and format errors all return null so the caller rebuilds
				// instead of failing.
				Trace.TraceWarning("Failed to deserialize. Reason: " + e.Message);
				return null;
			}
			catch (IOException e)
			{
				Trace.TraceWarning("Failed to deserialize. Reason: " + e.Message);
				return null;
			}
			catch (FormatException e)
			{
				Trace.TraceWarning("Failed to deserialize. Reason: " + e.Message);
				return null;
			}
			finally
			{
				// The stream is closed on every path, including the early return on a version
				// mismatch.
				fs.Close();
			}
		}
	}
}
