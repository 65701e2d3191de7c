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
		/// Fills a combo box with projects and selects the given one.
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
			foreach (var scrText in projects)
			{
				var item = new ProjectComboItem(scrText, showFullNames);
				combo.Items.Add(item);
				if (scrText == textToSelect)
					combo.SelectedItem = item;
			}
		}

		/// <summary>
		/// The project's short name from the text of a project combo box item.
		/// </summary>
		public static string GetNameFromProjectCombo(string comboText)
		{
			if (comboText == null)
				return null;
			int end = comboText.IndexOf(ProjectComboItem.FullNameStart, StringComparison.Ordinal);
			return end < 0 ? comboText.Trim() : comboText.Substring(0, end).Trim();
		}

		/// <summary>
		/// The project selected in a combo box filled by FillProjectCombo, else the project
		/// named by its text.
		/// </summary>
		public static ScrText GetProjectFromProjectCombo(this ComboBox combo)
		{
			if (combo.SelectedItem is ProjectComboItem item)
				return item.ScrText;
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

		private class ProjectComboItem
		{
			public const string FullNameStart = " (";

			private readonly bool showFullName;

			public ProjectComboItem(ScrText scrText, bool showFullName)
			{
				ScrText = scrText;
				this.showFullName = showFullName;
			}

			public ScrText ScrText { get; }

			public override string ToString() =>
				showFullName ? ScrText.Name + FullNameStart + ScrText.FullName + ")" : ScrText.Name;
		}
	}
}
