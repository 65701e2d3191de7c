using Paratext.Data.Themes;

namespace Paratext.Base.Themes
{
	/// <summary>
	/// Sets up the theme that the WinForms screens take their colours and images from.
	/// </summary>
	public static class WinformsTheme
	{
		/// <summary>
		/// Makes the light or dark theme current.
		/// </summary>
		public static void Initialize(bool darkTheme)
		{
			Theme.Current = darkTheme ? Theme.Dark : Theme.Light;
		}
	}
}
