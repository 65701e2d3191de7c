using System;
using NetLoc;
using Paratext.Data;
using PtxUtils;
using SIL.Scripture;

namespace Paratext.Base.ScriptureEditor
{
	/// <summary>
	/// Loads the text of the Scripture editor from its source as the user moves through it, and saves what was
	/// changed. The text is loaded a chapter at a time; before another chapter is loaded, changes are saved or
	/// dropped as the editor's owner decides (<see cref="SaveRequested"/>).
	/// </summary>
	public class UsfmEditorTextLoader : IDisposable
	{
		public delegate SaveRequestedServices.SaveRequestedResult SaveRequested();

		public enum EditableStates
		{
			Editable,
			/// <summary>The view does not allow editing.</summary>
			Readonly,
			/// <summary>The project, or the user's permissions in it, do not allow editing here.</summary>
			ProjectReadonly,
			/// <summary>An unlicensed project may only be edited in its first chapters.</summary>
			OutsideLimitedProjectBounds,
		}

		private readonly UsfmMultiPaneControl pane;
		private readonly IGetText getText;
		private readonly IPutText putText;
		private readonly ScrText scrText;
		private readonly bool doMapping;
		private readonly SaveRequested saveRequested;
		private VerseRef loadedChapter;
		private string loadedUsfm;
		private bool textPresent;

		/// <param name="putText">where changes are saved; null for a view that cannot be edited</param>
		public UsfmEditorTextLoader(UsfmMultiPaneControl pane, IGetText getText, IPutText putText, ScrText scrText, bool doMapping,
			SaveRequested saveRequested, bool isModuleSpecification)
		{
			this.pane = pane;
			this.getText = getText;
			this.putText = putText;
			this.scrText = scrText;
			this.doMapping = doMapping;
			this.saveRequested = saveRequested;
			IsModuleSpecification = isModuleSpecification;
			pane.UsfmChanged += Pane_UsfmChanged;
		}

		public bool IsModuleSpecification { get; }

		/// <summary>What the editor is to say the text being saved is.</summary>
		public static string GetSaveRequestedMessageSubject(ScrText scrText, VerseRef reference)
		{
			return scrText == null ? "" : scrText.Name + " " + reference.Book + " " + reference.Chapter;
		}

		/// <summary>Whether the text loaded can be changed, and if not why.</summary>
		public EditableStates EditableState
		{
			get
			{
				if (putText == null)
					return EditableStates.Readonly;
				if (!scrText.Settings.Editable || loadedChapter.IsDefault ||
					!scrText.Permissions.CanEdit(loadedChapter.BookNum, loadedChapter.ChapterNum, scrText.Settings.Versification))
				{
					return EditableStates.ProjectReadonly;
				}
				return EditableStates.Editable;
			}
		}

		/// <summary>Whether the text was changed since it was loaded or saved.</summary>
		public bool Modified => pane.Edited && loadedUsfm != null &&
			UsfmToken.NormalizeUsfm(scrText, loadedChapter.BookNum, pane.Usfm?.ToString() ?? "") != loadedUsfm;

		/// <summary>Whether there is text in the editor.</summary>
		public bool TextPresent
		{
			get => textPresent;
			private set
			{
				if (textPresent == value)
					return;
				textPresent = value;
				TextPresentChanged?.Invoke(this, new TextPresentChangedEventArgs(value));
			}
		}

		/// <summary>
		/// Makes sure the chapter of the reference is the one loaded. Changes to the chapter loaded before are
		/// saved (or dropped) first; false when the user cancels, and the text stays.
		/// </summary>
		public bool EnsureLoaded(VerseRef verseRef, bool byChapter)
		{
			if (!loadedChapter.IsDefault && loadedChapter.BookNum == verseRef.BookNum && loadedChapter.ChapterNum == verseRef.ChapterNum)
				return true;
			if (Modified)
			{
				var result = saveRequested?.Invoke() ?? SaveRequestedServices.SaveRequestedResult.Save;
				if (result == SaveRequestedServices.SaveRequestedResult.Cancel)
					return false;
				if (result == SaveRequestedServices.SaveRequestedResult.Save && Save(false, false) == LockRequestResult.Cancel)
					return false;
			}

			var chapter = new VerseRef(verseRef.BookNum, verseRef.ChapterNum, 0, verseRef.Versification ?? scrText.Settings.Versification);
			string usfm = getText.GetText(chapter, true, doMapping) ?? "";
			loadedChapter = chapter;
			loadedUsfm = UsfmToken.NormalizeUsfm(scrText, chapter.BookNum, usfm);
			pane.LockHeld = EditableState == EditableStates.Editable;
			pane.SetLoadedText(chapter, EditableState == EditableStates.Editable, usfm);
			TextPresent = usfm.Trim().Length > 0;
			return true;
		}

