using System.Collections.Generic;
using JetBrains.Annotations;
using PtxUtils;

namespace PublishingAssistant
{
    // An interesting question is why I don't extend one of the serialized object classes. Simple: that class wants the
    // path to be supplied at load time, rather than when the containing project is loaded. Meh!
    public class SharedBookOrder
    {
        public int FileVersion;
        public List<string> BookOrder;
        private string savePath;

        public SharedBookOrder()
        {
        }

        public SharedBookOrder(string savePath)
        {
            this.savePath = savePath;
        }

        public void Save()
        {
            Memento.SetXml(this, savePath);
        }

        /// <summary>
        /// When the file cannot be read or does not exist, a new empty order is returned with
        /// FileVersion 1. BookOrder stays null.
        /// </summary>
        public static SharedBookOrder Load([NotNull] string path)
        {
            SharedBookOrder xml = Memento.GetXml<SharedBookOrder>(path);
            if (xml == null)
                return new SharedBookOrder(path) {FileVersion = 1};
            // The path is set after loading, because a loaded object comes back without one.
            xml.savePath = path;
            return xml;
        }
    }
}
