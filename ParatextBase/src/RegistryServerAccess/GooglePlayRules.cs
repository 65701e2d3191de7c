/*
 * Declares values that can override a project's own settings: its full name, language id, project
 * type and base project GUID. Also declares the two registration-loading states, started and
 * finished, for reporting progress while registration data loads.
 */
using System;
using Paratext.Base.RegistryServerAccess;
using Paratext.Data;
using Paratext.Data.Languages;
using Paratext.Data.ProjectFileAccess;
using Paratext.Data.ProjectSettingsAccess;
using Paratext.Data.RegistryServerAccess;
using Paratext.InternalShared;
using PtxUtils;
using SIL.Scripture;
using SIL.Windows.Forms.Scripture;
using Keys = System.Windows.Forms.Keys;
using Timer = System.Windows.Forms.Timer;

namespace Paratext.Base.RegistryServerAccess
{
	public interface ProjectSettingsOverrides
	{
		string ProjectFullName { get; }
		LanguageId ProjectLanguageId { get; }
		Enum<ProjectType> ProjectTypeValue { get; }
		HexId BaseProjectGuid { get; }
	}

	public enum RegistrationLoadingState
	{
		StartedLoading,
		FinishedLoading,
	}
}
