using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using SIL.Scripture;

namespace Paratext.Base.ProjectComments
{
	/// <summary>Turns the Scripture references in the text of a note into links that go to them ("goto:REF|thread").</summary>
	public static class ScriptureLinksHelper
	{
		private static readonly Regex referenceRegex = new Regex(@"\b([1-4]?[A-Z][A-Z0-9]{1,2}) (\d+)[:.](\d+)(?:-(\d+))?\b", RegexOptions.Compiled);
		private static HashSet<string> bookIds = new HashSet<string>();

		/// <summary>Takes the books of the projects as those whose references become links.</summary>
		public static void Initialize(IEnumerable<ScrText> scrTexts)
		{
			bookIds = new HashSet<string>(scrTexts.Where(s => s != null)
				.SelectMany(s => s.Settings.BooksPresentSet.SelectedBookNumbers).Select(Canon.BookNumberToId));
		}

		public static string CreateScriptureLinks(ScrText scrText, string defaultVerseRef, string threadId, string text)
		{
			if (string.IsNullOrEmpty(text))
				return text;
			return referenceRegex.Replace(text, m =>
			{
				string book = m.Groups[1].Value.ToUpperInvariant();
				if (bookIds.Count > 0 && !bookIds.Contains(book) || Canon.BookIdToNumber(book) == 0)
					return m.Value;
				string reference = book + " " + m.Groups[2].Value + ":" + m.Groups[3].Value;
				return "<a href='goto:" + reference + "|" + threadId + "'>" + m.Value + "</a>";
			});
		}
	}

	/// <summary>The style sheets of the lists of notes (CommentList.css of the library, and a project's own files).</summary>
	public static class CommentListFormFiles
	{
		private static string commentListCss;

		public static string GetCssForCommentList()
		{
			if (commentListCss == null)
			{
				using (var stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(typeof(CommentListFormFiles), "CommentList.css"))
				using (var reader = new StreamReader(stream))
					commentListCss = reader.ReadToEnd();
			}
			return commentListCss;
		}

		/// <summary>The text of a file of the project (""  when it has none), such as the style sheet of anthropology notes.</summary>
		public static string ReadAllTextForAnthroNotesFile(ScrText scrText, string fileName)
		{
			string path = Path.Combine(scrText.Directory, fileName);
			return File.Exists(path) ? File.ReadAllText(path) : "";
		}
	}

	/// <summary>Asks for the text of a verse a note is to be moved to: the user selects it in the verse.</summary>
	public class ReattachNoteForm : ParatextForm
	{
		private readonly VerseRef verseRef;
		private readonly TextBox verseText = new TextBox { Dock = DockStyle.Fill, Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Vertical };

		public ReattachNoteForm(ScrText scrText, VerseRef verseRef)
		{
			this.verseRef = verseRef;
			Text = Localizer.Str("Reattach Note");
			ClientSize = new Size(420, 200);
			StartPosition = FormStartPosition.CenterParent;
			ShowInTaskbar = false;
			verseText.Text = scrText.Parser.GetVerseUsfmText(verseRef, true, false) ?? "";
			verseText.Font = new Font(scrText.Language.FontName ?? Font.Name, Math.Max(8, (float)scrText.Language.FontSize));
			verseText.RightToLeft = scrText.RightToLeft ? RightToLeft.Yes : RightToLeft.No;
			Controls.Add(verseText);
			Controls.Add(new Label { Dock = DockStyle.Top, AutoSize = true, Text = Localizer.Str("Select the text the note is to be attached to:") });
			AddOkCancelButtons();
		}

		/// <summary>The text selected in the verse, with its context.</summary>
		public ScriptureSelection Selection
		{
			get
			{
				string text = verseText.Text;
				int start = verseText.SelectionStart, length = verseText.SelectionLength;
				return new ScriptureSelection(verseRef, text.Substring(start, length), start,
					text.Substring(Math.Max(0, start - ScriptureSelection.ContextLength), Math.Min(start, ScriptureSelection.ContextLength)),
					text.Substring(start + length, Math.Min(text.Length - start - length, ScriptureSelection.ContextLength)));
			}
		}
	}
}
