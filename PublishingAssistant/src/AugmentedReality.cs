/*
 * Walks each document of the active InDesign book and, for every page with a "body1" frame, reads
 * the lines of its "body1" and "body2" frames to write a JSON file of verse rectangles beside each
 * .indd. Fields hold the current document, page, rectangle and section state and are set and reset
 * by the Begin and End methods, so these must run in the nesting the loop uses: document, page,
 * rectangle, lines, end rectangle, end page, end section, end document. Hidden chapter conditional
 * text gives the running chapter and verse. Each section heading closes the rectangles opened
 * since the last heading and stamps their verse range.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using InDesign;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using NetLoc;
using PublishingAssistant.Documents;
using PublishingAssistant.Extensions;
using PublishingAssistant.Headers;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>
	/// Produce a json
	/// </summary>
	public class AugmentedReality
	{
		string publicationName;
		string bookCode;
		string sectionStartChapter;
		string sectionStartVerse;
		private bool sectionHasData;
		/// <summary>
		/// Rectangles emitted since the last section heading; EndSection fills in their verse
		/// range. EndPage does not clear this list, so a section that runs over several pages
		/// updates its rectangles on each of those pages.
		/// </summary>
		List<JObject> openRectangles = new List<JObject>();
		string rectanglePage;
		/// <summary>
		/// True once a verse line has been seen in the current column since the last reset;
		/// EndRectangle uses it to decide whether to emit a rectangle.
		/// </summary>
		bool rectangleHasData;
		double rectangleLeft;
		double rectangleRight;
		double rectangleTop;
		double rectangleBottom;
		double rectangleFontSize;
		/// <summary>
		/// Top of the latest section heading in this column; 0 means no heading has set it.
		/// </summary>
		double rectangleSectionTop;
		string runningChapter;
		string runningVerse;
		private double pageWidth;
		private double pageHeight;
		JArray jRectangles;
		private JArray jPages;
		/// <summary>
		/// Holds column one's part of a section when the section continues into column two;
		/// ColumnBreak sets it.
		/// </summary>
		private AugmentedRealityRectangle firstRectangle;
		private PADocPreferences docPreferences;

		public void ProduceAugmentedRealityJSON()
		{
			// Returns without doing anything when InDesign is not running.
			if (!IDUtilities.IsIDAppRunning())
				return;

			// Suppresses InDesign dialogs during the run; the setting is restored at the end even
			// if an exception escapes.
			PAGlobal.IDApp.ScriptPreferences.UserInteractionLevel = idUserInteractionLevels.idNeverInteract;
			try
			{

			if (PAGlobal.IDApp.Documents.Count > 0)
			{
				PADocument doc;
				PABook book;
				Job job;
				if (ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out book, out job))
				{
					publicationName = job.ScrText.Name;
					// Two specific project names are replaced by fixed names for the output.
					if (publicationName == "zzzR053NO")
						publicationName = "ZUL R053NO";
					if (publicationName == "zzzTEV053")
						publicationName = "ENG TEV053";

					// Opens the book's first document; the loop then moves through the rest until
					// CloseCurrentAndOpenNextDocInBook returns false.
					if (IDUtilities.CloseCurrentAndOpenFirstDocInBook(ref doc, ref book))
					{
						try
						{
						do
						{
							docPreferences = doc.Preferences;
							CancelUtilities.CheckCancel();
							ProgressForm.Reinitialize();
							PAGlobal.ProgressForm.Show();
							// A new BreakingChanges is built from each document's own preferences.
							ProduceAugmentedRealityJSONOneDocument(doc.IDDoc, new BreakingChanges(doc.Preferences));
							CancelUtilities.CheckCancel();
						} while (IDUtilities.CloseCurrentAndOpenNextDocInBook(ref doc, ref book));
						}
						finally
						{
							// Closing the form in finally hides it even when CheckCancel or a data
							// error throws.
							PAGlobal.ProgressForm.Close();
						}
					}
				}
			}

			}
			finally
			{
				PAGlobal.IDApp.ScriptPreferences.UserInteractionLevel = idUserInteractionLevels.idInteractWithAll;
			}
		}

		void ProduceAugmentedRealityJSONOneDocument(InDesign.Document doc, BreakingChanges breakingChanges)
		{
			BeginDocument(doc);
			var pageCount = doc.Pages.Count;
			for (var p = 1; p <= pageCount; p++)
			{
				var page = doc.Pages.IDItem(p);
				// Pages with no "body1" frame are skipped, and their progress update is skipped
				// with them.
				var tf = IDUtilities.GetFrameByLabel("body1", page, true);
				if (tf != null)
				{
					BeginPage(page);
					BeginRectangle(tf);
					var lineCount = tf.Lines.Count;
					for (var li = 1; li <= lineCount; li++)
					{
						var line = tf.Lines.IDItem(li);
						ProcessLine(line, tf, doc, breakingChanges);
					}

					tf = IDUtilities.GetFrameByLabel("body2", page, true);
					// Saves column one's pending text as firstRectangle before BeginRectangle
					// clears the flags for column two.
					ColumnBreak();

					BeginRectangle(tf);
					lineCount = tf.Lines.Count;
					for (var li = 1; li <= lineCount; li++)
					{
						var line = tf.Lines.IDItem(li);
						ProcessLine(line, tf, doc, breakingChanges);
					}
					// Passing null flushes the last rectangle without starting a new one.
					EndRectangle(null);

					EndPage();

					PAGlobal.ProgressForm.ProgressSetValue(p);
					CancelUtilities.CheckCancel();
				}

			}
			// Closes the final section after the last page, so its rectangles receive the last
			// running chapter and verse.
			EndSection();
			EndDocument(doc);
		}

		private void ColumnBreak()
		{
			if (rectangleHasData)
				firstRectangle = new AugmentedRealityRectangle(rectangleLeft, rectangleRight, rectangleTop, rectangleBottom, rectangleFontSize, true, bookCode);
		}

		private void EndDocument(InDesign.Document doc)
		{
			var root = new JObject();
			root["bible"] = publicationName;
			root["pages"] = jPages;
			// The output path is the document path with ".indd" replaced by ".json".
			File.WriteAllText(doc.FullName.Replace(".indd", ".json"), root.ToString(Formatting.Indented));
		}

		private void ProcessLine(InDesign.Line line, IDTextFrame tf, InDesign.Document doc, BreakingChanges breakingChanges)
		{
			var para = line.Paragraphs.IDFirst();
			var style = para.IDAppliedParagraphStyle().Name;
			// Headings in styles "s1", "s2" or "s" end the current rectangle, which restarts in
			// the same frame, and end the section before a new one begins. Reference-text lines
			// add verse text, and all other lines are ignored.
			if (style == "s1"
				|| style == "s2"
				|| style == "s")
			{
				EndRectangle(tf);
				EndSection();

				BeginSection(line);
			}
			else if (HeaderFooterDataGatherer.ParagraphIsReferenceText(para))
			{
				AddVerseText(line, doc, breakingChanges);
			}
		}

		private void EndSection()
		{
			// Overwrites the "0" placeholders that SaveRectangle wrote with the section's start
			// chapter and verse and with the running values reached by its last verse line.
			foreach (var jRect in openRectangles)
			{
				jRect["startChapter"] = sectionStartChapter;
				jRect["endChapter"] = runningChapter;
				jRect["startVerse"] = sectionStartVerse;
				jRect["endVerse"] = runningVerse;
			}
			openRectangles = new List<JObject>();
		}

		private void BeginSection(InDesign.Line line)
		{
			// Only the first heading since the last emitted rectangle sets the top, so consecutive
			// headings with no verses between them keep the first heading's top.
			if (rectangleSectionTop == 0)
				rectangleSectionTop = GetLineTop(line);

			sectionHasData = false;
		}

		private static double GetLineTop(InDesign.Line line)
		{
			// Places the line's top 0.75 of the style size above the baseline; e.g. a size of 4 mm
			// puts the top 3 mm above the baseline.
			return GetBaseline(line) - 0.75*GetLineFontSize(line);
		}

		private static double GetLineFontSize(InDesign.Line line)
		{
			return UnitUtilities.ConvertUnits(line.IDAppliedParagraphStyle().IDPointSize(), MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);
		}

		private static double GetBaseline(InDesign.Line line)
		{
			return IDUtilities.GetVisualBaseline(line);
		}

		void AddVerseText(InDesign.Line line, InDesign.Document doc, BreakingChanges breakingChanges)
		{
			// All HiddenChapter metadata on the line, in order: the first marks the chapter and
			// verse at the line's start, and the last marks those reached by its end.
			var results = TextMetadataUtilities.ExtractTextMetadata(line, "HiddenChapter", breakingChanges);
			double baseline = GetBaseline(line);
			double fontSize = GetLineFontSize(line);
			if (!sectionHasData)
			{
				// On a section's first verse line, the running values are first moved to the
				// line's own start marker, so the section start is not left at the previous
				// section's end.
				if (HeaderFooterDataGatherer.InDesignLineStartsWithRef(line) && (results.Count >= 1))
					ParseHiddenChapter(results.First());

				sectionStartChapter = runningChapter;
				sectionStartVerse = runningVerse;
				sectionHasData = true;
			}

			if (!rectangleHasData)
			{
				// When a heading began this rectangle, its top is used so the rectangle covers the
				// heading too; otherwise the rectangle starts at this line.
				rectangleTop = rectangleSectionTop == 0 ? GetLineTop(line) : rectangleSectionTop;
				// Uses the document's "p" style size rather than this line's size.
				rectangleFontSize = GetDocumentFontSize(doc);
				rectangleHasData = true;
			}

			if (results.Count >= 1)
				ParseHiddenChapter(results.Last());
			// Updated on every verse line, so the bottom ends a quarter of the font size below the
			// last line's baseline.
			rectangleBottom = baseline + fontSize*.25;
		}

		private static double GetDocumentFontSize(InDesign.Document doc)
		{
			return UnitUtilities.ConvertUnits(doc.ParagraphStyles.IDItem("p").IDPointSize(), MeasuringUnits.MuPoints, MeasuringUnits.MuMillimeters);
		}

		bool SectionHasDataOnThisPage()
		{
			return rectangleHasData || firstRectangle != null;
		}

		void ParseHiddenChapter(TextMetadata hiddenChapter)
		{
			string[] chapterVerse = hiddenChapter.Data.Split("|".ToCharArray());
			// Needs exactly five pipe-separated fields, and fields 3 and 4 override fields 0 and 1
			// when not empty. For example, "5|12|||" gives chapter 5 verse 12, and "5|12||6|1"
			// gives chapter 6 verse 1.
			if (chapterVerse.Length==5)
			{
				runningChapter = (chapterVerse[3].Length == 0) ? chapterVerse[0] : chapterVerse[3];
				runningVerse = (chapterVerse[4].Length == 0) ? chapterVerse[1] : chapterVerse[4];
			}
			else
			{
				// Any other field count throws with the page name, which ends the run for all
				// remaining documents.
				string vernacularText = $"There is a corrupted hidden chapter conditional text on page {rectanglePage}: \"{hiddenChapter.Data}\".";
				string translatedText = string.Format(Localizer.Str("There is a corrupted hidden chapter conditional text on page {0}: \"{1}\"."), rectanglePage, hiddenChapter.Data);
				throw new InvalidPADataException(vernacularText, translatedText);
			}
		}

		void EndRectangle(IDTextFrame tf)
		{
			// Does nothing when neither column has verse text, which also leaves
			// rectangleSectionTop set for the next rectangle.
			if (!SectionHasDataOnThisPage())
				return;
			if (jRectangles == null)
				jRectangles = new JArray();
			if (firstRectangle != null)
			{
				var jRect = firstRectangle.SaveRectangle();
				jRectangles.Add(jRect);
				openRectangles.Add(jRect);
			}
			if (rectangleHasData)
			{
				// Marked first only when there is no column-one part, so a section gets one anchor
				// per page. A section spanning both columns yields a first rectangle from column
				// one and a non-first one here.
				var rect = new AugmentedRealityRectangle(rectangleLeft, rectangleRight, rectangleTop, rectangleBottom, rectangleFontSize, firstRectangle == null, bookCode);
				var jRect = rect.SaveRectangle();
				jRectangles.Add(jRect);
				openRectangles.Add(jRect);
			}
			firstRectangle = null;
			rectangleHasData = false;
			rectangleFontSize = 0;
			rectangleSectionTop = 0;
			if (tf != null)
				BeginRectangle(tf);
		}

		JObject SavePage()
		{
			var root = new JObject();
			root["name"] = publicationName + "_" + rectanglePage;
			// The viewport is the page size scaled by 4 and rounded, matching the ×4 scale of
			// rectangle width and height.
			root["viewportWidth"] = Convert.ToInt32(Math.Round(pageWidth * 4));
			root["viewportHeight"] = Convert.ToInt32(Math.Round(pageHeight*4));
			root["squares"] = jRectangles;
			return root;
		}

		void BeginDocument(InDesign.Document doc)
		{
			// The book code is the three characters after the first two of the file name; e.g.
			// "ABCDE.indd" gives "CDE".
			bookCode = doc.Name.Substring(2, 3);
			// Chapter and verse start at 1 for each document until hidden chapter text updates
			// them.
			runningChapter = "1";
			runningVerse = "1";

			// Points are set so that the page and frame bounds read later come back in points.
			doc.ViewPreferences.HorizontalMeasurementUnits = idMeasurementUnits.idPoints;
			doc.ViewPreferences.VerticalMeasurementUnits = idMeasurementUnits.idPoints;

			PAGlobal.ProgressForm.ProgressSetMax(doc.Pages.Count, doc.Name.Left(-5) + ": Producing JSON", doc.Name.Left(-5) + ": " + NetLoc.Localizer.Str("Producing JSON"));
			PAGlobal.ProgressForm.ProgressSetValue(0);
			jPages = new JArray();
		}

		void BeginPage(InDesign.Page page)
		{
			rectanglePage = page.Name;
			var bounds = page.IDBounds();
			// Bounds are read as top, left, bottom, right, so height is [2]-[0] and width is
			// [3]-[1].
			pageHeight = bounds[2] - bounds[0];
			pageWidth = bounds[3] - bounds[1];
			// Resets the shared anchor and colour counters and gives every rectangle of this page
			// the page size.
			AugmentedRealityRectangle.NewPage(pageWidth, pageHeight);
		}

		void EndPage()
		{
			// Pages without any emitted rectangle get no entry in the JSON.
			if (jRectangles != null)
				jPages.Add(SavePage());
			jRectangles = null;
			firstRectangle = null;
		}

		void BeginRectangle(IDTextFrame tf)
		{
			rectangleHasData = false;
			rectangleFontSize = 0;
			rectangleSectionTop = 0;
			// Left and right come from the frame's bounds; top and bottom are set later from its
			// lines.
			var bounds = tf.IDGeometricBounds();
			rectangleLeft = bounds[1];
			rectangleRight = bounds[3];
		}
	}
}
