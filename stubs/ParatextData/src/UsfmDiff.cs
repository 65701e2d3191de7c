// Replacement of outside code: the tokens of a difference between two USFM texts and a word diff as note text,
// written from the callers in this repo (005 UsfmDiff/DiffToXml: DiffToken.Op/Id, used as UsfmToken; DiffTokenOps.Add/Remove;
// 005 CommentHtmlBuilderUI: DiffToken.GetDiffString).
namespace Paratext.Data.UsfmDiff
{
	/// <summary>What a difference did with a token.</summary>
	public enum DiffTokenOps
	{
		/// <summary>In both texts.</summary>
		Retain,
		/// <summary>Only in the newer text.</summary>
		Add,
		/// <summary>Only in the older text.</summary>
		Remove,
	}

	/// <summary>A USFM token of a difference, with what the difference did with it and the id of its change.</summary>
	public class DiffToken : UsfmToken
	{
		public DiffToken(UsfmToken token, DiffTokenOps op, string id)
			: base(token.Type, token.Marker, token.Text, token.EndMarker, token.Data)
		{
			Attributes = token.Attributes;
			Op = op;
			Id = id;
		}

		public DiffTokenOps Op { get; }

		/// <summary>The id of the change the token belongs to (the same for the tokens of one change).</summary>
		public string Id { get; }

		/// <summary>
		/// The differences between two USFM texts word by word (found by DiffPlex), as the content of a note: a
		/// paragraph in which removed words stand in &lt;strikethrough&gt;&lt;color&gt; and added words in &lt;bold&gt;&lt;color&gt;.
		/// </summary>
		public static string GetDiffString(ScrText scrText, int bookNum, string oldUsfm, string newUsfm)
		{
			string[] oldWords = Words(oldUsfm), newWords = Words(newUsfm);
			var diff = DiffPlex.Differ.Instance.CreateLineDiffs(string.Join("\n", oldWords), string.Join("\n", newWords), false);
			var result = new System.Text.StringBuilder("<p>");
			int next = 0;
			foreach (var block in diff.DiffBlocks)
			{
				AppendWords(result, oldWords, next, block.DeleteStartA, null);
				AppendWords(result, oldWords, block.DeleteStartA, block.DeleteStartA + block.DeleteCountA, "strikethrough");
				AppendWords(result, newWords, block.InsertStartB, block.InsertStartB + block.InsertCountB, "bold");
				next = block.DeleteStartA + block.DeleteCountA;
			}
			AppendWords(result, oldWords, next, oldWords.Length, null);
			return result.Append("</p>").ToString();
		}

		private static string[] Words(string usfm) => (usfm ?? "").Split((char[])null, System.StringSplitOptions.RemoveEmptyEntries);

		private static void AppendWords(System.Text.StringBuilder result, string[] words, int start, int end, string element)
		{
			for (int i = start; i < end && i < words.Length; i++)
			{
				string text = System.Security.SecurityElement.Escape(words[i]) + " ";
				result.Append(element == null ? text : "<" + element + "><color>" + text + "</color></" + element + ">");
			}
		}
	}
}
