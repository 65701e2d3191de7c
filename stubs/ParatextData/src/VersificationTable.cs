// Replacement of outside code: the versification table that also reads the custom versification files
// of the projects folder, written from its caller (PublishingAssistantForm: Versification.Table.Implementation).
using System.IO;
using SIL.Scripture;

namespace Paratext.Data
{
	/// <summary>
	/// Versifications: a "name.vrs" file in the projects folder gives the versification of that name;
	/// the standard ones come from the library.
	/// </summary>
	public class ParatextVersificationTable : Versification.Table
	{
		protected override Versification Create(string name)
		{
			string dir = ScrTextCollection.SettingsDirectory;
			string file = dir == null ? null : Path.Combine(dir, name + ".vrs");
			if (file != null && File.Exists(file))
				return Load(file, name);
			return base.Create(name);
		}
	}
}
