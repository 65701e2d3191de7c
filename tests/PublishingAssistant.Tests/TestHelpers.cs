using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using NUnit.Framework;
using Paratext.Data;
using Paratext.Data.ProblemReporter;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Tests
{
	/// <summary>
	/// The installation the tests run on, as the README's start steps make it: a copy of the sample projects
	/// with the program's default files (install-default-files.sh), recorded where the host's installer
	/// records the projects folder (the registry value RegistryWOW6432.GetSettingsFolder reads). Mono keeps the
	/// machine's registry in files; the run gets its own (MONO_REGISTRY_PATH, read at the first registry use),
	/// so the machine's stays as it is.
	/// </summary>
	[SetUpFixture]
	public class Installation
	{
		private string runFolder;

		/// <summary>The projects folder of the run.</summary>
		internal static string ProjectsFolder { get; private set; }

		[OneTimeSetUp]
		public void Install()
		{
			runFolder = Path.Combine(Path.GetTempPath(), "PATests-" + Guid.NewGuid().ToString("N"));
			ProjectsFolder = Path.Combine(runFolder, "Projects");
			Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(runFolder, "Registry"));
			TestHelpers.CopyFolder(TestHelpers.SampleProjectsFolder(), ProjectsFolder);
			using (var install = Process.Start(new ProcessStartInfo("sh", $"\"{Path.Combine(TestHelpers.RepoFolder(), "PublishingAssistant", "install-default-files.sh")}\" \"{ProjectsFolder}\"") { UseShellExecute = false }))
				install.WaitForExit();
			Registry.SetValue(@"HKEY_LOCAL_MACHINE\SOFTWARE\WOW6432Node\Paratext\8", "Settings_Directory", ProjectsFolder);
			// The program keeps the projects folder of its first start (PathUtilities): as it starts.
			ScrTextCollection.Initialize(RegistryWOW6432.GetSettingsFolder(), false);
		}

		[OneTimeTearDown]
		public void Uninstall() => Directory.Delete(runFolder, true);
	}

	/// <summary>What the program's tests share: the program's reports, its forms' fields, its modal forms, the sample projects.</summary>
	internal static class TestHelpers
	{
		/// <summary>Keeps what the program reports as failed (its error reporter only traces it).</summary>
		internal class RecordingReporter : ErrorReporter
		{
			private readonly List<Exception> reported;
			public RecordingReporter(List<Exception> reported) => this.reported = reported;
			public override void ReportException(Exception exception) => reported.Add(exception);
		}

		internal static T Field<T>(object form, string name) => TestingUtilities.ReflectedPrivateField<T>(form, name);

		/// <summary>Runs the steps on the next visible form of type T (a modal form keeps its opener waiting: a timer runs them).</summary>
		internal static void WhenShown<T>(Action<T> steps) where T : Form
		{
			var timer = new System.Windows.Forms.Timer { Interval = 50 };
			timer.Tick += (sender, e) =>
			{
				var form = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);
				if (form == null)
					return;
				timer.Dispose();
				steps(form);
			};
			timer.Start();
		}

		/// <summary>The repository's folder, above the test's output.</summary>
		internal static string RepoFolder()
		{
			for (var folder = new DirectoryInfo(TestContext.CurrentContext.TestDirectory); folder != null; folder = folder.Parent)
			{
				if (Directory.Exists(Path.Combine(folder.FullName, "stubs", "ParatextData", "SampleProjects")))
					return folder.FullName;
			}
			throw new DirectoryNotFoundException("stubs/ParatextData/SampleProjects");
		}

		internal static string SampleProjectsFolder() => Path.Combine(RepoFolder(), "stubs", "ParatextData", "SampleProjects");

		internal static void CopyFolder(string from, string to)
		{
			Directory.CreateDirectory(to);
			foreach (var file in Directory.GetFiles(from))
				File.Copy(file, Path.Combine(to, Path.GetFileName(file)));
			foreach (var folder in Directory.GetDirectories(from))
				CopyFolder(folder, Path.Combine(to, Path.GetFileName(folder)));
		}
	}
}
