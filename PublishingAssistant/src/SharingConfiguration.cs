using System;
using JetBrains.Annotations;
using PtxUtils;

namespace PublishingAssistant
{
    // An interesting question is why I don't extend one of the serialized object classes. Simple: that class wants the
    // path to be supplied at load time, rather than when the containing project is loaded. Meh!
    // Keeping this here because it may have more properties in the future.
    // Moving it over to the new configuration mechanism because it has a dictionary of hashes.
    // If the private state of SerializableDictionary messes it up, we can figure out another way.
    public class SharingConfiguration
    {
        public int FileVersion;
        public SerializableDictionary<string, string> DocumentHashes = new SerializableDictionary<string, string>();
        /// <summary>
        /// Set when the object is created. A loaded file overwrites it, but a new configuration
        /// starts at the current time.
        /// </summary>
        public DateTime LastSynchedTime = DateTime.Now;
        private string savePath;

        public SharingConfiguration()
        {
        }

        public SharingConfiguration(string savePath)
        {
            this.savePath = savePath;
        }

        /// <summary>
        /// Saves right away, so the new time is written even if the caller never calls Save.
        /// </summary>
        public void UpdateLastSynchedTime()
        {
            LastSynchedTime = DateTime.Now;
            Save();
        }

        public void Save()
        {
            Memento.SetXml(this, savePath);
        }

        public static SharingConfiguration Load([NotNull] string path)
        {
            var xml = Memento.GetXml<SharingConfiguration>(path);
            // When the file cannot be read or does not exist, a new configuration is returned with
            // FileVersion 1 and an empty hash dictionary.
            if (xml == null)
                return new SharingConfiguration(path) {FileVersion = 1};
            xml.savePath = path;
            return xml;
        }
    }
}
