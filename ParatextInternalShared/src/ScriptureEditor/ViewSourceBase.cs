// Stand-in for the host program's view engine: built-in views, no view files read.
using System.Collections.Generic;
using System.Linq;

namespace Paratext.InternalShared.ScriptureEditor
{
	/// <summary>
	/// Supplies the views of Scripture by name. Stand-in for the host's view engine: the views are built in
	/// (Standard, Preview and Unformatted, with plain CSS), their transforms are those of
	/// <see cref="ViewUsfmXhtmlConverter"/>; no view files are read.
	/// </summary>
	public abstract class ViewSourceBase
	{
		private const string formattedCss =
			"p { margin: 0 0 0.3em 0; }\r\n" +
			".usfm_c { font-size: 2em; font-weight: bold; }\r\n" +
			".usfm_v { vertical-align: super; font-size: smaller; }\r\n" +
			".usfm_s, .usfm_s1, .usfm_s2, .usfm_ms { font-weight: bold; text-align: center; }\r\n" +
			".usfm_id, .usfm_h, .usfm_toc1, .usfm_toc2, .usfm_toc3 { color: gray; }\r\n" +
			".usfm_f, .usfm_fe, .usfm_x { font-size: smaller; color: blue; }\r\n";

		private readonly List<ScriptureView> views;

		/// <param name="includeCustomViews">whether the user's own views are offered (this stand-in has none)</param>
		/// <param name="resourcePrefixes">where the views' files are looked for</param>
		/// <param name="hiddenViews">names of built-in views that are not offered</param>
		/// <param name="extraViews">views offered beside the built-in ones</param>
		protected ViewSourceBase(bool includeCustomViews, List<string> resourcePrefixes, List<string> hiddenViews, IEnumerable<ScriptureView> extraViews)
		{
			ResourcePrefixes = resourcePrefixes;
			var editableSettings = new ScriptureViewSettings { AllowsInsertNotes = true, AllowsInsertVerseNumbers = true, AllowsUsfmInsert = true };
			views = new[]
				{
					new ScriptureView("Standard", "Standard", "Standard", formattedCss, editableSettings),
					new ScriptureView("Preview", "Preview", null, formattedCss, new ScriptureViewSettings()),
					new ScriptureView("Unformatted", "Unformatted", "Unformatted", "div { font-family: monospace; }", editableSettings),
				}
				.Where(v => !hiddenViews.Contains(v.Name)).Concat(extraViews).ToList();
		}

		public IEnumerable<string> ResourcePrefixes { get; }

		/// <summary>The view given when no view of the asked name exists.</summary>
		protected abstract string DefaultViewName { get; }

		public IEnumerable<ScriptureView> Views => views;

		public ScriptureView GetViewByName(string name)
		{
			return views.FirstOrDefault(v => v.Name == name) ?? views.FirstOrDefault(v => v.Name == DefaultViewName) ?? views[0];
		}
	}

	/// <summary>The views of the Scripture editor.</summary>
	public sealed class ScriptureViewSource : ViewSourceBase
	{
		public static ScriptureViewSource Instance { get; } = new ScriptureViewSource();

		private ScriptureViewSource()
			: base(true, new List<string> { "Paratext.InternalShared.ScriptureEditor." }, new List<string>(), new ScriptureView[0])
		{
		}

		protected override string DefaultViewName => "Standard";
	}
}
