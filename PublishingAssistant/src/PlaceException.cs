/*
 * Adds no behaviour of its own. It passes both messages to PAException so callers can catch this
 * case by type.
 */
namespace PublishingAssistant
{
    public class PlaceException : PAException
    {
        public PlaceException(string englishMessage,
            string localizedMessage) :
            base(englishMessage, localizedMessage)
        {
        }
    }
}
