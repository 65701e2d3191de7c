using PtxUtils;

namespace Paratext.Base.UsfmDiff
{
	public enum DiffChangeStyle
	{
		/// <summary>The default: changed text is colored blue-gray</summary>
		BlueGray = 0,

		/// <summary>Red and green are the opposite colors, so they may be harder to see one what's been added/deleted (but may help people with blue/violet colorblindness)</summary>
		RedGreen = 1,

		/// <summary>
		/// Lets changes be seen without relying on color.
		/// </summary>
		UnderlineStrikeThrough = 2,

		/// <summary>
		/// Name spelled as it stands; it is matched by this exact name.
		/// </summary>
		Underlinesuperscript = 3,
	}
}
