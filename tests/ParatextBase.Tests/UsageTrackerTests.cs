/*
 * Checks that usage records survive in the tracker's local XML file, in the order they were
 * tracked, when an upload cannot reach a server. The tracker is installed as the static default
 * for the test and removed in finally, so later tests do not inherit it.
 */
using System;
using System.IO;
using NUnit.Framework;
using Paratext.Base;

namespace ParatextBase.Tests
{
	[TestFixture]
	public class UsageTrackerTests
	{
		[Test]
		public void Records_AreKeptInTheFile_WhileTheServerCannotBeReached()
		{
			var file = Path.Combine(Path.GetTempPath(), "PBUsage" + Guid.NewGuid().ToString("N") + ".xml");
			try
			{
				// The file path is the fourth argument; the random name keeps runs apart.
				UsageTracker.Default = new UsageTracker("PublishingAssistant 7.0", null, null, file, true);
				UsageTracker.TrackUsage("Language", "en", "Start");
				UsageTracker.TrackUsage("PAVersion", "7.0", "Start");

				UsageTracker.Default.UploadData();

				// Each record is a Usage element whose key attribute holds the first TrackUsage
				// argument.
				var records = System.Xml.Linq.XDocument.Load(file).Root.Elements("Usage");
				CollectionAssert.AreEqual(new[] { "Language", "PAVersion" },
					System.Linq.Enumerable.Select(records, r => (string)r.Attribute("key")));
			}
			finally
			{
				UsageTracker.Default = null;
				File.Delete(file);
			}
		}
	}
}
