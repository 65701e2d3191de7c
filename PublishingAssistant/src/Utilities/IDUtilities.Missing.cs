// IDUtilities members the program's callers use that no copy of IDUtilities holds, written from
// their callers (and, where the VB program has the same procedure, from it).
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using PublishingAssistant.Extensions;
using PublishingAssistant.Illustrations;
using PublishingAssistant.Interfaces;
using PublishingAssistant.PAForms;

namespace PublishingAssistant.Utilities
{
	public static partial class IDUtilities
	{
		// The names of the object styles, named grids and labels PA gives the documents it makes
		// (those other code reads as literals: "ImageRectangle", "ImageCaption", "NoteFrame", ...).
		public const string IMAGE_RECTANGLE_OSTYLE_NAME = "ImageRectangle";
		public const string IMAGE_OSTYLE_NAME = "Image";
		public const string IMAGE_CAPTION_OSTYLE_NAME = "ImageCaption";
		public const string EMPTY_CAPTION_OSTYLE_NAME = "ImageEmptyCaption";
		public const string HIDDEN_CAPTION_OSTYLE_NAME = "ImageHiddenCaption";
		public const string IMAGE_GROUP_STYLE_NAME = "ImageGroup";
		public const string IMAGE_GROUP_BOTTOM_STYLE_NAME = "ImageGroupAtBottomOfColumn";
		public const string SBAR_IMAGE_GROUP_STYLE_NAME = "sbar_ImageGroup"; // the base EsbNoteFrame gives its category styles
		public const string DEFAULT_NOTE_FRAME_STYLE_NAME = "NoteFrame";
		public const string DEFAULT_BODY_FRAME_STYLE_NAME = "BodyFrame";
		public const string HEADER_FOOTER_FRAME_STYLE_NAME = "HeaderFooterFrame";
		public const string HEADER_FRAME_STYLE_NAME = "HeaderFrame";
		public const string FOOTER_FRAME_STYLE_NAME = "FooterFrame";
		public const string HIDDEN_TOC_TEXT_FRAME_STYLE = "TocFrame";
		public const string TEXT_VARIABLE_STYLE_NAME = "TextVariable";
		public const string DEFAULT_BODY_FRAME_NAMED_GRID_NAME = "BodyGrid";
		public const string DEFAULT_NOTE_FRAME_NAMED_GRID_NAME = "NoteGrid";
		public const string DEFAULT_BODY_FRAME_LABEL = "body";

		/// <summary>A frame is never made lower than 0.25 pica (as PADocPreferences.MinimumFrameHeightInRulerUnits and the VB ClsDocument).</summary>
		public static double MinimumFrameHeightInRulerUnits(Page page) =>
			UnitUtilities.ConvertUnits(0.25, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, IDParentUntilClassEncountered<Document>(page));

		/// <summary>The story of the frame runs right to left in a right-to-left job, else left to right.</summary>
		public static void SetStoryDirection(IDTextFrame frame, PADocPreferences docPrefs)
		{
			if (frame == null || docPrefs == null)
				return;
			frame.ParentStory.StoryPreferences.StoryDirection = docPrefs.RTL
				? idStoryDirectionOptions.idRightToLeftDirection
				: idStoryDirectionOptions.idLeftToRightDirection;
		}

		/// <summary>The default paragraph direction of the document's text follows the job's direction.</summary>
		public static void SetDefaultParaDirection(Document idDoc, PADocPreferences docPrefs)
		{
			if (idDoc == null || docPrefs == null || !docPrefs.RTL)
				return;
			idDoc.TextDefaults.ParagraphDirection = idParagraphDirectionOptions.idRightToLeftDirection;
		}

