using System;
using System.Drawing;
using System.Windows.Forms;
using InDesign;
using NetLoc;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// Every metadata item of a document (the settings the program keeps in it), with the value it
	/// was made with and its value now, which can be edited (support's "advanced" editing).
	/// </summary>
	public class AdvancedEditDocumentMetadataForm : SimpleDialogForm
	{
		private readonly DataGridView uiMetadataGrid = new DataGridView
		{
			AllowUserToAddRows = false, AllowUserToDeleteRows = false, RowHeadersVisible = false, Height = 420,
			AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
		};
		private readonly DocumentMetadata metadata;

		public AdvancedEditDocumentMetadataForm(Document idDoc) : base("Edit Document Metadata", new Size(720, 500))
		{
			Text = idDoc.Name + " - " + Text;
			metadata = DocumentMetadata.Metadata(idDoc);
			var original = DocumentMetadata.OriginalMetadata(idDoc);
			uiMetadataGrid.Columns.Add("Name", Localizer.Str("Name"));
			uiMetadataGrid.Columns.Add("Original", Localizer.Str("Original Value"));
			uiMetadataGrid.Columns.Add("Current", Localizer.Str("Current Value"));
			uiMetadataGrid.Columns[0].ReadOnly = true;
			uiMetadataGrid.Columns[1].ReadOnly = true;
			foreach (MtData item in Enum.GetValues(typeof(MtData)))
				uiMetadataGrid.Rows.Add(item.ToString(), original[item], metadata[item]);
			AddRow(null, uiMetadataGrid);
		}

		/// <summary>The current values are written back (an unchanged value leaves the document unchanged).</summary>
		protected override bool Accept()
		{
			uiMetadataGrid.EndEdit();
			foreach (DataGridViewRow row in uiMetadataGrid.Rows)
				metadata[(MtData)Enum.Parse(typeof(MtData), (string)row.Cells[0].Value)] = (string)row.Cells[2].Value ?? "";
			return true;
		}
	}
}
