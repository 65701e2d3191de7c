namespace Paratext.Base.ParatextWindows
{
	/// <summary>
	/// Application should implement this to handle asynchronous print requests from
	/// any container of a print control.
	/// </summary>
	public interface ParatextPrintableWindow
	{
		/// <summary>
		/// Picks up main print command and dispatches close asynchronously, no need to
		/// worry about thread context.
		/// </summary>
		void Print();
	}
}
