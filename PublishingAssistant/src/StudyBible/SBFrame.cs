/*
 * Keeps one named InDesign text frame on a layout page placed, sized and filled with notes,
 * according to its configured SBFrameProperties. A constructor collects the document, page,
 * preferences and category definitions and wraps the frame in a PATextFrame helper.
 * InitializeFrame then sets the frame's bounds and columns from the configured values.
 * CreateNotesFileAndPlaceNotes filters, renumbers and sorts the notes this frame takes, renders
 * them as tagged text into a temporary file, places that file, and adds rules, styles and category
 * images. AdjustFrame then moves the frame to its glue point and grows or shrinks it against its
 * grow-to frames, recursing into the frame it is glued to and into the frames glued to it;
 * SetupFramesGluedToMeAsExistingFrame must fill that list first, while glue and grow-to frames are
 * looked up lazily through the parent page. The last-placement hashes are static, so all instances
 * share them, and many members skip or special-case the frame named "body".
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Paratext.Data;
using PtxUtils;
using NetLoc;
using PublishingAssistant.DocumentNotes;
using PublishingAssistant.Extensions;
using PublishingAssistant.Geometry;
using PublishingAssistant.Utilities;
using InDesign;

namespace PublishingAssistant.StudyBible
{
	/// <summary>
	/// One instance stands for one configured frame on one page. The literal frame names "body" and
	/// "sbar" switch behaviour in many members, so renaming a frame in a layout changes which code
	/// paths run.
	/// </summary>
	public class SBFrame : Interfaces.ISBFrame
	{
		/// <summary>
		/// Taken from the frame properties. It is written to the InDesign frame label in
		/// InitializeFrame, used to look up the frame's object style, and used as the prefix of
		/// every paragraph and character style generated for its notes.
		/// </summary>
		public string SbfName { get; }

		public SBDocument ParentSBDocument => parentSBPage.SBDocument;
		public SBPage ParentSBPage => parentSBPage;
		/// <summary>
		/// In the long constructor this can be a different page from parentSBPage. The IDPage and
		/// EF-notes checks go through SBPage, while glue, grow-to and sidebar lookups go through
		/// parentSBPage.
		/// </summary>
		protected SBPage SBPage { get; set; }

		public IDTextFrame IDTextFrame { get; protected set; }
		protected Paragraphs Paragraphs => IDTextFrame.Paragraphs;
		public Bounds Bounds => this.IDTextFrame.Bounds;
		
		public SBFrameProperties FProps => fProps;
		public bool IsThreaded => IDTextFrame.IsThreaded;

		/// <summary>
		/// Frames whose glue position is "existing frame top/bottom" and whose target is this
		/// frame. The Enclosed* members iterate this list and the Inclusive* members combine this
		/// frame with it. It starts empty, so those members do nothing until
		/// SetupFramesGluedToMeAsExistingFrame fills it.
		/// </summary>
		protected List<SBFrame> framesGluedToMeAsExistingFrame = new List<SBFrame>();

		/// <summary>
		/// Set only when this frame itself is glued to an existing frame. The distance calculations
		/// use it to measure from that frame's far edge instead of its near edge, because this
		/// frame sits inside it rather than beside it.
		/// </summary>
		protected string nameOfExistingFrameIAmGluedTo = "";

		/// <summary>
		/// Suffixes added to a note's paragraph style name for the first note of a marker type and
		/// the first note of a (type, category) pair. InheritIfNotExists strips them again to find
		/// the style the new one is based on.
		/// </summary>
		protected const string FIRST_SFM_MARKER_STRING = "_first";
		protected const string FIRST_CAT_MARKER_STRING = "_firstcat";
		
		protected SBPage parentSBPage;
		protected Job Job { get; }

		protected InDesign.Document idDoc;
		protected InDesign.Page page;
		protected PADocPreferences docPrefs;
		protected SBFrameProperties fProps;
		protected HashSet<SBCategory> sbCategoryDefs;
		protected string notesPlaceFile;
		protected SBFrame glueToFrame;
		protected List<SBFrame> growToFrames;
		protected InDesign.ObjectStyle objectStyle;
		protected double defaultLeadingInPoints;
		protected AdjustmentProperties adjustmentProps;
		protected PATextFrame paTextFrame;
		protected ScrText scrText;
		protected double pageWidth, pageHeight;
		protected PythonNoteProcessor pythonNoteProcessor;
		/// <summary>
		/// Static, so the value is shared by every SBFrame instance. It holds the body-frame
		/// contents hash from the last placement that was not skipped, and is compared against in
		/// CreateNotesFileAndPlaceNotes.
		/// </summary>
		protected static int lastPlaceInFrameHash;
		/// <summary>
		/// Static like the field above. It holds the hash of the last note file written; 0 means no
		/// file, and 0 never counts as a match.
		/// </summary>
		protected static int lastCreateNoteFileHash;
		protected BreakingChanges breakingChanges;
		/// <summary>
		/// The ID of the first inline note at the last placement. Together with the two counts
		/// below it lets an unchanged note set skip placement.
		/// </summary>
		protected string lastFirstInlineNoteId;
		
		/// <summary>
		/// Starts at -1 so the first call can never match the "nothing changed" shortcuts.
		/// </summary>
		protected int lastInlineNoteCount = -1;
		protected int lastExternalNoteCount = -1;
		
		public SBFrame()
		{
			
		}

		/// <summary>
		/// Builds a second wrapper over the same InDesign frame as sbFrame. Settings come from
		/// sbFrame's page and document; the wrapper gets its own PATextFrame and note processor but
		/// shares the source's temporary note file path and breaking-change flags.
		/// </summary>
		protected SBFrame(SBFrame sbFrame)
		{
			var sbDoc = sbFrame.SBPage.SBDocument;
			scrText = sbDoc.ScrText;
			idDoc = sbDoc.IDDoc;
			page = sbFrame.SBPage.IDPage;
			this.SBPage = sbFrame.SBPage;
			this.IDTextFrame = sbFrame.IDTextFrame;
			docPrefs = sbDoc.Preferences;
			fProps = sbFrame.fProps;
			sbCategoryDefs = sbFrame.SBPage.SBPageDefinition.CategoryDefs;
			SbfName = fProps.SbfName;
			objectStyle = idDoc.ObjectStyles.IDItemOrNull(SbfName);
			parentSBPage = sbFrame.SBPage;
			adjustmentProps = sbDoc.AdjustmentProps;
			Job = sbDoc.Job;
			
			// PATextFrame is handed this wrapper and the source's breaking-change flags before
			// this.breakingChanges is assigned below, so the two end up with the same flags
			// object.
			paTextFrame = new PATextFrame(this.IDTextFrame, adjustmentProps, idDoc, docPrefs, parentSBPage, sbFrame.SBPage.CreateAsPrevPage, this,sbFrame.breakingChanges);
			pythonNoteProcessor=new PythonNoteProcessor(Job,fProps.SbfName);
			notesPlaceFile = sbFrame.notesPlaceFile;
			this.breakingChanges = sbFrame.breakingChanges;
		}

		/// <summary>
		/// Takes every dependency explicitly. parentPage supplies the InDesign page and SBPage,
		/// while parentSbPage becomes parentSBPage and is passed to PATextFrame, so the two can
		/// differ.
		/// </summary>
		public SBFrame(InDesign.Document iddoc, SBPage parentPage, PADocPreferences docPrefs, IDTextFrame tf,
			SBFrameProperties fProps, HashSet<SBCategory> sbCategoryDefs,  SBPage parentSbPage, AdjustmentProperties adjProps,
			ScrText scr,bool createAsPrevPage,Job job,BreakingChanges breakingChanges)
		{
			this.scrText = scr;
			this.idDoc = iddoc;
			this.SBPage = parentPage;
			this.page = parentPage.IDPage;
			this.IDTextFrame = tf;
			this.docPrefs = docPrefs;
			this.fProps = fProps;
			this.sbCategoryDefs = sbCategoryDefs;
			this.SbfName = this.fProps.SbfName;
			objectStyle = idDoc.ObjectStyles.IDItemOrNull(SbfName);
			this.parentSBPage = parentSbPage;
			this.adjustmentProps = adjProps;
			Job = job;
			paTextFrame = new PATextFrame(this.IDTextFrame, adjustmentProps, iddoc, docPrefs, parentSbPage,createAsPrevPage,this,breakingChanges);
			pythonNoteProcessor = new PythonNoteProcessor(this.Job,this.fProps.SbfName);
			this.breakingChanges = breakingChanges;
		}

		/// <summary>
		/// Gets the document, preferences, adjustment properties, category definitions and job from
		/// the page, so only the frame, its properties and the breaking-change flags need to be
		/// passed in.
		/// </summary>
		public SBFrame(SBPage parentPage, IDTextFrame idTextFrame, SBFrameProperties frameProps,BreakingChanges breakingChanges)
		{
			var sbDoc = parentPage.SBDocument;
			scrText = sbDoc.ScrText;
			idDoc = sbDoc.IDDoc;
			page = parentPage.IDPage;
			this.SBPage = parentPage;
			this.IDTextFrame = idTextFrame;
			docPrefs = sbDoc.Preferences;
			fProps = frameProps;
			sbCategoryDefs = parentPage.SBPageDefinition.CategoryDefs;
			SbfName = fProps.SbfName;
			objectStyle = idDoc.ObjectStyles.IDItemOrNull(SbfName);
			parentSBPage = parentPage;
			adjustmentProps = sbDoc.AdjustmentProps;
			Job = sbDoc.Job;
			paTextFrame = new PATextFrame(this.IDTextFrame, adjustmentProps, idDoc, docPrefs, parentSBPage,parentPage.CreateAsPrevPage,this,breakingChanges);
			pythonNoteProcessor = new PythonNoteProcessor(Job, fProps.SbfName);
			this.breakingChanges = breakingChanges;
		}

		/// <summary>
		/// Sets only the name, properties, category definitions and breaking-change flags (at the
		/// UnderDevelopment level). The InDesign document, page, frame and note processor stay
		/// unset, so members that touch them can't run on an instance built this way.
		/// </summary>
		protected SBFrame(string name, SBFrameProperties fProps, HashSet<SBCategory> catDefs)
		{
			this.SbfName = name;
			this.fProps = fProps;
			sbCategoryDefs = catDefs;
			breakingChanges = new BreakingChanges(BreakingChanges.UnderDevelopment);
		}

		/// <summary>
		/// Converts the configured bounds strings into document units and applies them to the
		/// InDesign frame. Vertical values are offsets from the top margin. Horizontal values
		/// depend on the page side and on whether the layout mirrors pages.
		/// </summary>
		public void InitializeFrame()
		{
			// The configured values are converted into the document's current ruler units so they
			// can be written straight into the geometric bounds.
			var hUnits = idDoc.ViewPreferences.HorizontalMeasurementUnits.IDUnitsToMeasuringUnits();
			var vUnits = idDoc.ViewPreferences.VerticalMeasurementUnits.IDUnitsToMeasuringUnits();

			IDTextFrame.Label = SbfName;
			// Width of the area between the margins. For example, a page from 0 to 210 with
			// margins 15 and 20 gives |210 − 20 − (0 + 15)| = 175. It is also the reference width
			// for the horizontal conversions below.
			pageWidth = Math.Abs(page.IDBound(Bound.Right) - page.MarginPreferences.IDRight()
				        - (page.IDBound(Bound.Left) + page.MarginPreferences.IDLeft()));
			var pageTop = page.MarginPreferences.IDTop();
			pageHeight = page.IDBound(Bound.Bottom) - page.MarginPreferences.IDBottom() - pageTop;

			// InDesign geometric bounds are ordered top, left, bottom, right, so indexes 0 and 2
			// are vertical and 1 and 3 are horizontal.
			var gb = IDTextFrame.IDGeometricBounds();

			// Top and bottom are measured from the top margin. For example, with a top margin of
			// 20 and a configured top that converts to 30, the frame top lands at 50.
			gb[0] = pageTop
			        + UnitUtilities.ConvertStringValueToUnits(fProps.SbfGeometricBounds[0], vUnits, pageHeight,
				        MeasuringUnits.MuMillimeters);
			gb[2] = pageTop
			        + UnitUtilities.ConvertStringValueToUnits(fProps.SbfGeometricBounds[2], vUnits, pageHeight,
				        MeasuringUnits.MuMillimeters);

			// On a left-hand page with mirrored layout, the configured left and right values are
			// swapped and measured inward from the page's right edge less the left margin. With a
			// right edge of 210, a left margin of 15 and configured 10 and 60, the frame spans 135
			// to 185.
			if (page.Side != idPageSideOptions.idRightHand)
			{
				if (parentSBPage.SBPageDefinition.MirroredPages)
				{
					gb[1] = page.IDBound(Bound.Right) - page.MarginPreferences.IDLeft()
						- UnitUtilities.ConvertStringValueToUnits(fProps.SbfGeometricBounds[3], hUnits, pageWidth, MeasuringUnits.MuMillimeters);
					gb[3] = page.IDBound(Bound.Right) - page.MarginPreferences.IDLeft()
						- UnitUtilities.ConvertStringValueToUnits(fProps.SbfGeometricBounds[1], hUnits, pageWidth, MeasuringUnits.MuMillimeters);
				} else
				{
					// Left-hand pages without mirroring measure from the right margin value
					// instead.
					gb[1] = page.MarginPreferences.IDRight()
						+ UnitUtilities.ConvertStringValueToUnits(fProps.SbfGeometricBounds[1], hUnits, pageWidth, MeasuringUnits.MuMillimeters);
					gb[3] = page.MarginPreferences.IDRight()
						+ UnitUtilities.ConvertStringValueToUnits(fProps.SbfGeometricBounds[3], hUnits, pageWidth, MeasuringUnits.MuMillimeters);
				}
			}
			else
			{
				// On right-hand pages both branches compute the same bounds, measured from the
				// left margin.
				if (parentSBPage.SBPageDefinition.MirroredPages)
				{
					gb[1] = page.MarginPreferences.IDLeft() +
					        UnitUtilities.ConvertStringValueToUnits(fProps.SbfGeometricBounds[1], hUnits, pageWidth, MeasuringUnits.MuMillimeters);
					gb[3] = page.MarginPreferences.IDLeft() +
					        UnitUtilities.ConvertStringValueToUnits(fProps.SbfGeometricBounds[3], hUnits, pageWidth, MeasuringUnits.MuMillimeters);
				}
				else
				{
					gb[1] = page.MarginPreferences.IDLeft() +
					        UnitUtilities.ConvertStringValueToUnits(fProps.SbfGeometricBounds[1], hUnits, pageWidth, MeasuringUnits.MuMillimeters);
					gb[3] = page.MarginPreferences.IDLeft() +
					        UnitUtilities.ConvertStringValueToUnits(fProps.SbfGeometricBounds[3], hUnits, pageWidth, MeasuringUnits.MuMillimeters);
				}
			}

			
			IDTextFrame.GeometricBounds = gb;
			// Column count and gutter are set only for multi-column frames, so single-column
			// frames keep whatever their object style gives them.
			if (fProps.SbfCols > 1)
			{
				IDTextFrame.TextFramePreferences.TextColumnCount = fProps.SbfCols;
				IDTextFrame.TextFramePreferences.TextColumnGutter =
					UnitUtilities.ConvertStringValueToUnits(fProps.Gutter, hUnits, pageWidth, MeasuringUnits.MuMillimeters);
				// Multi-column frames other than "body" get bounding-box text wrap, so text around
				// them is pushed away.
				if (String.Compare(SbfName, "body", StringComparison.InvariantCultureIgnoreCase) != 0)
					IDUtilities.MySetTextWrapType(IDTextFrame, "idBoundingBoxTextWrap");
			}
		}

		/// <summary>
		/// Resolved lazily the first time it is read, because the sibling frames named in the
		/// properties may not exist yet when this frame is built.
		/// </summary>
		private List<SBFrame> GrowToFrames
		{
			get
			{
				if (growToFrames == null)
					SetupGlueAndGrow();
				return growToFrames;
			}
		}

		public bool ThisFrameGetsBalanced => fProps.SbfBalanceColumns;
		private PATextFrame TextFrame => paTextFrame;
		
		public GluePositionTypes GlueToPosition => fProps.GluePosition;
		public GrowDirectionTypes GrowDirection => fProps.GrowDirection;

		/// <summary>
		/// Looks up the spacing configured for the named grow-to frame and converts it to vertical
		/// ruler units, with pageHeight as the reference size.
		/// </summary>
		private double GrowToFrameSpace(string frameName)
		{
			return UnitUtilities.ConvertStringValueToUnits(fProps.GrowToFrameSpace(frameName),
				idDoc.ViewPreferences.VerticalMeasurementUnits.IDUnitsToMeasuringUnits(), pageHeight,
				MeasuringUnits.MuMillimeters);
		}

		/// <summary>
		/// The frame's own glue spacing, converted the same way each time it is read.
		/// </summary>
		private double GlueToFrameSpace
		{
			get
			{
				return UnitUtilities.ConvertStringValueToUnits(fProps.GlueToFrameSpace,
					idDoc.ViewPreferences.VerticalMeasurementUnits.IDUnitsToMeasuringUnits(), pageHeight,
					MeasuringUnits.MuMillimeters);
			}
		}

		//Shouldn't be used for enclosing frames, only for actual frames
		public virtual bool Overflows
		{
			get
			{
				// Settling first makes sure InDesign has recomposed the text before overflow is
				// read. For non-body frames the check moves to the last frame of the thread, so an
				// overflow at the end of a chain is reported. The exception is a threaded note
				// frame that still has a next frame: then its own overflow is used.
				IDUtilities.WaitForFrameToSettle(IDTextFrame);

				var tf = IDTextFrame;
				if (SbfName != "body" && (!IsNoteFrameThreaded() || tf.NextTextFrame == null))
					while (tf.NextTextFrame != null)
					{
						tf = tf.IDNextTextFrame();
					}

				// Frames holding EF notes also count as overflowing when their illustrations don't
				// fit, even if the text does.
				if (ContainsEFNotes)
					return (tf.Overflows || new EFNotesFrame(this, SBPage).IllustrationsOverflow());
				
				return (tf.Overflows);
			}
		}

		/// <summary>
		/// Asks the InDesign frame whether it is an EF-notes frame of this document; MyFitFrameNew
		/// and Overflows switch to illustration-aware sizing when this is true.
		/// </summary>
		public bool ContainsEFNotes => this.IDTextFrame.IsEFNotesFrame(this.SBPage.SBDocument);

		private double Top => IDTextFrame.IDGeometricBound(ObjectExtensions.GB_TOP);
		private double Bottom => IDTextFrame.IDGeometricBound(ObjectExtensions.GB_BOTTOM);

		public double Left => IDTextFrame.IDGeometricBound(ObjectExtensions.GB_LEFT);

		public double Right => IDTextFrame.IDGeometricBound(ObjectExtensions.GB_RIGHT);

		/// <summary>
		/// One line of the frame's default leading, in ruler units. It is computed from the story's
		/// paragraph styles the first time the story has text, then cached in points. While the
		/// story is empty it stays 0, and the no-break pass treats 0 as "unknown" and skips.
		/// </summary>
		public double DefaultLeadingInRulerUnits
		{
			get
			{
				if (defaultLeadingInPoints == 0)
					if (IDTextFrame.ParentStory.Length > 0)
						defaultLeadingInPoints = FrameDefaultLeadingInPoints();
				return UnitUtilities.ConvertUnits(defaultLeadingInPoints, MeasuringUnits.MuPoints,
					MeasuringUnits.MuRulerUnits, 2, idDoc);
			}
		}

		/// <summary>
		/// True when the frame carries any hidden chapter metadata, that is, when scripture
		/// references were placed into it.
		/// </summary>
		public bool ContainsReferences()
		{
			return TextMetadataUtilities.ExtractTextMetadata(IDTextFrame, "HiddenChapter",breakingChanges).Any();
		}

		/// <summary>
		/// The body frame is never treated as threaded, so body-specific paths never take the
		/// threaded-note branches.
		/// </summary>
		public bool IsNoteFrameThreaded()
		{
			return IDTextFrame.Label == "body" ? false : IDUtilities.IsFrameThreaded(IDTextFrame);
		}
		
		/// <summary>
		/// Draws a horizontal rule at the top of the note text. It inserts an anchored text frame
		/// at ip whose only paragraph uses a rule-above style, sized to 0.1 pt high at the frame
		/// top. It returns at once when the frame has no rule configured.
		/// </summary>
		private void CreateAnchoredRuleAtFrameTop(InDesign.InsertionPoint ip)
		{
			if (!fProps.SbfRuleAbove)
				return;
			
			// Kept so the frame can be restored after a temporary enlargement, and so the rule
			// frame can be positioned at the original top.
			var originalBounds = Bounds.FromIDBounds(IDTextFrame.IDGeometricBounds());
			
			bool frameEnlarged = false;
			// Stretches the frame to twice the page height so that ip becomes part of composed
			// text. An anchored frame can't be added at, or composed from, overset text. The
			// frameEnlarged flag ensures this happens at most once.
			void EnlargeFrame()
			{
				var g = originalBounds.WithBottom(ParentSBDocument.Preferences.PageHeight * 2);
				IDTextFrame.GeometricBounds = g.ToArray();
				frameEnlarged = true;
			}

			// A frame shorter than one line can't compose even the first insertion point, so it is
			// enlarged before anything is anchored.
			if (IDTextFrame.UsableFrameHeight() < DefaultLeadingInRulerUnits)
			{
				EnlargeFrame();
			}

			if (!frameEnlarged && IDUtilities.InOverflow(ip))
			{
				EnlargeFrame();
			}

			// The new anchored frame is labelled after this frame so it can be told apart from
			// ordinary note text frames.
			var tf = ip.TextFrames.IDAdd();
			tf.Label = "ruleFrame_" + IDTextFrame.Label;

			if (!frameEnlarged && tf.InOverflow()) {
				EnlargeFrame();
			}

			
			try
			{
				// One rule style per frame name is created once by duplicating "note frame rule"
				// and reused on later placements.
				var noteStyleName = SbfName + "_note frame rule";
				ParagraphStyle paraRuleStyle = idDoc.ParagraphStyles.IDItemOrNull(noteStyleName);
				if (paraRuleStyle == null)
				{
					//make new rule specific for note frame
					paraRuleStyle = idDoc.ParagraphStyles.IDItem("note frame rule").Duplicate();
					paraRuleStyle.Name = noteStyleName;

					// If the template draws its rule below, it is turned into a column-wide rule
					// above. The weight is parsed from RuleWeight as millimetres and converted to
					// points, or is 0.5 pt when RuleWeight is empty; the solid stroke is applied
					// only if it exists.
					if (paraRuleStyle.RuleBelow)
					{
						paraRuleStyle.RuleBelow = false;
						paraRuleStyle.RuleAbove = true;
						paraRuleStyle.RuleAboveWidth = InDesign.idRuleWidth.idColumnWidth;
						double ruleAboveLinewidth =
							(fProps.RuleWeight == "") ? 0.5
							: UnitUtilities.ConvertStringValueToUnits(fProps.RuleWeight, MeasuringUnits.MuMillimeters, MeasuringUnits.MuPoints);
						paraRuleStyle.RuleAboveLineWeight = ruleAboveLinewidth;
						InDesign.StrokeStyle solidStroke = idDoc.StrokeStyles.IDItemOrNull("$ID/Solid");
						if (solidStroke != null)
							paraRuleStyle.RuleAboveType = solidStroke;
					}

					// Zero leading and a 0.1 pt size keep the rule's paragraph from adding
					// measurable height to the frame.
					paraRuleStyle.Leading = 0;
					paraRuleStyle.PointSize = 0.1;
				}

				//applies to first paragraph in every story
				tf.ParentStory.AppliedParagraphStyle = paraRuleStyle;
				// Anchoring to the top-left of the text frame, with both reference points on the
				// frame, pins the rule to the frame's top edge whatever line ip is on.
				tf.AnchoredObjectSettings.AnchoredPosition = InDesign.idAnchorPosition.idAnchored;
				tf.AnchoredObjectSettings.AnchorPoint = InDesign.idAnchorPoint.idTopLeftAnchor;
				tf.AnchoredObjectSettings.VerticalAlignment = InDesign.idVerticalAlignment.idTopAlign;
				tf.AnchoredObjectSettings.VerticalReferencePoint =
					InDesign.idVerticallyRelativeTo.idTextFrame;
				tf.AnchoredObjectSettings.HorizontalReferencePoint =
					InDesign.idAnchoredRelativeTo.idTextFrame;
				
				// The rule frame is as wide as the original frame and 0.1 pt tall, starting at the
				// original top.
				var noteRuleBounds = originalBounds.WithBottom(originalBounds.Top + UnitUtilities.ConvertUnits(0.1, MeasuringUnits.MuPoints,MeasuringUnits.MuRulerUnits, 2, idDoc));
				tf.GeometricBounds = noteRuleBounds.ToArray();
					
				// The enlarged frame is shrunk back to its original bounds only after the rule
				// frame has been positioned.
				if (frameEnlarged)
				{
					IDTextFrame.GeometricBounds = originalBounds.ToArray(); 
				}
					
				// A single space gives the story a paragraph for the rule style to draw on;
				// Recompose makes the rule appear before the frame is measured.
				tf.Contents = " ";
				tf.Recompose();
			}
			catch (COMException ce)
			{
				// On any COM error the half-built rule frame is removed. Error code 30614 is
				// swallowed and every other code is rethrown.
				tf.Delete();
				if (ce.ErrorCode == 30614)
					return;

				throw;
			}
		}
		

		/// <summary>
		/// Returns true when tf fits, first as it is and then after MyFitFrameOld resizes this
		/// frame. Otherwise tf is deleted and false is returned.
		/// </summary>
		private bool FixPossibleNoteFrameOverflow(IDTextFrame tf)
		{
			if (!tf.InOverflow())
				return true;

			MyFitFrameOld();
			if (!tf.InOverflow())
				return true;

			tf.Delete();
			return false;
		}

		/// <summary>
		/// Matches the marker name exactly, so "f" does not pick up "ef" notes.
		/// </summary>
		protected static List<NoteInfo> GetNotes(List<NoteInfo> notes, string notetype)
		{
			return notes.Where(n => n.NoteType == notetype).ToList();
		}
		
		
		/// <summary>
		/// Clears the story, then places the note file into the first frame of the thread so the
		/// text flows through every threaded frame. It then adds rules, object style and category
		/// formatting. The two no-break passes run before the rules and again after the categories,
		/// because both change line breaks.
		/// </summary>
		protected virtual void PlaceNotes(bool isManualSidebarNote, bool catFound,OperationOptions options)
		{
			this.IDTextFrame.ParentStory.Contents = "";
			// Placing into the thread's first frame rather than this frame keeps a chain of note
			// frames in note order.
			IDUtilities.MyTextFramePlace(IDUtilities.GetFirstTextFrameInThread(IDTextFrame), notesPlaceFile);

			var ips = new List<InDesign.InsertionPoint>();
			// The insertion points are captured before any other change. A threaded frame gets a
			// rule at both its first and last insertion point.
			if (IDTextFrame.InsertionPoints.Count > 0)
			{
				ips.Add(IDTextFrame.InsertionPoints.IDFirst());
				if (this.IsNoteFrameThreaded())
				{
					ips.Add(IDTextFrame.InsertionPoints.IDLast());
				}
			}

			// Auto-sizing frames holding manual sidebar notes skip this pass; every other frame
			// gets it.
			if (!IDUtilities.IsAutoSizing(IDTextFrame) || !isManualSidebarNote)
				FixPotentialNoBreakProblem();
			
			foreach (var ip in ips)
			{
				CreateAnchoredRuleAtFrameTop(ip);
			}

			// The frame's own object style is reapplied only when something else changed it, such
			// as the "no notes" branch, which applies the document's first object style.
			if (this.IDTextFrame.AppliedObjectStyle.Name != objectStyle.Name)
			{
				IDUtilities.ApplyObjectStyleToObject(idDoc, this.IDTextFrame, objectStyle, false, false);
			}

			if (catFound)
				HandleCategories();

			if (!IDUtilities.IsAutoSizing(IDTextFrame) || !isManualSidebarNote)
				FixPotentialNoBreakProblem();
		}
		
		
		/// <summary>
		/// Decides whether this frame's notes need placing again and, if so, renumbers, writes and
		/// places them. It always skips the body frame. The note counts and first note ID are
		/// recorded only at the end, so an early return from a failed renumber leaves them
		/// unchanged and the next call tries again.
		/// </summary>
		public virtual void CreateNotesFileAndPlaceNotes(List<NoteInfo> inlineNotes, Dictionary<string,string> externalNotes, 
			bool resetValidationStatus, bool forcePlace, OperationOptions options)
		{
			if (string.Compare(SbfName, "body", StringComparison.InvariantCultureIgnoreCase) == 0)
				return;
			
			// Clearing the validation status means restoring the fill colour of the applied object
			// style, which removes any error colour set by SetNoteFrameErrorStatus.
			if (resetValidationStatus)
				if (IDTextFrame.IDFillColorName() != IDTextFrame.AppliedObjectStyle.IDFillColorName())
					IDTextFrame.FillColor = IDTextFrame.AppliedObjectStyle.FillColor;

			// Two shortcuts: nothing was placed before and nothing is to be placed now; or, when
			// not forced, the inline count, external count and first note ID all match the
			// previous call. For example, two calls with the same 5 notes starting with the same
			// ID place only once unless forcePlace is set.
			if (lastInlineNoteCount == 0 && inlineNotes.Count == 0)
				return; //nothing to do!
			
			//PAE-15226
			if (!forcePlace && lastInlineNoteCount == inlineNotes.Count && lastExternalNoteCount == externalNotes.Count && lastFirstInlineNoteId == inlineNotes[0].NoteID)
				return; //nothing to do!

			List<NoteInfo> notesThisSfbHandles;
			// A frame that isn't threaded takes only manual sidebar notes and notes whose page is
			// this page; threaded frames take every inline note because their text flows across
			// pages.
			if (! IsNoteFrameThreaded())
			{
				//for non-threaded frames, restrict ourselves to manual sidebar notes or notes assigned to this page
				notesThisSfbHandles = inlineNotes.Where(paNote => paNote.IsManualSideBarNote || (paNote.NotePage != null && paNote.NotePage.Id == page.Id)).ToList();
			}
			else
				notesThisSfbHandles = inlineNotes;

			{
				// Per-page renumbering runs for footnotes, EF notes and cross-references, each
				// only when this frame handles that marker and has such notes. A false result from
				// RenumberNotes abandons the whole placement.
				if (docPrefs.FNoteRenumberingOptions == NoteRenumberingOptions.Page) {
					if (fProps.SbfSfms.Any(sfm => sfm.SFMName == "f")) {
						var fnotes = SBFrame.GetNotes(notesThisSfbHandles, "f");
						if (fnotes.Any()) {
							if (!parentSBPage.RenumberNotes("f", externalNotes, scrText, fnotes, docPrefs, SbfName)) //perform the renumber
								return;
						}
					}
				}
				if (docPrefs.EFNoteRenumberingOptions == NoteRenumberingOptions.Page)
				{
					if (fProps.SbfSfms.Any(sfm => sfm.SFMName == "ef"))
					{
						var efnotes = SBFrame.GetNotes(notesThisSfbHandles, "ef");
						if (efnotes.Any())
						{
							if (!parentSBPage.RenumberNotes("ef", externalNotes, scrText,
								efnotes, docPrefs, SbfName)) //perform the renumber
								return;
						}
					}
				}
				if (docPrefs.XRefRenumberingOptions == NoteRenumberingOptions.Page) {
					if (fProps.SbfSfms.Any(sfm => sfm.SFMName == "x")) {
						var xnotes = SBFrame.GetNotes(notesThisSfbHandles, "x");
						if (xnotes.Any()) {
							if (!parentSBPage.RenumberNotes("x", externalNotes, scrText, xnotes, docPrefs, SbfName)) //perform the renumber
								return;
						}
					}
				}
			}
			
			int beforeSettleHash = 0;
			// The body hash is taken only while adjusting without forcing. Otherwise it stays 0,
			// and a 0 hash can never be judged "the same".
			if (options.InAdjust && !forcePlace) {
				beforeSettleHash = this.parentSBPage.BodyFrame.Contents.GetHashCode();
			}

			int createNoteFileHash = 0;
			bool catFound = false;
			if (CreateAndSetNotePlaceFile(notesThisSfbHandles, externalNotes, ref catFound, ref createNoteFileHash)) {
				// Placement is skipped only when the body contents and the note file both hash the
				// same as the last placement, the file hash isn't the "no notes" 0, and the frame
				// already shows text. Because the hashes are static, a placement by any other
				// frame in between breaks the match.
				bool hashIsSame = 0 != beforeSettleHash && beforeSettleHash == lastPlaceInFrameHash && createNoteFileHash == lastCreateNoteFileHash && createNoteFileHash != 0 && !String.IsNullOrWhiteSpace(paTextFrame.IdTextFrame.IDContents());

				if (options.InAdjust && hashIsSame) {
					// Skips placing the notes again during adjustment when neither the body frame nor the notes have changed.
					return;
				}

				// Recorded before placing, so they are updated even if the placement below throws.
				lastPlaceInFrameHash = beforeSettleHash;
				lastCreateNoteFileHash = createNoteFileHash;
				try
				{
					// The manual-sidebar flag comes from the first note of the full inline list,
					// not from the filtered list this frame handles.
					PlaceNotes(inlineNotes.First().IsManualSideBarNote,catFound,options);
				}
				catch (COMException e)
				{
					// Only COM error code 2 is tolerated; any other COM error propagates.
					if (e.ErrorCode != 2)
						throw;
				}
			}
			else //no notes
			{
				// With no notes, the frame is emptied and given the document's first object style,
				// so it loses the look of a note frame.
				this.IDTextFrame.ParentStory.Contents = "";

				if (this.IDTextFrame.AppliedObjectStyle.Name != idDoc.ObjectStyles.IDFirst().Name)
				{
					IDUtilities.ApplyObjectStyleToObject(idDoc, this.IDTextFrame, idDoc.ObjectStyles.IDFirst(), false, false);
				}

				// A threaded frame's partner, the frame with the same label on the opposite page,
				// is reset to the first object style too, since it would otherwise hold the tail
				// of the now-empty thread.
				if (this.IsNoteFrameThreaded()) { 
					SBPage oppositePage = this.parentSBPage.GetOppositePage();
					if (oppositePage != null) {
						var oppositeotherFrame = IDUtilities.GetFrameByLabel(this.IDTextFrame.Label, oppositePage.Page, true);
						if (oppositeotherFrame.AppliedObjectStyle.Name != idDoc.ObjectStyles.IDFirst().Name) {
							IDUtilities.ApplyObjectStyleToObject(idDoc, oppositeotherFrame, idDoc.ObjectStyles.IDFirst(), false, false);
						}
					}
				}
			}

			// PATextFrame is re-initialised after every placement or clear, so its column state
			// matches the new text.
			this.paTextFrame.Init();
			lastInlineNoteCount = inlineNotes.Count;
			lastExternalNoteCount = externalNotes.Count;
			if (lastInlineNoteCount > 0) {
				//PAE-15226
				lastFirstInlineNoteId = inlineNotes[0].NoteID;
			}
		}

		/// <summary>
		/// The document name is passed without its ".indd" extension.
		/// </summary>
		public InDesign.Text SelectEntireNote(InDesign.InsertionPoint idsel, out string noteid)
		{
			return paTextFrame.SelectEntireNote(idsel, out noteid,
				StringUtilities.EnsureNotEndsWith(idDoc.Name, ".indd", StringComparison.Ordinal));
		}

		/// <summary>
		/// Applies per-category formatting for each hidden category marker in the frame: an
		/// optional image anchored at the first character, and a category-specific object style.
		/// Categories that are unknown or have UseCategorySettings off are skipped.
		/// </summary>
		protected void HandleCategories()
		{
			// The category name is the text between the first and second colons of the marker. For
			// example, "Cat:Maps:" yields "Maps".
			foreach (string categoryName in TextMetadataUtilities.ExtractTextMetadata(IDTextFrame, "HiddenCategory",breakingChanges).Select(c => c.Contents.Split(':')[1]))
			{
				SBCategory sbCategory = sbCategoryDefs.FirstOrDefault(sb => sb.Name == categoryName);
				if (sbCategory == null || !sbCategory.UseCategorySettings)
					continue;
				string sbfAndCategoryObjStyleName;
				if (sbCategory.CategoryImageType != SBCategoryImageTypes.None)
				{
					if (File.Exists(sbCategory.ImageFileName))
					{
						// Placing at the first character anchors the image in the text. The placed
						// item's parent is the rectangle that receives the anchored-object style.
						InDesign.Rectangle imageGroup =
							(InDesign.Rectangle) IDO.Parent(IDO.FirstItem(
								IDTextFrame.Characters.IDFirst().Place(sbCategory.ImageFileName, false)));

						string styleName = SbfName + "_cat" + sbCategory.Name + "_image";
						ObjectStyle objectStyleForAdjustment = idDoc.ObjectStyles.IDItemOrNull(styleName);
						// The image style is created if missing, or repaired if its
						// anchored-object options are off. Each category image type maps to one
						// anchoring setup: above the line, inline, or custom anchored to the text
						// frame or page margins.
						if ((objectStyleForAdjustment == null) || !(objectStyleForAdjustment.EnableAnchoredObjectOptions))
						{
							if (objectStyleForAdjustment == null)
								objectStyleForAdjustment =
									SBUtilities.CreateNewSBFrameObjectStyle(styleName, idDoc, true,
										null, docPrefs);
							AnchoredObjectSetting aos = objectStyleForAdjustment.AnchoredObjectSettings;
							switch (sbCategory.CategoryImageType)
							{
								case SBCategoryImageTypes.AboveNote:
									aos.AnchoredPosition = idAnchorPosition.idAboveLine;
									aos.HorizontalAlignment = idHorizontalAlignment.idLeftAlign;
									break;
								case SBCategoryImageTypes.Inline:
									aos.AnchoredPosition = idAnchorPosition.idInlinePosition;
									break;
								case SBCategoryImageTypes.Frame:
									aos.AnchoredPosition = idAnchorPosition.idAnchored;
									aos.HorizontalReferencePoint = idAnchoredRelativeTo.idTextFrame;
									aos.AnchorPoint = idAnchorPoint.idTopLeftAnchor;
									aos.VerticalAlignment = idVerticalAlignment.idTopAlign;
									aos.VerticalReferencePoint = idVerticallyRelativeTo.idTextFrame;
									break;
								case SBCategoryImageTypes.Page:
									aos.AnchoredPosition = idAnchorPosition.idAnchored;
									aos.HorizontalReferencePoint = idAnchoredRelativeTo.idPageMargins;
									aos.AnchorPoint = idAnchorPoint.idTopLeftAnchor;
									aos.VerticalAlignment = idVerticalAlignment.idTopAlign;
									aos.VerticalReferencePoint = idVerticallyRelativeTo.idPageMargins;
									break;
							}
							objectStyleForAdjustment.EnableAnchoredObjectOptions = true;
						}

						IDUtilities.ApplyObjectStyleToObject(idDoc, imageGroup, objectStyleForAdjustment, false,
							false);
					}
					else
					{
						var message = string.Format("Could not locate the image file (\"{0}\") for the \"{1}\" category.", sbCategory.ImageFileName, categoryName);
						var localMessage = string.Format(Localizer.Str("Could not locate the image file (\"{0}\") for the \"{1}\" category."), sbCategory.ImageFileName, categoryName);
						// A missing image asks the user whether to go on. Cancel stops the whole
						// operation with QuietPACancel, and OK skips the image but keeps the frame
						// style.
						if (UI.TestableMessageBox(message, localMessage, "Missing Image", MessageBoxButtons.OKCancel,
							MessageBoxIcon.Error) == DialogResult.Cancel)
						{
							throw new QuietPACancel("The image file was missing");
						}
					}
				}

				// Sidebars get a category specific frame style based on the frame's style; other frames use the frame style.
				if (SbfName == "sbar")
					sbfAndCategoryObjStyleName = SbfName + "_cat" + sbCategory.Name + "_frame";
				else
					sbfAndCategoryObjStyleName = SbfName;
				
				// The style is looked up by name. When it is missing, it is created as a child of
				// the frame's own style if that exists, otherwise as a fresh frame style. Which
				// API creates the child depends on the NewObjectStyle breaking-change flag.
				if (this.IDTextFrame.AppliedObjectStyle.Name != sbfAndCategoryObjStyleName) {
					ObjectStyle oldObjectStyle;
					if ((oldObjectStyle=idDoc.ObjectStyles.IDItemOrNull(sbfAndCategoryObjStyleName))==null) {
						oldObjectStyle = idDoc.ObjectStyles.IDItemOrNull(SbfName);
						if (oldObjectStyle != null) {
							ObjectStyle objectStyle;
							if (breakingChanges[BreakingChangesEnum.NewObjectStyle])
								objectStyle=IDUtilities.CreateNewObjectStyle(sbfAndCategoryObjStyleName, idDoc);
							else {
								objectStyle = idDoc.ObjectStyles.Add();
								objectStyle.Name = sbfAndCategoryObjStyleName;
							}

							objectStyle.BasedOn = oldObjectStyle;
							oldObjectStyle = objectStyle;
						}
						else
							oldObjectStyle = SBUtilities.CreateNewSBFrameObjectStyle(sbfAndCategoryObjStyleName, idDoc, true,
								null, docPrefs);
					}
					
				   IDUtilities.ApplyObjectStyleToObject(idDoc, this.IDTextFrame, oldObjectStyle, false, false);
				}
			}
		}

		/// <summary>
		/// Each field is resolved only once (while it is still null), by name through the parent
		/// page. A grow-to frame that can't be found is reported to the user and left out of the
		/// list instead of stopping the operation.
		/// </summary>
		public void SetupGlueAndGrow()
		{
			if (!string.IsNullOrEmpty(fProps.GlueToFrame) && glueToFrame == null)
			{
				glueToFrame = parentSBPage.GetSBFrame(fProps.GlueToFrame);
			}
			if (fProps.GrowToFrames != null && growToFrames == null)
			{
				growToFrames = new List<SBFrame>();
				foreach (SBGrowToFrameItem growToFrame in fProps.GrowToFrames)
				{
					SBFrame f = parentSBPage.GetSBFrame(growToFrame.GrowToFrameName);
					if (f == null)
					{
						string message = string.Format("The frame named \"{0}\" specifies \"{1}\" as its grow to frame however \"{1}\" is missing. Please verify the Custom Page Layout for this job.", SbfName, growToFrame.GrowToFrameName);
						var localMessage = string.Format(Localizer.Str("The frame named \"{0}\" specifies \"{1}\" as its grow to frame however \"{1}\" is missing. Please verify the Custom Page Layout for this job."), SbfName, growToFrame.GrowToFrameName);
						UI.TestableMessageBox(message, localMessage, Localizer.Str("Publishing Assistant"),
							MessageBoxButtons.OK, MessageBoxIcon.Error); 
					}
					else
						growToFrames.Add(f);
					CancelUtilities.CheckCancel();
				}
			}
		}
		
		// Collects the frames that are glued to this frame as their existing frame, so that adjusting, moving and
		// refreshing this frame can be passed on to them.
		public void SetupFramesGluedToMeAsExistingFrame(Dictionary<string,List<SBFrameProperties>> gluedToExistingMappings)
		{
			// The list is rebuilt on every call, so calling this again after the layout changes
			// replaces the old set. The mapping's key is the name of the frame being glued to, and
			// its values are the properties of the frames glued to it.
			framesGluedToMeAsExistingFrame = new List<SBFrame>();
			if (gluedToExistingMappings.Keys.Contains(SbfName)) {
				foreach (SBFrameProperties sbfp in gluedToExistingMappings[SbfName])
				{
					SBFrame sbf = parentSBPage.GetSBFrame(sbfp.SbfName);
					framesGluedToMeAsExistingFrame.Add(sbf);
				}
			}

			// PATextFrame gets the same list so its column handling can take the enclosed frames
			// into account.
			paTextFrame.SetFramesGluedToMeAsExisting(framesGluedToMeAsExistingFrame);
			// Only a frame that is itself glued to an existing frame records that frame's name;
			// top-level frames keep the empty default.
			if (!IsTopLevel())
			{
				nameOfExistingFrameIAmGluedTo = fProps.GlueToFrame;
			}
		}

		/// <summary>
		/// Returns true without checking when balancing is turned off globally or for this frame. A
		/// non-body frame that overflows is never reported as balanced.
		/// </summary>
		public bool ColsAreBalanced()
		{
			if (!PAGlobal.AppSettings.AutoColumnBalance || !ThisFrameGetsBalanced)
				return (true);

			if (SbfName != "body")
			{
				if (this.IDTextFrame.Overflows)
				{
					return false;
				}
			}

			return paTextFrame.ColumnsAreBalanced();
		}

		
		/// <summary>
		/// Same guards as ColsAreBalanced, but the frame is settled first and the balancing itself
		/// is left to PATextFrame. An overflowing non-body frame returns false without trying.
		/// </summary>
		public bool BalanceCols(OperationOptions options)
		{
			if (!PAGlobal.AppSettings.AutoColumnBalance || !ThisFrameGetsBalanced)
				return (true);

			IDUtilities.WaitForFrameToSettle(IDTextFrame);

			if (SbfName != "body")
				if (IDTextFrame.Overflows)
					return false;

			return paTextFrame.BalanceCols(options);
		}
		
		/// <summary>
		/// Recursively adjusts the frame this one is glued to, so its position and size are final
		/// before this frame's glue point is computed from it.
		/// </summary>
		private bool AdjustGlueToFrame(List<NoteInfo> inlineNotes, Dictionary<string,string> externalNotes,OperationOptions options)
		{
			return glueToFrame.AdjustFrame(inlineNotes,externalNotes,options);
		}
		
		/// <summary>
		/// Resizes each grow-to frame other than "body" in its own grow direction. If "body" is
		/// among them and this frame has text, it fails when this frame reaches past its allowed
		/// limit, that is, when the normalised distance is clearly negative.
		/// </summary>
		private bool AdjustSizeGrowToFrames()
		{
			bool growDirectionTop = false;
			foreach (var grto in GrowToFrames)
			{
				if (grto.SbfName == "body")
					growDirectionTop = true; 
				else
					grto.AdjustSize(grto.GrowDirection == GrowDirectionTypes.GdDown);
			}
			if (growDirectionTop && !IsEmpty())
			{
				var distanceNew = DistanceToClosestGrowToFrameNew();
				if (!MathUtilities.PrettyDarnCloseToZero(distanceNew, 1e-10) && distanceNew < 0) {
					return false;
				}

			}

			return true;
		}
		
		/// <summary>
		/// Adjusts every frame glued to this one as an existing frame, with the same notes and
		/// options.
		/// </summary>
		private void EnclosedAdjustFrame(List<NoteInfo> inlineNotes, Dictionary<string,string> externalNotes,
			OperationOptions options)
		{
			foreach (SBFrame sbf in framesGluedToMeAsExistingFrame)
			{
				sbf.AdjustFrame(inlineNotes, externalNotes, options);
			}
		}
		
		/// <summary>
		/// Re-places this frame's notes (forced) unless it is the body, then positions and sizes it
		/// according to its glue position. Enclosed frames are adjusted before this frame is sized,
		/// so their heights are known, and again afterwards, so they follow its new position. The
		/// result combines the grow-to checks with a final overflow check that updates the frame's
		/// colour but logs nothing.
		/// </summary>
		public bool AdjustFrame(List<NoteInfo> inlineNotes, Dictionary<string,string> externalNotes, OperationOptions options)
		{
			bool retVal = true;
			if (SbfName!="body")
				CreateNotesFileAndPlaceNotes(inlineNotes, externalNotes, false, true, options);
			
			IDUtilities.WaitForFrameToSettle(IDTextFrame);

			EnclosedAdjustFrame(inlineNotes, externalNotes,options);

			void AdjustBodyGlueToPageTop()
			{
				MoveToGluePoint();
				AdjustSize();
				EnclosedAdjustFrame(inlineNotes, externalNotes,options);
				retVal &= AdjustSizeGrowToFrames();
			}

			void AdjustBodyGlueToPageBottom()
			{
				MoveToGluePoint();
				AdjustSize();
				EnclosedAdjustFrame(inlineNotes, externalNotes,options);
				retVal &= AdjustSizeGrowToFrames();
			}
			
			switch (fProps.GluePosition)
			{
				// Frames glued above or below another frame adjust that frame first, recursively,
				// and then follow it. Page-glued frames only move and resize themselves.
				case GluePositionTypes.GpGlueToFrameAbove:
					retVal &= AdjustGlueToFrame(inlineNotes, externalNotes,options);
					MoveToGluePoint();
					AdjustSize();
					EnclosedAdjustFrame(inlineNotes, externalNotes,options);
					retVal &= AdjustSizeGrowToFrames();
					break;
				case GluePositionTypes.GpGlueToPageTop: 
					AdjustBodyGlueToPageTop();
					break;
				case GluePositionTypes.GpGlueToFrameBelow:
					retVal &= AdjustGlueToFrame(inlineNotes, externalNotes,options);
					MoveToGluePoint();
					AdjustSize();
					EnclosedAdjustFrame(inlineNotes, externalNotes,options);
					retVal &= AdjustSizeGrowToFrames();
					break;
				case GluePositionTypes.GpGlueToPageBottom:
					AdjustBodyGlueToPageBottom();
					break;
				// Frames glued into an existing frame only move and resize; the frame they are
				// glued to handles their neighbours.
				case GluePositionTypes.GpGlueToExistingFrameTop: //sidebars
					MoveToGluePoint();
					AdjustSize();
					break;
				case GluePositionTypes.GpGlueToExistingFrameBottom: //footnotes...
					MoveToGluePoint();
					AdjustSize();
					break;
			}
			return retVal && ValidateOverflows(true, new OperationOptions().SetLogErrors(false));
		} //End AdjustFrame
		
		/// <summary>
		/// Top-anchored glue positions grow downward and bottom-anchored ones grow upward. An
		/// unlisted glue position throws ArgumentOutOfRangeException.
		/// </summary>
		public void AdjustSize() //default is based on glue position
		{
			switch (fProps.GluePosition)
			{
				case GluePositionTypes.GpGlueToFrameAbove:
				case GluePositionTypes.GpGlueToPageTop:
				case GluePositionTypes.GpGlueToExistingFrameTop:
					AdjustSize(true);
					break;
				case GluePositionTypes.GpGlueToFrameBelow:
				case GluePositionTypes.GpGlueToPageBottom:
				case GluePositionTypes.GpGlueToExistingFrameBottom:
					AdjustSize(false);
					break;
				default:
					throw new ArgumentOutOfRangeException();
			}
			
		}
			
		/// <summary>
		/// Resizes the frame until its text (and that of its enclosed frames) fits, growing toward
		/// the bottom or the top. Empty frames are set to the minimum height, and fitting frames
		/// are shrunk to their content. Overflowing frames are stretched to the nearest grow-to
		/// limit, and the limiting frame is pushed away as long as it can still move. It ends with
		/// a no-break pass; when that pass changed line breaks, the whole method runs again.
		/// </summary>
		public void AdjustSize(bool growDown)
		{
			SBFrame frameToPushAwayFrom = null;
			if (SbfName.Equals("body", StringComparison.OrdinalIgnoreCase))
				return;
			// In a threaded set only the last frame is resized; the earlier ones keep their size
			// so text keeps flowing through them.
			if (IsNoteFrameThreaded() && IDTextFrame.NextTextFrame != null)
				return; //only work with last frame in the threaded set
			// A non-empty frame that already fits tightly, together with its enclosed frames, is
			// left alone.
			if (!IsEmpty() && InclusiveFrameFitIsOK())
				return;
			if (InclusiveIsEmpty())
			{
				SetHeightToMinimum();
				InclusiveMoveToGluePoint();
			}
			else if (!InclusiveOverflows()) // Set the bottom to make the frame fit the text
			{
				MyFitFrameNew(growDown);
				InclusiveMoveToGluePoint();
			}
			else //frame overflows
			{
				// Each pass sets the growing edge to the nearest limit, then re-fits. The loop
				// ends once the frame fits, no grow-to frame set the limit, or the limiting frame
				// can't be moved away.
				for (;;)
				{
					double distance;			
					if (growDown)
					{
						distance = page.IDBound(Bound.Bottom) - page.MarginPreferences.IDBottom();
						// A frame inside an existing frame takes that frame's full height instead
						// of looking at grow-to frames.
						if (GlueToPosition == GluePositionTypes.GpGlueToExistingFrameTop)
						{
							MoveTop(glueToFrame.IDTextFrame.IDGeometricBound(ObjectExtensions.GB_TOP));
							MoveBottom(glueToFrame.IDTextFrame.IDGeometricBound(ObjectExtensions.GB_BOTTOM));
						}
						else
						{
							foreach (SBFrame growFrame in GrowToFrames)
							{
								var test =0.0;
								// The limit from each grow-to frame is its top less the configured
								// spacing. Empty frames use their bottom less their glue spacing,
								// and the frame this one is glued into uses its bottom. For
								// example, with the page bottom at 280 and a grow-to frame whose
								// top is 250 with spacing 4, the limit becomes 246 and that frame
								// is remembered as the one to push.
								if (growFrame.IsEmpty())
									test = growFrame.Bottom - growFrame.GlueToFrameSpace;
								else if (growFrame.SbfName == nameOfExistingFrameIAmGluedTo)
									test = growFrame.Bottom - GrowToFrameSpace(growFrame.SbfName);
								else
									test = growFrame.Top - GrowToFrameSpace(growFrame.SbfName);

								if (test < distance)
								{
									frameToPushAwayFrom = growFrame;
									distance = test;
								}
								CancelUtilities.CheckCancel();
							}
							MoveBottom(distance);
						}
					}
					else
					{
						distance = page.MarginPreferences.IDTop();
						foreach (SBFrame growFrame in GrowToFrames)
						{
							// When growing upward, grow-to frames glued to this frame are first
							// moved to their own grow-to positions, so the limits below are read
							// from up-to-date positions.
							if ((growFrame.glueToFrame != null) && (growFrame.glueToFrame.SbfName == SbfName))
								growFrame.MoveToGrowToFrame();
							var test = 0.0;
								
							// The mirror of the downward case: the largest bottom-plus-spacing
							// among the grow-to frames wins, with the special cases for empty
							// frames and for the frame this one is glued into.
							if (growFrame.IsEmpty())
								test = growFrame.Top + growFrame.GlueToFrameSpace;
							else if (growFrame.SbfName == nameOfExistingFrameIAmGluedTo)
								test = growFrame.Top + GrowToFrameSpace(growFrame.SbfName);
							else
								test = growFrame.Bottom + GrowToFrameSpace(growFrame.SbfName);
								
							if (test > distance)
							{
								frameToPushAwayFrom = growFrame;
								distance = test;
							}
							CancelUtilities.CheckCancel();
						}
						MoveTop(distance);
					}
					// Enclosed frames follow the moved edge, and any that now overflow are resized
					// before this frame is re-fitted.
					EnclosedMoveToGluePoint();

					foreach (var frame in framesGluedToMeAsExistingFrame)
					{
						if (frame.Overflows)
							frame.AdjustSize();
					}

					if (!InclusiveOverflows())
						MyFitFrameNew(growDown);

					// MoveAwayFromAFrame returns true only when the limiting frame actually moved,
					// which opens new room for another pass.
					if (!IDTextFrame.Overflows || frameToPushAwayFrom == null || !frameToPushAwayFrom.MoveAwayFromAFrame(this))
						break;

					CancelUtilities.CheckCancel();
				} 
			}
			// A true result means line breaks changed, so the size is worked out again from the
			// new text; otherwise only the column layout is refreshed.
			if (FixPotentialNoBreakProblem())
			{
				IDUtilities.WaitForFrameToSettle(IDTextFrame);
				AdjustSize(growDown);
			}
			else
			{
				IDUtilities.WaitForFrameToSettle(IDTextFrame);
				paTextFrame.RefreshTextColumns();				
			}
		}

		/// <summary>
		/// True when less than one default line of room is left toward the nearest grow-to frame.
		/// </summary>
		public bool ExpandedToMax => DistanceToClosestGrowToFrameOld() < DefaultLeadingInRulerUnits;

		/// <summary>
		/// Moves the bottom edge (when growing down) or the top edge (when growing up) by the full
		/// remaining distance. For example, growing up with a top of 100 and a limit of 80 gives a
		/// distance of −20, so the top moves to 80.
		/// </summary>
		public void ExpandToClosestGrowToFrame()
		{
			var gb = IDTextFrame.IDGeometricBounds();

			var distance = DistanceToClosestGrowToFrameOld();

			if (!MathUtilities.PrettyDarnClose(distance, 0))
			{
				if (GrowDirection == GrowDirectionTypes.GdDown)
					gb[ObjectExtensions.GB_BOTTOM] += distance;
				else
					gb[ObjectExtensions.GB_TOP] += distance;
			}
			
			IDTextFrame.MySetGeometricBounds(gb);
			paTextFrame.RefreshTextColumns();
		}

		/// <summary>
		/// The sign of the remaining distance picks the edge: a positive distance lowers the bottom
		/// by amount; otherwise the top is raised by amount.
		/// </summary>
		public void ExpandTowardClosestGrowToFrameByAmount(double amount)
		{
			var gb = IDTextFrame.IDGeometricBounds();

			if (DistanceToClosestGrowToFrameOld() > 0)
				gb[ObjectExtensions.GB_BOTTOM] += amount;
			else
				gb[ObjectExtensions.GB_TOP] -= amount;

			IDTextFrame.MySetGeometricBounds(gb);
			paTextFrame.RefreshTextColumns();
		}


		/// <summary>
		/// Grows the frame by up to half the remaining distance, capped at half its current height,
		/// and returns false when the step would be too small to add a line. For example, a frame
		/// from 0 to 40 with 30 left gives a step of 15; with a default leading of 12, two lines
		/// (24) fit inside the 30, so the bottom moves to 64.
		/// </summary>
		public bool ExpandTowardClosestGrowToFrameBy50Percent()
		{
			var gb = IDTextFrame.IDGeometricBounds();

			var distance = DistanceToClosestGrowToFrameOld();
			
			var halfDistance = distance / 2;
			double adjust;
			if (halfDistance > 0)
				adjust = Math.Min((gb[2] - gb[0]) / 2, halfDistance);
			else
				adjust = Math.Max(-(gb[2] - gb[0]) / 2, halfDistance);
			// A step smaller than one body line either gives up, when even the full distance is
			// under one line, or is replaced by the full distance.
			if (adjust > 0 && adjust < docPrefs.BodyLeading)
			{
				if (distance < docPrefs.BodyLeading)
				{
					return false;
				}
				else
					adjust = distance; //PAE-15118
			}
			else if (adjust < 0 && -adjust < docPrefs.BodyLeading)
			{
				if (-distance < docPrefs.BodyLeading)
				{
					return false;
				}
				else
					adjust = distance; //PAE-15118
			}
			if (adjust > 0) {
				// Small positive steps are rounded up to two default lines when that still stays
				// within the distance. A zero step falls through to the top-edge branch and
				// changes nothing, and the method still returns true.
				if (adjust < DefaultLeadingInRulerUnits * 2 && DefaultLeadingInRulerUnits * 2 < distance)
					gb[2] += DefaultLeadingInRulerUnits * 2;
				else
					gb[2] += adjust;
			}
			else {
				if (adjust < -DefaultLeadingInRulerUnits * 2 && -DefaultLeadingInRulerUnits * 2 > distance)
					gb[0] += -DefaultLeadingInRulerUnits * 2;
				else
					gb[0] += adjust;
			}

			IDTextFrame.MySetGeometricBounds(gb);
			paTextFrame.RefreshTextColumns();

			return true;
		}

		public void RefreshTextColumns()
		{
			paTextFrame.RefreshTextColumns();
		}
		


		/// <summary>
		/// Finds the first group on the page whose last text frame is labelled "sbar"; InDesign
		/// collections are 1-based, hence the index range.
		/// </summary>
		private InDesign.Group ManualSidebarFrameOnPage()
		{
			for (int manualSidebarFrameIndex = 1;
				manualSidebarFrameIndex <= page.Groups.Count;
				manualSidebarFrameIndex++)
			{
				InDesign.Group group  = page.Groups.IDItem(manualSidebarFrameIndex);
				if ((group.TextFrames.Count > 0)
				    && (group.TextFrames.IDLast().Label == "sbar"))
				{
					return group;
				}
			}

			return null;
		}

		/// <summary>
		/// Within one body leading of the top margin counts as "at the top".
		/// </summary>
		private bool ObjectIsAtTop(object obj)
		{
			return (MathUtilities.DoubleEquals(IDO.GeometricBounds(obj)[ObjectExtensions.GB_TOP],
				page.IDBound(Bound.Top) + page.MarginPreferences.IDTop(), docPrefs.BodyLeading));
		}

		private bool ObjectIsAtBottom(object obj)
		{
			// Uses the default tolerance of PrettyDarnClose, which is tighter than the one-leading
			// tolerance used for the top.
			bool closeToBottomMargin = MathUtilities.PrettyDarnClose(IDO.GeometricBounds(obj)[ObjectExtensions.GB_BOTTOM],
				page.IDBound(Bound.Bottom) - page.MarginPreferences.IDBottom());
			return (closeToBottomMargin);
		}

		/// <summary>
		/// Only for the body frame, when a manual sidebar group and the body both sit at the top
		/// (or both at the bottom) of the page. The body's edge at that end is moved past the
		/// sidebar. If the body would then fall inside the sidebar, its height is reduced to
		/// whichever is smaller: its old height or the room left to its grow-to frames.
		/// </summary>
		private void MoveBodyGluePointIfManualSidebarAndBothBodyAndSbarAreAtTopOrBottomOfPage()
		{
			if (this.SbfName != "body")
				return;

			InDesign.Group manualSidebarFrame = ManualSidebarFrameOnPage();
			double[] gb = this.IDTextFrame.IDGeometricBounds();

			double distance = gb[ObjectExtensions.GB_BOTTOM] - gb[ObjectExtensions.GB_TOP];
			if ((manualSidebarFrame != null)
			    && this.ObjectIsAtTop(manualSidebarFrame)
				&& this.ObjectIsAtTop(IDTextFrame))
			{
				gb[ObjectExtensions.GB_TOP] = this.GluePointLocation();
				// The body is first set to the minimum height so the room left to its grow-to
				// frames can be measured from the new top.
				if (gb[ObjectExtensions.GB_BOTTOM]
				    <= manualSidebarFrame.IDGeometricBound(ObjectExtensions.GB_BOTTOM))
				{
					gb[ObjectExtensions.GB_BOTTOM] = gb[ObjectExtensions.GB_TOP]
					                            + IDUtilities.MinimumFrameHeightInRulerUnits(page);
					this.IDTextFrame.MySetGeometricBounds(gb);

					double amountUnchanged = this.DistanceToClosestGrowToFrameOld();
					if (distance > amountUnchanged)
					{
						// The frame needs to be shortened.  (If there is one line, it will expand it again.)
						gb[ObjectExtensions.GB_BOTTOM] = gb[ObjectExtensions.GB_TOP] + amountUnchanged;
					}
					else
					{
						gb[ObjectExtensions.GB_BOTTOM] = gb[ObjectExtensions.GB_TOP] + distance;
					}
				}
				this.IDTextFrame.MySetGeometricBounds(gb);
			}
			else if ((manualSidebarFrame != null)
			         && this.ObjectIsAtBottom(manualSidebarFrame)
				 && this.ObjectIsAtBottom(IDTextFrame))
			{
				// The bottom-of-page case mirrors the top case, with the body's bottom edge set
				// above the sidebar.
				gb[ObjectExtensions.GB_BOTTOM] = this.GluePointLocation();
				if (gb[ObjectExtensions.GB_TOP]
				    >= manualSidebarFrame.IDGeometricBound(ObjectExtensions.GB_TOP))
				{
					// Body needs to be raised because sidebar frame is there.
					gb[ObjectExtensions.GB_TOP] = gb[ObjectExtensions.GB_BOTTOM]
					                         - IDUtilities.MinimumFrameHeightInRulerUnits(page);
					this.IDTextFrame.MySetGeometricBounds(gb);

					double amountUnchanged = this.DistanceToClosestGrowToFrameOld();
					if (distance > amountUnchanged)
					{
						// The frame needs to be shortened.  (If there is one line, it will expand it again.)
						gb[ObjectExtensions.GB_TOP] = gb[ObjectExtensions.GB_BOTTOM] - amountUnchanged;
					}
					else
					{
						gb[ObjectExtensions.GB_TOP] = gb[ObjectExtensions.GB_BOTTOM] - distance;
					}
				}
				this.IDTextFrame.MySetGeometricBounds(gb);
			}
		}

		// Returns true if the frame was moved.
		private bool MoveMyGluePointIfBothManualSidebarAndIAreAtBottomOfPage()
		{
			if (this.SbfName == "body") // This code only applies to the sidebar.
				return false;

			// Only non-body frames glued to the page bottom are affected when a sidebar group sits
			// at the bottom. The frame keeps its height, snaps to the glue point, and pushes the
			// frames above it away. The true return makes MoveToGluePoint stop there.
			InDesign.Group manualSidebarFrame = ManualSidebarFrameOnPage();
			if ((manualSidebarFrame != null)
			    && this.ObjectIsAtBottom(manualSidebarFrame)
			    && this.GlueToPosition == GluePositionTypes.GpGlueToPageBottom)
			{
				double[] gb = this.IDTextFrame.IDGeometricBounds();

				// Snap Sidebar to the glue point.
				double distance = gb[ObjectExtensions.GB_BOTTOM] - gb[ObjectExtensions.GB_TOP];
				gb[ObjectExtensions.GB_BOTTOM] = this.GluePointLocation();
				gb[ObjectExtensions.GB_TOP] = gb[ObjectExtensions.GB_BOTTOM]	- distance;

				this.IDTextFrame.MySetGeometricBounds(gb);
				// this frame is being moved independently of its group (to sit where it should at the bottom).
				// Push the body frame away from it.
				this.PushAwayAboveFrames();
				return true;
			}
			return false;
		}
		
		/// <summary>
		/// Removes half the current height from the edge the frame grows toward. For example, a
		/// frame 40 high growing up has its top moved down by 20.
		/// </summary>
		public void ReduceFrameByHalf()
		{
			var gb = IDTextFrame.IDGeometricBounds();
			var newLength = (gb[2] - gb[0])/2;
			if (GrowDirection == GrowDirectionTypes.GdUp)
				gb[ObjectExtensions.GB_TOP] = gb[ObjectExtensions.GB_TOP] + newLength;
			else
				gb[ObjectExtensions.GB_BOTTOM] = gb[ObjectExtensions.GB_BOTTOM] - newLength;
			IDTextFrame.MySetGeometricBounds(gb);
			paTextFrame.RefreshTextColumns();
		}
		
		/// <summary>
		/// The gap between the frame's glued edge and its glue point, positive when the frame has
		/// drifted away from it and 0 when it is glued exactly.
		/// </summary>
		private double DistanceToClosestGlueToFrame()
		{
			switch (GlueToPosition)
			{
				case GluePositionTypes.GpGlueToFrameAbove:
				case GluePositionTypes.GpGlueToPageTop:
				case GluePositionTypes.GpGlueToExistingFrameTop:
					return (Top - this.GluePointLocation());
				case GluePositionTypes.GpGlueToFrameBelow:
				case GluePositionTypes.GpGlueToPageBottom:
				case GluePositionTypes.GpGlueToExistingFrameBottom: 
					return (this.GluePointLocation() - Bottom);
				default:
					throw new NotSupportedException();
			} // End switch
		}
		
		/// <summary>
		/// Room left between the frame's growing edge and the nearest grow-to limit. Growing down,
		/// it returns the smallest limit minus Bottom; growing up, the largest limit minus Top,
		/// which is usually zero or negative. The accumulator treats 0 as "not yet set". For
		/// example, with Bottom 200, one frame whose top is 230 and spacing 5 (limit 225), and
		/// another empty frame still in the first object style with bottom 215, the result is 15.
		/// </summary>
		public double DistanceToClosestGrowToFrameOld()
		{
			if (GrowDirection == GrowDirectionTypes.GdDown)
			{
				//smallest distance for row below
				double lowestLastBottom = 0;
				// With no grow-to frames the page's bottom margin is the limit.
				if (GrowToFrames.Count == 0)
					return page.IDBound(Bound.Bottom) - page.MarginPreferences.IDBottom() - Bottom;
				foreach (SBFrame f in GrowToFrames)
				{
					double growToFrameTop = f.IDTextFrame.IDGeometricBound(ObjectExtensions.GB_TOP);
					// An empty grow-to frame in the document's first object style has been
					// collapsed and moved away, so its bottom is the limit; the frame this one is
					// glued into limits at its bottom less spacing.
					if (f.IsEmpty() && f.IDTextFrame.AppliedObjectStyle.Name == idDoc.ObjectStyles.IDFirst().Name)
						growToFrameTop = f.Bottom;
					else if (f.SbfName == nameOfExistingFrameIAmGluedTo)
						growToFrameTop = f.Bottom - GrowToFrameSpace(f.SbfName);
					else
						growToFrameTop = growToFrameTop - GrowToFrameSpace(f.SbfName);
					if ((growToFrameTop < lowestLastBottom) || lowestLastBottom == 0)
						lowestLastBottom = growToFrameTop;
					CancelUtilities.CheckCancel();
				}

				// make sure the frame only extends to the top of the footer text
				if (idDoc.Pages.IDFirst().Id == page.Id && !docPrefs.FooterContainsPageNumber)
				{
					// On the first page, when the footer doesn't hold the page number, the frame
					// may grow only to the footer's top if that is closer. A result of -1 means no
					// footer frame.
					var footerDistance = DistanceToTopOfFooterFrame();
					if (footerDistance != -1 && footerDistance < lowestLastBottom - Bottom)
					{
						return footerDistance;
					}
				}

				return (lowestLastBottom - Bottom);
			}
			else
			{
				//highest distance for row above
				double highestLastTop = 0;
				if (GrowToFrames.Count == 0)
					return page.MarginPreferences.IDTop() - Top;
				for (int i = 0; i < GrowToFrames.Count; i++)
				{
					var growToFrameBottom = GrowToFrames[i].IDTextFrame.IDGeometricBound(ObjectExtensions.GB_BOTTOM) ;
					// Growing up, a non-empty frame limits at its bottom plus spacing. An empty
					// frame uses its bare bottom, except for the frame this one is glued into,
					// which limits at its top plus spacing.
					if (! GrowToFrames[i].IsEmpty())
						growToFrameBottom = growToFrameBottom + GrowToFrameSpace(GrowToFrames[i].SbfName);
					else
						if (GrowToFrames[i].SbfName == nameOfExistingFrameIAmGluedTo)
							growToFrameBottom = GrowToFrames[i].Top + GrowToFrameSpace(GrowToFrames[i].SbfName);
					
					if ((growToFrameBottom > highestLastTop) || highestLastTop == 0)
						highestLastTop = growToFrameBottom;
					CancelUtilities.CheckCancel();
				}
				return (highestLastTop - Top);
			}
		}
		/// <summary>
		/// Normalises the sign so that a positive value always means room left to grow, in either
		/// direction.
		/// </summary>
		public double DistanceToClosestGrowToFrameNew()
		{
			return GrowDirection == GrowDirectionTypes.GdDown 
				? DistanceToClosestGrowToFrameOld()
				: -DistanceToClosestGrowToFrameOld();
		}
		
		
		/// <summary>
		/// Moves only the bottom edge; a negative amount shortens the frame.
		/// </summary>
		public void ChangeFrameHeightByAmount(double amt)
		{
			var gb = IDTextFrame.IDGeometricBounds();
			gb[ObjectExtensions.GB_BOTTOM] += amt;
			this.IDTextFrame.GeometricBounds = gb;
			paTextFrame.RefreshTextColumns();
		}

		/// <summary>
		/// Pulls the bottom edge up to just below the lowest baseline of this frame and its
		/// enclosed frames. It only ever shrinks the frame, and a frame with no lines gets the
		/// minimum height. The SnugFrameBottom breaking-change flag chooses between the library's
		/// computation and the older inset-and-stroke arithmetic.
		/// </summary>
		public virtual void ReduceFrameHeightToLastBaseline()
		{
			if (breakingChanges[BreakingChangesEnum.SnugFrameBottom])
			{
				var gb = IDTextFrame.IDGeometricBounds();
				var lastBaseline = LowestInclusiveAnchorBaseline();
				if (lastBaseline < 0) {
					SetHeightToMinimum();
				}	else {
					// The snug bottom is computed by IDUtilities from the last baseline and the
					// frame's last line, and applied only when it is above the current bottom.
					var snugBottom = IDUtilities.SnugFrameBottom(IDTextFrame, lastBaseline, IDTextFrame.Lines.IDLast());
					if (snugBottom < gb[ObjectExtensions.GB_BOTTOM]) {
						gb[ObjectExtensions.GB_BOTTOM] = snugBottom;
						IDTextFrame.MySetGeometricBounds(gb);
					}
				} 
				IDUtilities.WaitForFrameToSettle(IDTextFrame);
				TextFrame.RefreshTextColumns();
			}
			else
			{ 
				var frameStrokeWeight = IDTextFrame.FrameStrokeWeight();
				var gb = IDTextFrame.IDGeometricBounds();
				var lastBaseline = LowestInclusiveAnchorBaseline();
				if (lastBaseline < 0)
				{
					SetHeightToMinimum();
				}
				else 
				{
					//trying to avoid shrinking to zero height
					if (lastBaseline - gb[ObjectExtensions.GB_TOP] + IDTextFrame.InsetSpacingTop() >=
					    DefaultLeadingInRulerUnits / 4)
					{
						// The old rule puts the bottom at baseline + bottom inset + stroke weight
						// + 0.01 pt. It applies only when at least a quarter of a default line
						// lies between the top and the baseline, so a frame is never squeezed to
						// nothing.
						var gbBottom = lastBaseline + IDTextFrame.InsetSpacingBottom()
						                            + frameStrokeWeight +
						               UnitUtilities.ConvertUnits(0.01, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, idDoc);
						if (gbBottom < gb[ObjectExtensions.GB_BOTTOM])
						{
							gb[ObjectExtensions.GB_BOTTOM] = gbBottom;
							IDTextFrame.MySetGeometricBounds(gb);
						}
					}
				}

				IDUtilities.WaitForFrameToSettle(IDTextFrame);
				TextFrame.RefreshTextColumns();
			}
		}

		/// <summary>
		/// Because InDesign's y axis grows downward, the "lowest" baseline is the largest value.
		/// The result is -1 when there are no enclosed frames or none of them has a line.
		/// </summary>
		private double LowestEnclosedAnchorBaseline()
		{
			double lowestEncAncgBaseline = -1;
			foreach (SBFrame sbf in framesGluedToMeAsExistingFrame)
			{
   				  lowestEncAncgBaseline = Math.Max(lowestEncAncgBaseline, sbf.LowestAnchorBaseline());
			}
			return lowestEncAncgBaseline;
		}

		/// <summary>
		/// Takes the last line of every column, since with several columns the lowest baseline can
		/// be in any of them.
		/// </summary>
		private double LowestAnchorBaseline()
		{
			double lowestAnchorBaseline = -1;
			foreach (TextColumn tc in IDTextFrame.TextColumns.IDToEnumerable())
			{
				lowestAnchorBaseline = Math.Max(lowestAnchorBaseline, IDUtilities.GetAnchorBaseline(tc.Lines.IDLast()));
			}

			return lowestAnchorBaseline;
		}

		/// <summary>
		/// Shrinks the frame only when less than one line of blank space is left below the last
		/// baseline and at least one line of text sits above it. For example, with bottom 100,
		/// baseline 92, top 60, top inset 1 and leading 12: 100 − 92 − 1 = 7 ≤ 12 and 92 − 60 + 1 =
		/// 33 ≥ 12, so it shrinks.
		/// </summary>
		public void ReduceFrameHeightToLastBaselineIfLessThanOneLineBlankSpaceRemains(double leading)
		{
			var gb = IDTextFrame.IDGeometricBounds();

			if (gb[ObjectExtensions.GB_BOTTOM] - LowestInclusiveAnchorBaseline() -
				IDTextFrame.InsetSpacingTop() <= leading)
			{

				if (LowestInclusiveAnchorBaseline() - gb[ObjectExtensions.GB_TOP] +
					IDTextFrame.InsetSpacingTop() >= leading)
				{
					ReduceFrameHeightToLastBaseline();
				}
			}
		}

		// Returns lowest text baseline for visible items in the frame and any enclosed frames, -1 if empty.
		protected double LowestInclusiveAnchorBaseline()
		{
			return Math.Max(LowestAnchorBaseline(),LowestEnclosedAnchorBaseline());
		}
		
		/// <summary>
		/// Returns -1 when the page has no frame labelled "footer"; DistanceToClosestGrowToFrameOld
		/// ignores that value.
		/// </summary>
		private double DistanceToTopOfFooterFrame()
		{
			var footerFrame = IDUtilities.GetFrameByLabel("footer", page, true);
			if (footerFrame == null)
				return -1;
			return footerFrame.IDGeometricBound(ObjectExtensions.GB_TOP) - Bottom;
		}
		
		/// <summary>
		/// Non-body frames look at the whole story, so whitespace or text sent on to a threaded
		/// frame counts as content. The body looks only at its own frame and counts whitespace as
		/// empty.
		/// </summary>
		public bool IsEmpty()
		{
			return (SbfName != "body"
			        ? IDTextFrame.ParentStory.IDContents().Length == 0
			        : string.IsNullOrWhiteSpace(IDTextFrame.IDContents()));
		}
		
		public bool InclusiveIsEmpty()
		{
			return IsEmpty() && EnclosedIsEmpty();
		}

		private bool EnclosedIsEmpty()
		{
			return framesGluedToMeAsExistingFrame.All(f => f.IsEmpty());
		}
		
		/// <summary>
		/// Drops the frame's own styling by applying the document's first object style, then sets
		/// the height to the page's minimum frame height, keeping the top edge.
		/// </summary>
		protected void SetHeightToMinimum()
		{
			IDUtilities.ApplyObjectStyleToObject(idDoc, IDTextFrame, idDoc.ObjectStyles.IDFirst(), false, false);
			
			var gb = IDTextFrame.IDGeometricBounds();

			gb[ObjectExtensions.GB_BOTTOM] = gb[ObjectExtensions.GB_TOP] + IDUtilities.MinimumFrameHeightInRulerUnits(page);
			
			IDTextFrame.MySetGeometricBounds(gb);
			paTextFrame.RefreshTextColumns();
		}

		/// <summary>
		/// The body always passes. Otherwise overflow is checked and logged, and the notes in the
		/// frame are compared with the body's inline notes. The frame's colour shows the combined
		/// result when showStatus is set. The caller's inlineNotes list is changed, because
		/// ValidateNotes removes every note it finds.
		/// </summary>
		public bool ValidateFrameNotes(bool showStatus, List<NoteInfo> inlineNotes, LocalizedString problemList,
			OperationOptions options)	
		{
			if (SbfName.Equals("body", StringComparison.OrdinalIgnoreCase))
				return (true);

			bool retVal = ValidateOverflows(false, options);
			if (!ValidateNotes(inlineNotes, problemList, options))
				retVal = false;

			if (showStatus)
				SetNoteFrameErrorStatus(!retVal);
			
			// Overflows is read again here, so a frame that overflows fails even if the earlier
			// check logged nothing.
			return retVal && !Overflows;
		}
		
		public bool ValidateFrameBalance(bool showStatus, LocalizedString problemList, OperationOptions options)
		{
			// Overflow is checked first without logging; an overflowing frame fails without its
			// columns being checked.
			if (!ValidateOverflows(false, new OperationOptions().SetLogErrors(false)))
				return (false);
			
			var balanced = ColsAreBalanced();
			if (!balanced)
			{
				// The body never gets the error colour, but its unbalanced columns are still
				// reported and logged.
				if (showStatus && !SbfName.Equals("body", StringComparison.OrdinalIgnoreCase))
					SetNoteFrameErrorStatus(true);
				var englishMessage = string.Format("The columns in frame \"{0}\" are not balanced.", SbfName);
				var localizedMessage =
					String.Format(Localizer.Str("The columns in frame \"{0}\" are not balanced."), SbfName);
				if (problemList != null)
				{
					problemList.English += "" + englishMessage + "\r\n";
					problemList.Localized += "" + localizedMessage + "\r\n";
				}
				LogError(englishMessage, localizedMessage, options);
			}
			return balanced;
		}

		/// <summary>
		/// Checks this frame and each enclosed frame without logging; every frame is checked and
		/// coloured, even after one fails.
		/// </summary>
		public bool InclusiveValidateOverflows(bool showStatus)
		{
			bool retVal = ValidateOverflows(showStatus, new OperationOptions().SetLogErrors(false));
			if (!EnclosedValidateOverflows(showStatus))
				retVal = false;
			return retVal;
		}

		private bool EnclosedValidateOverflows(bool showStatus)
		{
			bool retVal = true;
			foreach (SBFrame sbf in framesGluedToMeAsExistingFrame)
			{
				if (!sbf.ValidateOverflows(showStatus, new OperationOptions().SetLogErrors(false)))
					retVal = false;
			}
			return retVal;
		}

		/// <summary>
		/// The body always passes. For other frames the overflow result sets the error colour when
		/// showStatus is set, and is logged with the number of paragraphs that didn't fit.
		/// </summary>
		private bool ValidateOverflows(bool showStatus, OperationOptions options)
		{
			if (SbfName.Equals("body", StringComparison.OrdinalIgnoreCase))
				return (true);
			
			bool frameOverflows = Overflows;
			if (showStatus)
				SetNoteFrameErrorStatus(frameOverflows);
			
			if (frameOverflows)
			{
				// Story paragraphs minus paragraphs shown in this frame. For example, 12 in the
				// story and 9 in the frame report 3 missing.
				var diff = CalcNumOfMissingParas();
				string englishMessage = string.Format("Frame {0} overflows and has {1} paragraphs missing.", SbfName, diff);
				var localizedMessage =
					String.Format(Localizer.Str("Frame {0} overflows and has {1} paragraphs missing."), SbfName, diff);
				LogError(englishMessage, localizedMessage,options);
			}

			return (!frameOverflows);
		}

		/// <summary>
		/// Every hidden note ID in the frame's story must belong to one of the inline notes.
		/// Matches are removed from the caller's list, so afterwards the list holds only the notes
		/// the frame lacks. If an ID appears twice in the frame, the second occurrence is reported,
		/// because the first already removed it.
		/// </summary>
		private bool ValidateNotes(List<NoteInfo> inlineNotes, LocalizedString problemList, OperationOptions options)
		{
			var retVal = true;
			foreach (var noteID in GatherNoteIDsInFrame().ToList())
			{
				if (inlineNotes.Any(x => x.NoteID == noteID))
				{
					//remove from list 
					inlineNotes.RemoveAll(x => x.NoteID == noteID);
				}
				else
				{
					//this note in the note frame does not occur in the body frame
					retVal = false;
					// Without a problem list the mismatch still makes the result false but is
					// neither reported nor logged.
					if (problemList != null)
					{
						var englishMessage = string.Format("NoteId \"{0}\" found in note frame \"{1}\" but this note does not exist in the body frame.",
							noteID, SbfName);
						var localizedMessage =
							String.Format(Localizer.Str("NoteId \"{0}\" found in note frame \"{1}\" but this note does not exist in the body frame."),
								noteID, SbfName);
						problemList.English += "" + englishMessage + "\r\n";
						problemList.Localized += "" + localizedMessage + "\r\n";
						LogError(englishMessage, localizedMessage, options);
					}
				}
			}
			return retVal;
		}
		
		/// <summary>
		/// Reads the whole story, so IDs in overset text or in later threaded frames are included.
		/// </summary>
		private List<string> GatherNoteIDsInFrame()
		{
			return TextMetadataUtilities.ExtractTextMetadata(IDTextFrame.ParentStory, "HiddenNote",breakingChanges).Select(x => x.Data).ToList();
		}
		
		private int CalcNumOfMissingParas()
		{
			// The subtraction is checked, so an integer overflow throws instead of wrapping.
			return checked(IDTextFrame.ParentStory.Paragraphs.Count - IDTextFrame.Paragraphs.Count);
		}
		
		/// <summary>
		/// On error the frame gets the error fill. Otherwise the object style's fill colour and
		/// tint are restored if the frame's differ; failing that, an error fill named "Note Error"
		/// is replaced with "None".
		/// </summary>
		protected void SetNoteFrameErrorStatus(bool errorOccurred)
		{
			if (errorOccurred)
			{
				IDTextFrame.SetNoteFrameError(idDoc);
			}
			else if ((IDTextFrame.AppliedObjectStyle.FillColor != null &&
				IDTextFrame.IDFillColorName() != IDTextFrame.AppliedObjectStyle.IDFillColorName()) ||
			         IDTextFrame.FillTint != IDTextFrame.AppliedObjectStyle.FillTint)
			{
				IDTextFrame.FillColor = IDTextFrame.AppliedObjectStyle.FillColor;
				IDTextFrame.FillTint = IDTextFrame.AppliedObjectStyle.FillTint;
			}
			else
			{
				if (IDTextFrame.IDFillColorName() == "Note Error")
				{
					IDTextFrame.FillColor = idDoc.Swatches["None"];
				}
			}
		}

		/// <summary>
		/// Moves only the bottom edge, and only if it is noticeably elsewhere. If the frame would
		/// end up shorter than the minimum frame height, the top is raised to keep that height
		/// (after a first step that keeps at least 0.01 pica).
		/// </summary>
		private void MoveBottom(double position)
		{
			var gb = IDTextFrame.IDGeometricBounds();
			
			if (!MathUtilities.PrettyDarnClose(gb[ObjectExtensions.GB_BOTTOM], position))
			{
				gb[ObjectExtensions.GB_BOTTOM] = position;
				if (gb[ObjectExtensions.GB_BOTTOM] < gb[ObjectExtensions.GB_TOP] + UnitUtilities.ConvertUnits(0.01, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, idDoc))
					gb[ObjectExtensions.GB_TOP] = gb[ObjectExtensions.GB_BOTTOM] - UnitUtilities.ConvertUnits(0.01, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, idDoc);
				
				// GB_BOTTOM - GB_TOP must be at least the minimum frame height (PAE-14336)
				if (gb[ObjectExtensions.GB_BOTTOM] - gb[ObjectExtensions.GB_TOP] < IDUtilities.MinimumFrameHeightInRulerUnits(page))
					gb[ObjectExtensions.GB_TOP] = gb[ObjectExtensions.GB_BOTTOM] - IDUtilities.MinimumFrameHeightInRulerUnits(page);
					
				IDTextFrame.MySetGeometricBounds(gb);
				paTextFrame.RefreshTextColumns();
			}
		}

		/// <summary>
		/// The mirror of MoveBottom: the top moves, and the bottom is pushed down to keep at least
		/// the minimum height.
		/// </summary>
		private void MoveTop(double position)
		{
			var gb = IDTextFrame.IDGeometricBounds();

			if (!MathUtilities.PrettyDarnClose(gb[ObjectExtensions.GB_TOP], position))
			{
				gb[ObjectExtensions.GB_TOP] = position;
				if (gb[ObjectExtensions.GB_BOTTOM] < gb[ObjectExtensions.GB_TOP]+ UnitUtilities.ConvertUnits(0.01, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, idDoc))
					gb[ObjectExtensions.GB_BOTTOM] = gb[ObjectExtensions.GB_TOP]+ UnitUtilities.ConvertUnits(0.01, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, idDoc);
				
				// GB_BOTTOM - GB_TOP must be at least the minimum frame height (PAE-14336)
				if (gb[ObjectExtensions.GB_BOTTOM] - gb[ObjectExtensions.GB_TOP] < IDUtilities.MinimumFrameHeightInRulerUnits(page))
					gb[ObjectExtensions.GB_BOTTOM] = gb[ObjectExtensions.GB_TOP] + IDUtilities.MinimumFrameHeightInRulerUnits(page);
					
				IDTextFrame.MySetGeometricBounds(gb);
				paTextFrame.RefreshTextColumns();
			}
		}
		
		/// <summary>
		/// Moves the chain of frames above this one upward: first the frame it is glued below, or
		/// each grow-to frame when growing up, and then this frame follows. A chain deeper than 25
		/// frames, as a glue cycle would produce, raises InvalidPADataException instead of
		/// recursing without end.
		/// </summary>
		private void PushUp(int depth)
		{
			if (depth > 25)
			{
				PtxUtils.ErrorUtils.FirstTimeTraceFail("SBFrame 1315");
				throw new InvalidPADataException("There appears to be a problem with your frame definitions.",
					Localizer.Str("There appears to be a problem with your frame definitions."));
			}
			if (GlueToPosition == GluePositionTypes.GpGlueToFrameAbove)
			{
				glueToFrame.PushUp(depth + 1);
				MoveToGluePoint();
			}
			else if (GlueToPosition == GluePositionTypes.GpGlueToPageTop)
			{
				MoveToGluePoint();
			}
			else
			{
				if (GrowDirection == GrowDirectionTypes.GdUp)
				{
					foreach (SBFrame growFrame in GrowToFrames)
					{
						growFrame.PushUp(depth + 1);
						MoveToGrowToFrame();
						CancelUtilities.CheckCancel();
					}
				}
			}
		}

		/// <summary>
		/// The downward mirror of PushUp. Frames glued to the page bottom or into an existing frame
		/// only re-glue. Growing down, only top-level grow-to frames are pushed, each together with
		/// its enclosed frames.
		/// </summary>
		private void PushDown(int depth)
		{
			if (depth > 25)
			{
				PtxUtils.ErrorUtils.FirstTimeTraceFail("SBFrame 1335");
				throw new InvalidPADataException("There appears to be a problem with your frame definitions.",
					Localizer.Str("There appears to be a problem with your frame definitions."));
			}
			if (GlueToPosition == GluePositionTypes.GpGlueToFrameBelow)
			{
				glueToFrame.PushDown(depth + 1);
				MoveToGluePoint();
			}
			else if (GlueToPosition == GluePositionTypes.GpGlueToPageBottom)
			{
				MoveToGluePoint();
			}
			else if (GlueToPosition == GluePositionTypes.GpGlueToExistingFrameTop)
			{
				MoveToGluePoint();
			}
			else if (GlueToPosition == GluePositionTypes.GpGlueToExistingFrameBottom)
			{
				MoveToGluePoint();
			}
			else
			{
				if (GrowDirection == GrowDirectionTypes.GdDown)
				{
					foreach (var growFrame in GrowToFrames)
					{
						//PAE-15252
						if (growFrame.IsTopLevel())
						{
							growFrame.InclusivePushDown();
							CancelUtilities.CheckCancel();
						}
					}
					MoveToGrowToFrame();
				}
			}
		}

		/// <summary>
		/// Only frames glued above or below another frame can move out of the way. Moving away from
		/// their glue target means moving to their grow-to position; any other frame makes them
		/// re-glue. The return value says whether they actually moved, and it decides whether
		/// AdjustSize's loop runs again.
		/// </summary>
		private bool MoveAwayFromAFrame(SBFrame sbFrameToMoveAwayFrom)
		{
			if (fProps.GluePosition == GluePositionTypes.GpGlueToFrameBelow ||
			    fProps.GluePosition == GluePositionTypes.GpGlueToFrameAbove)
			{
				if (sbFrameToMoveAwayFrom.SbfName == glueToFrame.SbfName)
					return MoveToGrowToFrame();
				return MoveToGluePoint();	
			}
			return false;
		}

		/// <summary>
		/// Re-glues this frame when its bounds intersect the given frame; disjoint frames are left
		/// where they are.
		/// </summary>
		public void MoveOffFrame(IDTextFrame tfMoveOffOf)
		{
			var gb = GeometryUtilities.GbIntersection(tfMoveOffOf.IDGeometricBounds(), IDTextFrame.IDGeometricBounds()); 
			if (gb != null)
			{
				MoveToGluePoint();
			}
		}
		

		/// <summary>
		/// Frames glued into an existing frame are not top level; everything else is.
		/// </summary>
		private bool IsTopLevel()
		{
			return fProps.GluePosition != GluePositionTypes.GpGlueToExistingFrameTop &&
			       fProps.GluePosition != GluePositionTypes.GpGlueToExistingFrameBottom;
		}
		
		void EnclosedPushDown()
		{
			framesGluedToMeAsExistingFrame.ForEach(f => f.PushDown(0));
		}
		
		/// <summary>
		/// A frame glued below another pushes that frame up; otherwise, when growing up, each
		/// grow-to frame is pushed up.
		/// </summary>
		public void PushAwayAboveFrames()
		{
			if (GlueToPosition == GluePositionTypes.GpGlueToFrameAbove)
			{
				glueToFrame.PushUp(0);
				return;
			}
			if (GrowDirection == GrowDirectionTypes.GdUp)
			{
				foreach (SBFrame growFrame in GrowToFrames)
				{
					growFrame.PushUp(0);
					CancelUtilities.CheckCancel();
				}
			}
		}

		/// <summary>
		/// Mirror of PushAwayAboveFrames, except that only top-level grow-to frames are pushed, so
		/// frames inside another frame stay with it.
		/// </summary>
		public void PushAwayBelowFrames()
		{
			if (GlueToPosition == GluePositionTypes.GpGlueToFrameBelow)
			{
				glueToFrame.PushDown(0);
				return;
			}

			if (GrowDirection == GrowDirectionTypes.GdDown)
			{
				foreach (SBFrame growFrame in GrowToFrames)
				{
					if (growFrame.IsTopLevel()) 
					{
						growFrame.PushDown(0);
						CancelUtilities.CheckCancel();
					}
				}
			}
		}
		
		/// <summary>
		/// Pushes this frame down and then every frame glued into it.
		/// </summary>
		public void InclusivePushDown()
		{
			PushDown(0);
			EnclosedPushDown();
		}

		/// <summary>
		/// Slides the frame, keeping its height, so its free edge meets the nearest grow-to frame.
		/// Frames glued to something above put their bottom at the highest limit; others put their
		/// top at the lowest limit. The anyNonEmptyFrames flag becomes true on the first grow-to
		/// frame, empty or not, so the page fallbacks apply only when the list is empty. For
		/// example, with Bottom 200 and a grow-to frame whose top is 240 with spacing 6, the frame
		/// moves down 34.
		/// </summary>
		private bool MoveToGrowToFrame()
		{
			bool growFrameGlueToPositionAboveOrTop = GlueToPosition == GluePositionTypes.GpGlueToFrameAbove || GlueToPosition == GluePositionTypes.GpGlueToPageTop;
			double nextFramePosition = 0;
			bool anyNonEmptyFrames = false;
			double offset;
			if (growFrameGlueToPositionAboveOrTop)
			{
				foreach (SBFrame f in GrowToFrames)
				{
					double lastBottom;
					// an empty grow to frame has already been pushed to its glue point, so use its bottom as the position
					if (f.IsEmpty())
						lastBottom = f.Bottom;
					else
						lastBottom = f.Top - GrowToFrameSpace(f.SbfName);
					if (anyNonEmptyFrames)
					{
						if (lastBottom < nextFramePosition)
							nextFramePosition = lastBottom;
					}
					else
					{
						anyNonEmptyFrames = true;
						nextFramePosition = lastBottom;
					}
					CancelUtilities.CheckCancel();
				}

				if (anyNonEmptyFrames)
				{
					offset = nextFramePosition - this.Bottom;
				}
				else
				{
					// With no grow-to frames the bottom goes to the page bottom, raised above any
					// manual sidebar sitting there.
					offset = this.PageBottomAllowingForSidebarConflict() - this.Bottom;
				}
			}
			else
			{
				foreach (SBFrame f in GrowToFrames)
				{
					double lastBottom;
					if (f.IsEmpty())
						lastBottom = f.Top;
					else
						lastBottom = f.Bottom + GrowToFrameSpace(f.SbfName);
					if (anyNonEmptyFrames)
					{
						if (lastBottom > nextFramePosition)
							nextFramePosition = lastBottom;
					}
					else
					{
						anyNonEmptyFrames = true;
						nextFramePosition = lastBottom;
					}
					CancelUtilities.CheckCancel();
				}
				if (anyNonEmptyFrames)
				{
					offset = nextFramePosition - this.Top;
				}
				else
				{
					offset = this.page.MarginPreferences.IDTop() - this.Top;
				}
			}
			this.MoveFrameVertical(offset);
			// Reports a move only when the offset is not close to zero.
			return !MathUtilities.PrettyDarnClose(offset, 0);
		}

		/// <summary>
		/// Starts at the bottom margin. Any manual sidebar that overlaps the frame horizontally and
		/// whose bottom lies within one body leading of the current limit raises the limit to its
		/// top. The scan repeats until nothing changes, so stacked sidebars are all cleared. For
		/// example, a sidebar from 240 to 280 over a margin at 280 gives 240.
		/// </summary>
		private double PageBottomAllowingForSidebarConflict()
		{
			double[] gb = this.IDTextFrame.IDGeometricBounds();
			double temporaryPageBottom = page.IDBound(Bound.Bottom) - page.MarginPreferences.IDBottom();
			bool changedPageBottom = true;

			// Repeat (in case sidebar is lower than frame being moved).
			while (changedPageBottom)
			{
				changedPageBottom = false;
				foreach (IDTextFrame sbar in parentSBPage.ManualSideBarFrames)
				{
					double[] sidebarBounds = sbar.IDGeometricBounds();

					if ((sidebarBounds[ObjectExtensions.GB_LEFT] <= gb[ObjectExtensions.GB_RIGHT])
					    && (sidebarBounds[ObjectExtensions.GB_RIGHT] >= gb[ObjectExtensions.GB_LEFT]))
					{
						if (MathUtilities.DoubleEquals(temporaryPageBottom, sidebarBounds[ObjectExtensions.GB_BOTTOM],
							docPrefs.BodyLeading))
						{
							temporaryPageBottom = sidebarBounds[ObjectExtensions.GB_TOP];
							changedPageBottom = true;
						}
					}
				}
			}

			return temporaryPageBottom;
		}

		public bool MoveToGluePoint()
		{
			//PAE-15261
			MoveBodyGluePointIfManualSidebarAndBothBodyAndSbarAreAtTopOrBottomOfPage();

			// The body's sidebar adjustment runs first and may move the body by itself; the
			// non-body sidebar case moves and returns at once.
			if (MoveMyGluePointIfBothManualSidebarAndIAreAtBottomOfPage())
			{
				return true;
			}

			bool myFrameMoved = false;
			double[] gb = this.IDTextFrame.IDGeometricBounds();
			InDesign.Group manualSidebarFrame = ManualSidebarFrameOnPage();
			double distance = gb[ObjectExtensions.GB_BOTTOM] - gb[ObjectExtensions.GB_TOP];
			// Each case keeps the frame's height and sets its glued edge to the glue point. The
			// body stays where it is when glued to the page top or bottom while a sidebar sits
			// there, because the sidebar adjustment above already placed it.
			switch (fProps.GluePosition)
			{
				case GluePositionTypes.GpGlueToFrameAbove:
				case GluePositionTypes.GpGlueToExistingFrameTop:
					gb[ObjectExtensions.GB_TOP] = this.GluePointLocation();
					gb[ObjectExtensions.GB_BOTTOM] = gb[ObjectExtensions.GB_TOP] + distance;
					break;
				case GluePositionTypes.GpGlueToPageTop:
					if ((this.SbfName != "body") || (manualSidebarFrame == null) || (!this.ObjectIsAtTop(manualSidebarFrame)))
					{
						gb[ObjectExtensions.GB_TOP] = this.GluePointLocation();
						gb[ObjectExtensions.GB_BOTTOM] = gb[ObjectExtensions.GB_TOP] + distance;
					}
					break;
				case GluePositionTypes.GpGlueToFrameBelow:
				case GluePositionTypes.GpGlueToExistingFrameBottom:
					//PAE-15261
					gb[ObjectExtensions.GB_BOTTOM] = this.GluePointLocation();
					gb[ObjectExtensions.GB_TOP] = gb[ObjectExtensions.GB_BOTTOM] - distance;
					break;
				case GluePositionTypes.GpGlueToPageBottom:
					if ((this.SbfName != "body") || (manualSidebarFrame == null) || (!this.ObjectIsAtBottom(manualSidebarFrame)))
					{
						gb[ObjectExtensions.GB_BOTTOM] = this.GluePointLocation();
						gb[ObjectExtensions.GB_TOP] = gb[ObjectExtensions.GB_BOTTOM] - distance;
					}
					break;
			}
			// Bounds are written only when they really change, which avoids needless
			// recomposition.
			if (!GeometryUtilities.GbsArePrettyDarnClose(gb,IDTextFrame.IDGeometricBounds())) {
				IDTextFrame.MySetGeometricBounds(gb);
				myFrameMoved = true;
			}
			
			CancelUtilities.CheckCancel();

			// The overflow check updates the frame's error colour but never logs. The return value
			// ignores moves made by the body's sidebar adjustment.
			ValidateOverflows(true, new OperationOptions().SetLogErrors(false));
			return myFrameMoved;
		}
		
		// Returns the position the frame is glued to, snapped so as not to conflict with a manual sidebar frame.
		private double GluePointLocation()
		{
			// Works out the coordinate the frame's glued edge should sit at. pointsAbove is the
			// spacing that the frame this one is glued to sets for it as a grow-to frame; the
			// larger of that and this frame's own glue spacing is used. For example, a frame glued
			// below a non-empty frame whose bottom is 120, with pointsAbove 4 and own spacing 6,
			// glues at 126.
			double growLength;
			double pointsAbove = 0;
			double newPosition;
			
			InDesign.Group manualSidebarFrame = ManualSidebarFrameOnPage();

			if (glueToFrame != null)
			{
				if (glueToFrame.fProps.GrowToFrames.Any(gtf => gtf.GrowToFrameName == SbfName))
					pointsAbove = UnitUtilities.ConvertStringValueToUnits(glueToFrame.fProps.GrowToFrames
						.First(gtf => gtf.GrowToFrameName == SbfName)
						.GrowToSpace,
						idDoc.ViewPreferences.VerticalMeasurementUnits.IDUnitsToMeasuringUnits(), pageHeight,
							MeasuringUnits.MuMillimeters);
			}
			switch (fProps.GluePosition)
			{
				case GluePositionTypes.GpGlueToFrameAbove:
			    	// An empty glue target contributes only its own glue spacing, measured from
			    	// its top edge; a non-empty one is measured from its bottom.
			    	if (glueToFrame.IsEmpty())
						growLength = glueToFrame.GlueToFrameSpace;
					else
						growLength = Math.Max(pointsAbove, GlueToFrameSpace);
			    	
			    	if (!glueToFrame.IsEmpty())
			    		newPosition = glueToFrame.Bottom + growLength;
			    	else
						newPosition = glueToFrame.Top + growLength;
					break;
			    case GluePositionTypes.GpGlueToPageTop:
					// An empty frame sits right on the top margin; a non-empty one sits one glue
					// spacing below it.
					if ((SbfName != "body") || (manualSidebarFrame == null) || (!ObjectIsAtTop(manualSidebarFrame)))
					{
						if (!IsEmpty())
							newPosition = page.MarginPreferences.IDTop() + GlueToFrameSpace;
						else
							newPosition = page.MarginPreferences.IDTop();
                    } 
					else
					{
						// It's the body's top glue position and a Sidebar is at the top of the page.  Snap down below the sidebar.
						growLength = 0;
						// For the body below a top sidebar, the gap is its own glue spacing, or
						// else its first grow-to spacing, or else 4 pt when both are about zero.
						if (GlueToFrameSpace > 0)
							growLength = GlueToFrameSpace;
						else if (fProps.GrowToFrames.Count > 0)
							growLength = UnitUtilities.ConvertUnits(fProps.GrowToFrameSpaceInPoints(fProps.GrowToFrames.First().GrowToFrameName), MeasuringUnits.MuPoints,
								MeasuringUnits.MuRulerUnits, 2, idDoc);
						if (MathUtilities.PrettyDarnClose(growLength, 0))
							growLength = UnitUtilities.ConvertUnits(4, MeasuringUnits.MuPoints,
								MeasuringUnits.MuRulerUnits, 2, idDoc);
						newPosition = manualSidebarFrame.IDGeometricBound(ObjectExtensions.GB_BOTTOM)
						              + growLength;
					}

					break;
			    case GluePositionTypes.GpGlueToFrameBelow:
					// Glued above another frame: the mirror of the frame-above case, measured up
					// from that frame's top (or from its bottom when it is empty).
					if (glueToFrame.IsEmpty())
						growLength = glueToFrame.GlueToFrameSpace;
					else
						growLength = Math.Max(pointsAbove, GlueToFrameSpace);

					if (!glueToFrame.IsEmpty())
						newPosition = glueToFrame.Top - growLength;
					else
						newPosition = glueToFrame.Bottom - growLength;
					break;
			    case GluePositionTypes.GpGlueToPageBottom:
					if ((this.SbfName != "body") || (manualSidebarFrame == null) || (!this.ObjectIsAtBottom(manualSidebarFrame)))
					{
						// On the first page, when page numbers are shown only in a footer frame,
						// the bottom glue point is the footer's top less its top text-wrap offset.
						if (page.Id == idDoc.Pages.IDFirst().Id
							&& !docPrefs.FooterContainsPageNumber
							&& docPrefs.FirstPageHeaders == FirstPageHeadersOptions.FooterPageNumber)
							{
								newPosition = parentSBPage.FooterFrame.IDGeometricBound(ObjectExtensions.GB_TOP) -
									IDUtilities.MyTextWrapOffset(parentSBPage.FooterFrame.TextWrapPreferences.TextWrapOffset)[ObjectExtensions.GB_TOP];
							}
						else if (!IsEmpty())
							newPosition = page.IDBound(Bound.Bottom) - page.MarginPreferences.IDBottom() - GlueToFrameSpace;
						else
							newPosition = page.IDBound(Bound.Bottom) - page.MarginPreferences.IDBottom();
					}
					else
					{
						// It's the body's bottom glue position and a Sidebar is at the bottom of the page.  Snap up above the sidebar.
						growLength = 0;
						if (GlueToFrameSpace > 0)
							growLength = GlueToFrameSpace;
						else if (fProps.GrowToFrames.Count > 0)
							growLength = UnitUtilities.ConvertUnits(fProps.GrowToFrameSpaceInPoints(fProps.GrowToFrames.First().GrowToFrameName),
									MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, idDoc);
						if (MathUtilities.PrettyDarnClose(growLength, 0))
							growLength = UnitUtilities.ConvertUnits(4, MeasuringUnits.MuPoints,
								MeasuringUnits.MuRulerUnits, 2, idDoc);
						newPosition = manualSidebarFrame.IDGeometricBound(ObjectExtensions.GB_TOP)
						              - growLength;
					}
					break;
			    // Frames glued into an existing frame are measured inward from that frame's top or
			    // bottom edge.
			    case GluePositionTypes.GpGlueToExistingFrameTop:
				    if (glueToFrame.IsEmpty())
					    growLength = glueToFrame.GlueToFrameSpace;
				    else
					    growLength = Math.Max(pointsAbove, GlueToFrameSpace);

				    newPosition = glueToFrame.Top + growLength;
				    break;
			    case GluePositionTypes.GpGlueToExistingFrameBottom:
				    if (glueToFrame.IsEmpty())
					    growLength = glueToFrame.GlueToFrameSpace;
				    else
					    growLength = Math.Max(pointsAbove, GlueToFrameSpace);

				    newPosition = glueToFrame.Bottom - growLength;
				    break;
				default:
					throw new NotSupportedException();
        	}
			
			return newPosition;
		}
		
		/// <summary>
		/// Creates the named object style only when this frame has no cached style and the document
		/// has none by that name, then applies the style by name and refreshes the columns.
		/// </summary>
		public void AssignObjectStyle(string objStyleName, Dictionary<string, SBFrameProperties> frameProperties)
		{
			if (objectStyle == null && IDUtilities.ItemFromCollection_ErrorMasked(this.idDoc.ObjectStyles, objStyleName) == null)
			{
				objectStyle = SBUtilities.CreateNewSBFrameObjectStyle(objStyleName, idDoc, false, frameProperties, docPrefs);
			}
			IDUtilities.ApplyObjectStyleToObject(idDoc, IDTextFrame, objStyleName, false, false);

			paTextFrame.RefreshTextColumns();
		}

		private bool InclusiveOverflows()
		{
			return Overflows || EnclosedOverflows();
		} 

		/// <summary>
		/// Stops at the first enclosed frame that overflows.
		/// </summary>
		private bool EnclosedOverflows()
		{
			foreach (SBFrame sbf in framesGluedToMeAsExistingFrame)
			{
				if (sbf.Overflows)
					return true;
			}
			return false;
		}
		
		/// <summary>
		/// Fits the frame to its content. Each enclosed frame is resized first, and the tallest one
		/// sets the minimum height; EF-note illustrations can raise that minimum. The fit routine
		/// moves the enclosed frames back to their glue points as the frame changes.
		/// </summary>
		private void MyFitFrameNew(bool growDown)
		{
			double myNeededHeight = 0;
			foreach (SBFrame sbf in framesGluedToMeAsExistingFrame)
			{
				sbf.AdjustSize();
				myNeededHeight = Math.Max(myNeededHeight,
					sbf.IDTextFrame.IDGeometricBound(ObjectExtensions.GB_BOTTOM) -
					sbf.IDTextFrame.IDGeometricBound(ObjectExtensions.GB_TOP));
			}

			if (ContainsEFNotes)
			{
				var efNotesHandler = new EFNotesFrame(this, SBPage);
				var desiredHeightForIllustrations = efNotesHandler.CalculateSmallestFrameHeightBasedOnIllustrations();
				if (desiredHeightForIllustrations != null)
				{
					myNeededHeight = Math.Max(myNeededHeight, desiredHeightForIllustrations.Value);
				}
			}
			
			if (growDown)
			{
				IDUtilities.FitFrameBottomToContent(IDTextFrame, page, myNeededHeight, EnclosedMoveToGluePoint);
			}
			else
			{
				IDUtilities.FitFrameTopToContent(IDTextFrame, page, myNeededHeight, EnclosedMoveToGluePoint);
			}
		}

		private void EnclosedMoveToGluePoint()
		{
			foreach (var sbf in framesGluedToMeAsExistingFrame)
			{
				sbf.MoveToGluePoint();
			}
		}

		private void InclusiveMoveToGluePoint()
		{
			MoveToGluePoint();
			EnclosedMoveToGluePoint();
		}
		
		public void ResetLastColumnSetToDefaultValues()
		{
			TextFrame.ResetLastColumnSetToDefaultValues();
		}

		public void ResetLastColumnSetToInitialValues()
		{
			TextFrame.ResetLastColumnSetToInitialValues();
		}

		public void ResetFrameToDefaults()
		{
			TextFrame.ResetToDefaults();
		}
		
		/// <summary>
		/// Fits the frame with a sequence of ever coarser strategies, returning as soon as the fit
		/// is tight. The order is: snug to the last baseline; InDesign's fit-frame-to-content for
		/// single-column frames; halving the height while it doesn't overflow; growing by
		/// half-height steps until the text fits; finally trimming one line at a time and adding
		/// lines back until it just fits. Enclosed frames are re-glued after every change.
		/// </summary>
		private void MyFitFrameOld()
		{
			EnclosedMoveToGluePoint();
			
			// The limit is the room to the grow-to frames when growing down, otherwise the gap to
			// the glue point. Negative or near-zero values become 0.
			var distanceToFrameBoundary = GrowDirection == GrowDirectionTypes.GdDown 
				                              ? DistanceToClosestGrowToFrameOld()
				                              : DistanceToClosestGlueToFrame();
			if (distanceToFrameBoundary < 0)
				distanceToFrameBoundary = 0;
			if (MathUtilities.PrettyDarnClose(distanceToFrameBoundary, 0))
				distanceToFrameBoundary = 0;
			
			if (FrameFitIsOKOrCheckForBetterFrameFit() && distanceToFrameBoundary >= 0)
				return;

			if (!Overflows)
			{
				ReduceFrameHeightToLastBaseline();
				EnclosedMoveToGluePoint();
				
				if (FrameFitIsOKOrCheckForBetterFrameFit() && distanceToFrameBoundary >= 0)
					return;
			}

			if (this.IDTextFrame.TextFramePreferences.TextColumnCount== 1)
			{
				// Fit-frame-to-content can also change the width, so the original left and right
				// edges are restored.
				var gbFib4 = IDTextFrame.IDGeometricBounds();
				IDTextFrame.Fit(idFitOptions.idFrameToContent);
				var gbFib = IDTextFrame.IDGeometricBounds();
				if (!GeometryUtilities.GbsSidesArePrettyDarnClose(gbFib4, gbFib))
				{ 
					gbFib[ObjectExtensions.GB_LEFT] = gbFib4[ObjectExtensions.GB_LEFT];
					gbFib[ObjectExtensions.GB_RIGHT] = gbFib4[ObjectExtensions.GB_RIGHT];
					this.IDTextFrame.GeometricBounds = gbFib;
				}
				EnclosedMoveToGluePoint();
				if (FrameFitIsOKOrCheckForBetterFrameFit() && distanceToFrameBoundary >= 0)
				{
					paTextFrame.RefreshTextColumns();
					return;
				}
			}
			
			double[] gb2 = IDTextFrame.IDGeometricBounds();

			// halve the frame while it does not overflow and still holds more lines than columns
			while (!IDTextFrame.Overflows
			       && IDTextFrame.Lines.Count >= IDTextFrame.TextFramePreferences.TextColumnCount + 1)
			{
				// Halves the text area below the top inset. For example, with top 100, bottom 300
				// and no insets, the bottom goes to 200, then 150, and so on while the frame
				// neither overflows nor runs out of lines.
				gb2[ObjectExtensions.GB_BOTTOM] = gb2[ObjectExtensions.GB_TOP] + IDTextFrame.InsetSpacingTop()
				                                  + (gb2[ObjectExtensions.GB_BOTTOM] - IDTextFrame.InsetSpacingBottom() - gb2[ObjectExtensions.GB_TOP]) / 2;
				IDTextFrame.MySetGeometricBounds(gb2);
				CancelUtilities.CheckCancel();
				IDUtilities.WaitForFrameToSettle(IDTextFrame);
				EnclosedMoveToGluePoint();
			}

			double halfHeightOfLastAddedLine;
			while (IDTextFrame.Overflows)
			{
				// Each growth step is half the current height, at least one default line and at
				// most the remaining room.
				halfHeightOfLastAddedLine = (gb2[ObjectExtensions.GB_BOTTOM] - gb2[ObjectExtensions.GB_TOP]) / 2;
				if (halfHeightOfLastAddedLine < DefaultLeadingInRulerUnits)
					halfHeightOfLastAddedLine = DefaultLeadingInRulerUnits;

				if (GrowDirection == GrowDirectionTypes.GdDown)
					distanceToFrameBoundary = DistanceToClosestGrowToFrameOld();
				else
					distanceToFrameBoundary = DistanceToClosestGlueToFrame();
				
				if (halfHeightOfLastAddedLine > distanceToFrameBoundary)
					halfHeightOfLastAddedLine = distanceToFrameBoundary;
				
					
				gb2[ObjectExtensions.GB_BOTTOM] += halfHeightOfLastAddedLine;
				
				// Growth stops at the bottom margin. If the frame would then be inverted or within
				// one minimum height of collapsing, one minimum height is added to the bottom.
				if (gb2[ObjectExtensions.GB_BOTTOM] >=
				    page.IDBound(Bound.Bottom) - page.MarginPreferences.IDBottom())
				{
					gb2[ObjectExtensions.GB_BOTTOM] = page.IDBound(Bound.Bottom) - page.MarginPreferences.IDBottom();
					
					if (gb2[ObjectExtensions.GB_BOTTOM] < gb2[ObjectExtensions.GB_TOP] ||
					    MathUtilities.DoubleEquals(gb2[ObjectExtensions.GB_TOP], gb2[ObjectExtensions.GB_BOTTOM],
						    IDUtilities.MinimumFrameHeightInRulerUnits(page)))
					{
						gb2[ObjectExtensions.GB_BOTTOM] += IDUtilities.MinimumFrameHeightInRulerUnits(page);
					}
					IDTextFrame.MySetGeometricBounds(gb2);
					EnclosedMoveToGluePoint();
					break;
				}
				IDTextFrame.MySetGeometricBounds(gb2);
				EnclosedMoveToGluePoint();
				CancelUtilities.CheckCancel();

				// A step that used up all the remaining room ends the loop, since the frame can't
				// grow any further.
				if (MathUtilities.PrettyDarnClose(halfHeightOfLastAddedLine, distanceToFrameBoundary))
					break;
				
				IDUtilities.WaitForFrameToSettle(IDTextFrame);
			}

			// Leftover blank space of less than one line is trimmed only when no enclosed frame
			// has content, so the enclosed frames keep their room.
			if (EnclosedIsEmpty())
				ReduceFrameHeightToLastBaselineIfLessThanOneLineBlankSpaceRemains(DefaultLeadingInRulerUnits);

			EnclosedMoveToGluePoint();
			
			gb2 = IDTextFrame.IDGeometricBounds();
			
			// The line-by-line trim runs only when, after reserving one default line and the
			// insets, more than 0.2 pica of height is left.
			if (!IDTextFrame.Overflows
			    && (gb2[ObjectExtensions.GB_BOTTOM] - DefaultLeadingInRulerUnits) - gb2[ObjectExtensions.GB_TOP] -
			    (IDTextFrame.InsetSpacingTop() + IDTextFrame.InsetSpacingBottom()) >
			    UnitUtilities.ConvertUnits(0.2, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, idDoc))
			{
				// shrink line by line until the frame overflows
				while (!IDTextFrame.Overflows
				       && IDTextFrame.UsableFrameHeight() > DefaultLeadingInRulerUnits + 
						UnitUtilities.ConvertUnits(0.2, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, idDoc))
				{
					// A single line whose leading about equals the usable height is already as
					// small as it can get, so trimming stops.
					if (IDTextFrame.Lines.Count == 1
					    && MathUtilities.DoubleEquals(
						    UnitUtilities.ConvertUnits(IDTextFrame.Lines.IDFirst().IDCalculatedLeading(),
						    MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, idDoc), IDTextFrame.UsableFrameHeight(),
						UnitUtilities.ConvertUnits(0.2, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, idDoc)))
						break;

					IDUtilities.WaitForFrameToSettle(IDTextFrame);
					// Each trim removes one default line, but never below one line plus the
					// insets.
					gb2[ObjectExtensions.GB_BOTTOM] -= DefaultLeadingInRulerUnits;

					if (gb2[ObjectExtensions.GB_BOTTOM] - gb2[ObjectExtensions.GB_TOP] <
					    DefaultLeadingInRulerUnits
					    + IDTextFrame.InsetSpacingTop() + IDTextFrame.InsetSpacingBottom())
						gb2[ObjectExtensions.GB_BOTTOM] = gb2[ObjectExtensions.GB_TOP]
						                                  + DefaultLeadingInRulerUnits
						                                  + IDTextFrame.InsetSpacingTop()
						                                  + IDTextFrame.InsetSpacingBottom();
					
					IDTextFrame.MySetGeometricBounds(gb2);
					
					EnclosedMoveToGluePoint();
					gb2 = IDTextFrame.IDGeometricBounds();
					CancelUtilities.CheckCancel();
					IDUtilities.WaitForFrameToSettle(IDTextFrame);
				}
				
				// Typically, the frame will overflow now.  Expand it one line at a time until it fits.
				while (IDTextFrame.Overflows)
				{
					// Shrinking usually ends in overflow; lines are then added back one at a time
					// until the text fits again.
					gb2[ObjectExtensions.GB_BOTTOM] += DefaultLeadingInRulerUnits;
					IDTextFrame.MySetGeometricBounds(gb2);

					if (EnclosedIsEmpty())
					{
						ReduceFrameHeightToLastBaselineIfLessThanOneLineBlankSpaceRemains(DefaultLeadingInRulerUnits);
					}
					
					EnclosedMoveToGluePoint();
				}
			}
			
			IDUtilities.WaitForFrameToSettle(IDTextFrame);
			paTextFrame.RefreshTextColumns();
		}
		
		private bool EnclosedFrameFitIsOK()
		{
			// All enclosed frames must fit tightly; with none, the result is true.
			return framesGluedToMeAsExistingFrame.All(f => f.FrameFitIsOKOrCheckForBetterFrameFit());
		}
		
		private bool InclusiveFrameFitIsOK()
		{
			return FrameFitIsOKOrCheckForBetterFrameFit() && EnclosedFrameFitIsOK();
		}

		/// <summary>
		/// A frame never overlaps itself.
		/// </summary>
		public bool OverlapsWith(SBFrame other)
		{
			if (this == other)
				return false;
			return Bounds.OverlapsWith(other.Bounds);
		}

		/// <summary>
		/// Returns true when the frame doesn't overflow but would overflow if 0.1 pt shorter, that
		/// is, when the fit is tight. An empty threaded frame passes only when it is shorter than
		/// one line. A frame showing a single line passes when it is less than 1.92 times that
		/// line's leading tall.
		/// </summary>
		protected bool FrameFitIsOKOrCheckForBetterFrameFit()
		{
			if (IDTextFrame.Overflows)
				return (false);
			
			if (IsNoteFrameThreaded() && string.IsNullOrWhiteSpace(IDTextFrame.IDContents()))
			{
					return (IDTextFrame.UsableFrameHeight() < DefaultLeadingInRulerUnits);
			}
			var gbCurrent = IDTextFrame.IDGeometricBounds();

			if (IDTextFrame.TextColumns.Count > 0)
			{
				var tc = IDTextFrame.TextColumns.IDLast();
				if (tc.Lines.Count == 1)
				{
					var actualLeading = UnitUtilities.ConvertUnits(tc.Lines.IDLast().IDActualLeading(), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits,2, idDoc);
					if (gbCurrent[ObjectExtensions.GB_BOTTOM] - gbCurrent[ObjectExtensions.GB_TOP] < actualLeading * 1.92)
						return true;
				}
			}

			// The probe shrinks a copy of the bounds by 0.1 pt, reads the overflow, and then
			// undoes the change, so the frame itself is left unchanged.
			var gbTrial = (double[])gbCurrent.Clone();

			double pointByTen = UnitUtilities.ConvertUnits(0.1,MeasuringUnits.MuPoints,MeasuringUnits.MuRulerUnits, 2, idDoc);
			gbTrial[ObjectExtensions.GB_BOTTOM] -= pointByTen;
			
			// The frame fits if it overflows when made slightly smaller.
			int startHistoryLength=idDoc.IDUndoHistoryLength();
			// The history length read above is replaced by one taken outside the object cache, so
			// it reflects the document's real state.
			IDObjectCacheContext.ProcessWithIgnoredIDCache(() => startHistoryLength = idDoc.IDUndoHistoryLength());
			string startHistory = string.Join("\r\n", idDoc.IDLatestHistory(10));
			ErrorUtils.LogParameters("PAE-13353 PAE-13620", "m_IdDoc.IDUndoHistoryLength()", idDoc.IDUndoHistoryLength(), "pointByTen", pointByTen, "originalGB[GB_BOTTOM]", gbCurrent[ObjectExtensions.GB_BOTTOM], "trialGB[GB_BOTTOM]", gbTrial[ObjectExtensions.GB_BOTTOM]);

			IDTextFrame.GeometricBounds = gbTrial;
			ErrorUtils.LogParameters("PAE-13353", "IDTextFrame.IDGeometricBound(GB_BOTTOM)", IDTextFrame.IDGeometricBound(ObjectExtensions.GB_BOTTOM));
			var newOverflow = IDTextFrame.Overflows;

			// Wait until the bounds change shows up in the undo history, so that the undo below restores it.
			string idHistory = "";
			// Polls the undo history with sleeps of 1, 2, 4 and so on up to 2048 ms (at most 12
			// polls, about 4 seconds in all) until the bounds change shows up. Otherwise Undo
			// could revert an earlier step instead of the probe.
			for (int i = 1; i < 4000; i *= 2) {
				int currentHistoryLength = 0;
				IDObjectCacheContext.ProcessWithIgnoredIDCache(() => currentHistoryLength = idDoc.IDUndoHistoryLength());

				idHistory += " " + currentHistoryLength;
				IDBugFixUtilities.IDSleep(i);
				if (startHistoryLength != currentHistoryLength)
					break;
			}
			// A long list of polled lengths means the change was slow to appear, and the history
			// before and after is traced.
			if (idHistory.Length > 15) {
				Trace.TraceInformation("PAE-14062: Start History " + startHistory);
				Trace.TraceInformation("PAE-14062: History lengths " +idHistory);
				Trace.TraceInformation("PAE-14062: End History " + string.Join("\r\n", idDoc.IDLatestHistory(10)));
			}
			ErrorUtils.LogParameters("PAE-13353 PAE-13620", "m_IdDoc.IDUndoHistoryLength()", idDoc.IDUndoHistoryLength());
			idDoc.Undo();
			ErrorUtils.LogParameters("PAE-13353 PAE-13620", "m_IdDoc.IDUndoHistoryLength()", idDoc.IDUndoHistoryLength());
			
			return (newOverflow);
		}
		
		/// <summary>
		/// Orders notes by the group index of their (type, category) key in sortConfig. Without a
		/// config the given order is kept. Every note must have external text or the method throws,
		/// and notes whose key is in no group are dropped. Notes in the same group keep their input
		/// order. For example, with groups [f], [x] and input x1, f1, x2, the result is f1, x1, x2.
		/// </summary>
		public static List<NoteInfo> SortNotes(List<NoteInfo> notes, Dictionary<string, string> externalNotes,
			List<List<Tuple<string, string>>> sortConfig)
		{
			List<NoteInfo> ordered = new List<NoteInfo>();
			if (sortConfig == null || sortConfig.Count == 0) {
				//no sort. Use creation order.
				ordered.AddRange(notes);
				return ordered;
			}
			foreach (NoteInfo note in notes) {
				string externalNote;
				if (!externalNotes.TryGetValue(note.NoteID, out externalNote))
					throw new InvalidPADataException(
						string.Format(
							"This document contains a note with an id ({0}) that is not in the external notes file. You should create the document again.",
							note.NoteID), string.Format(Localizer.Str(
							"This document contains a note with an id ({0}) that is not in the external notes file. You should create the document again."),
							note.NoteID));
				var before = ordered.Count;
				var noteKey = NoteSortKey(note, externalNote);
				if (GetOrderingIndex(noteKey, sortConfig) == int.MinValue)
					continue;
				// A note goes before the first note already placed with a strictly higher group
				// index, which keeps the sort stable.
				for (int i = 0; i < ordered.Count; i++) {
					var n = ordered[i];
					if (NoteCompare(noteKey, NoteSortKey(n, externalNotes[n.NoteID]), sortConfig) < 0) {
						ordered.Insert(i, note);
						break;
					}
				}

				if (before == ordered.Count) //Must be last.
				{
					ordered.Add(note);
				}
			}

			return ordered;
		}

		/// <summary>
		/// The key pairs the note's marker type with the category name found in its external text.
		/// </summary>
		public static Tuple<string, string> NoteSortKey(NoteInfo note, string noteText)
		{
			var key = new Tuple<string, string>(note.NoteType, TaggedTextUtilities.GetCategoryName(noteText));
			return key;
		}

		/// <summary>
		/// A configuration consisting of only ("esb", "") matches every "esb" note, whatever its
		/// category. int.MinValue marks a key found in no group.
		/// </summary>
		public static int GetOrderingIndex(Tuple<string, string> orderable, List<List<Tuple<string, string>>> ordering)
		{
			//Special case.
			if (orderable.Item1 == "esb" && ordering.Count == 1 && ordering[0].Count == 1
			    && ordering[0][0].Item1 == "esb" && ordering[0][0].Item2 == "")
				return 0;
			for (int i = 0; i < ordering.Count; i++) {
				if (ordering[i].Contains(orderable))
					return i;
			}

			return int.MinValue;
		}

		/// <summary>
		/// Returns the first configured group containing the key, or null when there is no
		/// configuration or no group has it.
		/// </summary>
		static List<Tuple<string, string>> GetGroupFromConfig(Tuple<string, string> value,
			List<List<Tuple<string, string>>> config)
		{
			if (config == null)
				return null;
			foreach (var set in config) {
				if (set.Contains(value))
					return set;
			}

			return null;
		}
		
		/// <summary>
		/// Compares only group indexes, so notes in the same group compare as equal.
		/// </summary>
		private static int NoteCompare(Tuple<string, string> noteKey1, Tuple<string, string> noteKey2,
			List<List<Tuple<string, string>>> combinationSortOrder)
		{
			int ix1 = GetOrderingIndex(noteKey1, combinationSortOrder);
			int ix2 = GetOrderingIndex(noteKey2, combinationSortOrder);
			if (ix1 > ix2)
				return 1;
			if (ix1 < ix2)
				return -1;
			return 0;
		}

		/// <summary>
		/// Writes this frame's notes as tagged text to temp_&lt;frame name&gt;.txt beside the
		/// active document and records the file path for PlaceNotes. Nothing is written when no
		/// note belongs to the frame; the hash is then 0, which CreateNotesFileAndPlaceNotes never
		/// treats as a match.
		/// </summary>
		protected bool CreateAndSetNotePlaceFile(List<NoteInfo> inlineNotes, Dictionary<string,string> externalNotes,
			ref bool catFound, ref int createNoteFileHash)
		{
			bool aNoteWasWritten = false;

			notesPlaceFile = ((InDesign._Application)PAGlobal.IDApp).ActiveDocument.FilePath
			                 + @"\temp_" + SbfName + ".txt";

			string fileContents = PublishingAssistant.Utilities.TaggedTextUtilities.CreateConditionalChecksums(
				GenerateNoteTaggedText(inlineNotes, externalNotes, ref aNoteWasWritten, ref catFound));

			if (aNoteWasWritten)
				File.WriteAllText(notesPlaceFile, fileContents, Encoding.Unicode);

			if (aNoteWasWritten) {
				createNoteFileHash = fileContents.GetHashCode();
			} else {
				createNoteFileHash = 0;//special hash if there are no notes at all
			}
			return (aNoteWasWritten);
		}

		/// <summary>
		/// Builds the InDesign tagged text for every note this frame takes, in sorted order. It
		/// joins notes with a paragraph break or a styled space, adds a hidden note ID and a
		/// paragraph style where missing, and renames styles to this frame's versions. When
		/// simplifyForTesting is set, the frame check, the final-changes mapping, style renaming
		/// and file output are all skipped.
		/// </summary>
		protected string GenerateNoteTaggedText(List<NoteInfo> inlineNotes, Dictionary<string, string> externalNotes,
			ref bool aNoteWasWritten, ref bool catFound, bool simplifyForTesting = false)
		{
			Tuple<string, string> prevKey = null;
			List<Tuple<string, string>> prevConfigGroup = null;
			HashSet<Tuple<string,string>> firstCatKeyRenders = new HashSet<Tuple<string, string>>();
			HashSet<string> firstSfmRenders = new HashSet<string>();
			string result = @"<UNICODE-WIN>" + "\r\n";
			aNoteWasWritten = false;
			string flattened = "";
			String flattenedAfterChanges = "";
			var sortedNotes = SortNotes(inlineNotes, externalNotes, fProps.NoteConfiguration);
			foreach (NoteInfo note in sortedNotes) {
				// Notes belonging to other frames are skipped; the cancel check still runs for
				// each of them.
				if (!simplifyForTesting && !NoteTypeIsMine(note, externalNotes))
				{
					CancelUtilities.CheckCancel();
					continue;
				}

				var note1 = externalNotes[note.NoteID];
				SBCategory sbCategory = new SBCategory();
				string catName = TaggedTextUtilities.GetCategoryName(note1);
				Tuple<string, string> noteKey = new Tuple<string, string>(note.NoteType, catName);

				// Figure out if we need line breaks before this note (and add them if needed).
				bool newPara = !aNoteWasWritten || fProps.SbfSfmNewLines.Contains(noteKey) || fProps.SbfSfmNewLines.Contains(prevKey);
				// A new paragraph also starts whenever the note's configuration group differs from
				// the previous note's, including a change between having a group and having none.
				List<Tuple<string, string>> configGroup = GetGroupFromConfig(new Tuple<string, string>(note.NoteType, catName), fProps.NoteConfiguration);
				if (prevConfigGroup == null != (configGroup == null))
					newPara = true;
				else if (configGroup != null && !configGroup.Equals(prevConfigGroup))
					newPara = true;
				// With the NoteEndSpace flag, notes in the same paragraph are always joined by a
				// styled space. The older rule adds the space only when the text doesn't already
				// end with one.
				if (breakingChanges[BreakingChangesEnum.NoteEndSpace]) {
					if (newPara)
						result = StringUtilities.EnsureEndsWith(result, "\r\n", StringComparison.Ordinal);
					else if (simplifyForTesting)
						result += @"<CharStyle:noteEndSpace> <CharStyle:>";
					else
						result += LocalVersionOfStyles(@"<CharStyle:noteEndSpace> <CharStyle:>", sbCategory, false);
				} else {
					if (newPara)
						result = StringUtilities.EnsureEndsWith(result, "\r\n", StringComparison.Ordinal);
					else if (!result.EndsWith("noteEndSpace> <CharStyle:>", StringComparison.Ordinal))
						if (simplifyForTesting)
							result += @"<CharStyle:noteEndSpace> <CharStyle:>";
						else
							result += LocalVersionOfStyles(@"<CharStyle:noteEndSpace> <CharStyle:>", sbCategory, false);
				}

				if (note1.Contains("<TableStart:")) {
					note1 = AdjustTables(note1);
				}
				bool categoryRemoved = false;
				// A known category is stripped of its empty category paragraph and sets catFound
				// so PlaceNotes formats categories. An unknown category shows an error and sets
				// the cancel flag before checking it.
				if (catName != "") {
					if (sbCategoryDefs != null &&
					    sbCategoryDefs.Any(sbc => sbc.Name == catName)) {
						sbCategory = sbCategoryDefs.First(sbc => sbc.Name == catName);
						categoryRemoved = RemoveEmptyParaCategory(ref note1);
						catFound = true;
					}
					else {
						//PAE-15296
						string message = string.Format("Category {0} has not been defined", catName);
						var localMessage = String.Format(Localizer.Str("Category {0} has not been defined"), catName);
						UI.TestableMessageBox(message, localMessage, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK,
							MessageBoxIcon.Error); 
						
						CancelUtilities.ProgressCancel = true;
						CancelUtilities.CheckCancel();
					}
				}

				// Only the text after the first '|' is the note body; when there is no '|',
				// IndexOf returns -1 and the whole text is kept.
				int pstart = note1.IndexOf('|');
				note1 = note1.Substring(pstart + 1);
				
				// Notes whose text lacks their ID get a hidden note marker, placed after a leading
				// paragraph style tag so it stays in the note's first paragraph.
				if (!note1.Contains(note.NoteID)) {
					if (note1.StartsWith(@"\<ParaStyle", StringComparison.Ordinal))
						note1 = Regex.Replace (note1, @"(^\\<ParaStyle:[^>]+?\\>)",
							@"$1" + TaggedTextUtilities.FormatConditionalText("HiddenNote",
								"Note:" + note.NoteType + ":" + note.NoteID, breakingChanges, false, true));
					else
						note1 = TaggedTextUtilities.FormatConditionalText("HiddenNote",
								"Note:" + note.NoteType + ":" + note.NoteID, breakingChanges, false, true)
							+ note1;
				}

				// A new paragraph without its own style gets one named after the marker type, plus
				// "_first" for the first note of that type and "_firstcat" for the first note of
				// its (type, category) pair. For example, the first footnote of category "Maps"
				// gets "f_first_firstcat".
				if (newPara && !note1.StartsWith(@"\<ParaStyle", StringComparison.Ordinal))
				{
					var paraStyle = @"\<ParaStyle:" + note.NoteType;
					if (note.NoteType != null && !firstSfmRenders.Contains(note.NoteType)) {
						paraStyle += FIRST_SFM_MARKER_STRING;
					}

					if (!string.IsNullOrEmpty(catName) && !firstCatKeyRenders.Contains(noteKey)) {
						paraStyle += FIRST_CAT_MARKER_STRING;
					}

					paraStyle += @"\>";

					note1 = paraStyle + note1;
				}

				if (!simplifyForTesting && note1 != @"<UNICODE-WIN>" + "\r\n") {
					// Record the note text before and after the final changes.
					if (pythonNoteProcessor.IsActive == false)
					{
						// Without the external note processor, each note is recorded before and
						// after the FinalChanges mapping; the records are separated by rule lines
						// and written out below.
						if (flattened != "")
							flattened +=
								"= = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =" +
								"\r\n";
						flattened += StringUtilities.EnsureEndsWith(note1, "\r\n", StringComparison.Ordinal);
						note1 = ChangesTables.MapText(note1, "FinalChanges", this.Job, "Note");
						if (flattenedAfterChanges != "")
							flattenedAfterChanges +=
								"= = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = =" +
								"\r\n";
						flattenedAfterChanges += StringUtilities.EnsureEndsWith(note1, "\r\n", StringComparison.Ordinal);
					}
				}

				if (simplifyForTesting) {
					result += TaggedTextUtilities.RemoveEscapeChars(note1, false).Trim();
				} else {
					result += LocalVersionOfStyles(
						TaggedTextUtilities.RemoveEscapeChars(note1, false).Trim(),
						sbCategory, categoryRemoved);
				}

				aNoteWasWritten = true;
				firstSfmRenders.Add(note.NoteType);
				firstCatKeyRenders.Add(noteKey);
				prevKey = noteKey;
				prevConfigGroup = configGroup;
				CancelUtilities.CheckCancel();
			}
			// With the note processor active, the whole assembled text is handed to it instead of
			// per-note mapping.
			if (!simplifyForTesting && result != @"<UNICODE-WIN>" + "\r\n" && pythonNoteProcessor.IsActive)
				result = ProcessPythonNoteProcessingFile(result);

			if (!simplifyForTesting) {
				// The before and after files are written on every call, even when there were no
				// notes.
				File.WriteAllText(System.IO.Path.Combine(this.Job.ImportDirectory, this.SbfName + ".FinalChanges.Input.txt"), flattened, Encoding.UTF8);
				File.WriteAllText(System.IO.Path.Combine(this.Job.ImportDirectory, this.SbfName + ".FinalChanges.Output.txt"), flattenedAfterChanges, Encoding.UTF8);
			}
			return result.TrimEnd();
		}

		/// <summary>
		/// Adjusts column widths in table notes, so the tables don't end up too wide or too narrow when the note is placed.
		/// </summary>
		private string AdjustTables(string tableText)
		{
			// Regex.Split keeps the captured tables, so they land at the odd indexes. For example,
			// "a<T>b" splits into "a", "<T>", "b".
			var rx = new Regex(@"(\\<TableStart.*?TableEnd:\\>)");
			var parts = rx.Split(tableText);
			// The tables are in the odd positions in the split string, even positions represent text outside tables.
			for (int i = 1; i < parts.Length; i = i + 2) {
				var table = parts[i];
				AdjustTableColWidths(ref table);
				parts[i] = table;
			}
			return string.Join("", parts);
		}

		/// <summary>
		/// The text width inside the left and right insets, converted to points with one decimal.
		/// </summary>
		private double WidthInPoints()
		{
			var optimalNoteWidth =
				UnitUtilities.ConvertUnits(this.IDTextFrame.IDGeometricBound(ObjectExtensions.GB_RIGHT) - this.IDTextFrame.IDGeometricBound(ObjectExtensions.GB_LEFT)
			                                                                                   - this.IDTextFrame.InsetSpacingLeft()
			                                                                                   - this.IDTextFrame.InsetSpacingRight(),
					MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, 1, idDoc);
			return optimalNoteWidth;
		}

		private void AdjustTableColWidths(ref string table)
		{
			var rx = new Regex(@"(\\<ColStart:\\<tColAttrWidth:)(.+?)(\\>\\>)", RegexOptions.Multiline);
			int colCount = rx.Matches(table).Count;

			// Every column gets an equal share of the frame's width. For example, 300 pt over 3
			// columns gives 100 each. With no columns there is nothing to replace.
			double optimalColWidth = WidthInPoints() / colCount;
			table = rx.Replace(table, @"${1}" + optimalColWidth.ToString(System.Globalization.CultureInfo.InvariantCulture) + @"${3}");
		}
		
		/// <summary>
		/// Removes the empty hidden-category paragraph that directly follows the '|' marker and
		/// reports that it did so. LocalVersionOfStyles then puts the category marker back after
		/// the note's first paragraph style.
		/// </summary>
		private bool RemoveEmptyParaCategory(ref string note)
		{
			// in the following regex "|" marks the beginning of the category data
			var rxz =
				new Regex(
					@"\|\\<cConditionalText:HiddenCategory\\>previousKeyPlaceholder:newKeyPlaceholder:Cat:([^:]*):\\<cConditionalText:\\>\\r\\n",
					RegexOptions.Multiline);
			if (rxz.Match(note).Groups.Count > 1) {
				note = rxz.Replace(note, @"\|");
				return true;
			}
			return false;
		}

		private string LocalVersionOfStyles(String noteText, SBCategory cat, bool removedCat)
		{
			//SBF specific para and char styles
			string[]
				xparsedNote = Regex.Split(noteText, "(<....Style:)");

			// Splitting on the capture "<....Style:" keeps each tag opener at the odd indexes and
			// puts "name>rest" at the even indexes from 2 onward. Reset tags such as
			// "<CharStyle:>" have an empty name and are skipped.
			Regex xregex = new Regex("^([^>]+)(>.*)");
			bool isFirstCategoryStyle = false;
			for (int i = 2; i < xparsedNote.Length; i += 2)
			{
				Match m = xregex.Match(xparsedNote[i]);

				if (m.Groups[1].Length == 0)
					continue;

				// The second character of the tag opener tells paragraph tags ('P') from character
				// tags.
				bool paraStyle = xparsedNote[i - 1][1] == 'P';
				String curStyle = m.Groups[1].Value;

				string outStyleName;
				// With category styles, "_cat<name>" goes before the first underscore suffix. For
				// example, in frame "sbar" with category "Maps", "f_first" becomes
				// "sbar_f_catMaps_first" and "x" becomes "sbar_x_catMaps".
				if (cat.Name != "" && cat.UseCatStyles)
				{
					var indexOf_ = curStyle.IndexOf('_');
					if (indexOf_ >= 0)
					{
						outStyleName = SbfName + "_" + curStyle.Substring(0, indexOf_)
						               + "_cat" + cat.Name + curStyle.Substring(indexOf_);
					}
					else
					{
						outStyleName = SbfName + "_" + curStyle + "_cat" + cat.Name;
					}
				}
				else
				{
					outStyleName = SbfName + "_" + curStyle;
				}
				if (paraStyle)
				{
					xparsedNote[i] = outStyleName;
					InheritIfNotExists(outStyleName);

					if (!isFirstCategoryStyle)
					{
						isFirstCategoryStyle = true;
						// The removed category marker goes back in after the first paragraph style
						// tag only.
						if (removedCat && cat.Name != "")
						{
							//put the removed category back in after the first paragraph style
							xparsedNote[i] = outStyleName + ">" + TaggedTextUtilities.FormatConditionalText("HiddenCategory",
								"Cat:" + cat.Name + ":", breakingChanges, false, false);
							// The trailing '>' is dropped because the matched rest of the tag,
							// appended next, begins with '>'.
							xparsedNote[i] = StringUtilities.EnsureNotEndsWith(xparsedNote[i], ">", StringComparison.Ordinal);
						}
					}
					xparsedNote[i] += m.Groups[2].Value;
				}
				else
				{
					// A missing character style is made by duplicating the base style and basing
					// the copy on it, so its font settings are copied too; if there is no base, an
					// empty style with the new name is added.
					if (idDoc.CharacterStyles.IDItemOrNull(outStyleName) == null)
					{
						var cs = idDoc.CharacterStyles.IDItemOrNull(curStyle);
						if (cs == null)
						{
							CharacterStyle newCs = idDoc.CharacterStyles.Add();
							newCs.Name = outStyleName;
						}
						else
						{
							// We don't want to use only .BasedOn, because then the fonts don't get copied.
							var newCs = cs.Duplicate();
							newCs.Name = outStyleName;
							newCs.BasedOn = cs;
						}
					}
					xparsedNote[i] = outStyleName + m.Groups[2].Value;
				}
				CancelUtilities.CheckCancel();
			}
			return string.Join("",xparsedNote);
		}

		/// <summary>
		/// Creates a missing paragraph style as a copy of its base style, based on it, first making
		/// sure every style in between exists. "_first", "_firstcat" and a trailing "_cat…" part
		/// are stripped one step at a time. For example, "sbar_f_first_firstcat" ensures
		/// "sbar_f_first", then "sbar_f", whose base is "f".
		/// </summary>
		private void InheritIfNotExists(string outStyleName)
		{
			if (idDoc.ParagraphStyles.IDItemOrNull(outStyleName) == null)
			{
				string namePrefix = null;
				if (outStyleName.EndsWith(FIRST_SFM_MARKER_STRING, StringComparison.Ordinal)) {
					// removing the _first ensures the following line will inherit correctly.	
					namePrefix = StringUtilities.EnsureNotEndsWith(outStyleName, FIRST_SFM_MARKER_STRING, StringComparison.Ordinal);
					InheritIfNotExists(namePrefix);
				} else if (outStyleName.EndsWith(FIRST_CAT_MARKER_STRING, StringComparison.Ordinal)) {
					// removing the _firstcat ensures the following line will inherit correctly.	
					namePrefix = StringUtilities.EnsureNotEndsWith(outStyleName, FIRST_CAT_MARKER_STRING, StringComparison.Ordinal);
					InheritIfNotExists(namePrefix);
				} else {
					int pCatPosition = outStyleName.LastIndexOf("_cat", StringComparison.Ordinal);
					if (pCatPosition > 0)
					{
						namePrefix = outStyleName.Substring(0, pCatPosition);
						InheritIfNotExists(namePrefix);
					}

					if (namePrefix == null)
					{
						int underScorePos = outStyleName.IndexOf('_');

						// This style probably is a derivative of a sbf style. (ex. this is a derivative of bcs1)
						if (underScorePos > 0)
						{
							// With a single underscore, the base is the part after it ("sbar_f"
							// gives "f").
							if (underScorePos == outStyleName.LastIndexOf('_'))
							{
								// The sbf framestyle was not created. Check the base style. (ex. this_bcs1 is a derivative of bcs1)
								namePrefix = outStyleName.Substring(underScorePos + 1);
							}
							else
							{
								// There are some sbf frame styles. try removing prefixes one by one
								string workingName = outStyleName;
								// With several underscores, ever longer suffixes are tried from
								// the right until a style exists. For "sbar_f_x" the order is "x",
								// then "f_x".
								underScorePos = workingName.LastIndexOf('_'); //start from the end
								while (underScorePos > 0)
								{
									namePrefix = outStyleName.Substring(underScorePos + 1);
									if (idDoc.ParagraphStyles.IDItemOrNull(namePrefix) != null)
										break;
									workingName = workingName.Substring(0, underScorePos);
									underScorePos = workingName.LastIndexOf('_');
								}
							}
						}
					}
				}

				ParagraphStyle baseParaStyle = idDoc.ParagraphStyles.IDItemOrNull(namePrefix);

				// A base that can't be found throws, naming the style, rather than creating an
				// unstyled paragraph style.
				if (baseParaStyle == null)
				{
					string message = string.Format("Unknown paragraph style: {0}. You might have a mistake in your finalChanges.txt.", namePrefix);
					var localMessage = string.Format(Localizer.Str("Unknown paragraph style: {0}. You might have a mistake in your finalChanges.txt."), namePrefix);
					throw new InvalidPADataException(message,localMessage);
				}


				ParagraphStyle paraStyle = baseParaStyle.Duplicate();
				paraStyle.Name = outStyleName;
				paraStyle.BasedOn = baseParaStyle;
			}
		}

		/// <summary>
		/// Decides whether this frame takes a note, by the frame's configured markers and the
		/// note's categories. An ID missing from the external notes throws. A marker restricted to
		/// categories takes the note only if it has one of them. An unrestricted marker takes it
		/// unless one of its categories is undefined (which throws) or is reserved for this marker
		/// in another frame. A frame with "ex" also takes "x" notes.
		/// </summary>
		private bool NoteTypeIsMine(NoteInfo note, Dictionary<string,string> externalNotes)
		{
			List<string> catsInNote;

			if (!externalNotes.ContainsKey(note.NoteID))
			{
				string message = string.Format("Invalid Note Id: {0}", note.NoteID);
				var localMessage = string.Format(Localizer.Str("Invalid Note Id: {0}"), note.NoteID);
				throw new InvalidPADataException(message,localMessage);
			}

			catsInNote = TaggedTextUtilities.GetCatsInIdString(externalNotes[note.NoteID]);

			foreach (SBSfm sfm in fProps.SbfSfms)
			{
				if (sfm.SFMName == note.NoteType)
				{
					if (sfm.RestrictedToCats.Count > 0) //e.g. r
					{
						if (catsInNote.Count > 0)
							if (sfm.RestrictedToCats.Cast<string>().Any(restrictedCat => catsInNote.Contains(restrictedCat)))
								return true;
					}
					else 
					{
						if (catsInNote.Count > 0) //e.g. f
						{
							foreach (string catname in catsInNote)
							{
								if (sbCategoryDefs.All(cd => cd.Name != catname))
								{
									string message = string.Format("Unexpected category name: {0}", catname);
									var localMessage = string.Format(Localizer.Str("Unexpected category name: {0}"), catname);
									throw new InvalidPADataException(message,localMessage);
								}

								//check whether the category is restricted to another frame
								foreach (string FrameConj in sbCategoryDefs.First(sbc => sbc.Name==catname).UseAsRestrictedToFrames)
								{
									// Each reservation is written "frame|marker", for example
									// "sbar|f", which reserves the category's f notes for the
									// frame named sbar.
									string FrameName = FrameConj.Substring(0, FrameConj.IndexOf("|", StringComparison.Ordinal)); 
									if (FrameConj.Substring(FrameConj.IndexOf("|", StringComparison.Ordinal) + 1).Equals(sfm.SFMName) &&
									    FrameName != SbfName)
										return false;
								}
							}
						}
						return true;
					}
				}

				if (sfm.SFMName == "ex" && note.NoteType == "x")
					return true;
				CancelUtilities.CheckCancel();
			}
			return false;
		}
		
		// Positive amount is down
		private void MoveFrameVertical(double amount)
		{
			var gb = IDTextFrame.IDGeometricBounds();
			gb[ObjectExtensions.GB_TOP] = gb[ObjectExtensions.GB_TOP] + amount;
			gb[ObjectExtensions.GB_BOTTOM] = gb[ObjectExtensions.GB_BOTTOM] + amount;
			IDTextFrame.MySetGeometricBounds(gb);
		}
		
		/// <summary>
		/// Finds the line height to step by. It returns the first fixed leading above 1 pt among
		/// note styles: styles at collection index 2 or later, not rule styles and not based on the
		/// default headings. Otherwise it returns the last automatic leading among those styles, or
		/// failing that the last leading seen in other non-rule styles.
		/// </summary>
		private double FrameDefaultLeadingInPoints()
		{
			var story = IDTextFrame.ParentStory;
			double lastDefaultLeading = 0;
			double lastSetLeadingBeforeDefault = 0;
			foreach (var para in story.Paragraphs.IDToEnumerable())
			{
				var pStyle = para.IDAppliedParagraphStyle();
				if (pStyle.Index >= 2 && ( pStyle.Name.IndexOf("rule", StringComparison.OrdinalIgnoreCase) < 0)  && !ParaStyleIsBasedOnDefaultHeadings(pStyle))
				{
					if (pStyle.IDIsAutoLeading())
						lastDefaultLeading = pStyle.IDAutoLeading();
					else if (Convert.ToDouble(pStyle.Leading) > 1)
						return pStyle.IDLeading();
				}
				else if (pStyle.Name.IndexOf("rule",StringComparison.OrdinalIgnoreCase) < 0)
				{
					if (pStyle.IDIsAutoLeading())
						lastSetLeadingBeforeDefault = pStyle.IDAutoLeading();
					else if (Convert.ToDouble(pStyle.Leading) > 1)
						lastSetLeadingBeforeDefault = pStyle.IDLeading();
				}
				CancelUtilities.CheckCancel();

			}
			if (lastDefaultLeading == 0)
				return lastSetLeadingBeforeDefault;
			return lastDefaultLeading;
		}
		
		/// <summary>
		/// Walks the BasedOn chain upward, stopping at a style based on "default" or on none
		/// (BasedOn is then a string). True when any parent's name starts with "defaultheadings";
		/// the style's own name is not tested.
		/// </summary>
		private static bool ParaStyleIsBasedOnDefaultHeadings(ParagraphStyle ps)
		{
			for(var basedStyle = ps; !(basedStyle.BasedOn is string) && !((ParagraphStyle)basedStyle.BasedOn).Name.Equals("default", StringComparison.OrdinalIgnoreCase); basedStyle=(ParagraphStyle)basedStyle.BasedOn)
			{
				if (!(basedStyle.BasedOn is string) && ((ParagraphStyle)basedStyle.BasedOn).Name.StartsWith("defaultheadings",StringComparison.OrdinalIgnoreCase))
				{
					return true;
				}
			}

			return false;
		}


		// Corrects line breaking errors at the bottom of the frame (PAE_13237).
		// true if recomposed.
		protected bool FixPotentialNoBreakProblem()
		{
			// Skipped when the default leading is still unknown (0) or the frame can't hold one
			// line. The frame is temporarily stretched to its grow-to limit, so breaks are judged
			// with all the room it could have, and its bounds are restored at the end.
			bool retVal = false;
			if (DefaultLeadingInRulerUnits == 0 || IDTextFrame.UsableFrameHeight() < DefaultLeadingInRulerUnits)
				return (false);

			var bakTf = IDTextFrame.GeometricBounds;

			ExpandToClosestGrowToFrame(); 

			while (!(!IDTextFrame.Overflows &&
			         (!IsNoteFrameThreaded() || IDTextFrame.NextTextFrame == null || !IDTextFrame.IDNextTextFrame().Overflows))
			       && //PAE-14325 Stop trying to fix when there's empty space
			       !(IDUtilities.FrameIsFull(IDTextFrame,DefaultLeadingInRulerUnits) || StringUtils.EndsWith(IDTextFrame.IDContents(), '\u0016')))
			{
				bool candidateFixingLastPara = true;
				if (!string.IsNullOrWhiteSpace(IDTextFrame.IDContents()))
				{
					var frameBottom = Bottom - IDTextFrame.InsetSpacingBottom() - IDTextFrame.FrameStrokeWeight();
					var lastCharIsParaBreak = IDTextFrame.Characters.IDLast().IDContents() == "\r";
					var paraMaxKeepTogetherLines = 0;
					if (IDTextFrame.Lines.IDLast().Paragraphs.IDLast().Index != IDTextFrame.ParentStory.Paragraphs.IDLast().Index)
					{
						paraMaxKeepTogetherLines = IDUtilities.ParaMaxKeepTogetherLines(IDTextFrame.ParentStory.Paragraphs.IDNext(IDTextFrame.Lines.IDLast().Paragraphs.IDLast()));
					}
					// Only the last line is worked on, and only when its baseline is not within
					// one line of the usable bottom. When the text ends with a paragraph break,
					// the space below must also hold the next paragraph's keep-together lines. For
					// example, with a leading of 12, 3 kept lines and 30 of space, 30 < 36, so it
					// stops.
					candidateFixingLastPara =
						!MathUtilities.DoubleEquals(IDUtilities.GetVisualBaseline(IDTextFrame.Lines.IDLast()), frameBottom, DefaultLeadingInRulerUnits)
						&& (!lastCharIsParaBreak || !(frameBottom - IDUtilities.GetVisualBaseline(IDTextFrame.Lines.IDLast()) < DefaultLeadingInRulerUnits * paraMaxKeepTogetherLines));
				}

				if (!candidateFixingLastPara ||
				    !IDBreakLineUtilities.FixLineCausingNoBreakProblem(scrText, this.IDTextFrame, DefaultLeadingInRulerUnits,
					    idDoc))
					break;
				// The true result tells AdjustSize that line breaks changed and the size must be
				// worked out again.
				retVal = true;
				CancelUtilities.CheckCancel();
			}

			IDTextFrame.GeometricBounds = bakTf;
			return (retVal);
		}




		public bool ShrinkAllParas()
		{
			return paTextFrame.ShrinkAllParas();
		}

		public bool ExpandAllParas()
		{
			return paTextFrame.ExpandAllParas();
		}

		public bool ResetAllParas()
		{
			return paTextFrame.ResetAllParas();
		}
		
		/// <summary>
		/// Rebuilds the text of the story's last note as tagged text by walking the style ranges
		/// backward. Ranges in a non-default character style are wrapped in CharStyle tags, and the
		/// walk stops at the single-character hidden-text range that marks the start of a note.
		/// </summary>
		private string GetLastNoteAsTaggedText()
		{
			string firstPartOfLastNoteText = "";
			foreach (TextStyleRange tsr in IDTextFrame.ParentStory.TextStyleRanges.IDToEnumerableReversed())
			{
				if ((tsr.Characters.Count > 1) || tsr.HiddenTexts.Count == 0)
				{
					if (tsr.IDAppliedCharacterStyle().Name != idDoc.CharacterStyles.IDFirst().Name)
					{
						firstPartOfLastNoteText = "<CharStyle:" + tsr.IDAppliedCharacterStyle().Name + ">"
						                          + tsr.IDContents() + "<CharStyle:>" + firstPartOfLastNoteText;
					}
					else
					{
						firstPartOfLastNoteText = tsr.IDContents() + firstPartOfLastNoteText;
					}
				}
				else
				{
					TextMetadata metadata =
						new TextMetadata(tsr.HiddenTexts.IDFirst().IDContents());
					if (metadata.Type == "Note")
						break;
				}
			}
			return firstPartOfLastNoteText;
		}
		
		private string ProcessPythonNoteProcessingFile(string noteText)
		{
			// Only look at notes from previous pages
			if (page.Id != idDoc.Pages.IDFirst().Id)
			{
				// Before processing, steps back through earlier pages, wrapping each in an SBPage,
				// until one whose frame of this name is the last of its thread and holds text, or
				// until the first page.
				var startingPage = idDoc.Pages.IDPrevious(page);
				while (true)
				{
					var newPage = SBPage.Create(parentSBPage.SBDocument, startingPage, true, false, new OperationOptions());
					var otherFrame = newPage.GetSBFrame(SbfName);
					// stop retreating to previous pages once a frame actually holds notes
					if (otherFrame.IDTextFrame.IDNextTextFrame() == null && !string.IsNullOrWhiteSpace(otherFrame.IDTextFrame.ParentStory.IDContents()))
						break;
					if (newPage.Page.Id == idDoc.Pages.IDFirst().Id)
						break;
					startingPage = idDoc.Pages.IDPrevious(startingPage);
				}
			}

			// The processor receives the assembled note text together with the current page and
			// the document preferences.
			return pythonNoteProcessor.Process(noteText, page, docPrefs);
		}

		public override string ToString()
		{
			return "SBFrame: " + SbfName;
		}
		
		/// <summary>
		/// Checks only non-empty frames. The glued edge must sit at its glue point within 0.001,
		/// and a non-body frame must not reach past its grow-to limit. Problems are appended to
		/// problemList in localized form only.
		/// </summary>
		public bool ValidateFrameSpacing(ref string problemList)
		{
			bool retVal = true;
			
			if (!IsEmpty())
			{
				var distanceToFrameBoundary = DistanceToClosestGlueToFrame();
				if (!MathUtilities.PrettyDarnCloseToZero(distanceToFrameBoundary, 0.001))
				{
					problemList +=
						string.Format(Localizer.Str("Frame \"{0}\" is not properly glued."), SbfName) + "\r\n";
					retVal = false;
				}

				if (SbfName != "body")
				{
					distanceToFrameBoundary = DistanceToClosestGrowToFrameNew();
					if (!MathUtilities.PrettyDarnCloseToZero(distanceToFrameBoundary, 0.001) && distanceToFrameBoundary < 0)
					{
						problemList +=
							string.Format(Localizer.Str("Frame \"{0}\" is too close to other frames."), SbfName) +
							"\r\n";
						retVal = false;
					}
				}
			}

			return retVal;
		}

		protected void LogError(String englishMessage, String localizedMessage, OperationOptions options) {
			// AdjustFrame, MoveToGluePoint and the enclosed checks pass options with logging off,
			// so overflows seen during layout are coloured but not logged.
			if (options.LogErrors)
				options.LogError(this.idDoc.Name, this.page,englishMessage, localizedMessage);
		}
	}
}
