using InDesign;
using NetLoc;
using PtxUtils;
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using PublishingAssistant.Utilities;
using static PublishingAssistant.Extensions.IDCollectionExtensions;
using static PublishingAssistant.Extensions.IDPageExtensions;
using static PublishingAssistant.Utilities.FileUtilities;
using static PublishingAssistant.Utilities.IDUtilities;
using static PublishingAssistant.Utilities.UnitUtilities;
using static PublishingAssistant.Utilities.CancelUtilities;
using Path = System.IO.Path;

namespace PublishingAssistant.Documents
{
	/// <summary>
	/// This version of the class is for the cover, which has its own unique methods for all methods in the
	/// base class.
	/// <remarks>If any method is missing from this class, the code for it in the base class was unsatisfactory,
	/// so they are "pure virtual methods."</remarks>
	/// </summary>
	public class CVDocument : PADocument
	{
		public CVDocument(InDesign.Document idDocValue, Job jobValue, BreakingChanges breakingChanges)
			: base(idDocValue, jobValue, breakingChanges)
		{
		}

		// I am making this class, which is specialized for the cover, so that the compiler will catch
		// any instances where I have the wrong class instantiated for that PageType value.
		public override PageTypeClass PageType => PageTypeClass.Cover;

		// The following is done to ensure that example usage scripts fail. It is marked Obsolete so
		// that the API Generator doesn't list this method.  It is too obscure to warrant documentation.
		[Obsolete]
		public override void MoveNote(IDTextFrame tf, InsertionPoint idSel, OperationOptions options) => throw new NotSupportedException();

		[Obsolete]
		public override bool Append(string docNameValue, OperationOptions options) => throw new NotSupportedException();

		[Obsolete]
		protected override void WhiteSpaceReport(WhiteSpaceData data) => throw new NotSupportedException();

		[Obsolete]
		public override void ThreadNoteFrames(IDTextFrame tf, ThreadingActionType threadingAction, OperationOptions options) => throw new NotSupportedException();

		public override void PlaceLibraryItemsAndNotesOnPages(InDesign.Page startPage, bool validate, bool bothLanguages, OperationOptions options)
		{
			// Do nothing - no notes on cover page.
		}

		public override void RebuildMarginalVerses(InDesign.Page startPage, OperationOptions options)
		{
			// Do nothing - no marginal verses on cover page.
		}

