using Paratext.Data;
using Paratext.Data.Languages;
using Paratext.SubsystemInterfaces;
using SIL.Scripture;
using SIL.Windows.Forms.Scripture;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Paratext.Base.ParatextWindows;
using Paratext.Data.ProjectSettingsAccess;
using Paratext.Base.Plugins;

namespace Paratext.Base.ParatextWindows
{
	/// <summary>
	/// An interface defining the required behaviors of the application's main window.
	/// </summary>
	public interface ParatextMainWindow : IWin32Window
	{
		/// <summary>
		/// Send search results to the list window.
		/// </summary>
		/// <param name="header">The name of the search for the top strip.</param>
		/// <param name="loadType">Whether to ADD or REPLACE the search results to the current list.</param>
		/// <param name="selections">The scripture selections to add as reference items to the list.</param>
		/// <param name="textForm">The ParatextWindow instance requesting the list access.</param>
		void SendVerseList(string header, ListWindowLoadType loadType, List<ScriptureSelection> selections, ParatextWindow textForm);

		/// <summary>
		/// Get whether the list is currently empty
		/// </summary>
		bool IsVerseListEmpty { get; }

		/// <summary>
		/// Get whether the VerseList is currently loading a verse or disabled.
		/// </summary>
		bool VerseUpdateInProgress { get; set; }

		/// <summary>
		/// Get the reference at the current focus.
		/// </summary>
		VerseRef Reference { get; }

		/// <summary>
		/// Get the collection of base windows.
		/// </summary>
		WindowCollectionBase BaseWindows { get; }

		/// <summary>
		/// Get the bounds of the main window.
		/// </summary>
		Rectangle Bounds { get; }

		/// <summary>
		/// Get the collection of open ParatextWindow instances.
		/// </summary>
		IEnumerable<ParatextWindow> ParatextWindows { get; }

		/// <summary>
		/// Get all the projects that can currently be edited.
		/// </summary>
		IEnumerable<ScrText> OpenEditableProjects { get; }

		/// <summary>
		/// Get a collection of all the opened dictionaries, in dictionary order
		/// </summary>
		IEnumerable<ScrText> AvailableDictionaries { get; }

		/// <summary>
		/// Whether the mouse enters the window bounds while a given context menu is active, ignore the re-open request.
		/// </summary>
		bool IgnoreNextMenuRequest { get; }

		/// <summary>
		/// A request to open a dialog and add the current word to the Project's Dravilixl Terms.
		/// </summary>
		void AddToProjectDravilixlTerms(ScrText scrText, string lemma, string transliteration, string gloss,
			List<string> categoryIds, List<VerseRef> references);

		/// <summary>
		/// A window is requesting a new reference to display. It either sets its own
		/// or forwards to the active ParatextWindow.
		/// 
		/// When this message cannot be handled (i.e. the call does not have a 
		/// ParatextWindow as an owner, but instead is owned by the main windo),
		/// it will be forwarded to the active editable window (if the code is
		/// actually calling for a reference update and not a project change).
		/// </summary>
		void DisplayReference(ParatextWindow callingWindow, ScrText scrText, VerseRef verseRef, bool makeScrolledWindowActive);

		/// <summary>
		/// Display the help window and move to its search.
		/// </summary>
		void MoveToHelpSearch();

		/// <summary>
		/// Requests the opening of a given dictionary, optionally going to a given entry.
		/// </summary>
		void GoDictionary(string databaseName, string entry = "");

		/// <summary>
		/// Open an existing project, using a toolbar interface.
		/// </summary>
		void OpenProject();

		/// <summary>
		/// Save changes for all windows.
		/// </summary>
		void SaveAll();

		/// <summary>
		/// Display the ScrText's properties dialog, opening to the given tabIndex if possible
		/// </summary>
		void ShowProjectProperties(ScrText scrText, int tabIndex = 0);

		/// <summary>
		/// Get a ScrText object from the given dictionary name.
		/// </summary>
		ScrText FindDictionary(string name);

		/// <summary>
		/// Open (or bring to front) the call comment window.
		/// </summary>
		/// <param name="dialogCaption"></param>
		/// <param name="setUnresolvedConflictFlag"></param>
		void ShowCommentList(string dialogCaption, bool setUnresolvedConflictFlag = false);
		
		/// <summary>
		/// Display the tab of the project settings tool.
		/// </summary>
		void DisplayLanguageSettingsTool(ScrText scrText, string displayTab);
		/// <summary>
		/// Opens a notes window for the project, starting at the given reference.
		/// </summary>
		void OpenNotesWindowFor(ScrText project, VerseRef desiredStartingRef);
	}
}
