/*
 * Holds a file version and a page bookkeeping string dictionary for a Python note file, stored as
 * XML next to it. Load maps x.py to x.xml and remembers that path, and Save writes back to it.
 */
using System.IO;
using JetBrains.Annotations;
using PtxUtils;

namespace PublishingAssistant
{
    public class PythonNoteProcessingData
    {
        public int FileVersion;
        public SerializableStringDictionary PageBookkeeping;
        private string savePath;

        public PythonNoteProcessingData()
        {
            PageBookkeeping = new SerializableStringDictionary();
        }

        public void Save()
        {
            Memento.SetXml(this, savePath);
        }

        public static PythonNoteProcessingData Load([NotNull] string path)
        {
            string path2;
            // The suffix match ignores case, so notes.PY becomes notes.xml; any other path is used
            // as given.
            if (path.EndsWith(".py", System.StringComparison.OrdinalIgnoreCase))
                path2 = path.Substring(0, path.Length - 3) + ".xml";
            else path2 = path;
            PythonNoteProcessingData result;
            if (!File.Exists(path2))
            {
                result = new PythonNoteProcessingData();
                result.FileVersion = 1;
            }
            else
                result = Memento.GetXml<PythonNoteProcessingData>(path2) ?? new PythonNoteProcessingData();
            result.savePath = path2;
            return result;
        }
    }
}
