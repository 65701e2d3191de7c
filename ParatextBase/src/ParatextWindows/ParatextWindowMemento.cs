using System.Collections.Generic;
using Paratext.Data;

namespace Paratext.Base.ParatextWindows
{
	/// <summary>
	/// What a saved window layout keeps of one window: the project it showed and the projects it
	/// refers to.
	/// </summary>
	public class ParatextWindowMemento
	{
		public HexId ScrTextId { get; set; }
		public string ScrTextName { get; set; }
		/// <summary>Every project the window refers to; null in layouts saved before this was kept.</summary>
		public List<ReferencedProject> AllReferencedProjects { get; set; }
	}

	/// <summary>
	/// A project that a saved window refers to.
	/// </summary>
	public class ReferencedProject
	{
		public string ProjectName { get; set; }
	}
}
