using System.Xml;

namespace Paratext.Base.Archiving
{
	/// <summary>
	/// What a detail step hands on to the archiving of an entry.
	/// </summary>
	public class DetailStepResult
	{
		public XmlDocument Metadata { get; set; }
		public BundleCreator BundleCreator { get; set; }
		public UploadRecorder UploadRecorder { get; set; }
		public bool UpdatingExistingEntry { get; set; }
		public ProjectWorkspaceManager ProjectWorkspace { get; set; }
	}
}
