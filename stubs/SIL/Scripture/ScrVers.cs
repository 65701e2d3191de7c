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

		/// <summary>The versification of a name known to Versification.Table (a type's name or a loaded file).</summary>
		public ScrVers(string name) : this(Versification.Table.Implementation.Get(name))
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

		public int GetLastBook() => data.GetLastBook();

		public int GetLastChapter(int bookNum) => data.GetLastChapter(bookNum);

		public int GetLastVerse(int bookNum, int chapterNum) => data.GetLastVerse(bookNum, chapterNum);

		/// <summary>Sets vref to a new reference: the same verse moved into this versification (vref's object is left as it is).</summary>
		public void ChangeVersification(ref VerseRef vref)
		{
			VerseRef changed = vref.Clone();
			changed.ChangeVersification(this);
			vref = changed;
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
