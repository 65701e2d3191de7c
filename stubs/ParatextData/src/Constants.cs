// Replacement of outside code: special characters of Scripture text, written from their caller in this repo
// (011 CreateInDesignTaggedText: Constants.NBSP_STR, TAB_STR, THIN_SPACE_STR, WORD_JOINER).
namespace Paratext.Data
{
	public static class Constants
	{
		public const string NBSP_STR = "\u00A0";
		public const string TAB_STR = "\t";
		public const string THIN_SPACE_STR = "\u2009";
		public const char WORD_JOINER = '\u2060';
	}
}
