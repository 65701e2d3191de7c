using Paratext.Base.ParatextWindows;

namespace Paratext.Base.Plugins
{
	/// <summary>
	/// The saved layout entry of a window that a plugin shows.
	/// </summary>
	public class PluginWindowMemento : ParatextWindowMemento
	{
	}
}
