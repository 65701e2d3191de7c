using PtxUtils;

namespace Paratext.Base.SharedSettings
{
	/// <summary>
	/// The settings of the PtxUtils library, kept in the library's user settings.
	/// </summary>
	public class ConfigurationPersistedPtxUtilsSettings : IPtxUtilsSettings
	{
		public bool UpgradeNeeded
		{
			get => Settings.Default.UpgradeNeeded;
			set => Settings.Default.UpgradeNeeded = value;
		}

		public bool EnableFormSnapping
		{
			get => Settings.Default.EnableFormSnapping;
			set => Settings.Default.EnableFormSnapping = value;
		}

		public SerializableStringDictionary MementoData
		{
			get => Settings.Default.MementoData;
			set => Settings.Default.MementoData = value;
		}

		public void SafeSave()
		{
			Settings.Default.SafeSave();
		}
	}
}
