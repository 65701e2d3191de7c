/*
 * Converts an IllustrationSize to its lowercase text form, with every value other than Col,
 * including values outside the declared members, giving "span".
 */
using PublishingAssistant.StudyBible;

namespace PublishingAssistant.Extensions
{
    public static class PAEnumExtensions
    {
        public static string AsString(this IllustrationSize size)
        {
            switch (size)
            {
                case IllustrationSize.Span: return "span";
                case IllustrationSize.Col: return "col";
                default: return "span";
            }
        }
    }
}
