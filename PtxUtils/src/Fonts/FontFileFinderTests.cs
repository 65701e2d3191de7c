/*
 * Checks on Windows that FontFileFinder.Default.GetFilesForFont maps a family name to the regular,
 * bold, italic and bold-italic files in the system Fonts folder. Each found path is lower-cased
 * and removed from an expected list. An unexpected file fails the assert, and a missing one leaves
 * the final count above zero. A partial name finds nothing.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using NUnit.Framework;

namespace PtxUtils.Fonts
{
	[TestFixture]
	[Platform(Exclude="Linux")]
	public class FontFileFinderTests
	{
		// N.B.usual caveats about 32-vs.64-bit architecture
		readonly string fontFolder = Path.Combine(Path.GetDirectoryName(Environment.GetFolderPath(
			Environment.SpecialFolder.System)), "Fonts").ToLowerInvariant();

		[Test]
		public void GetFonts()
		{
			var expected = new List<string>(new []
			{
				Path.Combine(fontFolder, "times.ttf"),
				Path.Combine(fontFolder, "timesbd.ttf"),
				Path.Combine(fontFolder, "timesbi.ttf"),
				Path.Combine(fontFolder, "timesi.ttf")
			});

			var files = FontFileFinder.Default.GetFilesForFont("Times New Roman");

			foreach (var file in files)
			{
				Assert.IsTrue(expected.Contains(file.ToLowerInvariant()), "Could not find " + file);
				expected.Remove(file.ToLowerInvariant());
			}
			Assert.AreEqual (0, expected.Count);
		}

		[Test]
		public void GetFonts_NamesWithVariations()
		{
			var expected = new List<string>(new[]
			{
				Path.Combine(fontFolder, "arial.ttf"),
				Path.Combine(fontFolder, "arialbd.ttf"),
				Path.Combine(fontFolder, "arialbi.ttf"),
				Path.Combine(fontFolder, "ariali.ttf")
			});

			var foundFiles = FontFileFinder.Default.GetFilesForFont("Arial").ToList();

			foreach (var file in foundFiles)
			{
				Assert.IsTrue(expected.Contains(file.ToLowerInvariant()), "Could not find " + file);
				expected.Remove(file.ToLowerInvariant());
			}
			Assert.AreEqual (0, expected.Count);
		}

		[Test]
		public void GetFonts_NameNotComplete()
		{
			Assert.AreEqual(0, FontFileFinder.Default.GetFilesForFont("Tim").Count());
		}
	}
}
