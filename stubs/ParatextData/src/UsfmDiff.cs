// Replacement of outside code: the tokens of a difference between two USFM texts, written from the caller in
// this repo (005 UsfmDiff/DiffToXml: DiffToken.Op/Id, used as UsfmToken; DiffTokenOps.Add/Remove).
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
	}
}
