/*
 * Builds the scripture views used to show a diff and the CSS that marks added and removed text.
 * GetViewByName takes a base view ("Standard" for two panes, "Preview" for one) and returns a new
 * view whose CSS is the base CSS followed by rules for the ".diffadd" and ".diffremove" classes.
 * Theme color tokens in that combined CSS are resolved there, and the view gets an XML resolver
 * bound to this source. The static helpers only build CSS text for a DiffChangeStyle and leave
 * "(color:...)" tokens unresolved, so any other caller must run Theme.Current.ReplaceTokens on the
 * result.
 */
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Paratext.Base.SharedSettings;
using Paratext.Data;
using Paratext.Data.Themes;
using Paratext.InternalShared.ScriptureEditor;
using SIL.IO;
using SIL.Scripture;

namespace Paratext.Base.UsfmDiff
{
	public sealed class DiffViewSource : ViewSourceBase
	{
		public DiffViewSource() :
		base(false, new List<string> { "Paratext.InternalShared.UsfmDiff." }, new List<string>(), new ScriptureView[] { })
		{
		}

		protected override string DefaultViewName { get { return "Preview"; } }

		/// <summary>
		/// Returns a new ScriptureView built from the base view's parts, so the base view's own Css
		/// is left as it was.
		/// </summary>
		public ScriptureView GetViewByName(bool twoPane, DiffChangeStyle changeStyle)
		{
			// In the diff viewer, there is no such thing as show notes, so we have to use the 
			// site-specific generate xslt, not the generic one for Scripture Editor. PG-990.
			var origView = GetViewByName(twoPane ? "Standard" : "Preview");
			// The diff rules come after the view's CSS, so where a selector has the same
			// specificity they win over the base styling.
			var css = Theme.Current.ReplaceTokens(origView.Css + GetCssForDiff(changeStyle, ".diffadd", ".diffremove"), true);
			var newView = new ScriptureView(origView.Name, origView.XsltForward, origView.XsltReverse, css, origView.Settings);
			newView.XmlResolver = new ScriptureViewXmlResolver(this);
			return newView;
		}

		/// <summary>
		/// The selectors are joined into one rule, e.g. ".a" and ".b" give ".a, .b { ... }". Both
		/// underline styles give the same rule for additions and differ only for removals.
		/// </summary>
		public static string GetCSSForDiffAdd(DiffChangeStyle changeStyle, IEnumerable<string> cssAddSelectors)
		{
			switch (changeStyle)
			{
				case DiffChangeStyle.UnderlineStrikeThrough:
					return string.Join(", ", cssAddSelectors) + " { color: (color:text_warning); text-decoration: underline; }";
				case DiffChangeStyle.Underlinesuperscript:
					return string.Join(", ", cssAddSelectors) + " { color: (color:text_warning); text-decoration: underline; }";
				case DiffChangeStyle.BlueGray:
					// "Bright" picks the "_hc" color tokens; any other value falls to the plain
					// tokens.
					switch (Settings.Default.HighlightColor)
					{
						case "Bright":
							return string.Join(", ", cssAddSelectors) + " { background: (color:background_text_new_hc); font-weight: bold; text-decoration: none; color: Black; }";
						default:
							return string.Join(", ", cssAddSelectors) + " { background: (color:background_text_new); font-weight: bold; text-decoration: none; color: Black; }";
					}
				default:
					// Colors here are literal CSS names, not theme tokens, so theme replacement
					// leaves them as they are.
					return string.Join(", ", cssAddSelectors) + " { background:lightgreen; font-weight: bold; text-decoration: none; color: Black; }";
			}
		}

		public static string GetCSSForDiffAdd(DiffChangeStyle changeStyle, string cssAddSelector)
		{
			return GetCSSForDiffAdd(changeStyle, new List<string> { cssAddSelector });
		}

		/// <summary>
		/// isSBAHiddenAddition only changes the default branch, where it adds bold to the pink
		/// removal style.
		/// </summary>
		public static string GetCSSForDiffRemove(DiffChangeStyle changeStyle, IEnumerable<string> cssRemoveSelectors, bool isSBAHiddenAddition = false)
		{
			switch (changeStyle)
			{
				case DiffChangeStyle.UnderlineStrikeThrough:
					return string.Join(", ", cssRemoveSelectors) + " { color: (color:text_warning); text-decoration: line-through; }";
				case DiffChangeStyle.Underlinesuperscript:
					// Removed text is shown raised and at two thirds of the size instead of struck
					// through.
					return string.Join(", ", cssRemoveSelectors) + " { color: (color:text_warning); text-decoration: none; vertical-align: text-top; font-size: 0.66em; }";
				case DiffChangeStyle.BlueGray:
					switch (Settings.Default.HighlightColor)
					{
						case "Bright":
							// A second rule, separated by "\r\n", drops the strike-through on
							// hover, e.g. ".diffremove:hover { text-decoration: none; }".
							return string.Join(", ", cssRemoveSelectors) + " { background: (color:background_text_deleted_hc); text-decoration: line-through; color: White; }\r\n" +
								string.Join(", ", cssRemoveSelectors.Select(style => style + ":hover")) + " { text-decoration: none; }";
						default:
							return string.Join(", ", cssRemoveSelectors) + " { background: (color:background_text_deleted); text-decoration: line-through; color: White; }\r\n" +
								string.Join(", ", cssRemoveSelectors.Select(style => style + ":hover")) + " { text-decoration: none; }";
					}
				default:
					return string.Join(", ", cssRemoveSelectors) + " { background:pink;" +
						(isSBAHiddenAddition ? " font-weight: bold;" : "") +
						" text-decoration: none; color: Black; }";
			}
		}

		public static string GetCSSForDiffRemove(DiffChangeStyle changeStyle, string cssRemoveSelector, bool isSBAHiddenAddition = false)
		{
			return GetCSSForDiffRemove(changeStyle, new List<string> { cssRemoveSelector }, isSBAHiddenAddition);
		}

		/// <summary>
		/// The addition rules come first and the removal rules second; isSBAHiddenAddition keeps
		/// its default of false here.
		/// </summary>
		public static string GetCssForDiff(DiffChangeStyle changeStyle, IEnumerable<string> cssAddSelectors, IEnumerable<string> cssRemoveSelectors)
		{
			return GetCSSForDiffAdd(changeStyle, cssAddSelectors) + "\r\n" +
				GetCSSForDiffRemove(changeStyle, cssRemoveSelectors);
		}

		public static string GetCssForDiff(DiffChangeStyle changeStyle, string cssAddSelector, string cssRemoveSelector)
		{
			return GetCssForDiff(changeStyle, new List<string> { cssAddSelector }, new List<string> { cssRemoveSelector });
		}
	}
}
