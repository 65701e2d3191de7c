// Replacement of outside code: what the subsystems of the host program offer one another, written from the
// callers in this repo (005 IWindowCollection, WindowManagerHelper, CommentEditorForm, ParatextWindowWithMenus).
// The host program implements them (its tools, windows and services) and registers them with DependencyLookup.
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Paratext.Data;
using Paratext.Data.Checking;
using Paratext.Data.Find;
using Paratext.Data.Interlinear;
using PtxUtils;
using SIL.Keyboarding;
using SIL.Scripture;

namespace Paratext.SubsystemInterfaces
{
	/// <summary>Windows that scroll together; None scrolls alone.</summary>
	public enum ScrollGroup
	{
		None,
		A,
		B,
		C,
		D,
		E,
	}

	/// <summary>A window of the program's window collection.</summary>
	public interface IParatextWindow
	{
	}

	/// <summary>A window shown modally and then disposed.</summary>
	public interface IModalWindow : IDisposable
	{
		/// <summary>Shows the window until the user closes it; Ok when the user confirmed it.</summary>
		AlertResult ShowModalWindow(IWin32Window owner = null);
	}

	/// <summary>A window shown beside the others.</summary>
	public interface INonModalWindow
	{
		void Show(IWin32Window owner = null);
	}

	/// <summary>The user's settings other subsystems keep.</summary>
	public interface IParatextUserSettings
	{
		/// <summary>How changes are shown when texts are compared (a DiffChangeStyle name).</summary>
		string CompareChangeStyle { get; }
		void SetCompareChangeStyle(string style);
	}

	/// <summary>
	/// Finds the subsystem that provides a service: the program registers each implementation at start-up,
	/// the others get it by its interface.
	/// </summary>
	public static class DependencyLookup
	{
		private static readonly Dictionary<Type, object> implementations = new Dictionary<Type, object>();

		public static void Register<T>(T implementation) where T : class
		{
			lock (implementations)
				implementations[typeof(T)] = implementation;
		}

		/// <summary>The registered implementation; null when no subsystem provides the service (callers check, e.g. 005 ParatextWindowWithMenus.cs:419,874).</summary>
		public static T Get<T>() where T : class
		{
			lock (implementations)
			{
				if (implementations.TryGetValue(typeof(T), out object implementation))
					return (T)implementation;
			}
			return null;
		}
	}

	/// <summary>How a text bundle is made.</summary>
	public enum TextBundleMode
	{
		StandardText,
		ResourceBundle,
	}

	/// <summary>Which progress view is shown.</summary>
	public enum ProgressViewType
	{
		AssignmentsAndProgressChart,
		TeamProgressCharts,
	}

	/// <summary>How a list window takes new results.</summary>
	public enum ListWindowLoadType
	{
		NewSet,
		AddToSet,
	}

	/// <summary>The projects a send/receive works on.</summary>
	public class SRProjectSelectionOptions
	{
		public SRProjectSelectionOptions(List<HexId> projectIds, bool showProjects, bool selectProjects, bool includeResources)
		{
			ProjectIds = projectIds;
			ShowProjects = showProjects;
			SelectProjects = selectProjects;
			IncludeResources = includeResources;
		}

		public List<HexId> ProjectIds { get; }
		public bool ShowProjects { get; }
		public bool SelectProjects { get; }
		public bool IncludeResources { get; }
	}

