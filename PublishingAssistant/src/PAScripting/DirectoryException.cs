using System.IO;

namespace PublishingAssistant.PAScripting
{
	/// <summary>A script project's folder cannot be used (ScriptProject.EnsureProjectDirectory).</summary>
	public class DirectoryException : IOException
	{
		public DirectoryException(string message) : base(message) { }
	}
}
