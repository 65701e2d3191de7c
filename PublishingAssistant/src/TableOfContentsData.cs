using System.IO;
using PtxUtils;
using PublishingAssistant.Utilities;
using SIL.Scripture;

namespace PublishingAssistant
{
	/// <summary>
	/// Holds data specific to the TableOfContents.xml used by the TableOfContentsGenerator
	/// </summary>
	public class TableOfContentsData
	{
		#region Serialized fields

		public int FileVersion;
		/// <summary>
		/// Keyed by string; the shown code does not fix what the key is.
		/// </summary>
		public SerializableDictionary<string, TableOfContentsDataItem> Data;

		#endregion

		/// <summary>
		/// Set only by Load, so an instance built with the public constructor has no path to save
		/// to.
		/// </summary>
		private string savePath;

		public TableOfContentsData()
		{
			// Created here so a fresh instance has an empty, non-null dictionary before any item
			// is added.
			Data = new SerializableDictionary<string, TableOfContentsDataItem>();
		}

		public void Save()
		{
			Memento.SetXml(this, savePath);
		}

		public static TableOfContentsData Load(string jobDirectory)
		{
			var loadPath = PathUtilities.GetTableOfContentsDataPath(jobDirectory);

			// A missing file is not an error: new data is returned and the file is only created
			// when Save is called.
			if (!File.Exists(loadPath))
			{
				var newData = new TableOfContentsData();
				newData.FileVersion = 1;
				newData.savePath = loadPath;

				return newData;
			}

			// A file that exists but yields null from Memento.GetXml falls back to empty data;
			// unlike the missing-file branch, FileVersion stays 0 here.
			var data = Memento.GetXml<TableOfContentsData>(loadPath) ?? new TableOfContentsData();
			// savePath is not serialized state, so it must be set after every load or Save would
			// write to a null path.
			data.savePath = loadPath;

			return data;
		}
	}

	/// <summary>
	/// Holds data about a single job and book.
	/// </summary>
	public class TableOfContentsDataItem
	{
		#region Miscellaneous fields

		/// <summary>
		/// the filename of the item to generate TOC code for
		/// </summary>
		public string FileName;
		/// <summary>
		/// the 3-letter book code of the item
		/// </summary>
		public string BookCode;
		/// <summary>
		/// The default description for a book in the TOC
		/// </summary>
		public string LongName;
		/// <summary>
		/// Short name for a book in the TOC
		/// </summary>
		public string ShortName;
		/// <summary>
		/// The default abbreviation for a book in the TOC
		/// </summary>
		public string Abbreviation;
		/// <summary>
		/// The default header for a book in the TOC
		/// </summary>
		public string Header;
		/// <summary>
		/// Alternate heading 
		/// </summary>
		public string Alternate1;
		/// <summary>
		/// second alternate heading
		/// </summary>
		public string Alternate2;
		/// <summary>
		/// third alternate heading
		/// </summary>
		public string Alternate3;
		/// <summary>
		/// The default description for a book in the TOC
		/// </summary>
		public string LongNameSecondary;
		/// <summary>
		/// Short name for a book in the TOC
		/// </summary>
		public string ShortNameSecondary;
		/// <summary>
		/// The default abbreviation for a book in the TOC
		/// </summary>
		public string AbbreviationSecondary;
		/// <summary>
		/// The default header for a book in the TOC
		/// </summary>
		public string HeaderSecondary;
		/// <summary>
		/// Alternate heading 
		/// </summary>
		public string Alternate1Secondary;
		/// <summary>
		/// second alternate heading
		/// </summary>
		public string Alternate2Secondary;
		/// <summary>
		/// third alternate heading
		/// </summary>
		public string Alternate3Secondary;

		#endregion

	}
}
