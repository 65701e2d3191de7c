/*
 * Localizer that gives back each key's default text, optionally wrapped in "#" marks, and raises
 * LanguageChanged only when LanguageId actually changes.
 */
using System;
using NetLoc;

namespace PtxUtils.NetLoc
{
	public class TestLocalizer : Localizer
	{
		private readonly bool markLocalizedStrings;
		private string locale = "en";

		public TestLocalizer(bool markLocalizedStrings)
		{
			this.markLocalizedStrings = markLocalizedStrings;
		}

		public override event EventHandler LanguageChanged;

		public override event EventHandler<ControlLocalizedEventArgs> ControlLocalized
		{
			add { }
			remove { }
		}

		public override string LanguageId
		{
			get { return locale; }
			set
			{
				if (locale != value)
				{
					locale = value;
					// Setting the same id again does not raise the event.
					LanguageChanged?.Invoke(this, EventArgs.Empty);
				}
			}
		}

		public override void RegisterLocUpdater(LocUpdater locUpdater)
		{
		}

		public override LocLanguage LocLanguage => null;

		public override string this[LocKey key]
		{
			get
			{
				// With marking on, a default of "Save" becomes "#Save#".
				return markLocalizedStrings ? "#" + key.DefaultValue + "#" : key.DefaultValue;
			}
		}

		public override void RegisterAndUpdateLocUpdater(LocUpdater locUpdater)
		{
			// Runs one update right away; the updater is not stored, so later language changes
			// never reach it.
			locUpdater.Update(this);
		}

		public override void UnregisterLocUpdater(LocUpdater locUpdater)
		{
		}
	}
}
