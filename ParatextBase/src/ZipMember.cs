using System;

namespace Paratext.Base
{
	/// <summary>
	/// A zip file's contained file
	/// </summary>
	public class ZipMember
	{
		public byte[] Data { get; set; }

		public string FileName { get; set; }

		/// <summary>
		/// date and time
		/// </summary>
		public DateTime ModificationDateTime { get; set; }

		/// <summary>
		/// CRC
		/// </summary>
		public uint CRC { get; set; }

		/// <summary> Represent file name and CRC </summary>
		public override string ToString()
		{
			// The CRC is shown in uppercase hex, for example a.txt(1F).
			return string.Format("{0}({1:X})", FileName, CRC);
		}
	}
}
