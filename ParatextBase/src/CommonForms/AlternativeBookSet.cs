using SIL.Scripture;

namespace Paratext.Base.CommonForms
{
	/// <summary>
	/// This class describes a user choosable set of alternative books for the
	/// BookChooserControl control
	/// </summary>
	public sealed class AlternativeBookSet
	{
		public readonly string CheckBoxText;
		public readonly string CheckBoxTooltip;
		public readonly BookSet Books;

		/// <summary>
		/// Values are kept as given, with no null checks, and stay fixed after construction.
		/// </summary>
		public AlternativeBookSet(string checkBoxText, string checkBoxTooltip, BookSet bookSet)
		{
			CheckBoxText = checkBoxText;
			CheckBoxTooltip = checkBoxTooltip;
			Books = bookSet;
		}
	}
}
