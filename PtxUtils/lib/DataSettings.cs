using System;

namespace PtxUtils
{
	/// <summary>
	/// The settings that the PtxUtils library keeps for the program that uses it.
	/// </summary>
	public interface IPtxUtilsSettings
	{
		bool UpgradeNeeded { get; set; }
		bool EnableFormSnapping { get; set; }
		/// <summary>Objects that Memento.Set keeps, as XML under their key.</summary>
		SerializableStringDictionary MementoData { get; set; }
		void SafeSave();
	}

	/// <summary>
	/// Holds the settings object of type T that the program hands in at start-up.
	/// </summary>
	public static class DataSettings<T> where T : class
	{
		private static T settings;

		public static void Initialize(T value)
		{
			settings = value;
		}

		public static T Default
		{
			get
			{
				if (settings == null)
					throw new InvalidOperationException("DataSettings<" + typeof(T).Name + "> used before Initialize was called.");
				return settings;
			}
		}
	}
}
