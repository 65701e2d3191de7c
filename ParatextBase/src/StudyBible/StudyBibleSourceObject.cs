using System.Collections.Generic;
using Paratext.Base.ScriptureEditor;
using Paratext.Data.StudyBible;

namespace Paratext.Base.StudyBible
{
	/// <summary>
	/// What a pane of a study-Bible additions project shows: the USFM of the text with the additions laid
	/// over it. A new object is given to the pane whenever the additions change (it then rebuilds what it shows).
	/// </summary>
	public class StudyBibleSourceObject
	{
		private readonly string usfm;

		public StudyBibleSourceObject(string usfm, List<UsfmModify> additions, UsfmPane pane = null)
		{
			this.usfm = usfm ?? "";
			Additions = additions ?? new List<UsfmModify>();
			Pane = pane;
		}

		public List<UsfmModify> Additions { get; }

		/// <summary>The pane the object is shown in (null when not known).</summary>
		public UsfmPane Pane { get; }

		/// <summary>The USFM of the text without the additions.</summary>
		public override string ToString() => usfm;
	}

	/// <summary>A selection within one addition: the addition, the element showing it and the offset of the selection in it.</summary>
	public class StudyBibleUsfmSelection : UsfmSelection
	{
		public StudyBibleUsfmSelection(UsfmSelection selection, System.Guid selectedAddition, string elementId, uint charOffset)
			: base(selection.Before, selection.Selection, selection.After)
		{
			SelectedAddition = selectedAddition;
			ElementId = elementId;
			CharOffset = charOffset;
		}

		public StudyBibleUsfmSelection(string before, string selection, string after, System.Guid selectedAddition, string elementId)
			: this(new UsfmSelection(before, selection, after), selectedAddition, elementId, (uint)(before ?? "").Length)
		{
		}

		public System.Guid SelectedAddition { get; }

		public string ElementId { get; }

		/// <summary>Characters of the addition's USFM before the selection.</summary>
		public uint CharOffset { get; }
	}
}