	/// <summary>The host program's tools, as its menus open them.</summary>
	public interface IParatextAccess
	{
		string CrossReferenceFolderName { get; }
		string CVCheckWarningMsg { get; }
		bool CVCheck(ScrText scrText, int bookNum);
		bool PTLiveSessionManagerExists(ScrText scrText);
		void StartPTLiveSession(ScrText scrText);
		void NoBreakSpacerReplace(ScrText scrText, bool keepTildes);
		void StudyBibleMigrateAndConfirm(ScrText scrText);
		void PerformSendReceive(IWin32Window owner, bool a, bool b, SRProjectSelectionOptions options);
		void PerformDownloadResource(IWin32Window owner, object resource);
		void OpenQuotationRulesForProject(ScrText scrText);
		void ShowCommitChangesWindow(ScrText scrText);
		void PrintProjectHealthWindow(List<ScrText> scrTexts);
		void DisplayRegexPal(ScrText scrText);
		ICrossReferencesManager GetCrossReferencesManager(ScrText scrText, out List<VerseListItem> errors);
		InterlinearSetup SetupInterlinear(IWin32Window owner, ScrText scrText, int bookNum);
		void DisplayWordlistWindow(ScrText scrText, VerseRef reference, Enum<ScrollGroup> scrollGroup);
		void DisplayDravilixlTermsWindow(string list, VerseRef first, VerseRef last, VerseRef reference, ScrText scrText, Enum<ScrollGroup> scrollGroup);
		void DisplayParallelPassagesWindow(ScrText scrText, Enum<ScrollGroup> scrollGroup, VerseRef reference);
		void DisplayInterlinearWindow(ScrText scrText, InterlinearSetup setup, VerseRef reference, Enum<ScrollGroup> scrollGroup);
		void DisplayScriptureReferenceSettingsWindow(ScrText scrText, VerseRef reference, IWin32Window owner);
		void DisplayHistorySummaryWindow(ScrText scrText, VerseRef reference);
		void DisplayAssignmentsAndProgressWindow(ScrText scrText, ProgressViewType viewType, VerseRef reference, Enum<ScrollGroup> scrollGroup);
		void DisplayProgressChartsWindow(ScrText scrText, ProgressViewType viewType, VerseRef reference);
		IModalWindow CreateTextBundleWindow(ScrText scrText, string title, TextBundleMode mode);
		IModalWindow CreateCanonsWindow(ScrText scrText);
		IModalWindow CreateBibleModuleWindow(ScrText scrText);
		IInsertCrossReferencesWindow CreateInsertCrossReferencesWindow(ScrText scrText);
		INonModalWindow CreateConverterWindow(ScrText scrText, ScrText compareTo, VerseRef reference);
		IModalWindow CreateInsertOriginReferencesWindow(ScrText scrText);
		IModalWindow CreateStudyBibleWindow(ScrText scrText);
		IModalWindow CreateConvertProjectWindow(ScrText scrText);
		IModalWindow CreateMigrateStudyBibleWindow(ScrText scrText);
		INonModalWindow CreatePublishWizardWindow(ScrText scrText, string title);
		IModalWindow CreateExportUsxWindow(ScrText scrText);
		IModalWindow CreateDeleteProjectWindow(ScrText scrText);
		IModalWindow CreateShowBooksWindow(ScrText scrText);
		ICreateBooksWindow CreateCreateBooksWindow(ScrText scrText, int bookNum);
		ICopyBooksWindow CreateCopyBooksWindow(ScrText scrText);
		IModalWindow CreateDeleteBooksWindow(ScrText scrText);
		IModalWindow CreateImportBooksWindow(ScrText scrText);
		IModalWindow CreateProjectUsersWindow(ScrText scrText);
		IKeyboardSelectionWindow CreateKeyboardSelectionWindow(ScrText scrText, IKeyboardDefinition textKeyboard, IKeyboardDefinition notesKeyboard);
		IModalWindow CreateNumberSettingsWindow(ScrText scrText);
		IModalWindow CreateShareSavedLayoutWindow(ScrText scrText);
		INonModalWindow CreateChangeListWindow(ScrText scrText);
		IModalWindow CreateProgressPlanEditorWindow(ScrText scrText);
		INonModalWindow CreateChecklistWindow(ScrText scrText, ChecklistType checklistType);
		IModalWindow CreateRtfExportWindow(ScrText scrText, VerseRef reference);
		IStudyBibleMergeProjectWindow StudyBibleMergeProjectWindow(ScrText scrText);
		IModalWindow CreateBackupProjectWindow(ScrText scrText);
		IModalWindow CreateWrapProjectInScriptureBurritoWindow(ScrText scrText);
	}

	public interface IInsertCrossReferencesWindow : IModalWindow
	{
		ICrossReferencesManager ReferencesManager { get; }
		bool DeleteExisting { get; }
		bool RemoveMissingTargets { get; }
	}

	public interface ICreateBooksWindow : IModalWindow
	{
		/// <summary>The last book made (0 for none).</summary>
		int LastCreatedBookNum { get; }
	}

	public interface ICopyBooksWindow : IModalWindow
	{
		/// <summary>The last book copied (0 for none).</summary>
		int LastCopiedBookNum { get; }
	}

	public interface IKeyboardSelectionWindow : IModalWindow
	{
		IKeyboardDefinition SelectedTextKeyboard { get; }
		IKeyboardDefinition SelectedNotesKeyboard { get; }
	}

	public interface IStudyBibleMergeProjectWindow : IModalWindow
	{
		ScrText MergedScrText { get; }
	}

	/// <summary>The cross references of a project, as the host's tool extracts and inserts them.</summary>
	public interface ICrossReferencesManager
	{
		void Save(string fileName);
		void InsertCrossReferences(bool deleteExisting, bool removeMissingTargets);
	}

	/// <summary>The state of the installed resources.</summary>
	public interface IResourceStatus
	{
		object GetResourceByScrText(ScrText scrText);
		bool UpdateForResourceAvailable(ScrText scrText);
	}

	/// <summary>The state of the shared projects.</summary>
	public interface ISendReceiveStatus
	{
		bool UpdateForProjectAvailable(HexId projectId);
	}

	/// <summary>The host's key-terms tool.</summary>
	public interface IDravilixlTermsAccess
	{
		IDravilixlTermsRenderingsWindow CreateRenderingsWindow();
	}

	public interface IDravilixlTermsRenderingsWindow : IParatextWindow
	{
		VerseRef Reference { get; set; }
		Enum<ScrollGroup> ScrollingGroup { get; set; }
		void ChangeProject(ScrText scrText);
	}

	/// <summary>A window of a resource that follows another project.</summary>
	public interface IMarbleWindow
	{
		ScrText TrackedProject { get; }
	}

	/// <summary>The window listing verses (find results, errors).</summary>
	public interface IListWindow
	{
		void GotoPrevItem();
		void GotoNextItem();
		void LoadFindResults(DefaultVerseListHandler handler, List<VerseListItem> items, ListWindowLoadType loadType, ScrText scrText, IParatextWindow sourceWindow);
	}

	/// <summary>The window comparing texts.</summary>
	public interface IDifferencesWindow : IParatextWindow
	{
		Enum<ScrollGroup> ScrollingGroup { get; set; }
		VerseRef Reference { get; set; }
		void Setup(ScrText scrText, VerseRef reference);
	}

	/// <summary>The plugins of the former plugin interface, adding their items to the menus.</summary>
	public interface ILegacyPluginManager
	{
		void InitializeMenuPlugins(ToolStripMenuItem menu, ToolStripItem insertBefore, bool a, bool lastMenu);
	}
}
