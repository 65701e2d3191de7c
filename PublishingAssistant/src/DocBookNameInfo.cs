namespace PublishingAssistant
{
    /// <summary>
    /// Holds Book Full Name properties for one DocBook
    /// </summary>
    public class DocBookNameInfo
    {
        /// <summary>
        /// Create a new DocBookNameInfo.
        /// </summary>
        public DocBookNameInfo()
        {
        }

        /// <summary>
        /// Create a new DocBookNameInfo with just a BookCode.
        /// </summary>
        /// <param name="code"></param>
        public DocBookNameInfo(string code)
        {
            Code = code;
        }

        /// <summary>
        /// Create a new DocBookNameInfo from a Paratext BookNameInfo
        /// </summary>
        /// <param name="bnInfo"></param>
        public DocBookNameInfo(Paratext.Data.BookNameInfo bnInfo)
        {
            // The default header has no source here, so it keeps its empty default.
            Code = bnInfo.BookCode;
            LongName = bnInfo.LongName;
            ShortName = bnInfo.ShortName;
            Abbreviation = bnInfo.Abbreviation;
        }

        #region Info

        /// <summary>BookCode</summary>
        public string Code = "";

        /// <summary>Abbreviation</summary>
        public string Abbreviation = "";

        /// <summary>Short Name</summary>
        public string ShortName = "";

        /// <summary>Long Name</summary>
        public string LongName = "";

        /// <summary>Default header</summary>
        public string DefaultHeader = "";
        #endregion

        #region Packed representation
        /// <summary>
        /// Set the properties from the packed userMetaData string.
        /// </summary>
        /// <param name="bookMetaData"></param>
        /// <returns></returns>
        public bool UnpackBookMetaData(string bookMetaData)
        {
            // Text without both the opening '<' and the closing '>' is rejected, so that Substring
            // on the first and last items always has a character to strip.
            if (bookMetaData.StartsWith("<", System.StringComparison.Ordinal) && bookMetaData.EndsWith(">", System.StringComparison.Ordinal))
            {
                var items = bookMetaData.Split('|');
                int len = items.Length;
                // Exactly five fields are expected, in the order PackForBookMetaData writes them.
                // Any other count returns false and leaves every field unchanged.
                if (len == 5)
                {
                    // The first item still starts with the opening '<', so Substring(1) drops it.
                    // "<GEN" gives "GEN".
                    Code = PtxUtils.StringUtils.UnescapeHtml(items[0].Substring(1), false, false);
                    Abbreviation = PtxUtils.StringUtils.UnescapeHtml(items[1], false, false);
                    ShortName = PtxUtils.StringUtils.UnescapeHtml(items[2], false, false);
                    LongName = PtxUtils.StringUtils.UnescapeHtml(items[3], false, false);
                    // The last item still ends with the closing '>', so its final character is
                    // dropped. For "<GEN|Gen|Genesis|Book of Genesis|Genesis>" the item "Genesis>"
                    // gives "Genesis".
                    DefaultHeader = PtxUtils.StringUtils.UnescapeHtml(items[4].Substring(0, items[4].Length - 1), false, false);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Deliver a string for storage in Paratext userMetaData
        /// </summary>
        /// <returns>UserMetaDataString</returns>
        public string PackForBookMetaData()
        {
            // Each name is escaped before joining. Field order must match UnpackBookMetaData:
            // code, abbreviation, short name, long name, default header.
            return "<" + PtxUtils.StringUtils.EscapeHtml(Code, false) + "|"
                + PtxUtils.StringUtils.EscapeHtml(Abbreviation, false) + "|"
                + PtxUtils.StringUtils.EscapeHtml(ShortName, false) + "|"
                + PtxUtils.StringUtils.EscapeHtml(LongName, false) + "|"
                + PtxUtils.StringUtils.EscapeHtml(DefaultHeader, false) + ">";
        }

        /// <summary>
        /// Deliver a string for storage in UserMetaData
        /// </summary>
        /// <returns>UserMetaData</returns>
        public override string ToString()
        {
            // Gives the same packed text as PackForBookMetaData, so changing that format changes
            // this output too.
            return PackForBookMetaData();
        }

        #endregion
    }
}
