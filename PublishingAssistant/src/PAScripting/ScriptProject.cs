/*
 * Represents a script project folder that holds a manifest file and an entry point script named by
 * that manifest. If the folder does not exist, the constructor scaffolds it through CreateNew,
 * which writes a default manifest and a generated entry point. The constructor then validates the
 * folder in throwing mode and loads the manifest from disk. The static validators check in order:
 * the manifest exists and its XML validates, then the entry point file it names exists. IsValid
 * and ToString rerun the same check without throwing.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;

namespace PublishingAssistant.PAScripting
{
	public class ScriptProject
		{
		/// <summary>
		/// Returns true if this ScriptProject has all the mandatory files needed to execute the script, and no contradictory files such as manifest left over from an old language project that doesn't match the entry point file.
		/// </summary>
		public bool IsValid => ValidateProjectFolder(ScriptProjectPath, false);

		/// <summary>
		/// Returns the full path of the current Script Project
		/// </summary>
		public string ScriptProjectPath { get; }

		public string ScriptManifestPath => Path.Combine(ScriptProjectPath, "ScriptManifest.xml");

		public ScriptManifest Manifest { get; set; }

		public ScriptProject(string folderPath)
		{
			if (System.Diagnostics.Debugger.IsAttached)
				System.Diagnostics.Debugger.Break();
			ScriptProjectPath = folderPath;
			// A missing folder is created and filled before validation. An existing folder must
			// already hold both files, or the throwing validation reports the first one missing.
			if (!Directory.Exists(folderPath))
				CreateNew();
			ValidateProjectFolder(folderPath, true);
			// The manifest is reloaded from disk even after CreateNew has set it, so the property
			// always matches the saved file.
			Manifest = ScriptManifest.Load(ScriptManifestPath);
		}

		public static ScriptProject FromFolderPath(string folderPath)
		{
			var scriptProject = new ScriptProject(folderPath);

			return scriptProject;
		}

		public static ScriptProject FromRootFolderPathAndProjectFolderName(string rootFolderPath,
			string projectFolderName)
		{
			var scriptProject = new ScriptProject(Path.Combine(rootFolderPath, projectFolderName));

			return scriptProject;
		}

		public bool CreateNew(bool overwrite = false)
		{
			// This throws if the folder already holds files and overwrite is false. The folder's
			// last name segment becomes the default manifest's argument.
			var directory = EnsureProjectDirectory(overwrite);
			//Generate new manifest
			Manifest = ScriptManifest.Default(directory.Name);
			Manifest.Save(ScriptManifestPath);

			//Generate entry point
			var assemblies = AssemblyProvider.GetPAAssemblies();
			var imports = AssemblyProvider.AllImports;
			var entryPointCode = GenerateEntryPointCode(assemblies, imports);
			// GetEntryPointPath reads Manifest.EntryPoint, so the manifest must be assigned above
			// before this runs.
			File.WriteAllText(GetEntryPointPath(), entryPointCode);
			ValidateProjectFolder(ScriptProjectPath, true);
			return true;
		}

		protected DirectoryInfo EnsureProjectDirectory(bool overwrite)
		{
			// Only files directly in the folder block creation; a folder holding only subfolders
			// passes. With overwrite true, existing files stay and the two generated files are
			// written over any copies.
			if (!overwrite && Directory.Exists(ScriptProjectPath))
				if (Directory.GetFiles(ScriptProjectPath).Length > 0)
				{
					throw new DirectoryException(
						"Directory " + ScriptProjectPath + " already and contains other files");
				}

			Directory.CreateDirectory(ScriptProjectPath);
			return new DirectoryInfo(ScriptProjectPath);
		}

		protected string AssembliesString(Assembly[] assemblies)
		{
			var sb = new StringBuilder();

			// Each assembly becomes one script reference line, for example #r "C:\bin\A.dll",
			// built from its Location.
			foreach (var assembly in assemblies)
				sb.AppendLine("#r \"" + assembly.Location + "\"");

			return sb.ToString();
		}

		protected string ImportsString(string[] imports)
		{
			var sb = new StringBuilder();
			foreach (var import in imports)
				sb.AppendLine("using " + import + ";");

			return sb.ToString();
		}

		protected string GenerateEntryPointCode(Assembly[] assemblies, string[] imports)
		{
			var assemblyString = AssembliesString(assemblies);
			var importsString = ImportsString(imports);
			var helloString = "Console.WriteLine(\"Hello from PA!\");";
			// Each section already ends in a newline, so joining with NewLine leaves a blank line
			// between the references, the usings and the sample statement.
			return string.Join(Environment.NewLine, new[]
			{
				assemblyString,
				importsString,
				helloString
			});
		}

		public string GetEntryPointPath()
		{
			// This relies on Manifest being non-null, because the entry point name comes only from
			// it.
			return Path.Combine(ScriptProjectPath, Manifest.EntryPoint);
		}

		public static bool ValidateManifest(string projectFolderPath, bool throwErrors)
		{
			//Look for manifest
			var manifestPath = Path.Combine(projectFolderPath, "ScriptManifest.xml");
			if (!File.Exists(manifestPath))
				if (throwErrors)
				{
					ScriptUtilities.ThrowInvalidPADataException(
						"Manifest file {0} could not be found", manifestPath);
				}

			return ScriptManifest.ValidateXml(manifestPath, throwErrors);
		}

		public static bool ValidateEntryPoint(string entryPointFilePath, bool throwErrors)
		{
			// Without throwErrors a missing entry point is not reported, and this returns false in
			// that case.
			if (!File.Exists(entryPointFilePath))
				if (throwErrors)
				{
					ScriptUtilities.ThrowInvalidPADataException(
						"Entry point file {0} could not be found",
						entryPointFilePath);
				}

			return File.Exists(entryPointFilePath);
		}

		public static bool ValidateProjectFolder(string projectFolderPath, bool throwErrors)
		{
			var manifestIsValid = ValidateManifest(projectFolderPath, throwErrors);
			// The check stops here because the entry point name can only be read from a valid
			// manifest.
			if (!manifestIsValid) return false;

			var manifest = ScriptManifest.Load(Path.Combine(projectFolderPath, "ScriptManifest.xml"));
			// The entry point name is resolved relative to the project folder, not the current
			// directory.
			var entryPointIsValid = ValidateEntryPoint(Path.Combine(projectFolderPath, manifest.EntryPoint), throwErrors);

			return manifestIsValid && entryPointIsValid;
		}

		public override string ToString()
		{
			// Each call reruns the full validation, reading the manifest from disk again.
			return
				$"ScriptProject(Location: \"{ScriptProjectPath}\"; Valid: {IsValid}; EntryPoint: {GetEntryPointPath() ?? "[No entry point found]"})";
		}
	}
}
