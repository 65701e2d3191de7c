namespace PublishingAssistant
{
    /// <summary>
    /// This holds values for calculating white space in frames.
    /// </summary>
    public class FrameWhiteSpaceData
    {
        public double TotalBody; // total height of column
        public double TotalFootnote; // total height of footnotes area; 
        public double ExtraBodySpace; // extra height available in column
        public double ExtraFootnoteSpace; // extra height available in footnotes
    }
}
