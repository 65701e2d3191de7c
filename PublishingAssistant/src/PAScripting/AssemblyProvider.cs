// The assemblies and namespaces a script run from the program is compiled against (the scripts
// console, the script projects' generated entry points): the framework's own, and the program's.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;

namespace PublishingAssistant.PAScripting
{
	public static class AssemblyProvider
	{
		private static readonly string[] systemAssemblyNames =
		{
			"mscorlib", "System", "System.Core", "System.Data", "System.Drawing", "System.Windows.Forms",
			"System.Xml", "System.Xml.Linq", "Microsoft.CSharp"
		};

		/// <summary>Namespaces every script gets without its own using lines.</summary>
		public static string[] SystemImports { get; } =
		{
			"System", "System.Collections.Generic", "System.IO", "System.Linq", "System.Text",
			"System.Drawing", "System.Windows.Forms", "System.Xml", "System.Xml.Linq"
		};

		/// <summary>The program's namespaces after the system ones.</summary>
		public static string[] AllImports => SystemImports.Concat(new[]
		{
			"InDesign", "Paratext.Data", "PublishingAssistant", "PublishingAssistant.Utilities",
			"PublishingAssistant.Documents", "PublishingAssistant.Extensions"
		}).ToArray();

		public static Assembly[] GetSystemAssemblies()
		{
			var result = new List<Assembly>();
			foreach (string name in systemAssemblyNames)
			{
				Assembly assembly = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(a => a.GetName().Name == name);
				if (assembly == null)
				{
					try { assembly = Assembly.Load(name); }
					catch (IOException) { continue; }
				}
				result.Add(assembly);
			}
			return result.ToArray();
		}

		/// <summary>The program itself and the assemblies of its folder it uses (InDesign, Paratext ...).</summary>
		public static Assembly[] GetPAAssemblies()
		{
			Assembly pa = typeof(AssemblyProvider).Assembly;
			var result = new List<Assembly> { pa };
			foreach (AssemblyName reference in pa.GetReferencedAssemblies())
			{
				if (systemAssemblyNames.Contains(reference.Name) || reference.Name.StartsWith("System.") ||
					reference.Name.StartsWith("Microsoft.") || reference.Name == "netstandard")
					continue;
				try
				{
					Assembly assembly = Assembly.Load(reference);
					if (!string.IsNullOrEmpty(assembly.Location))
						result.Add(assembly);
				}
				catch (IOException) { }
				catch (BadImageFormatException) { }
			}
			return result.ToArray();
		}
	}
}
