// Replacement of outside code: text encoders by code page, written from the callers in this repo
// (StringEncoders.GetEncoder/UTF8, ScrText.Settings.Encoder, FileUtils.ReadFile/WriteTextToFile).
using System;
using System.Text;

namespace Paratext.Data.Encodings
{
	/// <summary>Turns text into the bytes of a file and back, in one encoding (UTF-8 without a byte order mark).</summary>
	public class StringEncoder
	{
		public StringEncoder(Encoding encoding)
		{
			Encoding = encoding.CodePage == 65001 ? new UTF8Encoding(false) : encoding;
		}

		public Encoding Encoding { get; }

		public int CodePage => Encoding.CodePage;

		public string Name => Encoding.WebName;

		public byte[] Convert(string text) => Encoding.GetBytes(text ?? "");

		/// <summary>The text of the bytes; a UTF-8 byte order mark is left out.</summary>
		public string Convert(byte[] bytes)
		{
			int start = CodePage == 65001 && bytes.Length >= 3 && bytes[0] == 0xEF && bytes[1] == 0xBB && bytes[2] == 0xBF ? 3 : 0;
			return Encoding.GetString(bytes, start, bytes.Length - start);
		}

		public override string ToString() => CodePage.ToString();
	}

	public static class StringEncoders
	{
		public static StringEncoder UTF8 { get; } = new StringEncoder(new UTF8Encoding(false));

		/// <summary>The encoder of a code page (UTF-8 for 0 or an unknown page).</summary>
		public static StringEncoder GetEncoder(int codePage)
		{
			if (codePage == 0 || codePage == 65001)
				return UTF8;
			try
			{
				return new StringEncoder(Encoding.GetEncoding(codePage));
			}
			catch (Exception e) when (e is ArgumentException || e is NotSupportedException)
			{
				return UTF8;
			}
		}
	}
}
