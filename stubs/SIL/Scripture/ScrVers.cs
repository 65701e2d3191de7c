// Replacement of outside code (the general Scripture library's ScrVers), written from its callers in this repo.
using System;

namespace SIL.Scripture
{
	/// <summary>A versification as references carry it; two are equal when they have the same name.</summary>
	public sealed class ScrVers : IEquatable<ScrVers>
	{
		public static readonly ScrVers English = new ScrVers(ScrVersType.English);

		private readonly Versification data;

		public ScrVers(ScrVersType type) : this(Versification.Table.Implementation.Get(type))
		{
		}

		public ScrVers(Versification data)
		{
			this.data = data ?? throw new ArgumentNullException(nameof(data));
		}

		public string Name => data.Name;

		public ScrVersType Type => data.Type;

		/// <summary>The versification file, or "" when the data is built into the library.</summary>
		public string FullPath => data.FullPath;

		public int GetLastChapter(int bookNum) => data.GetLastChapter(bookNum);

		public int GetLastVerse(int bookNum, int chapterNum) => data.GetLastVerse(bookNum, chapterNum);

		/// <summary>Moves the reference (the caller's variable) into this versification.</summary>
		public void ChangeVersification(ref VerseRef vref)
		{
			vref.ChangeVersification(this);
		}

		internal int ToStandard(int bbbcccvvv) => data.ToStandard(bbbcccvvv);

		internal int FromStandard(int bbbcccvvv) => data.FromStandard(bbbcccvvv);

		public bool Equals(ScrVers other) => !ReferenceEquals(other, null) && string.Equals(Name, other.Name, StringComparison.OrdinalIgnoreCase);

		public override bool Equals(object obj) => Equals(obj as ScrVers);

		public override int GetHashCode() => StringComparer.OrdinalIgnoreCase.GetHashCode(Name);

		public static bool operator ==(ScrVers a, ScrVers b) => ReferenceEquals(a, null) ? ReferenceEquals(b, null) : a.Equals(b);

		public static bool operator !=(ScrVers a, ScrVers b) => !(a == b);

		public override string ToString() => Name;
	}
}