		/// <summary>
		/// The InDesign book of a job that holds the document: an open book that lists it, else the
		/// book of the job folder the document lies in (opened); null when there is none (with
		/// showError the user is told).
		/// </summary>
		public static Book GetInDesignBook(Document idDoc, bool showError)
		{
			var docPath = idDoc.FullName;
			var openBook = PAGlobal.IDApp.Books.IDToList().FirstOrDefault(book =>
				book.BookContents.IDToList().Any(content => string.Equals(content.FullName, docPath, StringComparison.OrdinalIgnoreCase)));
			if (openBook != null)
				return openBook;
			var pieces = new PathPieces(docPath);
			if (pieces.JobName != null && File.Exists(pieces.BookPath))
				return PAGlobal.IDApp.IDOpenBook(pieces.BookPath);
			if (showError)
				UI.TestableMessageBox($"The document \"{docPath}\" is not in the book of a Publishing Assistant job.",
					string.Format(Localizer.Str("The document \"{0}\" is not in the book of a Publishing Assistant job."), docPath),
					Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
			return null;
		}

		/// <summary>
		/// As GetFirstOverflowTsr, with the insertion point before the range's first character that
		/// is in overflow.
		/// </summary>
		public static TextStyleRange GetFirstOverflowTsr(IDTextFrame tf, Document idDoc, out double widthInPointsOfVisibleCharsInTsr,
			out InsertionPoint firstOverflowInsertionPoint)
		{
			var result = GetFirstOverflowTsr(tf, idDoc, out widthInPointsOfVisibleCharsInTsr);
			firstOverflowInsertionPoint = result.Characters.IDToList().First(c => MyParentTextFrame(c) == null).InsertionPoints.IDFirst();
			return result;
		}

		/// <summary>
		/// The object styles of an open document (only the image styles with imageStylesOnly), from
		/// the preferences and job of the program's document for it.
		/// </summary>
		public static void SetupObjectStyles(Document idDoc, bool imageStylesOnly)
		{
			if (!ActiveCacheUtilities.GetActiveDocument(idDoc.FullName, out Documents.PADocument doc, out PABook book, out Job job))
				throw new InvalidPADataException("The document is not an open Publishing Assistant document.",
					Localizer.Str("The document is not an open Publishing Assistant document."));
			SetupObjectStyles(false, idDoc, doc.Preferences, job, imageStylesOnly);
		}

		/// <summary>
		/// The Middle East host's justification method for every paragraph style, from the job's
		/// Paragraph Justification: "Naskh", "Arabic" (the older method) or "Standard" (no kashidas).
		/// </summary>
		public static void SetIDMEParagraphJustification(Document idDoc, PADocPreferences docPrefs)
		{
			idParagraphJustificationOptions justification;
			switch (docPrefs.ParagraphJustification)
			{
				case "Naskh":
					justification = idParagraphJustificationOptions.idNaskhJustification;
					break;
				case "Arabic":
					justification = idParagraphJustificationOptions.idArabicJustification;
					break;
				default:
					justification = idParagraphJustificationOptions.idDefaultJustification;
					break;
			}
			// "[No Paragraph Style]" cannot be changed.
			foreach (var style in idDoc.IDAllParagraphStyles().Where(style => style.Name != "[No Paragraph Style]"))
				style.ParagraphJustification = justification;
		}

		/// <summary>The illustration group object of the given group, or of the selected one when null; null when there is none.</summary>
		public static IllustrationGroup GetActiveIllustrationGroupClass(Group group)
		{
			group = group ?? GetActiveIllustrationGroup();
			return group == null ? null : IllustrationGroup.CreateFrom(group);
		}

		/// <summary>The image object of the given picture, or of the selected one when null (as the VB GetActivePicImageCls).</summary>
		public static IllustrationImage GetActivePicImageCls(Rectangle rectangle = null)
		{
			rectangle = rectangle ?? GetActivePicImage();
			return rectangle == null ? null : new IllustrationImage(rectangle);
		}

		/// <summary>Starts or connects to the host of the given version; true when it is there.</summary>
		public static bool FindOrCreateIdAppObject(IDApplicationVersion version)
		{
			if (PAGlobal.IDApp != null && ValidateIdAppObject(version))
				return true;
			return CreateIdAppObject(version);
		}

		public static Condition EnsureConditionExists(Document idDoc, string name)
		{
			Condition condition = idDoc.Conditions.IDItemOrNull(name);
			if (condition == null)
			{
				condition = idDoc.Conditions.Add();
				condition.Name = name;
				// The program's conditions hide its entries (TextMetadata), as a document's are hidden when it is made
				condition.Visible = false;
			}
			return condition;
		}

		/// <summary>The layer of the name, added when missing (hidden: not shown, for the program's helper frames).</summary>
		public static Layer EnsureLayerExists(Document idDoc, string name, bool hidden = false)
		{
			Layer layer = idDoc.Layers.IDItemOrNull(name);
			if (layer == null)
			{
				layer = idDoc.Layers.Add();
				layer.Name = name;
				if (hidden)
					layer.Visible = false;
			}
			return layer;
		}

		/// <summary>Saves the document where it is, trying again (ten times, a second apart) while the host refuses.</summary>
		public static void RepeatedlySave(Document idDoc)
		{
			for (int attempt = 1; ; attempt++)
			{
				try
				{
					SaveDocument(idDoc);
					return;
				}
				catch (COMException) when (attempt < 10)
				{
					IDBugFixUtilities.IDSleep(1000);
				}
			}
		}

		/// <summary>The character style of the name, created (when missing) with the font of the paragraph style.</summary>
		public static CharacterStyle EnsureCharacterStyleExistsFromParagraphStyle(string charStyleName, Document idDoc, string paraStyleName) =>
			EnsureCharacterStyleExists(charStyleName, idDoc, paraStyleName);

		public static bool ParagraphStyleExists(string styleName, Document idDoc) => ParaStyleExists(styleName, idDoc);

		/// <summary>Moves the frame's bottom until its text just fits.</summary>
		public static void FitFrameBottomToContent(IDTextFrame tf, Page page, IDocPreferences docPreferences) =>
			FitFrameBottomToText(tf, page, docPreferences);

		/// <summary>Moves the frame's top until its text just fits.</summary>
		public static void FitFrameTopToContent(IDTextFrame tf, Page page, IDocPreferences docPreferences) =>
			FitFrameTopToText(tf, page, docPreferences);

		/// <summary>
		/// The frame's bottom is set to its top plus the needed height (at least the minimum frame
		/// height, at most the page's bottom margin); then the action runs (null: none).
		/// </summary>
		public static void FitFrameBottomToContent(IDTextFrame tf, Page page, double neededHeight, Action afterMove)
		{
			double[] gb = tf.IDGeometricBounds();
			double pgBottomLimit = page.IDBounds()[PAGlobal.GB_BOTTOM] - page.MarginPreferences.IDBottom();
			gb[PAGlobal.GB_BOTTOM] = Math.Min(pgBottomLimit, gb[PAGlobal.GB_TOP] + Math.Max(neededHeight, MinimumFrameHeightInRulerUnits(page)));
			tf.GeometricBounds = gb;
			afterMove?.Invoke();
		}

		/// <summary>
		/// The frame's top is set to its bottom less the needed height (at least the minimum frame
		/// height, not above the page's top margin); with no height given, the text decides it.
		/// </summary>
		public static void FitFrameTopToContent(IDTextFrame tf, Page page, double neededHeight, Action afterMove)
		{
			double[] gb = tf.IDGeometricBounds();
			double pgTopLimit = page.IDBounds()[PAGlobal.GB_TOP] + page.MarginPreferences.IDTop();
			if (neededHeight <= 0)
			{
				// Shrink from the top as long as the text still fits.
				double step = MinimumFrameHeightInRulerUnits(page);
				while (!tf.Overflows && gb[PAGlobal.GB_BOTTOM] - gb[PAGlobal.GB_TOP] > step)
				{
					gb[PAGlobal.GB_TOP] += step;
					tf.GeometricBounds = gb;
				}
				if (tf.Overflows)
				{
					gb[PAGlobal.GB_TOP] = Math.Max(pgTopLimit, gb[PAGlobal.GB_TOP] - step);
					tf.GeometricBounds = gb;
				}
			}
			else
			{
				gb[PAGlobal.GB_TOP] = Math.Max(pgTopLimit, gb[PAGlobal.GB_BOTTOM] - Math.Max(neededHeight, MinimumFrameHeightInRulerUnits(page)));
				tf.GeometricBounds = gb;
			}
			afterMove?.Invoke();
		}

		/// <summary>
		/// Moves the body frame's bottom up a line at a time (a body line: leading, less the line
		/// aki in CJK jobs) while the check still passes, then back down a line when it fails.
		/// </summary>
		public static void FitBodyFrameBottom(IDTextFrame bodyFrame, Page page, bool isCJK, double bodyLeading, double bodyLineAki, Func<bool> placeAndValidate)
		{
			if (bodyFrame == null || placeAndValidate == null)
				return;
			double line = isCJK ? bodyLeading - bodyLineAki : bodyLeading;
			if (line <= 0)
				return;
			double[] gb = bodyFrame.IDGeometricBounds();
			double minBottom = gb[PAGlobal.GB_TOP] + MinimumFrameHeightInRulerUnits(page);
			if (!placeAndValidate())
				return;
			while (gb[PAGlobal.GB_BOTTOM] - line > minBottom)
			{
				gb[PAGlobal.GB_BOTTOM] -= line;
				bodyFrame.GeometricBounds = gb;
				if (bodyFrame.Overflows || !placeAndValidate())
				{
					gb[PAGlobal.GB_BOTTOM] += line;
					bodyFrame.GeometricBounds = gb;
					placeAndValidate();
					break;
				}
			}
		}

		/// <summary>The baseline-grid line nearest the given position, on the page's grid (document grid start and division).</summary>
		private static double ClosestBaselineGridLine(Page page, double y, bool down, bool up)
		{
			Document idDoc = IDParentUntilClassEncountered<Document>(page);
			var grid = idDoc.GridPreferences;
			double start = UnitUtilities.ConvertUnits(grid.BaselineStart, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, idDoc);
			double division = UnitUtilities.ConvertUnits(grid.BaselineDivision, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, idDoc);
			double top = page.IDBounds()[PAGlobal.GB_TOP];
			if (grid.BaselineGridRelativeOption == idBaselineGridRelativeOption.idTopOfMarginOfBaselineGridRelativeOption)
				top += page.MarginPreferences.IDTop();
			if (division <= 0)
				return y;
			double k = (y - top - start) / division;
			double n = down ? Math.Ceiling(k - 1e-9) : up ? Math.Floor(k + 1e-9) : Math.Round(k);
			return top + start + n * division;
		}

		private static double[] FrameBounds(object frame) =>
			frame is IDTextFrame tf ? tf.IDGeometricBounds() : IDO.GeometricBounds(frame);

		/// <summary>True when the frame's bottom is not on a baseline-grid line (with the same choice of direction as SetFrameBottomToClosestBaselineGrid).</summary>
		public static bool IsOffClosestBaselineGrid(object frame, Page page, bool mustMoveDown, bool mustMoveUp, bool isImage, IDocPreferences docPrefs)
		{
			double bottom = FrameBounds(frame)[PAGlobal.GB_BOTTOM];
			return !MathUtilities.PrettyDarnClose(bottom, ClosestBaselineGridLine(page, bottom, mustMoveDown, mustMoveUp));
		}

		/// <summary>
		/// Moves the frame's bottom onto the nearest baseline-grid line (only down, or only up, when
		/// asked); an image frame keeps its height and moves as a whole, down a line rather than up
		/// above the page's top margin (where it is placed, above the page's text). True when it moved.
		/// </summary>
		public static bool SetFrameBottomToClosestBaselineGrid(object frame, Page page, bool mustMoveDown, bool mustMoveUp, bool isImage, IDocPreferences docPrefs)
		{
			double[] gb = FrameBounds(frame);
			double target = ClosestBaselineGridLine(page, gb[PAGlobal.GB_BOTTOM], mustMoveDown, mustMoveUp);
			if (isImage && !mustMoveUp && gb[PAGlobal.GB_TOP] + target - gb[PAGlobal.GB_BOTTOM] < page.IDBounds()[PAGlobal.GB_TOP] + page.MarginPreferences.IDTop() - 0.01)
				target = ClosestBaselineGridLine(page, gb[PAGlobal.GB_BOTTOM], true, false);
			if (MathUtilities.PrettyDarnClose(target, gb[PAGlobal.GB_BOTTOM]))
				return false;
			double delta = target - gb[PAGlobal.GB_BOTTOM];
			if (isImage)
				gb[PAGlobal.GB_TOP] += delta;
			gb[PAGlobal.GB_BOTTOM] = target;
			if (frame is IDTextFrame tf)
				tf.GeometricBounds = gb;
			else
				IDO.SetGeometricBounds(frame, gb);
			return true;
		}

		public static string FullName_ErrorMasked(object bookOrDocument)
		{
			try
			{
				switch (bookOrDocument)
				{
					case Document d: return d.FullName;
					case Book b: return b.FullName;
					default: return "";
				}
			}
			catch (Exception)
			{
				return "";
			}
		}

		public static IDTextFrame GetFirstTextFrameInThread(IDTextFrame tf) => tf?.IDStartTextFrame();

		public static bool IsFrameThreaded(IDTextFrame tf) =>
			tf != null && (tf.NextTextFrame != null || tf.PreviousTextFrame != null);

		public static IEnumerable<Paragraph> GetParagraphsInFrameByStyleName(IDTextFrame tf, string styleName) =>
			tf.Paragraphs.IDToList().Where(p => p.IDAppliedParagraphStyle()?.Name == styleName);

		public static NamedGrid GetNamedGridByName(string name, Document idDoc, bool createIfMissing)
		{
			NamedGrid grid = idDoc.NamedGrids.IDToList().FirstOrDefault(g => g.Name == name);
			if (grid == null && createIfMissing)
			{
				grid = idDoc.NamedGrids.Add();
				grid.Name = name;
			}
			return grid;
		}

		/// <summary>The object style's frames use the named grid, with the given font size when it is not 0.</summary>
		public static void SetupDefaultCJKObjectStyle(ObjectStyle objectStyle, PADocPreferences docPrefs, NamedGrid namedGrid, double fontSize)
		{
			if (objectStyle == null)
				return;
			objectStyle.EnableFrameGridOptions = true;
			if (namedGrid != null)
				objectStyle.AppliedNamedGrid = namedGrid;
			if (fontSize > 0 && namedGrid != null)
				namedGrid.GridData.PointSize = UnitUtilities.ConvertUnits(fontSize, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, 2, IDParentUntilClassEncountered<Document>(objectStyle));
		}

		/// <summary>
		/// The hidden intro frame: a frame of the given bounds on the page, on the hidden layer, its
		/// story running in the job's direction. It is labelled, named, styled and filled as the
		/// migration's hidden frames (toc + page name, HiddenIntroFrame, the TocFrame style that ignores
		/// text wrap, the first two columns of the intro file's toc1 entry in the toc style), so the
		/// page's intro frame stays the only one labelled intro and no copy of the text is placed (a
		/// study Bible gives its whole book as the intro file).
		/// </summary>
		public static IDTextFrame SetupHiddenIntroFrame(Page page, string introFileName, PADocPreferences docPrefs, double[] bounds)
		{
			Document idDoc = IDParentUntilClassEncountered<Document>(page);
			IDTextFrame frame = page.TextFrames.IDAdd();
			frame.GeometricBounds = bounds;
			frame.Label = "toc" + page.Name;
			frame.Name = "HiddenIntroFrame";
			frame.GetAsTextFrame().ItemLayer = EnsureLayerExists(idDoc, "PAHidden");
			ApplyObjectStyleToObject(idDoc, frame, HIDDEN_TOC_TEXT_FRAME_STYLE);
			SetStoryDirection(frame, docPrefs);
			var tocEntry = !string.IsNullOrEmpty(introFileName) && File.Exists(introFileName) ?
				System.Text.RegularExpressions.Regex.Match(File.ReadAllText(introFileName), "Field:toc1:([^\t\r\n]*\t[^\t\r\n]*)") : null;
			if (tocEntry?.Success == true)
			{
				frame.Contents = tocEntry.Groups[1].Value;
				frame.Paragraphs.IDFirst().AppliedParagraphStyle = EnsureParagraphStyleExists("toc", idDoc, "default");
			}
			frame.Visible = false;
			return frame;
		}

		/// <summary>A new body frame: the body frame's object style, the label body, the job's direction.</summary>
		public static void SetupBodyFrameDefaults(IDTextFrame frame, Documents.PADocument document)
		{
			ObjectStyle style = document.IDDoc.ObjectStyles.IDItemOrNull(DEFAULT_BODY_FRAME_STYLE_NAME);
			if (style != null)
				frame.AppliedObjectStyle = style;
			frame.Label = DEFAULT_BODY_FRAME_LABEL;
			SetStoryDirection(frame, document.Preferences);
		}

		/// <summary>The page's index in its document, counted from 0; -1 when it cannot be read.</summary>
		public static int SloppyPageIndex(Page page)
		{
			try
			{
				return page.DocumentOffset;
			}
			catch (Exception)
			{
				return -1;
			}
		}

		/// <summary>Undoes the document's last count changes.</summary>
		public static void UndoChanges(Document idDoc, int count)
		{
			for (int i = 0; i < count; i++)
				idDoc.Undo();
		}

		/// <summary>The width of the text in the range's font and size, in points (measured by GDI+).</summary>
		public static double MeasureTextInPoints(TextStyleRange range, string text, CultureInfo culture, System.Windows.Forms.RightToLeft flowDirection)
		{
			if (string.IsNullOrEmpty(text))
				return 0;
			double pointSize = range.PointSize is double d ? d : 12;
			string fontFamily = (range.AppliedFont as InDesign.Font)?.FontFamily ?? range.AppliedFont?.ToString() ?? "Arial";
			var flags = TextFormatFlags.NoPadding | TextFormatFlags.SingleLine |
				(flowDirection == System.Windows.Forms.RightToLeft.Yes ? TextFormatFlags.RightToLeft : 0);
			using (var font = new System.Drawing.Font(fontFamily, (float)pointSize, System.Drawing.GraphicsUnit.Point))
			{
				// TextRenderer measures at the screen's resolution: pixels back to points.
				using (var g = System.Drawing.Graphics.FromHwnd(IntPtr.Zero))
				{
					var size = TextRenderer.MeasureText(g, text, font, new System.Drawing.Size(int.MaxValue, int.MaxValue), flags);
					return size.Width * 72.0 / g.DpiX;
				}
			}
		}

		/// <summary>Takes out of the book the documents whose files are missing.</summary>
		public static void RemoveMissingDocumentsFromBook(Book idBook)
		{
			foreach (BookContent content in idBook.BookContents.IDToList().ToList())
			{
				if (!File.Exists(content.FullName))
					content.Delete();
			}
		}

		/// <summary>Opens the book (retrying a few times while the host is busy); null when it cannot be opened.</summary>
		public static Book RobustOpenIDBook(string bookPath)
		{
			for (int attempt = 0; attempt < 3; attempt++)
			{
				try
				{
					return (Book)PAGlobal.IDApp.Open(bookPath);
				}
				catch (System.Runtime.InteropServices.COMException e)
				{
					Trace.TraceWarning("Opening " + bookPath + " failed: " + e.Message);
					System.Threading.Thread.Sleep(500);
				}
			}
			return null;
		}

		/// <summary>The host's folder of scripts shown in its Scripts panel.</summary>
		public static string ScriptsPanelDirectory =>
			Path.Combine(PAGlobal.IDApp.ScriptPreferences.ScriptsFolder?.ToString() ?? PAGlobal.IDApp.FilePath?.ToString() ?? "", "Scripts Panel");

		/// <summary>Asks the user to close the host program (nothing is asked in test mode).</summary>
		public static void PromptUserToCloseInDesign()
		{
			if (!IsIDAppRunning())
				return;
			UI.TestableMessageBox("Please close InDesign before continuing.",
				Localizer.Str("Please close InDesign before continuing."),
				Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Information);
		}

		/// <summary>
		/// True when the running host is the release the document asks for, or the user goes on
		/// with another (the answer can be remembered for the job) — as the VB ValidateIDVersion.
		/// </summary>
		public static bool ValidateIDVersion(PADocPreferences docPrefs, AdjustmentProperties adjustmentProps)
		{
			if (string.IsNullOrEmpty(docPrefs.RequiredIDVersion))
				return true;
			if (PAGlobal.IDVersion?.ReleaseName == docPrefs.RequiredIDVersion)
				return true;
			if (UI.TestMode || adjustmentProps.DoNotAskDifferentIdVersion)
				return true;
			using (var warning = new WarningForm())
			{
				string english = string.Format("InDesign {0} was specified for this document in Publishing Assistant. You may encounter problems if you use a different version of InDesign. Do you want to continue?", docPrefs.RequiredIDVersion);
				string localized = string.Format(Localizer.Str("InDesign {0} was specified for this document in Publishing Assistant. You may encounter problems if you use a different version of InDesign. Do you want to continue?"), docPrefs.RequiredIDVersion);
				warning.SetStrings(localized, english, Localizer.Str("Wrong Version of InDesign"), false, Localizer.Str("Do not ask me again for this job."), Localizer.Str("Warning"));
				warning.ShowDialog();
				bool result = warning.UserResponse == DialogResult.Yes;
				if (result && warning.DoNotTellAgain)
					adjustmentProps.DoNotAskDifferentIdVersion = true;
				return result;
			}
		}

		/// <summary>
		/// True when the path is a document or book of a job of a PA project (PathPieces can
		/// decompose it); the project and job names come back through the out parameters.
		/// </summary>
		public static bool ValidatePath(bool showMessage, string path, out string projectName, out string jobName, bool allowOldJobs)
		{
			var pieces = new PathPieces(path, allowOldJobs);
			projectName = pieces.Project?.Name;
			jobName = pieces.JobName;
			bool valid = !string.IsNullOrEmpty(projectName) && !string.IsNullOrEmpty(jobName);
			if (!valid && showMessage)
				UI.TestableMessageBox("This file is not in a Publishing Assistant job folder: " + path,
					string.Format(Localizer.Str("This file is not in a Publishing Assistant job folder: {0}"), path),
					Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
			return valid;
		}

		/// <summary>
		/// Runs the action on each document of the book that PA can work with (those that open as a
		/// PADocument), with the progress form showing the message; the document that was active is
		/// active again at the end.
		/// </summary>
		public static void LoopThroughAcceptableBookDocuments(string currentDocPath, PABook book, string englishMessage, string localizedMessage, Action<Documents.PADocument> action)
		{
			var paths = book.IdBook.BookContents.IDToList().Select(c => c.FullName).ToList();
			Job job = PAUtilities.InitJob(book);
			PAGlobal.ProgressForm.ProgressSetMax(Math.Max(1, paths.Count), englishMessage, localizedMessage);
			int i = 0;
			try
			{
				foreach (string path in paths)
				{
					PAGlobal.ProgressForm.ProgressSetValue(++i, false);
					if (!File.Exists(path))
						continue;
					Document idDoc = OpenDocumentAndWindow(path);
					Documents.PADocument document = Documents.PADocument.CreatePADocument(job, new BreakingChanges(), idDoc);
					if (document != null)
						action(document);
				}
			}
			finally
			{
				if (!string.IsNullOrEmpty(currentDocPath) && File.Exists(currentDocPath))
					OpenDocumentAndWindow(currentDocPath);
			}
		}

		/// <summary>Removes the object style overrides of the group and its items.</summary>
		public static void ClearNestedOverrides(Group group, Document idDoc)
		{
			group.ClearObjectStyleOverrides();
			foreach (object item in group.AllPageItems.IDToEnumerable())
			{
				if (item is PageItem pageItem)
					pageItem.ClearObjectStyleOverrides();
			}
		}

		/// <summary>The frame gets the [None] object style (overrides cleared).</summary>
		public static void ApplyNoneObjectStyle(IDTextFrame frame)
		{
			Document idDoc = IDParentUntilClassEncountered<Document>(frame.GetBackingTextFrame());
			frame.AppliedObjectStyle = idDoc.ObjectStyles.IDFirst();
		}
	
		/// <summary>The frame shows the note error colour (as the pages' SetNoteFrameErrorStatus).</summary>
		public static void SetNoteFrameError(IDTextFrame frame, Document idDoc)
		{
			CreateNoteErrorColor(idDoc);
			var errorColor = (InDesign.Color)ItemFromCollection_ErrorMasked(idDoc.Colors, "Note Error");
			if (frame.IDFillColorName() != errorColor.Name)
				frame.FillColor = errorColor;
		}

		/// <summary>The page of the frame's spread whose bounds hold the frame's centre (for a frame not on a page); null when none.</summary>
		public static Page GetParentFromSpread(IDTextFrame frame)
		{
			Spread spread = IDParentUntilClassEncountered<Spread>(frame.GetBackingTextFrame());
			if (spread == null)
				return null;
			double[] gb = frame.IDGeometricBounds();
			double x = (gb[PAGlobal.GB_LEFT] + gb[PAGlobal.GB_RIGHT]) / 2;
			foreach (Page page in spread.Pages.IDToList())
			{
				double[] pb = page.IDBounds();
				if (x >= pb[PAGlobal.GB_LEFT] && x <= pb[PAGlobal.GB_RIGHT])
					return page;
			}
			return spread.Pages.IDFirst();
		}

		/// <summary>As CheckMappedHeaderFooter with a text result, for the callers that take the details as a LocalizedString.</summary>
		public static bool CheckMappedHeaderFooter(Page page, IDTextFrame tf, Job job, string contents, bool isHeader, out LocalizedString details)
		{
			bool result = CheckMappedHeaderFooter(page, tf, job, contents, isHeader, out string text);
			details = new LocalizedString(text, text);
			return result;
		}

		/// <summary>As TellUserColsAreNotBalanced, but logged in the operation's error list when it logs errors.</summary>
		public static void TellUserColsAreNotBalanced(Document idDoc, Page page, OperationOptions options)
		{
			if (options != null && options.LogErrors)
				options.LogError(idDoc.Name, page, $"The columns are not balanced on page \"{page.Name}\".",
					string.Format(Localizer.Str("The columns are not balanced on page \"{0}\"."), page.Name));
			else
				TellUserColsAreNotBalanced(idDoc, page);
		}

		/// <summary>
		/// The COM class registered under the ProgId; where the runtime has no COM registry (Mono
		/// throws NotImplementedException) the loaded class carrying that [ProgId].
		/// </summary>
		private static Type TypeFromProgId(string progId)
		{
			try
			{
				return Type.GetTypeFromProgID(progId);
			}
			catch (NotImplementedException)
			{
				return AppDomain.CurrentDomain.GetAssemblies().Where(a => !a.IsDynamic)
					.SelectMany(a => { try { return a.GetTypes(); } catch (System.Reflection.ReflectionTypeLoadException e) { return e.Types.Where(x => x != null).ToArray(); } })
					.FirstOrDefault(x => x.GetCustomAttributes(typeof(System.Runtime.InteropServices.ProgIdAttribute), false)
						.Cast<System.Runtime.InteropServices.ProgIdAttribute>().Any(p => string.Equals(p.Value, progId, StringComparison.OrdinalIgnoreCase)));
			}
		}
}
}
