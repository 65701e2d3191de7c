using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using NUnit.Framework;
using Paratext.Data.ProblemReporter;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Tests
{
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

		internal static string SampleProjectsFolder()
		{
			for (var folder = new DirectoryInfo(TestContext.CurrentContext.TestDirectory); folder != null; folder = folder.Parent)
			{
				var samples = Path.Combine(folder.FullName, "stubs", "ParatextData", "SampleProjects");
				if (Directory.Exists(samples))
					return samples;
			}
			throw new DirectoryNotFoundException("stubs/ParatextData/SampleProjects");
		}
	}
}
