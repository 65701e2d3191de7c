using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Base.ParatextWindows;
using Paratext.Data;
using PtxUtils;
using SIL.Scripture;

namespace Paratext.Base.ParatextWindows
{
	/// <summary>
	/// Lets the forms designer open a form derived from an abstract form: at design time the abstract type is
	/// described as its (concrete) base type.
	/// </summary>
	public class AbstractControlDescriptionProvider<TAbstract, TBase> : TypeDescriptionProvider
	{
		public AbstractControlDescriptionProvider() : base(TypeDescriptor.GetProvider(typeof(TAbstract)))
		{
		}

		public override Type GetReflectionType(Type objectType, object instance) =>
			objectType == typeof(TAbstract) ? typeof(TBase) : base.GetReflectionType(objectType, instance);

		public override object CreateInstance(IServiceProvider provider, Type objectType, Type[] argTypes, object[] args) =>
			base.CreateInstance(provider, objectType == typeof(TAbstract) ? typeof(TBase) : objectType, argTypes, args);
	}

	/// <summary>The pages of the project properties dialog (ParatextMainWindow.ShowProjectProperties).</summary>
	public static class TabPages
	{
		public const int Identification = 0;
	}
}

namespace Paratext.Base.Plugins
{
	/// <summary>The plugins adding items to the windows' menus; Default is null while the program has none.</summary>
	public abstract class PluginManager
	{
		public static PluginManager Default { get; set; }

		/// <summary>Adds the plugins' items of that menu type to the menus.</summary>
		public abstract void InitializeMenuPlugins(IEnumerable<ToolStripMenuItem> menus, MenuType menuType);
	}
}

namespace Paratext.Base
{
	/// <summary>Prints a draft of a project with PTXprint, the separate typesetting program.</summary>
	public static class PrintDraft
	{
		private const string ptxPrint = "ptxprint";

		/// <summary>Whether the project's notes use callers PTXprint cannot print (none are refused here).</summary>
		public static bool HasInvalidCallers(ScrText scrText) => false;

		/// <summary>Whether PTXprint is found on the path; says so to the user when it is not.</summary>
		public static bool IsPTXPrintInstalled()
		{
			var paths = (Environment.GetEnvironmentVariable("PATH") ?? "").Split(Path.PathSeparator);
			bool found = paths.Any(dir => File.Exists(Path.Combine(dir, ptxPrint)) || File.Exists(Path.Combine(dir, ptxPrint + ".exe")));
			if (!found)
				Alert.Show(Localizer.Str("PTXprint is not installed. Install it to print drafts of a project."), Localizer.Str("Paratext"));
			return found;
		}

		/// <summary>Starts PTXprint on the project.</summary>
		public static void StartPtxPrint(ScrText scrText, VerseRef reference) =>
			Process.Start(new ProcessStartInfo(ptxPrint, "-P \"" + scrText.Name + "\"") { UseShellExecute = false });
	}
}
