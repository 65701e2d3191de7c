/*
 * Defines the exception raised for unusable input or InDesign state, each one carrying an English
 * message and a localized one built from the same text through Localizer.Str. The static helpers
 * either throw it or return normally. InvalidHiddenChapter always throws. The CheckAndScold
 * methods throw only when their condition holds, so a caller holding a COMException or a window
 * object can test it and otherwise keep handling it. NotPAFileException derives from it for a
 * missing INI file.
 */
using System.Runtime.InteropServices;
using NetLoc;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	public class InvalidPADataException : PAException
	{

		public InvalidPADataException(string englishMessage, string localizedMessage)
			: base(englishMessage, localizedMessage)
		{
		}

		/// <summary>
		/// Declared void but never returns; the tag and the page name are quoted into both messages
		/// with the same wording.
		/// </summary>
		public static void InvalidHiddenChapter(string hiddenChapter, string hiddenChapterPage)
		{
			var english = $"There is an invalid hidden chapter tag (\"{hiddenChapter}\") on page " +
                $"\"{hiddenChapterPage}\". " +
				$"Check the \"hiddenChapter\" " +
				$"character formatting on this page.";

			var message = string.Format(
				Localizer.Str("There is an invalid hidden chapter tag (\"{0}\") on page \"{1}\". " +
				"Check the \"hiddenChapter\" character formatting on this page."),
				hiddenChapter, hiddenChapterPage);
			throw new InvalidPADataException(english, message);
		}

		/// <summary>
		/// Throws only when the error code matches, InDesign is running and it has no open books;
		/// because of the &amp;&amp; order, Books is read only after the app is known to be
		/// running.
		/// </summary>
		public static void CheckAndScoldForClosingBook(COMException e)
		{
			if (e.ErrorCode == -2147417848 && IDUtilities.IsIDAppRunning() && PAGlobal.IDApp.Books.Count == 0)
			{
				throw new InvalidPADataException(
					"Don't close the InDesign book file while Publishing Assistant is processing.",
					Localizer.Str("Don't close the InDesign book file while Publishing Assistant is processing."));
			}
		}
		public static void CheckAndScoldForClosingInDesign(COMException e)
		{
			if (e.ErrorCode == -2147023174)
			{
				throw new InvalidPADataException(
					"Publishing Assistant just encountered a problem. Maybe it was because you closed InDesign or maybe it was because InDesign crashed.",
					Localizer.Str("Publishing Assistant just encountered a problem. Maybe it was because you closed InDesign or maybe it was because InDesign crashed."));
			}
		}

		/// <summary>
		/// A StoryWindow gets its own message. Anything else that isn't a LayoutWindow, including
		/// null since 'is' is false for null, gets the general message.
		/// </summary>
		public static void CheckAndScoldForStoryEditor(object o)
		{
			if (o is InDesign.StoryWindow)
			{
				throw new InvalidPADataException("You need to close the Story Editor.",
					Localizer.Str("You need to close the Story Editor."));
			}
			if (!(o is InDesign.LayoutWindow))
			{
				throw new InvalidPADataException("You need to have a layout window focused in order to use this command.",
					Localizer.Str("You need to have a layout window focused in order to use this command."));
			}
		}
	}

	public class NotPAFileException : InvalidPADataException
	{
		private const string errorMessage =
			"INI file ({0}) not found.";

		private const string suggestionMessage =
			"You can avoid this warning by " +
			"closing \"{0}.indd\" in InDesign or by focusing another InDesign document.";

		/// <summary>
		/// Both halves are two paragraphs joined by a blank line; for example "x.ini" and "Doc"
		/// give "INI file (x.ini) not found." followed by the suggestion to close "Doc.indd".
		/// </summary>
		public NotPAFileException(string iniFilename, string docName)
			: base(
				string.Format(errorMessage, iniFilename) + "\r\n\r\n"
				+ string.Format(suggestionMessage, docName),
				string.Format(Localizer.Str("INI file ({0}) not found."), iniFilename) + "\r\n\r\n"
				+ string.Format(Localizer.Str("You can avoid this warning by " +
				"closing \"{0}.indd\" in InDesign or by focusing another InDesign document."), docName))
		{
		}
	}

}
