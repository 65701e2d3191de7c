using Paratext.Data.Themes;

namespace Paratext.Base.Themes
{
	/// <summary>
	/// Sets up the theme that the WinForms screens take their colours and images from.
	/// </summary>
	public static class WinformsTheme
	{
		/// <summary>
		/// Whether the dark theme was chosen.
		/// </summary>
		public static bool DarkTheme { get; private set; }

		/// <summary>
		/// Makes the light or dark theme current.
		/// </summary>
		public static void Initialize(bool darkTheme)
		{
			DarkTheme = darkTheme;
			Theme.Current = darkTheme ? Theme.Dark : Theme.Light;
		}
	}
}
