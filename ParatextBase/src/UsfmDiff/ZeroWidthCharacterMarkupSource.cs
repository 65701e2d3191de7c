/*
 * An annotation source that, while Enabled, scans a verse's USFM for five zero-width and
 * direction-mark characters and yields one annotation per occurrence. Its CSS puts the bracketed
 * label, such as "[Zwsp]", before each annotated character inside diff additions and removals. The
 * label table is built by a localization updater registered in the static constructor. The min and
 * max characters are read from that table right after registration, so the table must already be
 * filled by then.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Paratext.InternalShared.ScriptureEditor;
using Paratext.Data;
using Paratext.Data.Themes;
using SIL.Scripture;
using NetLoc;

namespace Paratext.Base.UsfmDiff
{
	public class ZeroWidthCharacterMarkupSource : AnnotationSource, IDisposable
	{
		/// <summary>
		/// Read each time GetAnnotations is enumerated, so a change applies to the next
		/// enumeration.
		/// </summary>
		public bool Enabled;

		public static Tuple<char, string, string>[] ZeroWidthCharactersLabels;

		private static readonly char zeroWidthMinChar;
		private static readonly char zeroWidthMaxChar;

		static ZeroWidthCharacterMarkupSource()
		{
			Localizer.Default.RegisterAndUpdateLocUpdater(new SimpleLocUpdater(loc => {
				ZeroWidthCharactersLabels = new[]
						{
						Tuple.Create('\u200b', "Zwsp", Localizer.Str("ZERO WIDTH SPACE (U+200B)")),
						Tuple.Create('\u200c', "Zwnj", Localizer.Str("ZERO WIDTH NON-JOINER (U+200C)")),
						Tuple.Create('\u200d', "Zwj", Localizer.Str("ZERO WIDTH JOINER (U+200D)")),
						Tuple.Create('\u200e', "Ltr", Localizer.Str("LEFT-TO-RIGHT MARK (U+200E)")),
						Tuple.Create('\u200f', "Rtl", Localizer.Str("RIGHT-TO-LEFT MARK (U+200F)"))
					};
			}));
			// The five characters run from U+200B to U+200F without a gap, so the range test in
			// IsInvisibleChar matches exactly this set.
			zeroWidthMinChar = ZeroWidthCharactersLabels.Min(x => x.Item1);
			zeroWidthMaxChar = ZeroWidthCharactersLabels.Max(x => x.Item1);
		}

		public ZeroWidthCharacterMarkupSource(bool enabled)
		{
			Enabled = enabled;
		}

		public void AssignVerses(ScrText scrText, List<VerseRef> verses, object usfmSource)
		{				
		}

		public IEnumerable<Annotation> GetAnnotations(ScrText scrText, VerseRef verseRef, string usfm)
		{
			if (!Enabled) yield break;
			for (int i = 0; i < usfm.Length; i++)
			{
				char c = usfm[i];
				if (IsInvisibleChar(c))
				{
					var charInfo = ZeroWidthCharactersLabels.FirstOrDefault(x => x.Item1 == c);
					if (charInfo != null)
						yield return new ZeroWidthCharacterMarkupAnnotation(verseRef, i, c, charInfo.Item2, charInfo.Item3);
				}
			}
		}

		/// <summary>
		/// char comparison is unsigned, so one pair of bounds covers the whole range.
		/// </summary>
		public static bool IsInvisibleChar(char c)
		{
			// c is unsigned
			return c >= zeroWidthMinChar && c <= zeroWidthMaxChar;
		}

		/// <summary>
		/// Returns null, not an empty sequence; only the overload that takes USFM produces
		/// annotations.
		/// </summary>
		public IEnumerable<Annotation> GetAnnotations(ScrText scrText, VerseRef verseRef)
		{
			return null;
		}

		/// <summary>
		/// Subscriptions are discarded, so this source never signals changes.
		/// </summary>
		public event EventHandler<AnnotationsChangedEventArgs> AnnotationsChanged
		{
			add { }
			remove { }
		}

		public string GetCss(double zoom)
		{
			var sb = new StringBuilder();
			foreach (var item in ZeroWidthCharactersLabels)
			{
				// Doubled braces are literal braces for string.Format, and {0} is the label used
				// both in the class name and in the inserted text. Only annotations inside
				// .diffremove or .diffadd get the label.
				var css = string.Format(".diffremove .annot_zwmarkup_{0}:before, .diffadd .annot_zwmarkup_{0}:before {{ content: \"[{0}]\"; color: (color:text_dimmed); font-variant: small-caps;}}", item.Item2);
				sb.Append(Theme.Current.ReplaceTokens(css, true));
			}
			return sb.ToString();
		}

		public bool MaintainSelectionsOnWordBoundaries()
		{
			return false;
		}

		public void Dispose() { }
	}
}
