namespace PtxUtils
{
	/// <summary>
	/// A run of characters of a string: its start index and length.
	/// </summary>
	public struct StringRange
	{
		public int Index;
		public int Length;

		public StringRange(int index, int length)
		{
			Index = index;
			Length = length;
		}

		/// <summary>Index just past the last character.</summary>
		public int End => Index + Length;

		public string Substring(string text) => text.Substring(Index, Length);

		public override string ToString() => Index + "+" + Length;
	}
}
