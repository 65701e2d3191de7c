using System;
using System.Linq;
using System.Windows.Forms;
using Paratext.Data;

namespace Paratext.Base
{
	/// <summary>
	/// Helpers for screens that deal with projects.
	/// </summary>
	public static class ParatextUtils
	{
		/// <summary>
		/// Puts data on the clipboard so it stays there after the program ends; a clipboard that
		/// is busy with another program is tried again a few times.
		/// </summary>
		public static void CopyToClipboard(DataObject data)
		{
			Clipboard.SetDataObject(data, true, 5, 100);
		}

		/// <summary>
		/// Fills a combo box with projects (the ScrText objects are the items) and selects the given one.
		/// </summary>
		/// <param name="combo">the combo box, emptied first</param>
		/// <param name="textToSelect">the project to select; null selects none</param>
		/// <param name="showFullNames">whether each item also shows the project's full name</param>
		/// <param name="include">the kinds of projects listed</param>
		/// <param name="filter">lists, besides those, each other project it accepts; may be null</param>
		public static void FillProjectCombo(ComboBox combo, ScrText textToSelect, bool showFullNames,
			IncludeProjects include, Func<ScrText, bool> filter)
		{
			var included = ScrTextCollection.ScrTexts(include).ToList();
			var projects = ScrTextCollection.ScrTexts(IncludeProjects.Everything)
				.Where(s => included.Contains(s) || (filter != null && filter(s)))
				.OrderBy(s => s.Name, StringComparer.OrdinalIgnoreCase);
			combo.Items.Clear();
			combo.Format -= ShowFullName;
			if (showFullNames)
			{
				combo.FormattingEnabled = true;
				combo.Format += ShowFullName;
			}
			foreach (var scrText in projects)
			{
				combo.Items.Add(scrText);
				if (scrText == textToSelect)
					combo.SelectedItem = scrText;
			}
		}

		private const string FullNameStart = " (";

		/// <summary>Shows a project item as its name followed by its full name in brackets.</summary>
		private static void ShowFullName(object sender, ListControlConvertEventArgs e)
		{
			if (e.ListItem is ScrText scrText)
				e.Value = scrText.Name + FullNameStart + scrText.FullName + ")";
		}

		/// <summary>
		/// The project's short name from the text of a project combo box item.
		/// </summary>
		public static string GetNameFromProjectCombo(string comboText)
		{
			if (comboText == null)
				return null;
			int end = comboText.IndexOf(FullNameStart, StringComparison.Ordinal);
			return end < 0 ? comboText.Trim() : comboText.Substring(0, end).Trim();
		}

		/// <summary>
		/// The project selected in a combo box filled by FillProjectCombo, else the project
		/// named by its text.
		/// </summary>
		public static ScrText GetProjectFromProjectCombo(this ComboBox combo)
		{
			if (combo.SelectedItem is ScrText scrText)
				return scrText;
			string name = GetNameFromProjectCombo(combo.Text);
			return string.IsNullOrEmpty(name) ? null : ScrTextCollection.Find(name);
		}

		/// <summary>
		/// A project can be published when it holds its own text, unlike a resource.
		/// </summary>
		public static bool IsPublishable(ScrText scrText)
		{
			return !scrText.IsResourceProject;
		}
	}
}
