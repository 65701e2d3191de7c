using System.Configuration;
using System.Drawing;
using System.Windows.Forms;

namespace HelpSystem.Properties
{
	/// <summary>The help system's user settings.</summary>
	internal sealed class Settings : ApplicationSettingsBase
	{
		public static Settings Default { get; } = (Settings)Synchronized(new Settings());

		/// <summary>Names of the forms whose guide the user closed.</summary>
		[UserScopedSetting]
		public System.Collections.Specialized.StringCollection HiddenGuides
		{
			get => (System.Collections.Specialized.StringCollection)this["HiddenGuides"];
			set => this["HiddenGuides"] = value;
		}

		[UserScopedSetting, DefaultSettingValue("1")]
		public double Zoom
		{
			get => (double)this["Zoom"];
			set => this["Zoom"] = value;
		}

		[UserScopedSetting, DefaultSettingValue("Normal")]
		public FormWindowState HelpBrowserWindowState
		{
			get => (FormWindowState)this["HelpBrowserWindowState"];
			set => this["HelpBrowserWindowState"] = value;
		}

		[UserScopedSetting, DefaultSettingValue("0, 0, 0, 0")]
		public Rectangle HelpBrowserBounds
		{
			get => (Rectangle)this["HelpBrowserBounds"];
			set => this["HelpBrowserBounds"] = value;
		}

		/// <summary>The database server that help topics are synchronized with (this machine unless set).</summary>
		[ApplicationScopedSetting, DefaultSettingValue("Data Source=localhost;Integrated Security=True")]
		public string HelpServerConnectionString => (string)this["HelpServerConnectionString"];
	}
}
