/*
 * Exposes a USFM selection that can be both read and set.
 */
using Paratext.SubsystemInterfaces;

namespace Paratext.Base.ScriptureEditor
{
	public interface UsfmSelectable
	{
		UsfmSelection UsfmSelection { get; set; }
	}
}
