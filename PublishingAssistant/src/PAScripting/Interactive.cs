// The C# script runner behind the scripts console (ConsoleWindow): runs a script (.csx) and then
// further lines in the same state, on Roslyn's scripting API (Microsoft.CodeAnalysis.CSharp.Scripting).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.CSharp.Scripting;
using Microsoft.CodeAnalysis.Scripting;

namespace PublishingAssistant.PAScripting
{
	public class Interactive
	{
		private static readonly Dictionary<string, Assembly> compiledSources = new Dictionary<string, Assembly>();

		private readonly string code;
		private readonly Action<string> writeLine;
		private readonly ScriptOptions options;
		private ScriptState<object> state;

		/// <param name="code">the script</param>
		/// <param name="assemblies">assemblies the script is compiled against</param>
		/// <param name="imports">namespaces the script gets without using lines</param>
		/// <param name="writeLine">where errors and the values of expressions go</param>
		/// <param name="useCaching">compiled source files are kept for the next script with the same files</param>
		/// <param name="sourcePaths">other .cs files compiled with the script (relative ones to baseDirectory)</param>
		/// <param name="baseDirectory">folder of relative source paths, #load and #r</param>
		/// <param name="filePath">the script's file (its folder is the base of #load and #r when baseDirectory is null)</param>
		public Interactive(string code, Assembly[] assemblies, string[] imports, Action<string> writeLine,
			bool useCaching, string[] sourcePaths, string baseDirectory, string filePath)
		{
			this.code = code ?? "";
			this.writeLine = writeLine ?? Console.WriteLine;
			UseCaching = useCaching;
			string baseDir = baseDirectory ?? (filePath != null ? Path.GetDirectoryName(filePath) : Directory.GetCurrentDirectory());

			var references = new List<Assembly>((assemblies ?? new Assembly[0]).Where(a => a != null && !a.IsDynamic && !string.IsNullOrEmpty(a.Location)));
			if (sourcePaths != null && sourcePaths.Length > 0)
			{
				Assembly compiled = CompileSources(sourcePaths.Select(p => Path.IsPathRooted(p) ? p : Path.Combine(baseDir, p)).ToArray(), references);
				if (compiled != null)
					references.Add(compiled);
			}

			options = ScriptOptions.Default
				.WithReferences(references)
				.WithImports(imports ?? new string[0])
				.WithFilePath(filePath ?? "")
				.WithSourceResolver(new SourceFileResolver(new string[0], baseDir))
				.WithMetadataResolver(ScriptMetadataResolver.Default.WithBaseDirectory(baseDir));
		}

		public bool UseCaching { get; }

		/// <summary>The value of the last expression run (null when none).</summary>
		public object ReturnValue => state?.ReturnValue;

		/// <summary>Runs the script given to the constructor.</summary>
		public void RunScript()
		{
			Run(() => CSharpScript.RunAsync(code, options).GetAwaiter().GetResult());
		}

		/// <summary>Runs more code with the variables and usings of what ran before.</summary>
		public void ContinueWithCode(string moreCode)
		{
			if (state == null)
				Run(() => CSharpScript.RunAsync(moreCode ?? "", options).GetAwaiter().GetResult());
			else
				Run(() => state.ContinueWithAsync(moreCode ?? "", options).GetAwaiter().GetResult());
		}

		private void Run(Func<ScriptState<object>> run)
		{
			try
			{
				state = run();
				if (state.ReturnValue != null)
					writeLine(state.ReturnValue.ToString());
			}
			catch (CompilationErrorException e)
			{
				foreach (Diagnostic diagnostic in e.Diagnostics)
					writeLine(diagnostic.ToString());
			}
			catch (Exception e)
			{
				writeLine(e.GetBaseException().ToString());
			}
		}

		private Assembly CompileSources(string[] paths, List<Assembly> references)
		{
			string key = string.Join("|", paths.Select(p => p + "@" + (File.Exists(p) ? File.GetLastWriteTimeUtc(p).Ticks : 0)));
			if (UseCaching && compiledSources.TryGetValue(key, out Assembly cached))
				return cached;

			var trees = paths.Where(File.Exists).Select(p => CSharpSyntaxTree.ParseText(File.ReadAllText(p), path: p)).ToList();
			var metadata = references.Select(a => (MetadataReference)MetadataReference.CreateFromFile(a.Location)).ToList();
			metadata.Add(MetadataReference.CreateFromFile(typeof(object).Assembly.Location));
			var compilation = CSharpCompilation.Create("ScriptSources" + Guid.NewGuid().ToString("N"), trees, metadata,
				new CSharpCompilationOptions(OutputKind.DynamicallyLinkedLibrary));
			using (var stream = new MemoryStream())
			{
				var result = compilation.Emit(stream);
				if (!result.Success)
				{
					foreach (Diagnostic diagnostic in result.Diagnostics.Where(d => d.Severity == DiagnosticSeverity.Error))
						writeLine(diagnostic.ToString());
					return null;
				}
				// Written out so the script can reference it by location.
				string file = Path.Combine(Path.GetTempPath(), compilation.AssemblyName + ".dll");
				File.WriteAllBytes(file, stream.ToArray());
				Assembly assembly = Assembly.LoadFrom(file);
				if (UseCaching)
					compiledSources[key] = assembly;
				return assembly;
			}
		}
	}
}
