namespace PtxUtils
{
	/// <summary>Scripts that the program loads into its HTML editors.</summary>
	public static class JavascriptUtils
	{
		/// <summary>
		/// USFM helpers for editor pages: UsfmUtils.isMarker(text) tells whether the text is a
		/// marker ("\\p", "\\v 3", ...), UsfmUtils.markerName(text) gives the marker's name
		/// without backslash or star, and UsfmUtils.isEndMarker(text) whether it ends with '*'.
		/// </summary>
		public const string UsfmUtils = @"
var UsfmUtils = {
	isMarker: function (text) { return /^\\[A-Za-z0-9+-]+\*?/.test(text || ''); },
	markerName: function (text) { var m = /^\\\+?([A-Za-z0-9-]+)\*?/.exec(text || ''); return m ? m[1] : ''; },
	isEndMarker: function (text) { return /^\\\+?[A-Za-z0-9-]+\*/.test(text || ''); }
};";
	}
}
