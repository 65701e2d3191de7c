/*
 * Declares a scripture view source: its project, its settable reference and its pane code. It also
 * offers calls to refresh annotations and to select an item by GUID, at the item's start by
 * default.
 */
using Paratext.Base.CommonForms;
using Paratext.Data;
using Paratext.InternalShared.ScriptureEditor;
using PtxUtils;
using SIL.Scripture;
using System;
using Paratext.InternalShared;
using NetLoc;
using Paratext.Data.ProjectFileAccess;
using Paratext.Data.ProjectSettingsAccess;
using Paratext.Data.StudyBible;
using Control = System.Windows.Forms.Control;

namespace Paratext.Base.StudyBible
{
	public interface IDisconnectScriptureViewSource
	{
		ScrText ScriptureText { get; }
		VerseRef Reference { get; set; }
		int PaneCode { get; }
		void RefreshAnnotations();
		void SelectItemByGuid(Guid guid, bool atStart = true);
	}
}
