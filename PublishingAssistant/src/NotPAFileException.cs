using NetLoc;

namespace PublishingAssistant
{
	/// <summary>
	/// The InDesign document has no INI file.
	/// </summary>
	public class NotPAFileException : InvalidPADataException
	{
		/// <summary>
		/// The English text and the localized text are kept separate, so the raw message can be
		/// logged while the user sees the translation.
		/// </summary>
		private const string errorMessage = "INI file ({0}) not found.";
		private const string suggestionMessage = "You can avoid this warning by closing \"{0}.indd\" in InDesign or by focusing another InDesign document.";

		/// <summary>
		/// Name of the InDesign document
		/// </summary>
		public string DocumentName;

		/// <summary>
		/// Constructor
		/// </summary>
		public NotPAFileException(string iniFilename, string docName)
			: base(string.Format(errorMessage, iniFilename) + "\r\n\r\n" + string.Format(suggestionMessage, docName),
				string.Format(Localizer.Str("INI file ({0}) not found."), iniFilename) + "\r\n\r\n" +
				string.Format(Localizer.Str("You can avoid this warning by closing \"{0}.indd\" in InDesign or by focusing another InDesign document."), docName))
		{
			// Keep the document name, so a handler can tell which InDesign document had no INI
			// file.
			DocumentName = docName;
		}
	}
}
