using System.IO;
using System.Text;
using Paratext;
using Paratext.Data.Encodings;

namespace PublishingAssistant.Utilities
{
	public static partial class FileUtilities
	{
#if false // repeat: in 011's FileUtilities
		/// <summary>
		/// Reads a text file.  This version handles UTF-8 files which have had their BOM removed.
		/// </summary>
		/// <param name="fileSpecification"></param>
		/// <param name="returnText"></param>
		/// <param name="fileEncoding"></param>
		/// <returns></returns>
		public static bool MyReadFile(string fileSpecification, out string returnText, StringEncoder fileEncoding)
		{
			returnText = "";
			if (File.Exists(fileSpecification))
			{
				if (!Paratext.Data.FileUtils.ReadFile(fileSpecification, out returnText, fileEncoding))
				{
					return false;
				}
				if ((returnText.Length > 1) && (returnText[0] == 0xFEFF))
				{
					returnText = returnText.Substring(1);
				}
				return true;
			}
			return false;
		}
#endif

#if false // repeat: in 011's FileUtilities
		public static long GetFileSize(string filename)
		{
			FileInfo fi = new FileInfo(filename);
			return fi.Length;
		}
#endif

		// Read a text file assumong UTF-16 encoding
		public static bool MyReadFileUnicode(string fileName, ref string returnText)
		{
			if (File.Exists(fileName))
			{
				returnText = File.ReadAllText(fileName, Encoding.Unicode);

				if ((returnText.Length > 1) && (returnText[0] == '\xFEFF'))
				{
					returnText = returnText.Substring(1);
				}

				return true;
			}
			return false;
		}

#if false // repeat: in 011's FileUtilities
		public static void SafeDelete(string fileName)
		{
			if (File.Exists(fileName))
			{
				File.Delete(fileName);
			}
		}
#endif

#if false // repeat: in 011's FileUtilities
		/// <summary>
		/// Overwrites output. If output is the same path as an input, the input is truncated before
		/// it is read.
		/// </summary>
		public static void ConcatFiles(string input1, string input2, string output)
		{
			using (FileStream result = new FileStream(output, FileMode.Create))
			using (FileStream a = new FileStream(input1, FileMode.Open))
			using (FileStream b = new FileStream(input2, FileMode.Open))
			{
				const int bufferSize = 0x100000; // 1M buffer
				int bytesRead;
				byte[] buffer = new byte[bufferSize];

				while ((bytesRead = a.Read(buffer, 0, bufferSize)) > 0)
				{
					result.Write(buffer, 0, bytesRead);
				}

				while ((bytesRead = b.Read(buffer, 0, bufferSize)) > 0)
				{
					result.Write(buffer, 0, bytesRead);
				}
			}
		}
#endif

#if false // repeat: in 011's FileUtilities
		/// <summary>
		/// Returns name2 without checking that it exists.
		/// </summary>
		public static string ChooseExistingFileName(string name1, string name2)
		{
			return File.Exists(name1) ? name1 : name2;
		}
#endif
	}
}
