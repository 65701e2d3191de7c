/*
 * Pairs an English message with its localized text; both are set once in the constructor.
 */
using System.Resources;

namespace PublishingAssistant
{
    public class LocalizedString
    {
        public string English;
        public string Localized;

        public LocalizedString(string englishMessage, string localizedMessage)
        {
            English = englishMessage;
            Localized = localizedMessage;
        }
    }
}
