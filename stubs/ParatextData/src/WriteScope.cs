// Replacement of outside code: what a write touches, the write-lock manager that tells listeners of
// writes, and the selection of Scripture text, written from the callers in this repo.
using System;
using System.Collections.Generic;
using System.Linq;
using SIL.Scripture;

namespace Paratext.Data
{
	/// <summary>
	/// What a write touches: a project's data (its text, or a verse range of it) or files. An empty scope
	/// (new WriteScope()) stands for everything.
	/// </summary>
	public sealed class WriteScope
	{
		/// <summary>Everything.</summary>
		public WriteScope()
		{
		}

		private WriteScope(string scrTextName, int bookNum, int chapterNum, bool files)
		{
			ScrTextName = scrTextName;
			BookNum = bookNum;
			ChapterNum = chapterNum;
			IsFiles = files;
		}

		/// <summary>The project (null: every project).</summary>
		public string ScrTextName { get; }
		/// <summary>The book (0: every book).</summary>
		public int BookNum { get; }
		/// <summary>The chapter (0: every chapter).</summary>
		public int ChapterNum { get; }
		/// <summary>Only the project's other files, not its text.</summary>
		public bool IsFiles { get; }

		/// <summary>All the data of a project.</summary>
		public static WriteScope ProjectData(ScrText scrText) => new WriteScope(scrText.Name, 0, 0, false);

		/// <summary>The other files of a project.</summary>
		public static WriteScope ProjectFiles(ScrText scrText) => ProjectFiles(scrText.Name);

		public static WriteScope ProjectFiles(string scrTextName) => new WriteScope(scrTextName, 0, 0, true);

		/// <summary>A book or chapter of a project's text.</summary>
		public static WriteScope ProjectText(ScrText scrText, int bookNum, int chapterNum = 0) => new WriteScope(scrText.Name, bookNum, chapterNum, false);

		public bool ContainsEntireProject() => ScrTextName == null || (BookNum == 0 && !IsFiles);

		/// <summary>Whether everything the other scope touches lies within this one.</summary>
		public bool Contains(WriteScope other)
		{
			if (ScrTextName == null)
				return true;
			if (other.ScrTextName == null || !SameProject(other.ScrTextName) || other.IsFiles != IsFiles && BookNum != 0)
				return false;
			if (BookNum == 0)
				return true;
			return other.BookNum == BookNum && (ChapterNum == 0 || other.ChapterNum == ChapterNum);
		}

		/// <summary>Whether the two scopes touch anything in common.</summary>
		public bool Overlaps(WriteScope other)
		{
			if (other == null)
				return false;
			if (ScrTextName == null || other.ScrTextName == null)
				return true;
			if (!SameProject(other.ScrTextName))
				return false;
			if (BookNum == 0 || other.BookNum == 0)
				return true;
			return BookNum == other.BookNum && (ChapterNum == 0 || other.ChapterNum == 0 || ChapterNum == other.ChapterNum);
		}

		/// <summary>Whether this scope touches the verses first..last of a project.</summary>
		public bool OverlapsVerseRange(string scrTextName, VerseRef first, VerseRef last)
		{
			if (ScrTextName == null)
				return true;
			if (!SameProject(scrTextName) || IsFiles)
				return false;
			if (BookNum == 0)
				return true;
			int start = ChapterNum == 0 ? BookNum * 1000 : BookNum * 1000 + ChapterNum;
			int end = ChapterNum == 0 ? BookNum * 1000 + 999 : start;
			return start <= last.BBBCCC && end >= first.BBBCCC;
		}

		private bool SameProject(string name) => string.Equals(ScrTextName, name, StringComparison.OrdinalIgnoreCase);
	}

	public delegate void ChangeListenerDelegate(WriteLock writeLock, WriteScope writeScope);

	/// <summary>A lock on what a write touches, taken before writing it.</summary>
	public sealed class WriteLock : IDisposable
	{
		internal WriteLock(WriteScope scope, string description, object owner)
		{
			Scope = scope;
			Description = description ?? "";
			Owner = owner;
		}

		public WriteScope Scope { get; }
		public string Description { get; }
		public object Owner { get; }
		public bool Active { get; private set; } = true;

		public void Release() => Dispose();

