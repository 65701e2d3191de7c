// Replacement of outside code: sources of USFM text by reference, written from the callers in this repo
// (005 StudyBibleMergedUsfmProvider, UsfmDiff/ScrDiffIGetText, StudyBibleExceptionReporter).
using System;
using System.Collections.Generic;
using Paratext.Data.StudyBible;
using SIL.Scripture;

namespace Paratext.Data
{
	/// <summary>The text of a source changed.</summary>
	public class TextChangedEventArgs : EventArgs
	{
	}

	/// <summary>A source of USFM text: a book or one chapter of it.</summary>
	public interface IGetText
	{
		string GetText(VerseRef vref, bool singleChapter, bool doMapIn);
		event EventHandler<TextChangedEventArgs> TextChanged;
	}

	/// <summary>The text of another source in standard USFM form (see UsfmToken.NormalizeUsfm), by a project's stylesheet.</summary>
	public class NormalizingGetText : IGetText
	{
		private readonly IGetText source;
		private readonly ScrText scrText;
		private readonly bool preserveWhitespace;

		public NormalizingGetText(IGetText source, ScrText scrText, bool preserveWhitespace)
		{
			this.source = source;
			this.scrText = scrText;
			this.preserveWhitespace = preserveWhitespace;
		}

		/// <summary>A reference without a versification is taken in the project's.</summary>
		public virtual string GetText(VerseRef vref, bool singleChapter, bool doMapIn)
		{
			if (!vref.IsDefault && vref.Versification == null)
				vref.Versification = scrText.Settings.Versification;
			return UsfmToken.NormalizeUsfm(scrText.ScrStylesheet(vref.BookNum), source.GetText(vref, singleChapter, doMapIn),
				scrText.RightToLeft, scrText, preserveWhitespace);
		}

		public event EventHandler<TextChangedEventArgs> TextChanged
		{
			add => source.TextChanged += value;
			remove => source.TextChanged -= value;
		}
	}
}

namespace Paratext.Data.StudyBible
{
	/// <summary>The tokens of one verse, where an addition was to be attached.</summary>
	public class VerseTokens
	{
		public VerseTokens(VerseRef verseRef, List<UsfmToken> tokens)
		{
			VerseRef = verseRef;
			Tokens = tokens;
		}

		public VerseRef VerseRef { get; }
		public List<UsfmToken> Tokens { get; }
	}

	/// <summary>Reports an addition that could not be attached to the text (the program shows it to the user).</summary>
	public interface IStudyBibleExceptionReporter
	{
		void ReportStudyBibleException(ScrText scrText, bool singleChapter, VerseRef verseRef, List<UsfmModify> usfmModifys,
			UsfmModify modify, string errorString, VerseTokens verseTokens);
	}
}