		/// <summary>
		/// Saves the changes (asking the user first when <paramref name="prompt"/>); Cancel when the user
		/// cancels or the text could not be locked.
		/// </summary>
		public LockRequestResult Save(bool prompt, bool forceSave)
		{
			if (!forceSave && !Modified || loadedChapter.IsDefault)
				return LockRequestResult.Success;
			if (prompt)
			{
				var result = saveRequested?.Invoke() ?? SaveRequestedServices.SaveRequestedResult.Save;
				if (result == SaveRequestedServices.SaveRequestedResult.Cancel)
					return LockRequestResult.Cancel;
				if (result == SaveRequestedServices.SaveRequestedResult.DoNotSave)
					return LockRequestResult.Success;
			}
			if (putText == null)
				return LockRequestResult.Failed;

			string newUsfm = UsfmToken.NormalizeUsfm(scrText, loadedChapter.BookNum, pane.Usfm?.ToString() ?? "");
			var beforeSave = new BeforeSaveEventArgs(loadedUsfm, newUsfm);
			BeforeSave?.Invoke(this, beforeSave);
			if (beforeSave.Revert)
			{
				Revert();
				return LockRequestResult.Success;
			}

			var writeLock = scrText.ObtainLock(loadedChapter.BookNum, loadedChapter.ChapterNum, this);
			if (writeLock == null)
				return LockRequestResult.Cancel;
			try
			{
				putText.PutText(loadedChapter.BookNum, loadedChapter.ChapterNum, false, newUsfm, writeLock);
				loadedUsfm = newUsfm;
				pane.ClearEdited();
				return LockRequestResult.Success;
			}
			catch (Exception e)
			{
				SaveError?.Invoke(this, new SaveErrorEventArgs(string.Format(Localizer.Str("The changes to {0} could not be saved: {1}"),
					GetSaveRequestedMessageSubject(scrText, loadedChapter), e.Message)));
				return LockRequestResult.Failed;
			}
			finally
			{
				writeLock.Release();
			}
		}

		/// <summary>Shows the text as it was loaded or last saved, dropping the changes.</summary>
		public void Revert()
		{
			if (loadedUsfm != null)
				pane.SetLoadedText(loadedChapter, EditableState == EditableStates.Editable, loadedUsfm);
		}

		private void Pane_UsfmChanged(object sender, EventArgs e)
		{
			var state = EditableState;
			if (state == EditableStates.Editable)
				return;
			EditBlocked?.Invoke(this, new EditBlockedEventArgs(state));
			Revert();
		}

		public void Dispose()
		{
			pane.UsfmChanged -= Pane_UsfmChanged;
		}

		public event EventHandler<EditBlockedEventArgs> EditBlocked;
		public event EventHandler<SaveErrorEventArgs> SaveError;
		public event EventHandler<BeforeSaveEventArgs> BeforeSave;
		public event EventHandler<TextPresentChangedEventArgs> TextPresentChanged;
	}

	/// <summary>An edit was refused: why the text may not be changed.</summary>
	public class EditBlockedEventArgs : EventArgs
	{
		public EditBlockedEventArgs(UsfmEditorTextLoader.EditableStates editableState)
		{
			EditableState = editableState;
		}

		public UsfmEditorTextLoader.EditableStates EditableState { get; }
	}

	public class SaveErrorEventArgs : EventArgs
	{
		public SaveErrorEventArgs(string message)
		{
			Message = message;
		}

		public string Message { get; }
	}

	/// <summary>The text before and after the changes about to be saved; a listener sets Revert to drop them.</summary>
	public class BeforeSaveEventArgs : EventArgs
	{
		public BeforeSaveEventArgs(string oldUsfm, string newUsfm)
		{
			OldUsfm = oldUsfm;
			NewUsfm = newUsfm;
		}

		public string OldUsfm { get; }
		public string NewUsfm { get; }
		public bool Revert { get; set; }
	}

	public class TextPresentChangedEventArgs : EventArgs
	{
		public TextPresentChangedEventArgs(bool textPresent)
		{
			TextPresent = textPresent;
		}

		public bool TextPresent { get; }
	}

	/// <summary>What to do with the changes of an editor that is about to show another text or close.</summary>
	public static class SaveRequestedServices
	{
		public enum SaveRequestedResult
		{
			Save,
			DoNotSave,
			Cancel,
		}

		/// <summary>Saves or drops the changes as the editor is set to, otherwise asks the user.</summary>
		public static SaveRequestedResult HandleSaveRequested(ISaveRequested editor)
		{
			if (editor.AutoSaveChanges)
				return SaveRequestedResult.Save;
			if (editor.AutoDoNotSaveChanges)
				return SaveRequestedResult.DoNotSave;
			var answer = Alert.Show(string.Format(Localizer.Str("Do you want to save your changes to {0}?"), editor.SaveRequestedMessageSubject),
				Localizer.Str("Paratext"), AlertButtons.YesNoCancel, AlertLevel.Warning);
			return answer == AlertResult.Yes ? SaveRequestedResult.Save : answer == AlertResult.No ? SaveRequestedResult.DoNotSave : SaveRequestedResult.Cancel;
		}
	}
}
