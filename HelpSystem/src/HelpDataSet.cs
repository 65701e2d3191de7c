using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;

namespace HelpSystem
{
	/// <summary>
	/// The help topics: one row per question and answer in one language. Rows that translate each
	/// other share a TranslationLink; Tags (space separated) tie topics to forms ("form:Name") and
	/// mark guides ("guide:Name").
	/// </summary>
	public class HelpDataSet : DataSet
	{
		public HelpDataSet()
		{
			DataSetName = "HelpDataSet";
			HelpItems = new HelpItemsDataTable();
			Tables.Add(HelpItems);
		}

		public HelpItemsDataTable HelpItems { get; }

		public class HelpItemsDataTable : DataTable, IEnumerable<HelpItemsRow>
		{
			internal static readonly string[] TextColumns =
				{ "Id", "Language", "TranslationLink", "Tags", "Question", "Answer", "Keywords", "CreatedBy", "ModifiedBy" };

			public HelpItemsDataTable() : base("HelpItems")
			{
				foreach (var name in TextColumns)
					Columns.Add(name, typeof(string));
				Columns.Add("Modified", typeof(DateTime));
				PrimaryKey = new[] { Columns["Id"] };
			}

			public int Count => Rows.Count;

			public HelpItemsRow this[int index] => (HelpItemsRow)Rows[index];

			public HelpItemsRow FindById(string id) => (HelpItemsRow)Rows.Find(id);

			public HelpItemsRow NewHelpItemsRow() => (HelpItemsRow)NewRow();

			protected override Type GetRowType() => typeof(HelpItemsRow);

			protected override DataRow NewRowFromBuilder(DataRowBuilder builder) => new HelpItemsRow(builder);

			protected override DataTable CreateInstance() => new HelpItemsDataTable();

			public IEnumerator<HelpItemsRow> GetEnumerator()
			{
				foreach (DataRow row in Rows)
					yield return (HelpItemsRow)row;
			}

			IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
		}

		public class HelpItemsRow : DataRow
		{
			internal HelpItemsRow(DataRowBuilder builder) : base(builder)
			{
			}

			private string Text(string column) => this[column] as string ?? "";

			public string Id { get => Text("Id"); set => this["Id"] = value; }

			public string Language { get => Text("Language"); set => this["Language"] = value; }

			public string TranslationLink { get => Text("TranslationLink"); set => this["TranslationLink"] = value; }

			public string Tags { get => Text("Tags"); set => this["Tags"] = value; }

			public string Question { get => Text("Question"); set => this["Question"] = value; }

			/// <summary>The answer in wiki text.</summary>
			public string Answer { get => Text("Answer"); set => this["Answer"] = value; }

			public string Keywords { get => Text("Keywords"); set => this["Keywords"] = value; }

			public string CreatedBy { get => Text("CreatedBy"); set => this["CreatedBy"] = value; }

			public string ModifiedBy { get => Text("ModifiedBy"); set => this["ModifiedBy"] = value; }

			public DateTime Modified { get => this["Modified"] as DateTime? ?? DateTime.MinValue; set => this["Modified"] = value; }

			public IEnumerable<string> TagList => Tags.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
		}
	}
}
