using System.Globalization;
using System.Linq;

namespace PtxUtils
{
	/// <summary>
	/// A string seen as a sequence of characters where a surrogate pair counts as one, so
	/// lengths and substrings never split a character.
	/// </summary>
	public class UnicodeString
	{
		private readonly string text;
		private readonly int[] starts;

		private UnicodeString(string text)
		{
			this.text = text ?? "";
			starts = StringInfo.ParseCombiningCharacters(this.text).Length == 0 ? new int[0] : CodePointStarts(this.text);
		}

		public static UnicodeString Create(string text) => new UnicodeString(text);

		public int Length => starts.Length;

		public UnicodeString Substring(int start) => Substring(start, Length - start);

		public UnicodeString Substring(int start, int length)
		{
			if (length <= 0)
				return new UnicodeString("");
			int from = starts[start];
			int to = start + length < starts.Length ? starts[start + length] : text.Length;
			return new UnicodeString(text.Substring(from, to - from));
		}

		public static explicit operator string(UnicodeString value) => value?.text;

		public override string ToString() => text;

		private static int[] CodePointStarts(string text)
		{
			return Enumerable.Range(0, text.Length).Where(i => !char.IsLowSurrogate(text[i]) || i == 0 || !char.IsHighSurrogate(text[i - 1])).ToArray();
		}
	}
}
