/*
 * Reads a 32-bit integer from a BinaryReader, reversing the four bytes before BitConverter decodes
 * them when the flag equals BIG_ENDIAN; any other flag keeps stream order.
 */
using System;
using System.IO;
using System.Linq;

namespace PublishingAssistant.Extensions
{
	public static class OtherExtensions
	{
		private const int BIG_ENDIAN = 2;

		private static byte[] ReadOrderedBytes(this BinaryReader reader, int count, int byteOrderFlag)
			=> byteOrderFlag == BIG_ENDIAN ? reader.ReadBytes(count).AsEnumerable().Reverse().ToArray() : reader.ReadBytes(count);
		public static int ReadInt32(this BinaryReader reader, int byteOrderFlag) => BitConverter.ToInt32(ReadOrderedBytes(reader, 4, byteOrderFlag), 0);
	}
}
