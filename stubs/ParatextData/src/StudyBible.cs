// Replacement of outside code: a study-Bible addition (a change laid over a project's text), written from
// the callers in this repo (UsfmModify.Attachment/Type/UsfmContent/Guid/DeepClone/SetUsfmContent).
using System;
using SIL.Scripture;

namespace Paratext.Data.StudyBible
{
	public enum ModificationType
	{
		AddUsfm,
		AddParagraph,
		AddSidebar,
		ReplaceParagraph,
		ReplaceNote,
		HideParagraph,
		HideNote,
	}

	public enum AttachmentType
	{
		VerseStart,
		VerseEnd,
		Paragraph,
		Selection,
		Word,
	}

	/// <summary>Where an addition is attached: a verse, and the text around the attachment point.</summary>
	public class UsfmAttachment
	{
		public UsfmAttachment(AttachmentType type, VerseRef verseRef)
		{
			Type = type;
			VerseRefStr = verseRef.ToString();
			BookNum = verseRef.BookNum;
		}

		public AttachmentType Type { get; set; }
		public string VerseRefStr { get; set; }
		public int BookNum { get; set; }
		public string BeforeContext { get; set; } = "";
		public string AfterContext { get; set; } = "";
		/// <summary>Among additions at the same point: how many there are and which this is.</summary>
		public int AdjacentCount { get; set; }
		public int AdjacentIndex { get; set; }
		/// <summary>Among equal contexts in the verse: which one is meant, and how many there are.</summary>
		public int[] DuplicatesIndexs { get; set; } = new int[0];
		public int[] DuplicatesTotals { get; set; } = new int[0];

		public VerseRef GetVerseRef(ScrVers versification) => new VerseRef(VerseRefStr, versification);

		/// <summary>The verse in the project's versification.</summary>
		public VerseRef GetVerseRef(ScrText scrText) => GetVerseRef(scrText.Settings.Versification);

		public UsfmAttachment Clone() => (UsfmAttachment)MemberwiseClone();
	}

	/// <summary>One addition: its kind, its attachment point and its USFM.</summary>
	public class UsfmModify
	{
		public UsfmModify(Guid guid, ModificationType type, UsfmAttachment attachment, string usfmContent)
		{
			Guid = guid;
			Type = type;
			Attachment = attachment;
			UsfmContent = usfmContent ?? "";
		}

		public Guid Guid { get; }
		public ModificationType Type { get; set; }
		public UsfmAttachment Attachment { get; set; }
		public string UsfmContent { get; private set; }
		public bool Deleted { get; set; }

		public void SetUsfmContent(string usfm) => UsfmContent = usfm ?? "";

		/// <summary>Sets the content in standard USFM form (by the stylesheet of the project's book).</summary>
		public void SetUsfmContent(string usfm, ScrText scrText, int bookNum) =>
			UsfmContent = string.IsNullOrEmpty(usfm) ? "" : UsfmToken.NormalizeUsfm(scrText, bookNum, usfm).Trim();

		/// <summary>A sidebar (\esb ... \esbe) addition.</summary>
		public bool IsSidebar() => Type == ModificationType.AddSidebar;

		/// <param name="newGuid">the copy is another addition (a new id)</param>
		public UsfmModify DeepClone(bool newGuid = false) =>
			new UsfmModify(newGuid ? Guid.NewGuid() : Guid, Type, Attachment?.Clone(), UsfmContent) { Deleted = Deleted };
	}
}