		public override bool ValidatePages(InDesign.Page startPage, bool validateColumns, OperationOptions options)
		{
			var body1Frame = IDUtilities.GetFrameByLabel(@"body1", startPage);
			var body2Frame = IDUtilities.GetFrameByLabel(@"body2", startPage);
			var body3Frame = IDUtilities.GetFrameByLabel(@"body3", startPage);

			// All three labelled frames must exist on the start page before they are checked for
			// overflow. Otherwise the overflow check would fail on a null frame.
			if (
				body1Frame == null ||
				body2Frame == null ||
				body3Frame == null)
			{
				var fileName = DocFileName + ".indd";
				var msg = fileName + " is missing one or more frames. You should create it again.";
				var msg2 = string.Format("{0} is missing one or more frames. You should create it again.".Localize(), fileName);
				UI.TestableMessageBox(msg, msg2, "Validate Page".Localize(), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}

			if (
				body1Frame.Overflows ||
				body2Frame.Overflows ||
				body3Frame.Overflows)
			{
				var fileName = DocFileName + ".indd";
				var msg = fileName + " has one or more overflowing frames.";
				var msg2 = string.Format("{0} has one or more overflowing frames.".Localize(), fileName);
				UI.TestableMessageBox(msg, msg2, "Validate Page".Localize(), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}

			return true;
		}

		protected override void Create(string docName, OperationOptions options)
		{
			// Set where the PDF will be (eventually) exported.
			DocCanonName = docName;

			CheckCancel();

			ProgressFormSetMax(3, DocFileName + ": Initializing", DocFileName + ": " + "Initializing".Localize());

			var baseFilename = Path.Combine(Job.ImportDirectory, docName);
			// Styles and document setup come before the frames, because the frame bounds depend on
			// the page width and spine size set up here.
			LoadStyles(baseFilename, options);
			MyDocumentSetup();

			CheckCancel();

			PlaceBodyFrames();
			PlaceFiles(baseFilename);

			CheckCancel();
		}

		private void PlaceBodyFrames()
		{
			// Turns off the general text frame options from the object style so the fixed column
			// widths set on each frame are kept.
			IDDoc.ObjectStyles.IDItemOrNull("BodyFrame").EnableTextFrameGeneralOptions = false;

			// 1
			InDesign.Page firstPage = IDDoc.Pages.IDFirst();

			double[] fixedBounds;

			// Each frame is created only when no frame with its label exists yet. This keeps any
			// frames already present in the document.
			if (GetFrameByLabel(@"body1", firstPage) == null)
			{
				// left
				var idf = firstPage.TextFrames.IDAdd();
				SetupBodyFrameDefaults(idf, this);
				fixedBounds = idf.IDGeometricBounds();

				fixedBounds[(int)IDBounds.Top] = Preferences.BodyFrameTop;
				fixedBounds[(int)IDBounds.Bottom] = Preferences.BodyFrameBottom;
				fixedBounds[(int)IDBounds.Left] = SideMargin();
				fixedBounds[(int)IDBounds.Right] = Preferences.PageWidth - SideMargin();

				idf.GeometricBounds = fixedBounds;
				idf.TextFramePreferences.UseFixedColumnWidth = true;
				idf.Label = "body1";
				SetupOMA(idf, Preferences, IDDoc);
			}

			if (GetFrameByLabel(@"body2", firstPage) == null)
			{
				// spine
				var idf = firstPage.TextFrames.IDAdd();

				// The rotation is set before the defaults and bounds are applied. The bounds are
				// then read back from the rotated frame and overwritten.
				idf.AbsoluteRotationAngle = 270; // emulate vertical writing in horizontal layouts
				SetupBodyFrameDefaults(idf, this);
				fixedBounds = idf.IDGeometricBounds();

				fixedBounds[(int)IDBounds.Top] = Preferences.BodyFrameTop;
				fixedBounds[(int)IDBounds.Bottom] = Preferences.BodyFrameBottom;
				// The spine starts exactly at the right edge of the back cover and has no side
				// margin. Its width must match the column gutter set in MyDocumentSetup.
				fixedBounds[(int)IDBounds.Left] = Preferences.PageWidth;
				fixedBounds[(int)IDBounds.Right] = Preferences.PageWidth + SpineSize();


				idf.GeometricBounds = fixedBounds;
				idf.TextFramePreferences.UseFixedColumnWidth = true;
				idf.Label = "body2";
				SetupOMA(idf, Preferences, IDDoc);
			}

			if (GetFrameByLabel(@"body3", firstPage) == null)
			{
				// right
				var idf = firstPage.TextFrames.IDAdd();

				SetupBodyFrameDefaults(idf, this);
				fixedBounds = idf.IDGeometricBounds();

				fixedBounds[(int)IDBounds.Top] = Preferences.BodyFrameTop;
				fixedBounds[(int)IDBounds.Bottom] = Preferences.BodyFrameBottom;
				// The front frame is offset by the page width plus the spine, and inset by the
				// side margin on both sides. This mirrors the back frame.
				fixedBounds[(int)IDBounds.Left] = Preferences.PageWidth + SpineSize() + SideMargin();
				fixedBounds[(int)IDBounds.Right] = 2 * Preferences.PageWidth + SpineSize() - SideMargin();

				idf.GeometricBounds = fixedBounds;
				idf.TextFramePreferences.UseFixedColumnWidth = true;
				idf.Label = "body3";
				SetupOMA(idf, Preferences, IDDoc);
			}
		}

		private void MyDocumentSetup()
		{
			// This method:
			// 1. Adds or removes master pages.
			// 2. Modifies the size of the main master page.
			// 3. Assigns margins and column presets to the first page of the document.
			IDDoc.DocumentPreferences.PageWidth = 2 * Preferences.PageWidth + SpineSize();
			IDDoc.DocumentPreferences.FacingPages = false; 
			IDDoc.DocumentPreferences.DocumentBleedUniformSize = true;
			IDDoc.DocumentPreferences.DocumentBleedTopOffset =
				ConvertUnits(5, MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits, 2, IDDoc);

			// To adjust the margin for the spine.
			IDDoc.MarginPreferences.Left = Preferences.OutsideMargin;
			// To create three columns - left, spine, and right.
			IDDoc.MarginPreferences.ColumnCount = 2;
			// The gutter between the two columns is the spine, so it must equal SpineSize() for
			// the margin guides to line up with the body2 frame.
			IDDoc.MarginPreferences.ColumnGutter = SpineSize();
			// 2
			// The first master should have only one page on it, with the margins assigned. (The second
			// master page is the old closed book cover and probably should be deleted
			// entirely.)
			InDesign.MasterSpread master = IDDoc.MasterSpreads.IDFirst();

			// Deletes every page after the first. Index 2 is deleted repeatedly because the pages
			// shift down after each deletion.
			while (master.Pages.Count > 1)
			{
				master.Pages.IDItem(2).Delete();
			}

			// The first master page gets the margin specifications.
			master.Pages.IDFirst().MarginPreferences.Left = Preferences.OutsideMargin;
			master.Pages.IDFirst().MarginPreferences.ColumnCount = 2;
			master.Pages.IDFirst().MarginPreferences.ColumnGutter = SpineSize();

			// The first page of the document also gets the margin specifications. Margins are not inherited.
			IDDoc.Pages.IDFirst().MarginPreferences.Left = Preferences.OutsideMargin;
			IDDoc.Pages.IDFirst().MarginPreferences.ColumnCount = 2;
			IDDoc.Pages.IDFirst().MarginPreferences.ColumnGutter = SpineSize();
		}

		/// <summary>
		/// Returns the spine width in ruler units, based on the page count in the POD preferences.
		/// </summary>
		private double SpineSize()
		{
			// Rounds the millimetre spine width to the nearest whole millimetre before converting
			// to ruler units. Example: 300 pages gives 300 * .052625 = 15.7875 mm, which becomes
			// 16 mm.
			return ConvertUnits((int)((SpineSize(Preferences.PODPages) ) + 0.5), MeasuringUnits.MuMillimeters,
				MeasuringUnits.MuRulerUnits, 1, IDDoc);
		}

		/// <summary>
		/// Returns the spine width in millimetres for a page count. Below 100 pages a fixed .25 mm
		/// is added. Example: 80 pages gives .25 + 4.21 = 4.46 mm, while 100 pages gives 5.2625 mm.
		/// Zero pages gives .25 mm, and a negative count gives a negative width.
		/// </summary>
		private static double SpineSize(int numPages)
		{
			double ssize = 0;

			if (numPages < 100)
			{
				// See POD Page Example.xlsx file formulas for explanation.
				ssize = .25;
			}

			ssize += numPages * .052625;

			return ssize;
		}

		private double SideMargin()
		{
			return Preferences.OutsideMargin;
		}

		/// <inheritdoc />
		public override void ShowLibraryManager()
		{
			throw new NotSupportedException();
		}

		/// <inheritdoc />
		public override void SaveCaptionEdits()
		{
			throw new NotSupportedException();
		}

		public override void AddPage(bool adjAfterInsert, OperationOptions options)
		{
			throw new NotSupportedException();
		}

		protected override bool AdjustPages(InDesign.Page startPage, OperationOptions options)
		{
			// No pages to adjust, always return true.
			return true;
		}

		private void PlaceFiles(string baseName)
		{
			CheckCancel();

			// 1.
			ProgressFormSetMax(4, DocFileName + ": Cover text", DocFileName + ": " + "Cover text".Localize());

			ProgressFormSetValue(1);

			InDesign.Page firstPage = IDDoc.Pages.IDFirst();

			CheckCancel();

			// The text files are named after the document base name plus _C or _S. They go into
			// the front frame and the spine frame. The back frame is left without placed text.
			PlaceOneFile(firstPage, baseName, "3", "C", 2);
			// The last argument is the progress value. The spine file uses values 4 and 5, even
			// though the maximum was set to 4.
			PlaceOneFile(firstPage, baseName, "2", "S", 4);

			MySetActivePage(firstPage);
		}

		private bool PlaceOneFile(InDesign.Page pg, string baseName, string frameNum, string frameChar,
			int raiseValue)
		{
			// 1
			InDesign.Story story;
			IDTextFrame tf = GetFrameByLabel("body" + frameNum, pg);

			try
			{
				story = MyTextFramePlace(tf, baseName + "_" + frameChar + ".txt");
			}
			catch (PlaceException pex)
			{
				pex.ReportToUser();
				return false;
			}
			catch (COMException ex)
			{
				// Error code 2 means the user has already been told. Any other COM error is passed
				// on to the caller.
				if (ex.ErrorCode == 2)
				{
					// MyTextFramePlace has already sent a visible message to the user.
					return false;
				}
				else
				{
					throw;
				}
			}

			// 2
			ProgressFormSetValue(raiseValue);

			CheckCancel();

			// The story label combines the document file name with the frame label.
			story.Label = DocFileName + "_body" + frameNum;
			SetStoryDirection(tf, Preferences);
			SetDefaultParaDirection(IDDoc, Preferences);

			CheckCancel();
			// 3
			ProgressFormSetValue(raiseValue + 1);

			return true;
		}

		public bool SpecialValidatePage(int numPages, Size pageSize)
		{
			// A cover without a spine frame is reported to the user before its bounds are read.
			var body2Frame = IDUtilities.GetFrameByLabel("body2", IDDoc.Pages.IDFirst());
			if (body2Frame == null)
			{
				var fileName = DocFileName + ".indd";
				var msg = fileName + " is missing one or more frames. You should create it again.";
				var msg2 = string.Format("{0} is missing one or more frames. You should create it again.".Localize(), fileName);
				UI.TestableMessageBox(msg, msg2, "Validate POD Cover".Localize(), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}
			var testSpineSize = SpineSize(numPages);
			var actualSpineSize = ConvertUnits(
				(double)body2Frame.IDGeometricBound((int)IDBounds.Right) -
				body2Frame.IDGeometricBound((int)IDBounds.Left)
				,
				MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 2,
				IDDoc);
			// SpineSize(numPages) is unrounded, but the frame was built from the rounded width, so
			// up to half a millimetre of difference is always expected. The 1 mm tolerance allows
			// for that and for the two-decimal conversion.
			if (Math.Abs(testSpineSize - actualSpineSize) > 1)
			{
				var msg = $"You need to create the cover again because the number of pages has changed too much since it was last created. The spine is {actualSpineSize} mm but it should be {testSpineSize} mm.";
				var msg2 = string.Format(
					"You need to create the cover again because the number of pages has changed too much since it was last created. The spine is {0} mm but it should be {1} mm.".Localize(),
					actualSpineSize, testSpineSize);
				UI.TestableMessageBox(msg, msg2, "Validate POD Cover".Localize(), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}

			// The page bottom bound is taken as the page height, which assumes the page top sits
			// at zero.
			double actualPageHeight =
				ConvertUnits(IDDoc.Pages.IDFirst().IDBound((int)IDBounds.Bottom), MeasuringUnits.MuRulerUnits,
					MeasuringUnits.MuMillimeters, 2, IDDoc);
			if (Math.Abs(actualPageHeight - pageSize.Height) > 1)
			{
				var msg = $"You need to create the cover again because the page height is {actualPageHeight} mm but it should be {pageSize.Height} mm.";
				var msg2 = string.Format(
					"You need to create the cover again because the page height is {0} mm but it should be {1} mm.".Localize(),
					actualPageHeight, pageSize.Height);
				UI.TestableMessageBox(msg, msg2, "Validate POD Cover".Localize(), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}

			var actualPageWidth = ConvertUnits(IDDoc.Pages.IDFirst().IDBound((int)IDBounds.Right),
				MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 2, IDDoc);
			// The full cover is two pages plus the spine. Example: 148 mm pages with a 15.79 mm
			// spine gives 311.79 mm.
			var dynCoverWidth = pageSize.Width * 2 + testSpineSize;
			if (Math.Abs(actualPageWidth - dynCoverWidth) > 1)
			{
				var msg = $"You need to create the cover again because the page width is {actualPageWidth} mm but it should be {dynCoverWidth} mm.";
				var msg2 = string.Format(
					"You need to create the cover again because the page width is {0} mm but it should be {1} mm.".Localize(),
					actualPageWidth, dynCoverWidth);
				UI.TestableMessageBox(msg, msg2, "Validate POD Cover".Localize(), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}
			return true;
		}

	}
}
