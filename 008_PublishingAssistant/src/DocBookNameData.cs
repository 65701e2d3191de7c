namespace PublishingAssistant
{
	using System;
	using System.Collections.Generic;
	using System.Linq;
	using System.Text.RegularExpressions;
	using JetBrains.Annotations;
	using NetLoc;
	using Paratext.Data;
	using PtxUtils;

	public class DocBookNameData
	{
		private Dictionary<string, DocBookNameInfo> bookNameInfos = new Dictionary<string, DocBookNameInfo>();
		private bool parsingError;

		public int Count
		{
			get { return bookNameInfos?.Count ?? 0; }
		}

		private DocBookNameInfo FirstBookNameInfo()
		{
			if (bookNameInfos.Count <= 0)
				return null;
			return bookNameInfos.First().Value;
		}

		/// <summary>
		/// Gets the book name info.
		/// </summary>
		/// <returns>The book name information.</returns>
		/// <param name="code">Code.</param>
		public DocBookNameInfo BookNameInfo(string code, Job job)
		{
			if (parsingError)
			{
				throw new InvalidPADataException("The book name information could not be parsed. Did you edit the metadata incorrectly?",
					Localizer.Str("The book name information could not be parsed. Did you edit the metadata incorrectly?"));
			}

			if (bookNameInfos.ContainsKey(code))
			{
				return bookNameInfos[code];
			}
			// Second try matches the header text, treating no-break spaces (char 160) as ordinary
			// spaces on both sides.
			foreach (var info1 in bookNameInfos.Values.Where(info1 => info1.DefaultHeader.Replace(Convert.ToChar(160), ' ') == code.Replace(Convert.ToChar(160), ' ')))
			{
				return info1;
			}

			if (job != null)
			{
				// Last try compares against the header after the "FinalChanges" table mapping for
				// this job, so a header already changed in the layout still resolves.
				foreach (var info1 in bookNameInfos.Values.Where(info1 =>
					ChangesTables.MapText(info1.DefaultHeader, "FinalChanges", job, "BookNameInfo").Replace(Convert.ToChar(160), ' ') ==
						code.Replace(Convert.ToChar(160), ' ')))
				{
					return info1;
				}
			}

			var eMsg = $"It was not possible to figure out the book name information for the \"{code}\" book. Did you edit the metadata incorrectly?";
			var locMsg = string.Format(Localizer.Str(
				"It was not possible to figure out the book name information for the \"{0}\" book. Did you edit the metadata incorrectly?"),
				code);
			throw new InvalidPADataException(eMsg, locMsg);
		}

		public void SetBookNameInfo(string code, DocBookNameInfo value)
		{
			bookNameInfos[code] = value;
		}

		public string DefaultHeader
		{
			get
			{
				if (bookNameInfos.Count <= 0)
					return null;
				return FirstBookNameInfo().DefaultHeader;
			}
		}

		public IEnumerable<DocBookNameInfo> ValueEnumerator => bookNameInfos.Values;

		/// <summary>
		/// Unpacks the BookNames from document metadata
		/// </summary>
		/// <param name="docBookNamesMetaData">encoded string</param>
		public void UnpackDocBookNamesMetaData(string docBookNamesMetaData)
		{
			// A malformed string only sets the flag; parsing below still runs, and BookNameInfo
			// then refuses every lookup until a well-formed string is unpacked.
			parsingError = !CheckFormat(docBookNamesMetaData);

			bookNameInfos = new Dictionary<string, DocBookNameInfo>();
			foreach (Match match in Regex.Matches(docBookNamesMetaData, @"(<.*?>)"))
			{
				var docBookNameInfo = new DocBookNameInfo();
				// Entries that do not split into five fields are dropped silently; a repeated code
				// makes Add throw.
				if (docBookNameInfo.UnpackBookMetaData(match.Value))
					bookNameInfos.Add(docBookNameInfo.Code, docBookNameInfo);
			}
		}

		protected static bool CheckFormat(string docBookNamesMetaData)
		{
			// Each entry must be "<code|a|b|c|d>": a non-empty code then exactly four fields, none
			// containing '|', '<' or '>'. Text between entries is allowed, as the parser skips it.
			// An empty string fails the check.
			return Regex.IsMatch(docBookNamesMetaData, @"^<[^|<>]+(\|[^|<>]*){4}>([^<>]*<[^|<>]+(\|[^|<>]*){4}>)*$");
		}

		/// <summary>
		/// Packs the DocBookNames into a encoded string for std metadata property storage
		/// </summary>
		/// <returns>The packed string (empty if nothing to pack)</returns>
		public string PackForDocBookNamesMetaData()
		{
			var packedString = "";
			// Output order follows dictionary enumeration; for packed data compared as text, order
			// can differ even when content is equal.
			foreach (var code in bookNameInfos.Keys)
			{
				packedString += bookNameInfos[code].PackForBookMetaData();
			}

			return packedString;
		}
	}


	public class DocBookNameInfo
	{
		public string Code = "";
		public string Abbreviation = "";
		public string ShortName = "";
		public string LongName = "";
		public string DefaultHeader = "";

		public DocBookNameInfo()
		{
		}

		public DocBookNameInfo(string code)
		{
			Code = code;
		}

		public DocBookNameInfo(BookNameInfo bnInfo)
		{
			Code = bnInfo.BookCode;
			LongName = bnInfo.LongName;
			ShortName = bnInfo.ShortName;
			Abbreviation = bnInfo.Abbreviation;
		}

		/// <summary>
		/// Unpacks the Book MetaData into self
		/// </summary>
		/// <param name="bookMetaData">encoded string </param>
		/// <returns>indicates whether values were successfully unpacked</returns>
		public bool UnpackBookMetaData(string bookMetaData)
		{
			if (bookMetaData.StartsWith("<", StringComparison.Ordinal) && bookMetaData.EndsWith(">", StringComparison.Ordinal))
			{
				string[] entries = bookMetaData.Split('|');
				if (entries.Length == 5)
				{
					// The first field still carries the opening '<'.
					Code = StringUtils.UnescapeHtml(entries[0].Substring(1), false, false);
					Abbreviation = StringUtils.UnescapeHtml(entries[1], false, false);
					ShortName = StringUtils.UnescapeHtml(entries[2], false, false);
					LongName = StringUtils.UnescapeHtml(entries[3], false, false);
					// The last field still carries the closing '>' from the match, so one
					// character is cut before unescaping.
					DefaultHeader = StringUtils.UnescapeHtml(entries[4].Substring(0, entries[4].Length - 1), false, false); // stripping trailing ">"
					return true;
				}
			}

			return false;
		}

		/// <summary>
		/// Packs the values in the BookName's elements into an encoded string for std metadata property storage
		/// </summary>
		/// <returns>encoded string</returns>
		public string PackForBookMetaData()
		{
			// Fields are HTML-escaped so that packed values stay separable, and the output matches
			// the pattern CheckFormat accepts.
			return string.Format(@"<{0}|{1}|{2}|{3}|{4}>",
				StringUtils.EscapeHtml(Code, false),
				StringUtils.EscapeHtml(Abbreviation, false),
				StringUtils.EscapeHtml(ShortName, false),
				StringUtils.EscapeHtml(LongName, false),
				StringUtils.EscapeHtml(DefaultHeader, false)
			);
		}
	}
}
