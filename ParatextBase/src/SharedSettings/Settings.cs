using System.Configuration;
using PtxUtils;

namespace Paratext.Base.SharedSettings
{
	/// <summary>
	/// The user settings that the library keeps, persisted by the configuration system in the
	/// user's configuration file.
	/// </summary>
	public sealed partial class Settings : ApplicationSettingsBase
	{
		public static Settings Default { get; } = (Settings)Synchronized(new Settings());

		/// <summary>
		/// Saves the settings; a failure to write is traced rather than thrown, since losing a
		/// setting must not stop the program.
		/// </summary>
		public void SafeSave()
		{
			try
			{
				Save();
			}
			catch (System.Exception e)
			{
				System.Diagnostics.Trace.TraceWarning("Settings could not be saved: {0}", e.Message);
			}
		}

		[UserScopedSetting, DefaultSettingValue("True")]
		public bool UpgradeNeeded
		{
			get => (bool)this[nameof(UpgradeNeeded)];
			set => this[nameof(UpgradeNeeded)] = value;
		}

		[UserScopedSetting, DefaultSettingValue("True")]
		public bool EnableFormSnapping
		{
			get => (bool)this[nameof(EnableFormSnapping)];
			set => this[nameof(EnableFormSnapping)] = value;
		}

		/// <summary>Objects that PtxUtils' Memento keeps, as XML under their key.</summary>
		[UserScopedSetting]
		public SerializableStringDictionary MementoData
		{
			get => (SerializableStringDictionary)this[nameof(MementoData)];
			set => this[nameof(MementoData)] = value;
		}

		/// <summary>Keyboard chosen for each project, as serialized XML.</summary>
		[UserScopedSetting, DefaultSettingValue("")]
		public string ProjectKeyboards
		{
			get => (string)this[nameof(ProjectKeyboards)];
			set => this[nameof(ProjectKeyboards)] = value;
		}

		[UserScopedSetting, DefaultSettingValue("True")]
		public bool ReplyToNotesEnabled
		{
			get => (bool)this[nameof(ReplyToNotesEnabled)];
			set => this[nameof(ReplyToNotesEnabled)] = value;
		}

		[UserScopedSetting, DefaultSettingValue("False")]
		public bool AutoHideBarExpanded
		{
			get => (bool)this[nameof(AutoHideBarExpanded)];
			set => this[nameof(AutoHideBarExpanded)] = value;
		}

		/// <summary>"Bright" picks the high-contrast difference colours.</summary>
		[UserScopedSetting, DefaultSettingValue("Normal")]
		public string HighlightColor
		{
			get => (string)this[nameof(HighlightColor)];
			set => this[nameof(HighlightColor)] = value;
		}

		/// <summary>Font of each project as the user overrode it: "name:size:features:lang" by project name.</summary>
		[UserScopedSetting]
		public SerializableStringDictionary ProjectFontOverrides
		{
			get => (SerializableStringDictionary)this[nameof(ProjectFontOverrides)];
			set => this[nameof(ProjectFontOverrides)] = value;
		}

		/// <summary>The note editor window's saved state.</summary>
		[UserScopedSetting]
		public Paratext.Base.ProjectComments.CommentEditorFormMemento CommentEditorFormMemento
		{
			get => (Paratext.Base.ProjectComments.CommentEditorFormMemento)this[nameof(CommentEditorFormMemento)];
			set => this[nameof(CommentEditorFormMemento)] = value;
		}

		/// <summary>Names of the projects the note editor compares with.</summary>
		[UserScopedSetting]
		public System.Collections.Specialized.StringCollection CommentEditorForm_MultiTexts
		{
			get => (System.Collections.Specialized.StringCollection)this[nameof(CommentEditorForm_MultiTexts)];
			set => this[nameof(CommentEditorForm_MultiTexts)] = value;
		}
	}
}
