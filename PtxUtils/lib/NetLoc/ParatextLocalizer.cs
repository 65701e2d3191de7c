using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace NetLoc
{
	/// <summary>
	/// The program's localizer: reads the language files "&lt;id&gt;.xml" of a localization data
	/// folder, localizes forms and controls (path: the form's class, a dot and the control's
	/// name) and refreshes them and the registered updaters when the language changes. English is
	/// built in: its texts are the defaults the code hands in.
	/// </summary>
	public class ParatextLocalizer : Localizer
	{
		private readonly Dictionary<string, LocLanguage> languages = new Dictionary<string, LocLanguage>();
		private readonly List<LocUpdater> updaters = new List<LocUpdater>();
		private readonly List<WeakReference<Control>> localizedControls = new List<WeakReference<Control>>();
		private static readonly ConditionalWeakTable<object, string> englishTexts = new ConditionalWeakTable<object, string>();
		private string languageId;

		/// <summary>Called with (language id, path, English text) for each text the language lacks.</summary>
		public Action<string, string, string> recordMissingLocalization;

		public ParatextLocalizer(string locDataPath, string languageId, bool isDefault = false)
		{
			LocDataPath = locDataPath;
			this.languageId = string.IsNullOrEmpty(languageId) ? "en" : languageId;
			if (isDefault)
				DefaultInternal = this;
		}

		/// <summary>The program's main localizer (the one made with isDefault).</summary>
		public static ParatextLocalizer DefaultInternal { get; private set; }

		public string LocDataPath { get; }

		public override event EventHandler LanguageChanged;

		public override event EventHandler<ControlLocalizedEventArgs> ControlLocalized;

		public override string LanguageId
		{
			get => languageId;
			set
			{
				value = string.IsNullOrEmpty(value) ? "en" : value;
				if (value == languageId)
					return;
				languageId = value;
				foreach (var control in LiveControls())
					Localize(control, OwnerTypeName(control));
				foreach (var updater in updaters.ToList())
				{
					if (updater.IsAlive)
						updater.Update(this);
					else
						updaters.Remove(updater);
				}
				LanguageChanged?.Invoke(this, EventArgs.Empty);
			}
		}

		public override LocLanguage LocLanguage => GetLanguage(languageId);

		/// <summary>The languages that have a file in the data folder, English first.</summary>
		public IEnumerable<LocLanguage> Languages
		{
			get
			{
				var result = new List<LocLanguage> { GetLanguage("en") };
				if (Directory.Exists(LocDataPath))
				{
					foreach (var file in Directory.GetFiles(LocDataPath, "*.xml").OrderBy(f => f))
					{
						var id = Path.GetFileNameWithoutExtension(file);
						if (id != "en")
						{
							var language = GetLanguage(id);
							if (language != null)
								result.Add(language);
						}
					}
				}
				return result;
			}
		}

		public override string this[LocKey key]
		{
			get
			{
				if (languageId == "en")
					return key.DefaultValue;
				var text = LocLanguage?[key.Path];
				if (text != null)
					return text;
				recordMissingLocalization?.Invoke(languageId, key.Path, key.DefaultValue);
				return key.DefaultValue;
			}
		}

		/// <summary>Forgets the loaded language files, so they are read again when next needed.</summary>
		public void ClearAllLanguages()
		{
			languages.Clear();
		}

		public override void RegisterLocUpdater(LocUpdater locUpdater)
		{
			if (!updaters.Contains(locUpdater))
				updaters.Add(locUpdater);
		}

		public override void RegisterAndUpdateLocUpdater(LocUpdater locUpdater)
		{
			RegisterLocUpdater(locUpdater);
			locUpdater.Update(this);
		}

		public override void UnregisterLocUpdater(LocUpdater locUpdater)
		{
			updaters.Remove(locUpdater);
		}

		/// <summary>
		/// Localizes a form or control, its children and its context menus with the current default localizer, and
		/// again whenever the language changes while it lives.
		/// </summary>
		public static void Ctrl(Control control)
		{
			if (control == null)
				return;
			var localizer = Default as ParatextLocalizer;
			if (localizer == null)
				return;
			localizer.localizedControls.RemoveAll(w => !w.TryGetTarget(out _));
			localizer.localizedControls.Add(new WeakReference<Control>(control));
			localizer.Localize(control, OwnerTypeName(control));
			if (Localizer.RightToLeft && control is Form form)
			{
				form.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
				form.RightToLeftLayout = true;
			}
		}

		/// <summary>The name of a language in its own script, e.g. "français" for "fr".</summary>
		public static string LanguageIdToFullName(string languageId)
		{
			var name = DefaultInternal?.Languages.FirstOrDefault(l => l.Id == languageId)?.Name;
			if (!string.IsNullOrEmpty(name))
				return name;
			try
			{
				return CultureInfo.GetCultureInfo(languageId).NativeName;
			}
			catch (CultureNotFoundException)
			{
				return languageId;
			}
		}

		/// <summary>The user interface font that the current language asks for; null for the default.</summary>
		public static Font LocFont
		{
			get
			{
				var fontName = Default?.LocLanguage?.FontName;
				return string.IsNullOrEmpty(fontName) ? null : new Font(fontName, SystemFonts.DefaultFont.Size);
			}
		}

		private LocLanguage GetLanguage(string id)
		{
			if (languages.TryGetValue(id, out LocLanguage language))
				return language;
			string file = LocDataPath == null ? null : Path.Combine(LocDataPath, id + ".xml");
			if (file != null && File.Exists(file))
			{
				try
				{
					language = LocLanguage.Load(file);
				}
				catch (InvalidOperationException e)
				{
					System.Diagnostics.Trace.TraceError("Cannot read localization file " + file + ": " + e.Message);
				}
			}
			if (language == null && id == "en")
				language = new LocLanguage { Id = "en", Name = "English" };
			if (language != null && string.IsNullOrEmpty(language.Id))
				language.Id = id;
			languages[id] = language;
			return language;
		}

		private IEnumerable<Control> LiveControls()
		{
			foreach (var weak in localizedControls.ToList())
				if (weak.TryGetTarget(out Control control) && !control.IsDisposed)
					yield return control;
		}

		private static string OwnerTypeName(Control control)
		{
			var owner = control.FindForm() ?? control;
			return (control is UserControl ? control : owner).GetType().FullName;
		}

		private void Localize(Control control, string prefix)
		{
			if (!string.IsNullOrEmpty(control.Name) || control is Form || control is UserControl)
				control.Text = LocalizedText(control, prefix + "." + (control is Form || control is UserControl ? "Text" : control.Name), control.Text);
			if (control is ToolStrip strip)
				foreach (ToolStripItem item in strip.Items)
					Localize(item, prefix);
			foreach (Control child in control.Controls)
				Localize(child, child is UserControl ? child.GetType().FullName : prefix);
			// The context menus the form holds (none of its controls; Mono's ContextMenuStrip(IContainer) leaves them out of the designer's components)
			foreach (var menu in control.GetType().GetFields(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance)
				.Where(field => typeof(ContextMenuStrip).IsAssignableFrom(field.FieldType)).Select(field => field.GetValue(control)).OfType<ContextMenuStrip>())
				Localize(menu, prefix);
			ControlLocalized?.Invoke(this, new ControlLocalizedEventArgs(control));
		}

		private void Localize(ToolStripItem item, string prefix)
		{
			if (!string.IsNullOrEmpty(item.Name))
				item.Text = LocalizedText(item, prefix + "." + item.Name, item.Text);
			if (item is ToolStripDropDownItem dropDown)
				foreach (ToolStripItem child in dropDown.DropDownItems)
					Localize(child, prefix);
		}

		private string LocalizedText(object owner, string path, string currentText)
		{
			if (string.IsNullOrEmpty(currentText))
				return currentText;
			// The English text is the one the control had when it was first localized.
			string english = englishTexts.GetValue(owner, o => currentText);
			return this[new LocKey(path, english)];
		}
	}
}
