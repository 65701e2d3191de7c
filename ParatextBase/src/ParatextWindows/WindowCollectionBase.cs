using System;
using System.Collections.Generic;
using System.Linq;
using Paratext.Data;
using Paratext.SubsystemInterfaces;
using PtxUtils;
using SIL.Scripture;
using WeifenLuo.WinFormsUI.Docking;

namespace Paratext.Base.ParatextWindows
{
	/// <summary>
	/// The windows of the main window, and the history of references of each scroll group (back and forward,
	/// newest first; entry 0 of the back list is the current reference). The host's windows (list, difference
	/// and text windows) are made by the main window that derives from this class.
	/// </summary>
	public abstract class WindowCollectionBase : IWindowCollection
	{
		private readonly List<ParatextWindow> windows = new List<ParatextWindow>();
		private readonly Dictionary<ScrollGroup, List<VerseRef>> backStacks = new Dictionary<ScrollGroup, List<VerseRef>>();
		private readonly Dictionary<ScrollGroup, List<VerseRef>> forwardStacks = new Dictionary<ScrollGroup, List<VerseRef>>();

		public IEnumerable<ParatextWindow> ParatextWindows => windows;

		public virtual Type FindAssemblyType(string assemblyQualifiedTypeName) => Type.GetType(assemblyQualifiedTypeName);

		/// <summary>Takes the window into the collection (it leaves when it closes).</summary>
		public virtual void AddWindow(IParatextWindow ptWindow)
		{
			if (!(ptWindow is ParatextWindow window) || windows.Contains(window))
				return;
			windows.Add(window);
			window.DockStateChanged += (s, e) => ContentDockedStateChanged?.Invoke(window);
			window.FormClosed += (s, e) => windows.Remove(window);
		}

		public List<VerseRef> BackButtonStack(Enum<ScrollGroup> scrollGroup) => Stack(backStacks, scrollGroup);

		public List<VerseRef> ForwardButtonStack(Enum<ScrollGroup> scrollGroup) => Stack(forwardStacks, scrollGroup);

		private static List<VerseRef> Stack(Dictionary<ScrollGroup, List<VerseRef>> stacks, ScrollGroup scrollGroup)
		{
			if (!stacks.TryGetValue(scrollGroup, out var stack))
				stacks[scrollGroup] = stack = new List<VerseRef>();
			return stack;
		}

		/// <summary>Makes the reference the group's current one (a new reference clears the forward list).</summary>
		public void AddVerseRefToHistory(VerseRef verseRef, Enum<ScrollGroup> scrollGroup)
		{
			if (scrollGroup == ScrollGroup.None || verseRef.IsDefault)
				return;
			var back = BackButtonStack(scrollGroup);
			if (back.Count > 0 && back[0].Equals(verseRef))
				return;
			back.Insert(0, verseRef);
			ForwardButtonStack(scrollGroup).Clear();
			ReferenceHistoryChanged?.Invoke();
		}

		public void GoBackwards(Enum<ScrollGroup> scrollGroup)
		{
			var back = BackButtonStack(scrollGroup);
			if (back.Count < 2)
				return;
			ForwardButtonStack(scrollGroup).Insert(0, back[0]);
			back.RemoveAt(0);
			GotoReference(back[0], scrollGroup);
		}

		public void GoForwards(Enum<ScrollGroup> scrollGroup)
		{
			var forward = ForwardButtonStack(scrollGroup);
			if (forward.Count == 0)
				return;
			var reference = forward[0];
			forward.RemoveAt(0);
			BackButtonStack(scrollGroup).Insert(0, reference);
			GotoReference(reference, scrollGroup);
		}

		/// <summary>
		/// Shows the reference in the windows of the scroll group (null: the group of the active window, or A);
		/// with <paramref name="addToHistory"/>, the reference becomes the group's current one.
		/// </summary>
		public virtual void GotoReference(VerseRef reference, Enum<ScrollGroup>? scrollGroup = null, bool addToHistory = false)
		{
			var group = scrollGroup ?? windows.FirstOrDefault(w => w.IsActivated)?.ScrollingGroup ?? ScrollGroup.A;
			if (addToHistory)
				AddVerseRefToHistory(reference, group);
			foreach (var window in windows.Where(w => w.ScrollingGroup == group).ToList())
				window.Reference = reference;
			ReferenceHistoryChanged?.Invoke();
		}

		/// <summary>Redraws the captions of the windows (they show the scroll groups).</summary>
		public void RefreshAllWindowCaptions()
		{
			foreach (var window in windows)
				window.Pane?.Refresh();
		}

		/// <summary>Tells the listeners which window is now the one the toolbar serves.</summary>
		protected void OnPriorityActiveContentChanged(ParatextWindow newWindow, ParatextWindow previousWindow) =>
			PriorityActiveContentChanged?.Invoke(newWindow, previousWindow);

		public event Action<ParatextWindow> ContentDockedStateChanged;
		public event Action ReferenceHistoryChanged;
		public event Action<ParatextWindow, ParatextWindow> PriorityActiveContentChanged;

		/// <summary>The list window of the workspace (null when there is none).</summary>
		public abstract IListWindow ListWindow { get; }

		public abstract IListWindow FindOrCreateListWindow(bool activate);

		public abstract IDifferencesWindow FindOrCreateDifferenceToolWindow(ScrText scrText, bool activate);

		public abstract ParatextWindow FindOrCreateTextWindow(ScrText scrText, VerseRef verseRef, bool forceNew, bool activate);

		/// <summary>Opens a new text window of the project.</summary>
		public abstract void OpenNewWindow(ScrText scrText);

		public abstract void OpenQuickModeWindow(ScrText scrText, VerseRef verseRef);

		public abstract void ShowWindow(IParatextWindow window, OpenAsType openAs = OpenAsType.Default);

		/// <summary>Puts the windows back where they were before the last change of the layout.</summary>
		public abstract void UndoLayoutChange();
	}

	/// <summary>A window that may be docked where it is dragged (it decides where).</summary>
	public interface IDragDockValid
	{
	}
}
