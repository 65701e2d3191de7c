using System;
using System.IO;
using System.Text;
using Ionic.Zip;

namespace Paratext.Base
{
	/// <summary>
	/// This class allows you to read and write Zip archives. Many software
	/// products write files (particularly user data files) in the Zip archive
	/// format to reduce the file size.
	/// </summary>
	public class ZipBase : IDisposable
	{
		protected ZipFile zip;
		protected string m_zipFileName;

		/// <summary>
		/// Constructor
		/// </summary>
		public ZipBase()
		{

		}

		/// <summary>
		/// The finalizer calls releaseZip, which skips work after an explicit release.
		/// </summary>
		~ZipBase()
		{
			releaseZip();
		}

		/// <summary>
		/// Prepare for using File.
		/// </summary>
		/// <param name="zipFileName">new or existing file to zip/unzip</param>
		public void Load(string zipFileName)
		{
			m_zipFileName = zipFileName;
			// An existing file is opened and added to; otherwise a new archive is written on save.
			if (File.Exists(zipFileName))
				zip = ZipFile.Read(zipFileName);
			else
				zip = new ZipFile();
		}

		/// <summary>
		/// Prepare for using the file - specifying encoding to use
		/// </summary>
		/// <param name="zipFileName">new or existing file to zip/unzip</param>
		/// <param name="encoding">encoding to use when parsing zip file names</param>
		public void Load(string zipFileName, Encoding encoding)
		{
			m_zipFileName = zipFileName;
			// The encoding applies to both new archives and existing files.
			if (File.Exists(zipFileName))
				zip = ZipFile.Read(zipFileName, new ReadOptions { Encoding = encoding });
			else
				zip = new ZipFile(encoding);
		}

		bool disposed;

		/// <summary>
		/// Frees all resources used by the Zip class, i.e., when
		/// loading and uploading Zip files.
		/// </summary>
		public void releaseZip()
		{
			if (disposed)
				return;

			// Any error from disposing, including when Load never ran and zip is null, is
			// swallowed and still marks this object as disposed.
			try
			{
				zip.Dispose();
				zip = null;
			}
			catch {}

			// Set even when disposal failed, so no second attempt is made.
			disposed = true;
		}

		/// <summary>
		/// Whether the zip has already been released
		/// </summary>
		public bool IsDisposed
		{
			get { return disposed; }
		}

		#region IDisposable Members

		/// <summary>
		/// Releases resources by calling releaseZip()
		/// </summary>
		public void Dispose()
		{
			if (!disposed)
				releaseZip();
		}

		#endregion
	}
}