		/// <summary>Releases the lock and tells the listeners of writes that what it covers (or the given part of it) changed.</summary>
		public void ReleaseAndNotify(WriteScope changed = null)
		{
			Release();
			WriteLockManager.Default.OnChanged(this, changed ?? Scope);
		}

		public void Dispose() => Active = false;
	}

	/// <summary>Tells listeners about writes to projects.</summary>
	public class WriteLockManager
	{
		private readonly List<Tuple<ChangeListenerDelegate, WriteScope>> listeners = new List<Tuple<ChangeListenerDelegate, WriteScope>>();

		public static WriteLockManager Default { get; } = new WriteLockManager();

		/// <summary>Listens for writes that overlap the scope.</summary>
		public void AddChangeListener(ChangeListenerDelegate listener, bool reloadFirst, WriteScope data = null, int scopes = 0)
		{
			lock (listeners)
				listeners.Add(Tuple.Create(listener, data ?? new WriteScope()));
		}

		public void RemoveChangeListener(ChangeListenerDelegate listener)
		{
			lock (listeners)
				listeners.RemoveAll(l => l.Item1 == listener);
		}

		/// <summary>
		/// A lock on the scope. Writes here are made at once (nothing waits), so a lock is always given; it
		/// names who holds it for the listeners of the write.
		/// </summary>
		public WriteLock ObtainLock(WriteScope scope, string description = "", object owner = null, bool exclusive = false)
		{
			return new WriteLock(scope, description, owner);
		}

		/// <summary>Tells the listeners whose scope overlaps that a write was made.</summary>
		internal void OnChanged(WriteLock writeLock, WriteScope scope)
		{
			List<Tuple<ChangeListenerDelegate, WriteScope>> copy;
			lock (listeners)
				copy = listeners.ToList();
			foreach (var listener in copy.Where(l => l.Item2.Overlaps(scope)))
				listener.Item1(writeLock, scope);
		}
	}

	/// <summary>
	/// A selection in a verse's USFM: the selected text, where it starts in the verse, and the text around it
	/// (so that it can be found again after edits).
	/// </summary>
	public class ScriptureSelection
	{
		/// <summary>How much text around the selection is kept.</summary>
		public const int ContextLength = 30;

		public ScriptureSelection(VerseRef verseRef, string selectedText, int startPosition, string contextBefore = "", string contextAfter = "")
		{
			VerseRef = verseRef;
			SelectedText = selectedText ?? "";
			StartPosition = startPosition;
			ContextBefore = contextBefore ?? "";
			ContextAfter = contextAfter ?? "";
		}

		public VerseRef VerseRef { get; private set; }

		internal void SetVersification(ScrVers versification)
		{
			VerseRef verseRef = VerseRef.Clone();
			verseRef.ChangeVersification(versification);
			VerseRef = verseRef;
		}
		public VerseRef EndVerseRef => VerseRef;
		public string SelectedText { get; }
		public int StartPosition { get; }
		public string ContextBefore { get; }
		public string ContextAfter { get; }

		/// <summary>The same selection with its reference in the given versification.</summary>
		public ScriptureSelection ChangeVersification(ScrVers versification)
		{
			VerseRef verseRef = VerseRef.Clone();
			verseRef.ChangeVersification(versification);
			return new ScriptureSelection(verseRef, SelectedText, StartPosition, ContextBefore, ContextAfter);
		}

		/// <summary>
		/// Widens a selection to whole words: characters that form words are moved from the end of the text
		/// before into the selection (not past the verse number at the end of the text before, whose length is
		/// verseNumberLength), and from the start of the text after.
		/// </summary>
		public static void ExpandToNearestWord(CharacterCategorizer cc, ref int beforeLength, ref string before,
			ref string selection, ref string after, int verseNumberLength)
		{
			int keep = before.Length;
			while (keep > verseNumberLength && cc.IsWordFormingCharacter(before[keep - 1]))
				keep--;
			selection = before.Substring(keep) + selection;
			before = before.Substring(0, keep);
			int take = 0;
			while (take < after.Length && cc.IsWordFormingCharacter(after[take]))
				take++;
			selection += after.Substring(0, take);
			after = after.Substring(take);
			beforeLength = before.Length;
		}

		public override string ToString() => VerseRef + " \"" + SelectedText + "\"";
	}
}
