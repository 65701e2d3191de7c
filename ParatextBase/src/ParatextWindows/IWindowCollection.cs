using System;
using System.Collections.Generic;
using Paratext.SubsystemInterfaces;
using SIL.Scripture;

namespace Paratext.Base.ParatextWindows
{
	/// <summary>
	/// ParatextApp instance function exposing access to the visible windows within the main window.
	/// </summary>
	public interface IWindowCollection
	{
		/// <summary>
		/// Return an enumeration of all currently open managed ParatextWindow instances.
		/// </summary>
		IEnumerable<ParatextWindow> ParatextWindows { get; }

		/// <summary>
		/// Find the type of a window that plugin wants to open, given its name. Window must be registered
		/// in MainWindow.WindowTypeMapping.
		/// </summary>
		/// <param name="assemblyQualifiedTypeName"></param>
		Type FindAssemblyType(string assemblyQualifiedTypeName);

		/// <summary>
		/// Called by apps that autostart and want to participate in startup progress tracking.
		/// Should be called before opening the project, so that project text loading can be
		/// tracked as well.
		/// </summary>
		/// <param name="ptWindow">The plugin window</param>
		void AddWindow(IParatextWindow ptWindow);
	}
}
