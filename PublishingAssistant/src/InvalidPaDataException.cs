/*
 * Turns known problem situations into an InvalidPADataException that carries an English message
 * and a localized version of the same text. InvalidHiddenChapter always throws. The CheckAndScold
 * methods inspect what the caller passes in: a caught COMException or a window object. Each of
 * them either throws with a user-facing message or returns normally, which leaves the original
 * problem for the caller to handle.
 */
using System;
using System.Runtime.InteropServices;

namespace PublishingAssistant
{
    /// <summary>
    /// This exception shows a particular message to the user
    /// so they can adjust the data in the Paratext book based on it.
    /// </summary>
    public class InvalidPADataException : PAException
    {
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="englishMessage"></param>
        /// <param name="localizedMessage"></param>
        public InvalidPADataException(string englishMessage,
            string localizedMessage) :
            base(englishMessage, localizedMessage)
        {
        }
        /// <summary>
        /// Quick way to display messages for the common case
        /// of somebody having put bad data into a hidden chapter number
        /// </summary>
        /// <param name="hiddenChapter"></param>
        /// <param name="hiddenChapterPage"></param>
        public static void InvalidHiddenChapter(
            string hiddenChapter,
            string hiddenChapterPage)
        {
            // The English text is built separately from the localized one so the exception holds
            // both. The same literal is passed to Localizer.Str as the lookup key.
            string message = String.Format(
                "There is an invalid hidden chapter tag (\"{0}\") " +
                "on page \"{1}\". Check the \"hiddenChapter\" conditional text on this page.",
                hiddenChapter, hiddenChapterPage);
            // Formatting happens after the lookup, so any translation must keep the {0} and {1}
            // placeholders.
            string messageToDisplay = String.Format(NetLoc.Localizer.Str(
                "There is an invalid hidden chapter tag (\"{0}\") " +
                "on page \"{1}\". Check the \"hiddenChapter\" conditional text on this page."),
                hiddenChapter, hiddenChapterPage);
            // The method never returns normally, despite its void return type.
            throw new InvalidPADataException(message, messageToDisplay);
        }
        public static void CheckAndScoldForClosingBook(COMException e)
        {
            // All three tests must pass: the COM error code matches, the InDesign application is
            // running, and it has no open books. Short-circuit evaluation means
            // PAGlobal.IDApp.Books is read only when the application is running. If any test
            // fails, the method returns without throwing.
            if (e.ErrorCode == -2147417848 && Utilities.IDUtilities.IsIDAppRunning() && PAGlobal.IDApp.Books.Count == 0)
            {
                throw new InvalidPADataException(
                    "Don't close the InDesign book file while Publishing Assistant is processing.",
                    NetLoc.Localizer.Str("Don't close the InDesign book file while Publishing Assistant is processing."));
            }
        }
        public static void CheckAndScoldForClosingInDesign(COMException e)
        {
            // Only this one error code is translated. Any other COMException returns here
            // unchanged.
            if (e.ErrorCode == -2147023174)
            {
                throw new InvalidPADataException(
                    "Publishing Assistant just encountered a problem. " +
                    "Maybe it was because you closed InDesign or maybe it was because InDesign crashed.",
                    NetLoc.Localizer.Str("Publishing Assistant just encountered a problem. Maybe it was because you closed InDesign or maybe it was because InDesign crashed."));
            }
        }
        /// <summary>
        /// Only a LayoutWindow passes without an exception. A StoryWindow, any other object, or
        /// null (which fails both `is` tests) throws.
        /// </summary>
        public static void CheckAndScoldForStoryEditor(object o)
        {
            // StoryWindow is tested first so it gets its own message rather than the generic
            // layout-window one.
            if (o is InDesign.StoryWindow)
            {
                throw new InvalidPADataException(
                    "You need to close the Story Editor.",
                    NetLoc.Localizer.Str("You need to close the Story Editor."));
            }
            else if (!(o is InDesign.LayoutWindow))
            {
                throw new InvalidPADataException(
                    "You need to have a layout window focused in order to use this command.",
                    NetLoc.Localizer.Str("You need to have a layout window focused in order to use this command."));
            }
        }
    }
}
