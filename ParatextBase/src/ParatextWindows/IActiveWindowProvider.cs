using SIL.Scripture;
using SIL.Windows.Forms.Scripture;

namespace Paratext.Base.ParatextWindows
{
	/// <summary>
	/// Interface that knows which window is currently active, and can get at its
	/// VerseControl.
	/// </summary>
	public interface IActiveWindowProvider
	{
		/// <summary>
		/// Get the active ParatextWindow.
		/// </summary>
		ParatextWindow ActiveWindow { get; }
		/// <summary>
		/// Get the active VerseControl.
		/// </summary>
		VerseControl VerseControl { get; }

		/// <summary>
		/// Navigate backward.
		/// </summary>
		void ReferenceHistoryBackward();

		/// <summary>
		/// Navigate forward.
		/// </summary>
		void ReferenceHistoryForward();
	}
}
