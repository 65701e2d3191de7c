using System.Collections.Generic;
using System.Linq;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>
	/// One entry of the hidden conditional text that the tagged text puts into a document
	/// ("previous:checksum:Type:Subtype:Data", see TaggedTextUtilities.FormatConditionalText).
	/// A hidden text can hold several entries; changing Data or a checksum writes the entry back
	/// into the hidden text.
	/// </summary>
	public class TextMetadata
	{
		private readonly InDesign.HiddenText hiddenText;
		/// <summary>The hidden (conditional) text holding the entry.</summary>
		public InDesign.HiddenText HiddenText => hiddenText;
		private readonly InDesign.Text text;
		private readonly BreakingChanges breakingChanges;
		private string previousChecksum;
		private string checksum;
		private string writtenFullContents;

		public TextMetadata(InDesign.HiddenText hiddenText, InDesign.Text text, string contents, string previousChecksum,
			string checksum, BreakingChanges breakingChanges)
		{
			this.hiddenText = hiddenText;
			this.text = text;
			this.breakingChanges = breakingChanges;
			Contents = contents;
			this.previousChecksum = previousChecksum;
			this.checksum = checksum;
			writtenFullContents = FullContents;
		}

		/// <summary>An entry read from the text alone ("previous:checksum:Type:Subtype:Data"), with no hidden text to write back to.</summary>
		public TextMetadata(string fullContents)
		{
			var parts = fullContents.Split(new[] { ':' }, 3);
			previousChecksum = parts[0];
			checksum = parts.ElementAtOrDefault(1) ?? "";
			Contents = parts.ElementAtOrDefault(2) ?? "";
			writtenFullContents = FullContents;
		}

		/// <summary>The entry without its checksums: "Type:Subtype:Data".</summary>
		public string Contents { get; private set; }

		/// <summary>The entry as it stands in the document, checksums first.</summary>
		public string FullContents => previousChecksum + ":" + checksum + ":" + Contents;

		public string Type => Field(0);
		public string Subtype => Field(1);

		/// <summary>All after "Type:Subtype:".</summary>
		public string Data
		{
			get => Contents.Split(new[] { ':' }, 3).ElementAtOrDefault(2);
			set
			{
				Contents = Type + ":" + Subtype + ":" + value;
				WriteBack();
			}
		}

		public string PreviousChecksum
		{
			get => previousChecksum;
			set { previousChecksum = value; WriteBack(); }
		}

		public string Checksum
		{
			get => checksum;
			set { checksum = value; WriteBack(); }
		}

		/// <summary>Where the hidden text stands in its story.</summary>
		public InDesign.InsertionPoint StartOffset => hiddenText.StoryOffset;

		/// <summary>The names of the conditions the entry's text has (HiddenNote, HiddenChapter, ...).</summary>
		public IEnumerable<string> ConditionNames =>
			(text.AppliedConditions as object[] ?? new object[0]).OfType<InDesign.Condition>().Select(c => c.Name);

		/// <summary>Takes the entry out of its hidden text.</summary>
		public void Delete()
		{
			var all = text.IDContents();
			var index = all.IndexOf(writtenFullContents, System.StringComparison.Ordinal);
			if (index >= 0)
				text.Contents = all.Remove(index, writtenFullContents.Length);
		}

		public static List<TextMetadata> ConvertTableToPAHiddenTexts(InDesign.Table table, BreakingChanges breakingChanges) =>
			ConditionalTextMetadataUtilities.ConvertConditionalTextsToPAHiddenText(table.HiddenTexts, breakingChanges);

		public static List<TextMetadata> ConvertTablesToPAHiddenTexts(InDesign.Tables tables, BreakingChanges breakingChanges) =>
			tables.IDToList().SelectMany(t => ConvertTableToPAHiddenTexts(t, breakingChanges)).ToList();

		public override string ToString() => FullContents;

		private string Field(int index) => Contents.Split(new[] { ':' }, 3).ElementAtOrDefault(index);

		private void WriteBack()
		{
			var all = text.IDContents();
			var index = all.IndexOf(writtenFullContents, System.StringComparison.Ordinal);
			if (index < 0)
				return;
			text.Contents = all.Remove(index, writtenFullContents.Length).Insert(index, FullContents);
			writtenFullContents = FullContents;
		}
	}
}
