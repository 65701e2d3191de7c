// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace InDesign
{
	/// <summary>
	/// The application's find settings. Setting one to nothing (idNothingEnum.idNothing) clears it:
	/// the next read gives fresh settings.
	/// </summary>
	public partial class Application
	{
		public dynamic FindTextPreferences { get => Get<FindTextPreference>(); set => Clear(nameof(FindTextPreferences)); }
		public dynamic FindGrepPreferences { get => Get<FindGrepPreference>(); set => Clear(nameof(FindGrepPreferences)); }
		public dynamic FindChangeTextOptions { get => Get<FindChangeTextOption>(); set => Clear(nameof(FindChangeTextOptions)); }
		public dynamic FindChangeObjectOptions { get => Get<FindChangeObjectOption>(); set => Clear(nameof(FindChangeObjectOptions)); }
	}

	public abstract partial class TextRange
	{
		/// <summary>The text in this text that the find-text settings find, in order.</summary>
		public Objects FindText(object ReverseOrder = null) => Finder.Find(new[] { this }, Application, false, ReverseOrder);

		/// <summary>The text in this text that the find-GREP settings find, in order.</summary>
		public Objects FindGrep(object ReverseOrder = null) => Finder.Find(new[] { this }, Application, true, ReverseOrder);
	}

	public partial class Document
	{
		public Objects FindText(object ReverseOrder = null) => Finder.Find(Stories.Items, Application, false, ReverseOrder);
		public Objects FindGrep(object ReverseOrder = null) => Finder.Find(Stories.Items, Application, true, ReverseOrder);
	}

	public partial class PageItem
	{
		/// <summary>A frame's text, or the text of the frames within the item.</summary>
		private IEnumerable<TextRange> TextsWithin =>
			(this is TextFrame f ? new[] { f } : PageItemTree.All(this).OfType<TextFrame>()).Select(frame => frame.Shown);

		public Objects FindText(object ReverseOrder = null) => Finder.Find(TextsWithin, Application, false, ReverseOrder);
		public Objects FindGrep(object ReverseOrder = null) => Finder.Find(TextsWithin, Application, true, ReverseOrder);
	}

	/// <summary>
	/// Finding text: each stretch that matches what is asked for (a plain text, or a regular
	/// expression for GREP; any text when nothing is asked for) and whose characters all have the
	/// asked character and paragraph styles. With no text asked for, each run of such characters is
	/// one find.
	/// </summary>
	internal static class Finder
	{
		internal static Objects Find(IEnumerable<TextRange> scopes, Application app, bool grep, object reverseOrder)
		{
			var preferences = grep
				? (ModelObject)app.Get<FindGrepPreference>(nameof(Application.FindGrepPreferences))
				: app.Get<FindTextPreference>(nameof(Application.FindTextPreferences));
			var options = app.Get<FindChangeTextOption>(nameof(Application.FindChangeTextOptions));
			preferences.TryGetValue(nameof(FindTextPreference.AppliedCharacterStyle), out var characterStyle);
			preferences.TryGetValue(nameof(FindTextPreference.AppliedParagraphStyle), out var paragraphStyle);
			preferences.TryGetValue(nameof(FindTextPreference.FindWhat), out var what);
			var pattern = what as string ?? "";
			if (!grep)
			{
				pattern = Regex.Escape(pattern);
				if (options.WholeWord && pattern != "")
					pattern = @"\b" + pattern + @"\b";
			}
			var regex = new Regex(pattern, options.CaseSensitive || grep ? RegexOptions.None : RegexOptions.IgnoreCase);

			var found = new List<object>();
			foreach (var scope in scopes.Where(s => s != null))
			{
				var story = scope.OwnerStory;
				bool Fits(int i) => Matches(story, i, nameof(FindTextPreference.AppliedCharacterStyle), characterStyle)
					&& Matches(story, i, nameof(FindTextPreference.AppliedParagraphStyle), paragraphStyle);
				var text = story.Text.Substring(scope.TextStart, scope.TextLength);
				if (pattern == "")
				{
					for (int i = scope.TextStart; i < scope.TextEnd; i++)
					{
						int start = i;
						while (i < scope.TextEnd && Fits(i))
							i++;
						if (i > start)
							found.Add(TextRange.Make<Text>(story, start, i - start));
					}
				}
				else
				{
					foreach (Match m in regex.Matches(text))
					{
						int start = scope.TextStart + m.Index;
						if (m.Length > 0 && Enumerable.Range(start, m.Length).All(Fits))
							found.Add(TextRange.Make<Text>(story, start, m.Length));
					}
				}
			}
			if (reverseOrder is bool reverse && reverse)
				found.Reverse();
			return Objects.Of(found.ToArray());
		}

		/// <summary>A character has the asked style (a style or a style's name) when one is asked for; [No Paragraph Style] asks for none.</summary>
		private static bool Matches(Story story, int at, string name, object wanted)
		{
			var wantedName = wanted as string ?? (wanted as CharacterStyle)?.Name ?? (wanted as ParagraphStyle)?.Name;
			if (wanted == null || wanted is idNothingEnum || wantedName == "[No Paragraph Style]")
				return true;
			story.TryGetFormat(at, 1, name, out var style);
			var styleName = (style as CharacterStyle)?.Name ?? (style as ParagraphStyle)?.Name;
			return style == wanted || styleName == wantedName
				|| styleName == null && wantedName == "[None]";
		}
	}
}
