/*
 * Models one InDesign page of a study-bible layout as a body frame plus labelled note frames, each
 * wrapped in an SBFrame built from the document's page definition. Building a page collects the
 * body and manual sidebar frames, then wraps each defined frame and records which definitions glue
 * to an existing frame; Create runs these steps in the required order. AdjustPage then repeats
 * three steps until the content fits: it gathers notes from the body frame, places them into the
 * note frames, and moves the frames in the definition's adjust order while shrinking or growing
 * the body. Afterwards it validates notes, column balance and the header and footer. Other members
 * thread or unthread note frames across a spread, place illustrations with captions, and offer
 * library assets whose reference falls on or before the page's last hidden chapter.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using PublishingAssistant.DocumentNotes;
using PublishingAssistant.Documents;
using PublishingAssistant.Extensions;
using PublishingAssistant.Geometry;
using PublishingAssistant.Headers;
using PublishingAssistant.Illustrations;
using PublishingAssistant.PALibraries;
using PublishingAssistant.Utilities;
using Application = InDesign.Application;
using PtxUtils;
using System.Diagnostics;
using PAssetStatusType = PublishingAssistant.Extensions.IDExtensionsForSBAssets.AssetStatusTypes;
using PAssetInNoteFrameThreadingType = PublishingAssistant.Extensions.IDExtensionsForSBAssets.InNoteFrameThreadingStatusType;
using PAssetAdjustCycleStatusType = PublishingAssistant.Extensions.IDExtensionsForSBAssets.AdjustCycleStatusType;
using PublishingAssistant.StudyBible;
using SIL.Scripture;

namespace PublishingAssistant.StudyBible
{
    /// <summary>
    /// Several PAPage operations (gutter rule, illustration insertion, generic note placement and
    /// validation, overflow checks) throw NotSupportedException here; the study-bible page uses
    /// AdjustPage, PlaceNotesInAllFramesAndValidate and the illustration group methods instead.
    /// </summary>
    public class SBPage : PAPage
    {
        /// <summary>
        /// Keyed by the GlueToFrame name of each definition whose glue position is
        /// GpGlueToExistingFrameTop or GpGlueToExistingFrameBottom; each value lists those
        /// definitions in FrameDefs order. Only the protected constructor and
        /// SetupGluedToExistingMapping assign it, and AdjustAnyFramesGluedToExistingBody reads its
        /// "body" entry.
        /// </summary>
        protected Dictionary<string, List<SBFrameProperties>> gluedToExistingMappings;
        internal SBPageDefinition SBPageDefinition => SBDocument.SBPageDefinition;
        protected List<SBFrame> SBFrames { get; set; }
        /// <summary>
        /// Every SBFrame whose InDesign label is not exactly "body"; this comparison is
        /// case-sensitive.
        /// </summary>
        protected SBFrame[] NoteFrames => SBFrames.Where(frame => frame.IDTextFrame.Label != "body").ToArray();
        protected SBFrame SBBodyFrame { get; set; }
        /// <summary>
        /// Each access looks up the SBFrames named in EFNoteFrameNames and wraps each one in a new
        /// EFNotesFrame, so repeated use, as in HiddenIllustrationOversetInEFNotesFrame, builds
        /// fresh wrappers every time.
        /// </summary>
        public EFNotesFrame[] EFNotesFrames => SBPageDefinition.EFNoteFrameNames.ToArray().Apply(names => FindSBFrameByNames(names).Select(frame => new EFNotesFrame(frame, this)).ToArray());
        /// <summary>
        /// Notes gathered from the body frame, with the facing page's body notes added when note
        /// frames are threaded; PlaceNotesInAllFramesAndValidate, RefreshNoteFrame and
        /// PlaceNotesAndAdjustAllFrames refresh it before AdjustAnyFramesGluedToExistingBody passes
        /// it on.
        /// </summary>
        protected List<NoteInfo> InlineNotes { get; set; }
        public SBDocument SBDocument => (SBDocument)paDocument;
        public List<IDTextFrame> ManualSideBarFrames;
        public IDTextFrame FooterFrame => footerFrame;
        public bool CreateAsPrevPage => createAsPrevPage;
        /// <summary>
        /// Set for a page that is built only to inspect a neighbour, as AdjustPage does for the
        /// previous page; it is passed into the SBFrame constructors and stops ValidateAllFrames
        /// from selecting the body frame.
        /// </summary>
        private bool createAsPrevPage = false;

        public SBPage(InDesign.Page page, SBDocument parentDocument, bool populateFrames, OperationOptions options)
            : base(parentDocument, page)
        {
            // With populateFrames false, no frame lists are built, so SBFrames and SBBodyFrame
            // stay unset; this constructor also never builds gluedToExistingMappings or creates
            // missing frames the way Create does.
            if (!populateFrames) return;
            // The body frames must be gathered first; when none exists this throws, unless the
            // options allow the missing frame to be ignored.
            PopulateBodyAndSidebarNoteFrames(options);
            PopulateSBFramesExceptManualSidebars(options);
        }

        /// <summary>
        /// Only used by Create. If createAsEmptyPage is true,
        ///   merely constructs an empty SBPage object to which the document's pages can be added
        ///   one-by-one. Otherwise fully constructs the SBPage and its content.
        /// </summary>
        protected SBPage(PADocument parentDocument, InDesign.Page pg, bool createAsPrevPage, bool createAsEmptyPage) : base(parentDocument, pg)
        {
            this.createAsPrevPage = createAsPrevPage;
            // Starts as an empty map, so an empty page or one whose population stops early still
            // has a usable mapping.
            gluedToExistingMappings = new Dictionary<string, List<SBFrameProperties>>();
            // An empty page gets an empty list that pages can be appended to one by one; otherwise
            // SBFrames stays null until Create fills it.
            if (createAsEmptyPage)
            {
                SBFrames = new List<SBFrame>();
            }
        }

		/// <summary>
		/// Runs the full build: missing frames are created unless options.NoChanges is set, the
		/// body and sidebar frames are collected, the glue map is built, the SBFrame wrappers are
		/// rebuilt from the page, and each wrapper is told which frames glue to it.
		/// </summary>
		public static SBPage Create(PADocument parentDocument, InDesign.Page pg, bool createAsPrevPage, bool createAsEmptyPage, OperationOptions options)
        {
            var pAPage = new SBPage(parentDocument, pg, createAsPrevPage, createAsEmptyPage);
            if (!createAsEmptyPage)
            {
                // CreateMissingFrames adds an InDesign frame for each definition that has none; it
                // also fills SBFrames, but PopulateSBFramesExceptManualSidebars below replaces
                // that list with wrappers for every defined frame.
                if (!options.NoChanges) pAPage.CreateMissingFrames();
                SBPage sBPage = pAPage;
                
                // Returns null instead of a half-built page when the page has no body frame and
                // the options say to ignore that.
                if (!sBPage.PopulateBodyAndSidebarNoteFrames(options))
					return null;
                sBPage.SetupGluedToExistingMapping();
                sBPage.PopulateSBFramesExceptManualSidebars(options);
                // SetupGluedToExistingMapping has to run before this loop, because each frame
                // reads the finished map here.
                foreach (SBFrame sBFrame in sBPage.SBFrames)
                {
                    sBFrame.SetupFramesGluedToMeAsExistingFrame(sBPage.gluedToExistingMappings);
                }
                // The header frame is assigned in PopulateSBFramesExceptManualSidebars; bringing
                // it forward after frames may have been added keeps it above them in stacking
                // order.
                if (!options.NoChanges) pAPage.headerFrame?.BringToFront();
            }
            return pAPage;
        }

		/// <summary>
		/// Runs the same steps as Create, except that it creates no missing frames, ignores the
		/// result of the body frame check, and populates the page even when createAsEmptyPage is
		/// true, which replaces the empty SBFrames list the constructor made.
		/// </summary>
		public static SBPage SafeCreate(PADocument parentDocument, InDesign.Page pg, bool createAsPrevPage, bool createAsEmptyPage, OperationOptions options)
		{
			var pAPage = new SBPage(parentDocument, pg, createAsPrevPage, createAsEmptyPage);
			SBPage sBPage = pAPage;

			sBPage.PopulateBodyAndSidebarNoteFrames(options);
			sBPage.SetupGluedToExistingMapping();
			sBPage.PopulateSBFramesExceptManualSidebars(options);
			foreach (SBFrame sBFrame in sBPage.SBFrames)
			{
				sBFrame.SetupFramesGluedToMeAsExistingFrame(sBPage.gluedToExistingMappings);
			}
			
			return pAPage;
		}

        public override void AdjustGutterRule(bool alwaysAdjust = false)
        {
            throw new NotSupportedException();
        }

        public override Tuple<InDesign.Page, bool> InsertIllustrations(OperationOptions options)
        {
            throw new NotSupportedException();
        }

        public override bool PlaceNotes(bool resetValidationStatus)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// With a null frame this does nothing. A frame whose label matches an SBFrame is resized
        /// through that wrapper. A manual sidebar, which is left out of SBFrames when
        /// ManualSideBars is on, gets a temporary wrapper built from its definition just for the
        /// resize.
        /// </summary>
        public override void SetMaxNoteFrameHeight(IDTextFrame noteFrame = null)
        {
            if (noteFrame is null) return;
            var name = noteFrame.Label;
            var sbFrame = SBFrames.FirstOrDefault(f => f.SbfName == name);
            if (sbFrame != null)
            {
                sbFrame.AdjustSize();
                return;
            }
            if (name == "sbar")
            {
				sbFrame = new SBFrame(Document, this, DocumentPreferences, noteFrame, FrameDef(name), SBPageDefinition.CategoryDefs, this, AdjustmentProps, Project, false, Job, breakingChanges);
				sbFrame.AdjustSize();
            }
        }
        
        public override bool ValidateNotes(bool allowLastPageBodyOverflows, bool showStatus, OperationOptions options)
        {
            throw new NotSupportedException();
        }

        public override bool ValidateColumnBalance(bool showStatus, OperationOptions options)
        {
            throw new NotSupportedException();
        }

        public override bool IntroFrameHasOverflowed()
        {
            throw new NotSupportedException();
        }

        public override bool OverflowsWithoutNextLink()
        {
            throw new NotSupportedException();
        }

        public override bool ImageCaptionOverflows()
        {
            throw new NotSupportedException();
        }

        public override bool TableCellOverflows()
        {
            // Checks the bodyFrames list gathered by PopulateBodyAndSidebarNoteFrames, not only
            // SBBodyFrame.
            return IDUtilities.TableCellOverflows(bodyFrames);
        }
        public override void UpdateHeaderFooter(OperationOptions options)
        {
            base.UpdateHeaderFooter(options);
        }

        /// <summary>
        /// The main part of this operation is usually wrapped in an error-catching block.
        /// </summary>
        public IllustrationGroup Group(PARectangle rectangle, IllustrationCaption caption, IllustrationInfo info)
        {
            // Groups the image rectangle with the caption's backing text frame, so both move and
            // wrap text as one object.
            return IllustrationGroup.CreateFrom(page.Groups.IDAdd(rectangle.Rectangle, caption.CaptionFrame.GetBackingTextFrame()), info);
        }


        /// <summary>
        /// The main part of this operation is wrapped in an error-catching block.
        /// The rest comes after that error-catching block, since errors are converted into warnings.
        /// </summary>
        /// <returns>The IllustrationGroup object, or null if an exception or error occurs.</returns>
        public IllustrationGroup CreateAndPlaceIllustrationGroup(IllustrationInfo info, string groupStyleName, OperationOptions options)
        {
            // A null FilePath means the image file could not be found, so the error is logged and
            // nothing is placed on the page.
            if (info.FilePath is null)
            {
                var logMessage = string.Format("Missing image file {0}.", info.ParatextFileName);
                var logMessageInOtherLanguage = string.Format(Localizer.Str("Missing image file {0}."), info.ParatextFileName);
                LogError(logMessage, logMessageInOtherLanguage, Localizer.Str("Publishing Assistant"), options);
                return null;
            }
            // PlaceImageInRectangle returns null only when FilePath is null, and that case is
            // handled above.
            PARectangle rectangle = PlaceImageInRectangle(info, groupStyleName, options);
            IllustrationCaption caption = PlaceCaption(info, rectangle);
            // PlaceCaption deletes its own text frame when it fails, so only the rectangle is left
            // to remove here, which keeps an uncaptioned image off the page.
            if (caption is null)
            {
                var logMessage = string.Format("Problem placing caption for image file {0}.", info.ParatextFileName);
                var logMessageInOtherLanguage = string.Format(Localizer.Str("Problem placing caption for image file {0}."), info.ParatextFileName);
                LogError(logMessage, logMessageInOtherLanguage, Localizer.Str("Publishing Assistant"), options);
                rectangle?.Delete();
                return null;
            }
            var group = Group(rectangle, caption, info);
            // The group gets the object style, bounding-box text wrap and a label taken from the
            // image bounds, and its name is set to FullLinkID, the same value PlaceCaption gives
            // the caption frame's label.
            return group.SetAppliedObjectStyle(groupStyleName)
                .SetTextWrapType("idBoundingBoxTextWrap")
                .SetLabelFromImageBounds()
                .SetName(info.FullLinkID);
        }

        /// <summary>
        /// Places the given illustrations whose fig fields are on this page and not placed yet (see
        /// IllustrationUtilities.InsertIllustrationsOnPage); gives the page and whether to go on.
        /// </summary>
        public Tuple<Page, bool> PlaceSpecificIllustrations(Dictionary<string, IllustrationInfo> illustrations,
            Func<IllustrationInfo, OperationOptions, bool> placeIllustration, OperationOptions options) =>
            IllustrationUtilities.InsertIllustrationsOnPage(illustrations.ToDictionary(i => i.Key, i => (Illustration)i.Value), this,
                (illustration, illustrationOptions) => placeIllustration((IllustrationInfo)illustration, illustrationOptions), options);

		/// <summary>
		/// The image comes from the item's illustrationInfoItem; failures are logged and null is
		/// returned, just as in CreateAndPlaceIllustrationGroup.
		/// </summary>
		public IllustrationGroup CreateGroupFromManualInsertionItemThenPlace(ManualInsertionItem manualInsertionItem, string groupStyleName, OperationOptions options)
        {
			IllustrationInfo illustrationInfoItem = manualInsertionItem.illustrationInfoItem;
			return CreateAndPlaceIllustrationGroup(illustrationInfoItem, groupStyleName, options);
        }


        public ESBNoteFrame CreateAndPlaceSideBarManualInsertionItemOnPage(ManualInsertionItem manualInsertionItem, Dictionary<string, string> externalNotes, OperationOptions options)
        {
            var noteItem = manualInsertionItem.NoteItem;
            // The sidebar is always built with the "sbar" frame definition; the dictionary indexer
            // throws KeyNotFoundException if the definition has no such entry.
            var fProps =  SBPageDefinition.FrameDefs["sbar"];
            var result = ESBNoteFrame.Create(noteItem, fProps,this, externalNotes, breakingChanges, options);
            return result;
        }

        /// <summary>
        /// The InDesign frame behind SBBodyFrame, which is set only when a frame labelled "body"
        /// has been found or created.
        /// </summary>
        public IDTextFrame BodyFrame => SBBodyFrame.IDTextFrame;

        /// <summary>
        /// Searches the definitions by SbfName ignoring case, rather than by dictionary key, so
        /// "Body" finds "body"; it returns null when nothing matches. AdjustAllFramePositions uses
        /// the result without a null check.
        /// </summary>
        public SBFrameProperties FrameDef(string name)
        {
            foreach (SBFrameProperties sbFrameProperties in SBPageDefinition.FrameDefs.Values)
            {
                if (sbFrameProperties.SbfName.Equals(name, StringComparison.OrdinalIgnoreCase))
                {
                    return sbFrameProperties;
                }
            }
            return null;
        }

        /// <summary>
        /// Collects the body frames and, when manual sidebars are used, the manual sidebar frames on the page.
        /// </summary>
        /// <returns>True iff the page has at least one body frame.</returns>
        protected bool PopulateBodyAndSidebarNoteFrames(OperationOptions options)
        {
            // Throws before any frame is looked at when the document lacks the yellow color
            // object.
            AssertColorYellowExists();
            bodyFrames = new List<IDTextFrame>();
            ManualSideBarFrames = new List<IDTextFrame>();
            // InDesign collections are indexed from 1, hence the loop runs from 1 through Count.
            Objects allFrames = page.AllPageItems;
            for (int index = 1; index <= allFrames.Count; ++index)
            {
                var frame = new IDTextFrame(allFrames[index], safe: true);
                // Page items that do not give a valid text frame, such as rectangles, are skipped
                // by the IsValid check.
                if (!frame.IsValid) continue;
                var frameIsManualSideBar = frame.Label.Equals("sbar", StringComparison.OrdinalIgnoreCase);
                // Body frames are collected whatever the ManualSideBars setting; labels are
                // compared ignoring case.
                if (frame.Label.Equals("body", StringComparison.OrdinalIgnoreCase))
                {
                    bodyFrames.Add(frame);
                    continue;
                }
                // Sidebar frames are collected only when the definition uses manual sidebars.
                // Other labelled frames are ignored here; PopulateSBFramesExceptManualSidebars
                // wraps them later.
                if (SBPageDefinition.ManualSideBars && frameIsManualSideBar)
                {
                    ManualSideBarFrames.Add(frame);
                    continue;
                }
            }
            return AssertAtLeastOneBodyFrame(options);
        }

        /// <summary>
        /// Pre: frameDefs and margins are set up.
        /// Creates missing SBFrames.
        /// </summary>
        protected void CreateMissingFrames()
        {
            // The list holds only the frames created by this call; frames already on the page are
            // not wrapped here, except the body, which is assigned to SBBodyFrame below.
            SBFrames = new List<SBFrame>();
            // Walks the definitions in FrameDisplayOrder, so new frames are created and stacked in
            // that order; each name in that order must be a key in FrameDefs.
            foreach (var fDef in SBPageDefinition.FrameDisplayOrder.Select(x => SBPageDefinition.FrameDefs[x]))
            {
                // Manual sidebars are placed by the user, so no empty "sbar" frame is created for
                // them.
                if (fDef.SbfName == "sbar" && SBPageDefinition.ManualSideBars) continue;
                if (page.GetFrameByLabel(fDef.SbfName, false) == null)
                {
                        IDTextFrame frame = page.TextFrames.IDAdd();
                        frame.SetStoryDirection(DocumentPreferences);
                        SBFrame sbFrame;
                        if (frame.IsEFNotesFrame(SBDocument))
                        {
                            sbFrame = new EFNotesFrame(frame, this);
                        }
                        else
                        {
                            sbFrame = new SBFrame(Document, this, DocumentPreferences, frame, fDef, SBPageDefinition.CategoryDefs, this, AdjustmentProps, Project, createAsPrevPage, Job, breakingChanges);
                        }
                        // Each new frame is initialized before it is added to the list and styled.
                        sbFrame.InitializeFrame();
                        SBFrames.Add(sbFrame);
                        // A newly created body frame is threaded to the previous page's body frame
                        // so the story continues onto this page, and its text columns are then
                        // refreshed.
                        if (string.Compare(sbFrame.SbfName, "body", StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            SBBodyFrame = sbFrame;
                            ThreadFrameToPreviousPage(frame, "body");
                            SBBodyFrame.RefreshTextColumns();
                        }
                        // The object style is looked up by the frame's name in FrameDefs.
                        sbFrame.AssignObjectStyle(sbFrame.SbfName, SBPageDefinition.FrameDefs);
                        continue;
                }
                // An existing body frame is still wrapped, so SBBodyFrame is set even when no body
                // frame was created; this wrapper is not added to SBFrames.
                if (fDef.SbfName == "body")
                {
                    IDTextFrame body = page.GetFrameByLabel("body", false);
                    SBBodyFrame = new SBFrame(Document, this, DocumentPreferences, body, fDef, SBPageDefinition.CategoryDefs, this, AdjustmentProps, Project, createAsPrevPage, Job, breakingChanges);
                }
            }
        }

        /// <summary>
        /// Gathers the body notes once, places them into every non-body frame, validates the whole
        /// page, and leaves the body frame selected. skipIfBodyHasNotChanged is passed to each
        /// frame inverted, as its force-place flag.
        /// </summary>
        public void PlaceNotesInAllFramesAndValidate(Dictionary<string, string> externalNotes, bool resetValidationStatus, bool skipIfBodyHasNotChanged, OperationOptions options)
        {
            // Whether any note frame is threaded decides whether the facing page's body notes are
            // gathered as well.
            bool noteFramesAreThreaded = AreAnyNoteFramesThreaded();
            InlineNotes = GatherNotesInBodyFrame(noteFramesAreThreaded);
            foreach (SBFrame sbFrame in SBFrames)
            {
                if (string.Compare(sbFrame.SbfName, "body", StringComparison.InvariantCultureIgnoreCase) != 0)
                {
                    sbFrame.CreateNotesFileAndPlaceNotes(InlineNotes, externalNotes, resetValidationStatus, !skipIfBodyHasNotChanged, options);
                }
            }

            ValidateAllFrames(options);
            SBBodyFrame.IDTextFrame.Select();
        }

        private void InitializeAllFrames()
        {
            foreach (SBFrame sBFrame in SBFrames)
            {
                sBFrame.InitializeFrame();
            }
        }

        /// <summary>
        /// Here only tf's own threading decides whether facing-page notes are gathered. A frame
        /// found in SBFrames has its notes placed and then validated with error logging off, and an
        /// EF notes frame also has its placeable assets checked. Any other frame is treated as a
        /// manual sidebar and filled from its own hidden-note metadata.
        /// </summary>
        public void RefreshNoteFrame(IDTextFrame tf, Dictionary<string, string> externalNotes, bool resetValidationStatus, bool forcePlace, OperationOptions options)
        {
            bool areAnyNoteFramesThreaded = tf.IsFrameThreaded();
            InlineNotes = GatherNotesInBodyFrame(areAnyNoteFramesThreaded);
            if (SBFrames.Any(sbf => sbf.SbfName == tf.Label))
            {
                var theFrame = SBFrames.First(sbf => sbf.SbfName == tf.Label);
                theFrame.CreateNotesFileAndPlaceNotes(InlineNotes, externalNotes, false, forcePlace, options);
                // Validation runs with error logging turned off, so problems are marked on the
                // frame but not reported.
                theFrame.ValidateFrameNotes(true, InlineNotes, null, options.SetLogErrors(false));
                if (theFrame is EFNotesFrame selectedFrame)
                {
                    // The asset check runs only when the page has a hidden chapter and at least
                    // one asset at or before it; otherwise the returned dictionary is null.
                    var (placeableAssetsOnPage, availableAssets) = PlaceableAssetsOnPage(options);
                    if (placeableAssetsOnPage)
                    {
                        selectedFrame.ValidatePlaceableAssets(availableAssets.Values, true, null, options);
                    }
                }
                return;
            }
            // Reached only when tf is not among SBFrames; a null result means no definition
            // carries tf's label.
            SBFrame shownSidebarFrame = GetManualSidebarFrame(tf);
            if (shownSidebarFrame is null) return;
            List<NoteInfo> notes = GetNotesInCustomSidebarFrame(tf, options);
            // The sidebar is refilled only when it holds hidden notes, and placement is forced.
            if (notes.Any())
            {
                shownSidebarFrame.CreateNotesFileAndPlaceNotes(notes, SBDocument.GetExternalNotes(), false, true, options);
            }
        }

        /// <summary>
        /// Returns a new, unregistered wrapper for the first definition whose SbfName equals tf's
        /// label exactly (case-sensitive); it is not added to SBFrames and is rebuilt on each call.
        /// </summary>
        private SBFrame GetManualSidebarFrame(IDTextFrame tf)
        {
            if (SBPageDefinition != null)
            {
                foreach (SBFrameProperties fProps in SBPageDefinition.FrameDefs.Values)
                {
                    if (fProps.SbfName == tf.Label)
                    {
                        var frame = new SBFrame(Document, this, DocumentPreferences, tf, fProps, SBPageDefinition.CategoryDefs, this, AdjustmentProps, Project, false, Job, breakingChanges);
                        return frame;
                    }
                }
            }
            return null;
        }

        private List<NoteInfo> GetNotesInCustomSidebarFrame(IDTextFrame tf, OperationOptions options)
		{
			var noteInfos = new List<NoteInfo>();
			// Reads each "HiddenNote" text metadata entry in tf and turns it into a NoteInfo.
			foreach (var tm in TextMetadataUtilities.ExtractTextMetadata(tf, "HiddenNote", breakingChanges))
			{
				string noteType;
				try
				{
					// The note type comes from the second underscore-separated piece of the
					// metadata's Data. Data with no underscore makes the [1] index throw
					// IndexOutOfRangeException.
					noteType = tm.Data.Split('_')[1].GetNoteType();
				}
				catch (Exception ex) when (ex is IndexOutOfRangeException || ex is ArgumentOutOfRangeException)
				{
					var logMessage = string.Format("Invalid NoteId found in sidebar frame: {0}.", tm.Contents);
					var logMessageInOtherLanguage = string.Format(Localizer.Str("Invalid NoteId found in sidebar frame: {0}."), tm.Contents);
					LogError(logMessage, logMessageInOtherLanguage, Localizer.Str("Publishing Assistant"), options);
					continue;
				}
				// NoteID is the trimmed Data, and NoteText keeps the metadata object itself, which
				// SelectEntireNote later compares by its Data.
				var noteInfo = new NoteInfo()
				{
					NoteID = tm.Data.Trim(),
					NoteType = noteType,
					NoteText = tm
				};
				noteInfos.Add(noteInfo);
			}

			return noteInfos;
		}

		private bool AreAnyNoteFramesThreaded()
        {
            // True when at least one frame, note or body, reports IsNoteFrameThreaded.
            return SBFrames.Any(x => x.IsNoteFrameThreaded());
        }

        /// <summary>
        /// Pre: SBFrames need their notes placed already, in proper height and width and location and overflow status,
        ///   and the body frame has been sized and moved to its glue position.
        /// Side effect: No additional notes are placed, but frames are
        ///   grown, shrunk, and/or moved.
        /// This attempts (to the extent feasible) to keep the body frame size and location that it had when we were called.
        /// Post: Returns <b>true</b> if successful, else false.
        /// </summary>
        private bool AdjustAllFramePositions(Dictionary<string, string> externalNotes, OperationOptions options, bool breakOnInclusiveValidateOverflows)
        {
            // Precondition: every name in FrameAdjustOrder must match both an SBFrame and a
            // FrameDef, since both lookups are used without null checks below.
            bool result = true;
            // The body pushes the other frames clear before any frame is glued, so each frame is
            // measured from where the body now sits.
            PushFramesAwayFromBody();
            bool pushedAwayFromBody = false;
            foreach (string frameName in SBPageDefinition.FrameAdjustOrder)
            {
                var frame = SBFrames.FirstOrDefault(f => f.SbfName == frameName);
                // When the body's turn comes, the frames glued to the existing body have their
                // notes re-adjusted before the body is moved and sized.
                if (frameName == "body")
                {
                    AdjustAnyFramesGluedToExistingBody(externalNotes, options);
                }
                // The first frame in the order that glues to the page bottom also pushes its
                // neighbours away, once per call, so the frames after it glue relative to it.
                if (!pushedAwayFromBody && FrameDef(frameName).GluePosition == GluePositionTypes.GpGlueToPageBottom)
                {
                    PushFramesAwayFromFrame(frame);
                    pushedAwayFromBody = true;
                }
                // Moving before sizing means AdjustSize works from the glued position.
                frame.MoveToGluePoint();
                frame.AdjustSize();
                // An overflow marks the whole pass as failed. The first pass (break flag false)
                // still adjusts the remaining frames, while the second pass stops at the first
                // overflow.
                if (!frame.InclusiveValidateOverflows(true))
                {
                    result = false;
                    if (breakOnInclusiveValidateOverflows) break;
                }
                // A cancellation point between frames, so a user cancel can end the long
                // adjustment.
                CancelUtilities.CheckCancel();
            }
            return result;
        }

        /// <summary>
        /// Side effect: Frames are grown, shrunk, and/or moved.
        /// Body frame may remain grown.
        /// Post: Returns <b>true</b> if successful, else false.
        /// </summary>
        private bool PlaceNotesAndAdjustAllFrames(Dictionary<string, string> externalNotes, OperationOptions options)
        {
            // Places the notes into every non-body frame, then positions all frames. If the
            // lenient pass fails, a strict pass is run as described in the comment below. The body
            // frame is left selected.
            bool result;
            bool noteFramesAreThreaded = AreAnyNoteFramesThreaded();
            InlineNotes = GatherNotesInBodyFrame(noteFramesAreThreaded);
            foreach (SBFrame sbFrame in SBFrames)
            {
                if (sbFrame.SbfName != "body")
                {
					// For an EF notes frame, placement is forced whenever the frame holds any fig
					// fields; this value is passed as the force-place argument.
					var forceValidateAsset = false;
					if (sbFrame.ContainsEFNotes)
                    {
						var notesFrame = new EFNotesFrame(sbFrame, this);
						forceValidateAsset = notesFrame.FindFigFields().Any();
					}
					sbFrame.CreateNotesFileAndPlaceNotes(InlineNotes, externalNotes, false, forceValidateAsset, options);
                }
            }

            CancelUtilities.CheckCancel();

            result = AdjustAllFramePositions(externalNotes, options, false);
            if (!result)
            {
                // A result of false tells the caller the best we could do was to
                // fit content where we moved the frames to glue before adjusting
                // the "others," rather than using space occupied by frames that
                // would glue to normal point from other frames.
                // Now we let it push the normally gluing frames to wherever they
                // will fit after the other frames glue to their better position.
                result = AdjustAllFramePositions(externalNotes, options, true);
            }
            SBBodyFrame.IDTextFrame.Select();
            return result;
        }

        /// <summary>
        /// Pre: SBBodyFrame exists at least in the single master page
        ///     that (at least as applied in this case) all document
        ///     pages use. Body frame height and location can change manually,
        ///     resulting in failure of MyGetGeometricBounds to refresh properly,
        ///     so the body frame is refreshed based on the current page
        ///     rather than the master.
        /// </summary>
        private void PushFramesAwayFromBody()
        {
            PushFramesAwayFromFrame(SBBodyFrame);
        }

        /// <summary>
        /// Frames that glue to the frame below or grow upward push away the frames above them.
        /// Frames that glue to the page bottom or grow downward push away the frames below. The
        /// upward test is checked first, and any other combination moves nothing.
        /// </summary>
        private static void PushFramesAwayFromFrame(SBFrame sbFrame)
        {
            if (sbFrame.GlueToPosition == GluePositionTypes.GpGlueToFrameBelow || sbFrame.GrowDirection == GrowDirectionTypes.GdUp)
            {
                sbFrame.PushAwayAboveFrames();
                return;
            }
            if (sbFrame.GlueToPosition == GluePositionTypes.GpGlueToPageBottom || sbFrame.GrowDirection == GrowDirectionTypes.GdDown)
            {
                sbFrame.PushAwayBelowFrames();
            }
        }

        /// <summary>
        /// Restores some of the defaults of the active page.
        /// </summary>
        public void ResetPageToDefaults(OperationOptions options)
        {
            // Only under the OverlappingCustomFrames breaking change is the first master spread
            // reapplied and every frame reinitialized and refilled with notes. In all cases each
            // frame is then reset to its defaults.
            if (breakingChanges[BreakingChangesEnum.OverlappingCustomFrames])
            {
                page.AppliedMaster = Document.MasterSpreads.IDFirst();
                InitializeAllFrames();
                PlaceNotesInAllFramesAndValidate(SBDocument.GetExternalNotes(), false, false, options);
            }
            foreach (SBFrame sbFrame in SBFrames)
            {
                sbFrame.ResetFrameToDefaults();
            }
        }

        /// <summary>
        /// This is a waste of time if this is the last page, because BalanceCols() will look ahead until everything is balanced.
        /// </summary>
        private bool FramesAreBalanced()
        {
            // With automatic column balancing off, every page counts as balanced.
            if (!PAGlobal.AppSettings.AutoColumnBalance) return true;
            return SBFrames.All(sbf => sbf.ColsAreBalanced());
        }

        private bool BalanceFrames(OperationOptions options)
        {
            if (!PAGlobal.AppSettings.AutoColumnBalance) return true;
            // Keeps balancing after a failure so that each frame is tried, and reports false if
            // any frame failed.
            var successful = true;
            foreach (var frame in SBFrames)
            {
                CancelUtilities.CheckCancel();
                if (!frame.BalanceCols(options)) successful = false;
            }
            return successful;
        }

        /// <summary>
        /// For example, if definitions A and B both have GlueToFrame "body" and glue to an existing
        /// frame's top or bottom, the result is ["body"] = [A, B] in FrameDefs.Values order.
        /// Removing and re-adding a key puts the same list object back, with the new definition
        /// appended.
        /// </summary>
        protected void SetupGluedToExistingMapping()
        {
            gluedToExistingMappings = new Dictionary<string, List<SBFrameProperties>>();
            foreach (var fProps in SBPageDefinition.FrameDefs.Values)
            {
                if (fProps.GluePosition != GluePositionTypes.GpGlueToExistingFrameTop &&
                    fProps.GluePosition != GluePositionTypes.GpGlueToExistingFrameBottom) continue;
                List<SBFrameProperties> fPropsList;
                if (gluedToExistingMappings.Keys.Contains(fProps.GlueToFrame))
                {
                    fPropsList = gluedToExistingMappings[fProps.GlueToFrame];
                    gluedToExistingMappings.Remove(fProps.GlueToFrame);
                }
                else
                {
                    fPropsList = new List<SBFrameProperties>();
                }

                fPropsList.Add(fProps);
                gluedToExistingMappings.Add(fProps.GlueToFrame, fPropsList);
            }
        }

        /// <summary>
        /// Shrinks every note frame to its last baseline, leaving the body alone; EF notes frames
        /// are wrapped first so the EFNotesFrame version of the shrink is used.
        /// </summary>
        private void SetAllNoteFramesToSmallestSize()
        {
            foreach (SBFrame sbFrame in SBFrames)
            {
                if (string.Compare(sbFrame.SbfName, "body", StringComparison.InvariantCultureIgnoreCase) != 0)
                {
                    if (sbFrame.ContainsEFNotes)
                    {
                        new EFNotesFrame(sbFrame, this).ReduceFrameHeightToLastBaseline();
                    }
                    else
                    {
                        sbFrame.ReduceFrameHeightToLastBaseline();
                    }
                }
                CancelUtilities.CheckCancel();
            }
        }

        /// <summary>
        /// Used only to change the size of one or more existing frames on a
        /// page, so does not adjust margins (like AddFrame() does) or add or
        /// remove text frames.
        /// Post: Returns <b>true</b> if successful, else false.
        /// </summary>
        /// <param name="nestedCall">true means we're inside a recursion gone deep.</param>
        /// <param name="bodyFrameBalanceColsSuccess">Make sure to pass in an initialized variable.</param>
        public bool AdjustPage(Dictionary<string, string> externalNotes, ref bool bodyFrameBalanceColsSuccess, OperationOptions options, bool nestedCall = false)
        {
            // Under the OverlappingCustomFrames breaking change, the body may be shrunk only when
            // no definition glues to the existing body frame; without that change it may always
            // shrink.
            bool FreeBody()
            {
                if (breakingChanges[BreakingChangesEnum.OverlappingCustomFrames])
                    return !SBPageDefinition.FrameDefs.Any(p =>
                        (p.Value.GluePosition == GluePositionTypes.GpGlueToExistingFrameBottom ||
                         p.Value.GluePosition == GluePositionTypes.GpGlueToExistingFrameTop) && p.Value.GlueToFrame == "body");
                return true;
            }
            // Set to the body bounds taken just before a failed placement in the growth loop
            // below; a non-null value triggers the one-leading shrink loop after it.
            object initial = null;
            // By the end of the method this records whether the page layout succeeded, not just
            // whether the body was shrunk.
            bool bodyReduced = false;
            // On a right-hand page with threaded note frames, the previous page is built as a
            // helper page and validated silently; if it has errors, adjusting stops and this page
            // returns false.
            if (page.Side == idPageSideOptions.idRightHand
                && PageContainsThreadedFrames()
                && !Create(SBDocument, Document.Pages.IDPrevious(page), true, false, new OperationOptions()).ValidateAllFrames(options.SetLogErrors(false)))
            {
                var logMessage =
                    "The previous page contains validation errors and it has note frames threaded with the current page. Please resolve the previous page issues before adjusting this page.";
                var logMessageInOtherLanguage = Localizer.Str("The previous page contains validation errors and it has note frames threaded with the current page. Please resolve the previous page issues before adjusting this page.");
                LogError(logMessage, logMessageInOtherLanguage, Localizer.Str("Publishing Assistant"), options);
                return false;
            }
            // Starts as success when automatic balancing is off or the body frame is not balanced;
            // otherwise it is updated by each BalanceCols call below.
            bodyFrameBalanceColsSuccess = !PAGlobal.AppSettings.AutoColumnBalance || !SBBodyFrame.ThisFrameGetsBalanced;
            // First attempt: note frames shrink to their content, the body pushes them clear, and
            // the notes are placed and the frames positioned.
            SetAllNoteFramesToSmallestSize();
            PushFramesAwayFromBody();
            bool finished = PlaceNotesAndAdjustAllFrames(externalNotes, options);
            // If that fitted and SBBodyFrame.ContainsReferences() is false, the body is stretched
            // to the nearest grow-to frame, balanced and refilled. A gap of at most one body
            // leading left afterwards counts as a finished layout.
            if (finished && !SBBodyFrame.ContainsReferences())
            {
                PushFramesAwayFromBody();
                SBBodyFrame.ExpandToClosestGrowToFrame();
                bodyFrameBalanceColsSuccess = SBBodyFrame.BalanceCols(options);  // InDesign will not allow over-splitting. If it puts too much within the body, the body grows.
                CancelUtilities.CheckCancel();
                finished = PlaceNotesAndAdjustAllFrames(externalNotes, options);
                if (finished && SBBodyFrame.DistanceToClosestGrowToFrameOld() <= DocumentPreferences.BodyLeading)
                {
                    bodyReduced = true;
                }
            }
            CancelUtilities.CheckCancel();
            // Otherwise the body is shrunk to its last baseline (when free to shrink), balanced,
            // shrunk again, moved back to its glue point if it grows upward, and the notes are
            // placed once more.
            if (!bodyReduced)
            {
                PushFramesAwayFromBody();
                if (FreeBody())
                {
                    SBBodyFrame.ReduceFrameHeightToLastBaseline();
                    bodyFrameBalanceColsSuccess = SBBodyFrame.BalanceCols(options);  // InDesign will not allow over-splitting. If it puts too much within the body, the body grows.
                    SBBodyFrame.ReduceFrameHeightToLastBaseline();
                }
                CancelUtilities.CheckCancel();
                if (SBBodyFrame.GrowDirection == GrowDirectionTypes.GdUp)
                {
                    SBBodyFrame.MoveToGluePoint();
                }
                finished = PlaceNotesAndAdjustAllFrames(externalNotes, options);
                CancelUtilities.CheckCancel();
                // While placement fails, the body is halved and trimmed to its last baseline,
                // until it has fewer lines than its column count plus one. For example, a
                // two-column body with two lines is no longer cut.
                while (!finished && !BodyCannotBeCut())
                {
                    CancelUtilities.CheckCancel();
                    SBBodyFrame.ReduceFrameByHalf();
                    SBBodyFrame.ReduceFrameHeightToLastBaseline();
                    SBBodyFrame.ResetLastColumnSetToInitialValues();
                    if (SBBodyFrame.GrowDirection == GrowDirectionTypes.GdUp)
                    {
                        SBBodyFrame.MoveToGluePoint();
                    }
                    CancelUtilities.CheckCancel();
                    PushFramesAwayFromBody();
                    if (PlaceNotesAndAdjustAllFrames(externalNotes, options))
                    {
                        finished = true;
                    }
                    CancelUtilities.CheckCancel();
                }
            }
            // A page that fitted only because the body is empty and can't be cut is given three
            // extra body leadings. It then has up to three tries, losing one leading after each
            // failed try: with 12 pt leading that is about +36, +24 and +12 pt, less whatever the
            // conditional baseline trim removes. If every try fails, the method returns false
            // without logging.
            if (finished && BodyCannotBeCut() && PageIsEmpty())
            {
                SBBodyFrame.ChangeFrameHeightByAmount(DocumentPreferences.BodyLeading * 3.0);
                SBBodyFrame.ResetLastColumnSetToInitialValues();
                for (int attempt = 1; attempt <= 3; attempt++)
                {
                    CancelUtilities.CheckCancel();
                    PushFramesAwayFromBody();
                    SBBodyFrame.ReduceFrameHeightToLastBaselineIfLessThanOneLineBlankSpaceRemains(DocumentPreferences.BodyLeading);
                    if (PlaceNotesAndAdjustAllFrames(externalNotes, options))
                    {
                        bodyReduced = true;
                        break;
                    }
                    CancelUtilities.CheckCancel();
                    if (attempt < 3)
                    {
                        SBBodyFrame.ChangeFrameHeightByAmount(-DocumentPreferences.BodyLeading);
                        SBBodyFrame.ResetLastColumnSetToInitialValues();
                    }
                }
                if (!bodyReduced)
                {
                    return false;
                }
            }
            CancelUtilities.CheckCancel();
            // Growth phase: while the layout still fits and the body can grow, the body expands
            // toward the nearest grow-to frame. It takes the whole gap when that gap is under
            // three leadings and half the gap otherwise, and the loop stops when a half-step
            // expansion cannot be made.
            if (!bodyReduced && finished)
            {
                PushFramesAwayFromBody();
                while (finished && !CannotIncreaseBody())
                {
                    CancelUtilities.CheckCancel();
                    var boundsBeforeBodyChange = SBBodyFrame.IDTextFrame.IDGeometricBounds();
                    if (SBBodyFrame.DistanceToClosestGrowToFrameOld() < DocumentPreferences.BodyLeading * 3.0)
                    {
                        SBBodyFrame.ExpandToClosestGrowToFrame();
                    }
                    else if (!SBBodyFrame.ExpandTowardClosestGrowToFrameBy50Percent())
                    {
                        break;
                    }
                    var boundsAfterBodyChange = SBBodyFrame.IDTextFrame.IDGeometricBounds();
                    // A fully expanded body, or a last-page body with no overflow, is trimmed back
                    // to its last baseline.
                    if (SBBodyFrame.ExpandedToMax || (Document.Pages.IDLast().Id == page.Id && !SBBodyFrame.Overflows))
                    {
                        SBBodyFrame.ReduceFrameHeightToLastBaseline();
                    }
                    SBBodyFrame.ResetLastColumnSetToInitialValues();
                    CancelUtilities.CheckCancel();
                    // On the last page with no overflow the body must not be threaded onward, or
                    // an InvalidPADataException ends the operation; a successful balance followed
                    // by a silent validation ends the loop with success.
                    if (Document.Pages.IDLast().Id == page.Id && !SBBodyFrame.Overflows)
                    {
                        if (SBBodyFrame.IDTextFrame.NextTextFrame != null)
                        {
                            var logMessage = "The last page cannot be balanced because the body frame is threaded to another frame.";
                            var logMessageInOtherLanguage = Localizer.Str("The last page cannot be balanced because the body frame is threaded to another frame.");
                            throw new InvalidPADataException(logMessage, logMessageInOtherLanguage);
                        }
                        if (LastPageBalanceColumns(options) && ValidateAllFrames(options.SetLogErrors(false)))
                        {
                            bodyReduced = true;
                            break;
                        }
                    }
                    // After the body changes size, the frames glued to the existing body are
                    // adjusted again before the body is balanced and trimmed.
                    AdjustAnyFramesGluedToExistingBody(externalNotes, options);
                    bodyFrameBalanceColsSuccess = SBBodyFrame.BalanceCols(options);  // InDesign will not allow over-splitting. If it puts too much within the body, the body grows.
                    SBBodyFrame.ReduceFrameHeightToLastBaseline();
                    CancelUtilities.CheckCancel();
                    // For an upward-growing body whose top has not moved (within PrettyDarnClose),
                    // one more full expansion is tried; if the top still matches its earlier
                    // value, there is no progress and the loop stops.
                    if (SBBodyFrame.GrowDirection == GrowDirectionTypes.GdUp)
                    {
                        SBBodyFrame.MoveToGluePoint();
                        if (MathUtilities.PrettyDarnClose(boundsBeforeBodyChange[0], SBBodyFrame.IDTextFrame.IDGeometricBound(0)))
                        {
                            SBBodyFrame.ExpandToClosestGrowToFrame();
                            SBBodyFrame.ResetLastColumnSetToInitialValues();
                            CancelUtilities.CheckCancel();
                            SBBodyFrame.ReduceFrameHeightToLastBaselineIfLessThanOneLineBlankSpaceRemains(DocumentPreferences.BodyLeading);
                            SBBodyFrame.MoveToGluePoint();
                            CancelUtilities.CheckCancel();
                            if (MathUtilities.PrettyDarnClose(boundsBeforeBodyChange[0], SBBodyFrame.IDTextFrame.IDGeometricBound(0)))
                                break;
                        }
                    }
                    else if (MathUtilities.PrettyDarnClose(boundsBeforeBodyChange[2], SBBodyFrame.IDTextFrame.IDGeometricBound(2))
                    && MathUtilities.PrettyDarnClose(GbHeight(boundsAfterBodyChange), GbHeight(SBBodyFrame.IDTextFrame.IDGeometricBounds())))
                    {
                        SBBodyFrame.ExpandToClosestGrowToFrame();
                        SBBodyFrame.ResetLastColumnSetToInitialValues();
                        bodyFrameBalanceColsSuccess = SBBodyFrame.BalanceCols(options);  // InDesign will not allow over-splitting. If it puts too much within the body, the body grows.
                        CancelUtilities.CheckCancel();
                        SBBodyFrame.ReduceFrameHeightToLastBaselineIfLessThanOneLineBlankSpaceRemains(DocumentPreferences.BodyLeading);
                        if (MathUtilities.PrettyDarnClose(boundsBeforeBodyChange[2], SBBodyFrame.IDTextFrame.IDGeometricBound(2)))
                        {
                            break;
                        }
                    }
                    // The bounds are captured before placement so that a failure can record where
                    // the body was.
                    var initial2 = SBBodyFrame.IDTextFrame.GeometricBounds;
                    CancelUtilities.CheckCancel();
                    // A failed placement clears finished, which ends the growth loop and sets
                    // initial for the shrink loop below.
                    if (PlaceNotesAndAdjustAllFrames(externalNotes, options))
                    {
                        PushFramesAwayFromBody();
                    }
                    else
                    {
                        initial = initial2;
                        finished = false;
                    }
                    CancelUtilities.CheckCancel();
                    var initial3 = SBBodyFrame.IDTextFrame.GeometricBounds;
                    // If placement left the body shorter than it was right after expanding by more
                    // than a quarter leading, it is grown back by the difference. With 12 pt
                    // leading, heights of 300 then 290 differ by 10, which exceeds 3, so the body
                    // expands by 10. If it then cannot grow further, the bounds from before this
                    // step are restored and the loop ends.
                    if (finished && GbHeight(boundsAfterBodyChange) >
                                    GbHeight(SBBodyFrame.IDTextFrame.IDGeometricBounds()) + DocumentPreferences.BodyLeading / 4.0)
                    {
                        SBBodyFrame.ExpandTowardClosestGrowToFrameByAmount(GbHeight(boundsAfterBodyChange) -
                            GbHeight(SBBodyFrame.IDTextFrame.IDGeometricBounds()));
                        SBBodyFrame.ResetLastColumnSetToInitialValues();
                        SBBodyFrame.ReduceFrameHeightToLastBaselineIfLessThanOneLineBlankSpaceRemains(DocumentPreferences.BodyLeading);
                        if (CannotIncreaseBody())
                        {
                            SBBodyFrame.IDTextFrame.GeometricBounds = initial3;
                            break;
                        }
                    }
                    CancelUtilities.CheckCancel();
                }
            }
            CancelUtilities.CheckCancel();
            // Recovery after a failed growth step: the body loses one leading per pass, is trimmed
            // and balanced, and the notes are placed again, until the layout fits or the body can
            // no longer be cut.
            if (!bodyReduced && !finished && initial != null)
            {
                while (!bodyReduced && !BodyCannotBeCut())
                {
                    CancelUtilities.CheckCancel();
                    SBBodyFrame.ChangeFrameHeightByAmount(-DocumentPreferences.BodyLeading);
                    SBBodyFrame.ResetLastColumnSetToInitialValues();
                    SBBodyFrame.ReduceFrameHeightToLastBaseline();
                    AdjustAnyFramesGluedToExistingBody(externalNotes, options);
                    bodyFrameBalanceColsSuccess = SBBodyFrame.BalanceCols(options);
                    CancelUtilities.CheckCancel();
                    SBBodyFrame.ReduceFrameHeightToLastBaseline();
                    if (SBBodyFrame.GrowDirection == GrowDirectionTypes.GdUp)
                    {
                        SBBodyFrame.MoveToGluePoint();
                    }
                    PushFramesAwayFromBody();
                    CancelUtilities.CheckCancel();
                    bodyReduced = PlaceNotesAndAdjustAllFrames(externalNotes, options);
                    CancelUtilities.CheckCancel();
                }
            }
            // A finished layout counts as success even if the body was never reduced; the single &
            // acts the same as && for these two bools.
            if (!bodyReduced & finished)
            {
                bodyReduced = true;
            }
            CancelUtilities.CheckCancel();
            // The body is trimmed (when free) and balanced, then it and every frame move back to
            // their glue points; if a silent validation then fails, one more place-and-adjust pass
            // decides the result, and the header is updated.
            if (bodyReduced) // Need them to be what they've been adjusted to be, and sometimes they remain pushed away:
            {
                if (FreeBody())
                    SBBodyFrame.ReduceFrameHeightToLastBaseline();

                bodyFrameBalanceColsSuccess = SBBodyFrame.BalanceCols(options);
                CancelUtilities.CheckCancel();
                if (FreeBody())
                    SBBodyFrame.ReduceFrameHeightToLastBaseline();
                SBBodyFrame.MoveToGluePoint();
                foreach (var frame in SBFrames)
                {
                    frame.MoveToGluePoint();
                    CancelUtilities.CheckCancel();
                }
                if (!ValidateAllFrames(options.SetLogErrors(false)))
                {
                    bodyReduced = PlaceNotesAndAdjustAllFrames(externalNotes, options);
                }
                UpdateSBHeader(options);
            }
            CancelUtilities.CheckCancel();
            // Unbalanced frames are balanced. If validation fails after that, AdjustPage is called
            // again with nestedCall true, which stops that inner call from logging the two
            // failures below; success there is followed by another balance and a logged
            // validation.
            if (bodyReduced)
            {
                if (FramesAreBalanced())
                {
                    bodyReduced = ValidateAllFrames(options);
                }
                else if (BalanceFrames(options))
                {
                    if (!ValidateAllFrames(options.SetLogErrors(false)))
                    {
                        CancelUtilities.CheckCancel();
                        bodyReduced = AdjustPage(externalNotes, ref bodyFrameBalanceColsSuccess, options,true);
                        if (bodyReduced)
                        {
                            CancelUtilities.CheckCancel();
                            BalanceFrames(options);
                            bodyReduced = ValidateAllFrames(options);
                        }
                        else
                        {
                            ValidateAllFrames(options);
                        }
                    }
                }
                else
                {
                    ValidateAllFrames(options);
                }
            }

            CancelUtilities.CheckCancel();
            // These two failures are logged and returned as false only at the top level and when
            // options.LogErrors is set; nested calls fall through.
            if (!bodyFrameBalanceColsSuccess && options.LogErrors && !nestedCall)
            {
                var logMessage = string.Format("Failed to balance columns in body frame on page {0}.", page.Name);
                var logMessageInOtherLanguage = string.Format(Localizer.Str("Failed to balance columns in body frame on page {0}."), page.Name);
                options.LogError(Document.Name, page, logMessage, logMessageInOtherLanguage);
                return false;
            }
            if (!bodyReduced && options.LogErrors && !nestedCall)
            {
                var logMessage = string.Format("Adjust failed on page {0}.", page.Name);
                var logMessageInOtherLanguage = string.Format(Localizer.Str("Adjust failed on page {0}."), page.Name);
                options.LogError(Document.Name, page, logMessage, logMessageInOtherLanguage);
                return false;
            }
            // An empty body that overflows means all its text moved to the next page. The error is
            // logged, every frame is reinitialized, and the body frame is written to the debug
            // log.
            if (PageIsEmpty() && SBBodyFrame.Overflows)
            {
                var logMessage = string.Format("There appears to be a problem on page \"{0}\" causing all text to be pushed to the next page. Check the paragraph style's 'Keep Options' to see if too many consecutive paragraphs have 'Keep with Next' set or perhaps the 'Start Paragraph' is set to 'On Next Page'.", page.Name)
                                 + " Or there may to be too much note material on this page to fit. If so you will need to resolve this problem manually. Perhaps splitting one or more note frames across the spread may help.";
                var logMessageInOtherLanguage = string.Format(Localizer.Str("There appears to be a problem on page \"{0}\" causing all text to be pushed to the next page. Check the paragraph style's 'Keep Options' to see if too many consecutive paragraphs have 'Keep with Next' set or perhaps the 'Start Paragraph' is set to 'On Next Page'."), page.Name)
                                                + "\r\n\r\n"
                                                + Localizer.Str("Or there may to be too much note material on this page to fit. If so you will need to resolve this problem manually. Perhaps splitting one or more note frames across the spread may help.");
                LogError(logMessage, logMessageInOtherLanguage, Localizer.Str("Publishing Assistant"), options);
                ResetAllFrameLocations();
                PADebug.LogObject(SBBodyFrame.IDTextFrame);
                return false;
            }
            // The single & evaluates the library prompt even when bodyReduced is false, and
            // placing any library item on the page makes the result false.
            return bodyReduced
                & !(options.UseLibraryContent &&  PromptUserToPlaceAvailableLibraryItemsOnPage(options));
        }

		public (IllustrationContext illustrationContext, object placedObject, Asset asset) PlaceLibraryItemOnPage(Asset asset, OperationOptions options)
        {
			// Hands the asset and this page to LibraryUtilities, returning the placement context,
			// the placed object and the asset.
			return LibraryUtilities.PlaceLibraryItemOnPage(asset, this, options);
		}

        public (IllustrationContext illustrationContext, Asset asset) PromptUserToPlaceLibraryItemOnPage(Asset asset, OperationOptions options)
        {
            // The asset is selected before any dialog is shown. A COMException with HResult 30614
            // is logged and traced once, and any other HResult is rethrown.
            try
            {
                asset.Select(idSelectionOptions.idReplaceWith);
            }
            catch (System.Runtime.InteropServices.COMException ex)
            {
                ex.LogException();
                if (ex.HResult != 30614) throw;
                ErrorUtils.IgnoreErrors("We don't want an exception inside an exception.", () =>
                {
                    PADebug.LogObject(asset);
                });
                ErrorUtils.FirstTimeTraceFail("Select() failed.");
            }
            // Assets marked InsertWithoutAsking, as UnthreadNoteFrames does for the assets in
            // frames it unthreads, are placed without a dialog.
            if (asset.InNoteFrameThreadingStatusGet() == PAssetInNoteFrameThreadingType.InsertWithoutAsking)
            {
                return PlaceLibraryItemOnPage(asset, options).Apply(t => (t.Item1, asset));
            }
            var dr = UI.TestableLibraryItemsForm(asset);
            // Cancel raises the global cancel flag and checks it at once; the return covers the
            // case where CheckCancel returns normally.
            if (dr == DialogResult.Cancel)
            {
                CancelUtilities.ProgressCancel = true;
                CancelUtilities.CheckCancel();
                return (IllustrationContext.None, asset);
            }
            if (dr == DialogResult.Yes)
            {
                return PlaceLibraryItemOnPage(asset, options).Apply(t => (t.Item1, asset));
            }
            // For answers other than Yes or Cancel, the asset's status decides the outcome.
            // NotUsing moves the asset between the document's libraries through
            // MoveAssetByPlacing. During an adjust, every listed status marks the asset
            // DoNotInsert for the current cycle. Each of these branches returns
            // IllustrationContext.None, which PromptUserToPlaceAvailableLibraryItemsOnPage counts
            // as not placed.
            switch (asset.StatusGet())
            {
                case PAssetStatusType.NotUsing:
                    Trace.TraceInformation("~~~ Not Using Item.");
                    var (usedLibrary, availableLibrary) = SBDocument.Libraries();
                    asset = LibraryUtilities.MoveAssetByPlacing(asset, usedLibrary, availableLibrary);
                    if (options.InAdjust) asset.AdjustCycleStatusSet(PAssetAdjustCycleStatusType.DoNotInsert);
                    SBDocument.UpdateAssetDescription(asset);
                    return (IllustrationContext.None, asset);
                case PAssetStatusType.NoWarning:
                    Trace.TraceInformation("~~~ Don't Warn Again.");
                    if (options.InAdjust) asset.AdjustCycleStatusSet(PAssetAdjustCycleStatusType.DoNotInsert);
                    SBDocument.UpdateAssetDescription(asset);
                    return (IllustrationContext.None, asset);
                case PAssetStatusType.NoStatus:
                    if (options.InAdjust) asset.AdjustCycleStatusSet(PAssetAdjustCycleStatusType.DoNotInsert);
                    Trace.TraceInformation("~~~ OK.");
                    return (IllustrationContext.None, asset);
            }
            return (IllustrationContext.None, asset);
        }

        /// <summary>
        /// Collects assets from the available-items library keyed by their verse reference's
        /// BBBCCCVVVS string; the SortedDictionary orders them by that key string.
        /// </summary>
        private SortedDictionary<string, Asset> FindPlaceableAssets(HiddenChapter lastHiddenChapter, OperationOptions options)
        {
            var placeableAssets = new SortedDictionary<string, Asset>();
            var library = SBDocument.AvailableItemsLibrary();
            // With no available-items library the list is empty, so the result is empty.
            var assetList = library?.Assets.IDToList() ?? (new List<Asset>());
            foreach (var ildAsset in assetList)
            {
                var key = ildAsset.KeyGet();
                // Skips an asset whose fig field lies in an EF notes story but outside each EF
                // notes frame on this page, and skips an asset marked not to be shown again.
                if (HiddenIllustrationOversetInEFNotesFrame(key)) continue;
                if (ildAsset.StatusGet() == PAssetStatusType.NoWarning) continue; // Means 'Do no show again'.
                VerseRef vr;
                try
                {
                    // An asset whose reference can't be converted is logged; it is skipped when
                    // ContinueAfterErrors is set and otherwise aborts the search with an
                    // exception.
                    vr = ildAsset.ReferenceGet().HiddenChapterToVerseRef(Project.Settings.Versification);
                }
                catch (InvalidPADataException) // This asset does not have a valid reference
                {
                    var assetName = ildAsset.Name;
                    var assetDescription = ildAsset.Description;
                    LogAssetHasInvalidReferenceException(assetName, assetDescription, options);
                    if (options.ContinueAfterErrors) continue;
                    throw AssetHasInvalidReferenceException(assetName, assetDescription);
                }
                // Assets whose reference string sorts after the last verse of the page's last
                // hidden chapter are not offered on this page.
                if (string.Compare(vr.BBBCCCVVVS, lastHiddenChapter.LastVerseRef(Project.Settings.Versification).BBBCCCVVVS, StringComparison.InvariantCulture) > 0) continue;
                var newKey = vr.BBBCCCVVVS;
                while (placeableAssets.ContainsKey(newKey)) newKey += 1;
                placeableAssets.Add(newKey, ildAsset);
            }
            return placeableAssets;
        }

        private bool HiddenIllustrationOversetInEFNotesFrame(string fullLinkID)
        {
            // Returns true only when no EF notes frame on the page shows the fig field but some
            // frame's parent story contains it.
            if (EFNotesFrames.Count(frame => frame.FindFigField(fullLinkID) != null) > 0) return false;
            if (EFNotesFrames.Count(frame => frame.FindFigFieldInParentStory(fullLinkID) != null) > 0) return true;
            return false;
        }

        /// <summary>
        /// Method does not throw exceptions.
        /// </summary>
        private (bool, SortedDictionary<string, Asset>) PlaceableAssetsOnPage(OperationOptions options)
        {
            // Collects the hidden chapters in the body frame; the last of them sets the upper
            // reference limit for assets.
            var theHiddenChapters = new List<string>();
            SBDocument.Gatherer.GatherHiddenChaptersInFrame(theHiddenChapters, BodyFrame, true, DocumentPreferences);
            // Callers get (false, null) when there is no hidden chapter or no placeable asset, so
            // they must check the flag before using the dictionary.
            if (theHiddenChapters.Count == 0) return (false, null);
            var lastHiddenChapter = new HiddenChapter(theHiddenChapters.Last(), BodyFrame.ParentPage.SloppyPageIndex(), BodyFrame.ParentPage.Name, DocumentPreferences);
            var placeableAssets = FindPlaceableAssets(lastHiddenChapter, options);
            if (placeableAssets.Count == 0) return (false, null);
            return (true, placeableAssets);
        }

        /// <summary>
        /// Returns whether a library item was placed.
        /// </summary>
        /// <param name="assetTypes">Leave this parameter out (or send in an empty array for it) to indicate all types allowed.</param>
        public bool PromptUserToPlaceAvailableLibraryItemsOnPage(OperationOptions options, params IDExtensionsForSBAssets.AssetTypes[] assetTypes)
        {
            // With neither library present there is nothing to offer.
            if (SBDocument.AvailableItemsLibrary() == null && SBDocument.UsedItemsLibrary() == null) return false;
            var (placeableAssetsOnPage, placeableAssets) = PlaceableAssetsOnPage(options);
            if (!placeableAssetsOnPage) return false;

            // Assets are filtered by type (an empty assetTypes array allows all types) and offered
            // in key order. ToArray makes every asset be offered before Any runs, so prompting
            // does not stop at the first item placed.
            return placeableAssets.Select(kvp => kvp.Value)
                .Where(asset =>
                {
                    if (assetTypes.Length == 0) return true;
                    if (assetTypes.Contains(asset.TypeGet())) return true;
                    return false;
                })
				.Select(asset => PromptUserToPlaceLibraryItemOnPage(asset, options).Item1)
                .ToArray().Any(context => context == IllustrationContext.Page);
        }

        /// <summary>
        /// Needs both gluedToExistingMappings and InlineNotes to be current. First throws
        /// InvalidOperationException when a definition glued to the body has no wrapper, such as a
        /// missing frame that was ignored.
        /// </summary>
        private void AdjustAnyFramesGluedToExistingBody(Dictionary<string, string> externalNotes, OperationOptions options)
        {
            if (gluedToExistingMappings.Keys.Contains("body"))
            {
                foreach (var fDef in gluedToExistingMappings["body"])
                {
                    SBFrames.First(s => s.SbfName == fDef.SbfName)
                        .AdjustFrame(InlineNotes, externalNotes, options);
                }
            }
        }

        /// <summary>
        /// Reinitializes every frame; AdjustPage calls this after reporting an empty, overflowing
        /// body.
        /// </summary>
        private void ResetAllFrameLocations()
        {
            foreach (SBFrame sBFrame in SBFrames)
            {
                sBFrame.InitializeFrame();
            }
        }

        private bool PageContainsThreadedFrames()
        {
            // Checks the frames' Name, not their Label, skips "body" and unnamed frames, and
            // returns true if any remaining frame has a previous or next frame.
            foreach (var tf in page.TextFrames.IDToList())
            {
                if (tf.Name.Equals("body", StringComparison.Ordinal) || tf.Name == "") continue;
                if (tf.NextTextFrame != null || tf.PreviousTextFrame != null) return true;
            }
            return false;
        }

        /// <summary>
        /// Halves the body until it overflows, then grows it one body leading at a time until it no
        /// longer overflows, before balancing. For example, 400 pt fits, 200 pt fits and 100 pt
        /// overflows, so the body then grows in 12 pt steps to the first height that holds the
        /// text.
        /// </summary>
        private bool LastPageBalanceColumns(OperationOptions options)
        {
            while (!SBBodyFrame.Overflows)
            {
                CutSBFrameByHalf(SBBodyFrame);
            }
            while (SBBodyFrame.Overflows)
            {
                SBBodyFrame.ChangeFrameHeightByAmount(DocumentPreferences.BodyLeading);
            }
            return SBBodyFrame.BalanceCols(options);
        }

        private static double GbHeight(double[] gb)
        {
            // InDesign geometric bounds are ordered top, left, bottom, right, so the height is
            // bottom minus top.
            return gb[2] - gb[0];
        }

        public bool BodyFrameOverflows()
        {
            // Reports the body wrapper's Overflows flag.
            return SBBodyFrame.Overflows;
        }

        /// <summary>
        /// The wrapped InDesign page, exposed for GatherNotesInBodyFrame and ThreadNoteFrames on a
        /// facing page.
        /// </summary>
        public InDesign.Page Page => page;

        public bool PageIsEmpty()
        {
            // Delegates to the body frame wrapper's IsEmpty.
            return SBBodyFrame.IsEmpty();
        }

        /// <summary>
        /// True when a downward-growing body already reaches past the page's bottom margin, or when
        /// the gap to the nearest grow-to frame is small enough that DoubleEquals, given
        /// BodyLeading, treats the bottom plus the gap as equal to the bottom.
        /// </summary>
        private bool CannotIncreaseBody()
        {
            var distanceToClosestFrame = SBBodyFrame.DistanceToClosestGrowToFrameOld();
            var gb = SBBodyFrame.IDTextFrame.IDGeometricBounds();
            var bottomLimit = page.IDBound(2) - page.MarginPreferences.IDBottom();
            return SBBodyFrame.GrowDirection == GrowDirectionTypes.GdDown && gb[2] > bottomLimit
                || (gb[2] + distanceToClosestFrame).DoubleEquals(gb[2], DocumentPreferences.BodyLeading);
        }

        private bool BodyCannotBeCut()
        {
            // A frame with C columns needs at least C + 1 lines to be cut; with three columns and
            // three lines, it cannot be cut.
            return SBBodyFrame.IDTextFrame.Lines.Count < SBBodyFrame.IDTextFrame.TextFramePreferences.TextColumnCount + 1;
        }

        /// <summary>
        /// Halves the frame's height while keeping the edge it grows from. With top 100 and bottom
        /// 500 the half is 200: an upward-growing frame gets top 300, and any other frame gets
        /// bottom 300.
        /// </summary>
        private void CutSBFrameByHalf(SBFrame sbFrame)
        {
            double[] boundsArray = IDUtilities.MyGetGeometricBounds(sbFrame.IDTextFrame);
            double number = (boundsArray[2] - boundsArray[0]) / 2.0;
            if (sbFrame.GrowDirection == GrowDirectionTypes.GdUp)
            {
                boundsArray[0] += number;
            }
            else
            {
                boundsArray[2] -= number;
            }
            IDUtilities.MySetGeometricBounds(sbFrame.IDTextFrame, boundsArray);
        }

        public bool ValidateAllFrames(OperationOptions options)
        {
            // Validates without an error list, header update or header check.
            return ValidateAllFrames(null, false, false, options);
        }

        public bool ValidateAllFrames(LocalizedString errorList, bool updateHeader, bool validateHeader, OperationOptions options)
        {
            // Note frames are validated against the notes gathered from the body (and from the
            // facing body when threaded); EF notes frames also check placeable assets.
            bool noteFramesAreThreaded = AreAnyNoteFramesThreaded();
            List<NoteInfo> notesList = GatherNotesInBodyFrame(noteFramesAreThreaded);
            bool validated = true;
            foreach (var frame in SBFrames)
            {
                CancelUtilities.CheckCancel();
                if (string.Compare(frame.SbfName, "body", StringComparison.InvariantCultureIgnoreCase) != 0)
                {
                    if (!frame.ValidateFrameNotes(true, notesList, errorList, options))
                    {
                        validated = false;
                    }
                    if (frame is EFNotesFrame selectedFrame)
                    {
                        var (placeableAssetsOnPage, availableAssets) = PlaceableAssetsOnPage(options);
                        if (placeableAssetsOnPage && !selectedFrame.ValidatePlaceableAssets(availableAssets.Values, true, errorList, options))
                        {
                            validated = false;
                        }
                    }
                }
            }
            CancelUtilities.CheckCancel();

            if (SBDocument.AvailableItemsLibrary() != null)
            {
                // When an available-items library exists, "esb" notes are left out of the
                // missing-notes report below.
                notesList.RemoveAll(x => x.NoteType == "esb");
            }
            var s = "";
            var externalNotes = SBDocument.GetExternalNotes();
            var framesWithNotesToDelete = new HashSet<SBFrame>();
            // Every note on this page that has an entry in externalNotes adds its text to the
            // report. Each frame whose NoteConfiguration gives that note's sort key an ordering
            // index of zero or more is flagged with a note-frame error.
            foreach (var note in notesList.Where(x => x.NotePage.Id == page.Id))
            {
                if (externalNotes.TryGetValue(note.NoteID, out var noteText))
                {
                    s += "\r\n\t" + noteText;
                    foreach (var itemsFrame in SBFrames)
                    {
                        // Each frame's SbfName must be a key in FrameDefs, since the indexer
                        // throws otherwise.
                        if (SBFrame.GetOrderingIndex(SBFrame.NoteSortKey(note, noteText), SBPageDefinition.FrameDefs[itemsFrame.SbfName].NoteConfiguration) >= 0)
                        {
                            framesWithNotesToDelete.Add(itemsFrame);
                        }
                    }
                }
            }
            foreach (var frame in framesWithNotesToDelete)
            {
                frame.IDTextFrame.SetNoteFrameError(Document);
            }
            if (s.Length > 0)
            {
                // The count in the message is notesList.Count, the number of gathered notes after
                // the esb filter.
                string logMessage = string.Format("The body frame contains {0} note(s) that are missing from the page's note frames: {1}", notesList.Count, s);
                string logMessageInOtherLanguage = string.Format(Localizer.Str("The body frame contains {0} note(s) that are missing from the page's note frames: {1}"), notesList.Count, s);
                if (errorList != null)
                {
                    errorList.English += logMessage + "\r\n";
                    errorList.Localized += logMessageInOtherLanguage + "\r\n";
                }
                if (options.LogErrors)
                {
                    LogError(logMessage, logMessageInOtherLanguage, "", options);
                }
                validated = false;
            }


            // Column balance is checked for every frame, the body included.
            foreach (var frame in SBFrames)
            {
                CancelUtilities.CheckCancel();
                if (!frame.ValidateFrameBalance(true, errorList, options))
                {
                    validated = false;
                }
            }
            if (updateHeader)
            {
                UpdateHeaderFooter(options);
            }
            if (validateHeader && !ValidateHeaderFooter(out var errDetails, options))
            {
                if (errorList != null)
                {
                    errorList.English += string.Format("Header/Footer is incorrect on page {0}.", page.Name) + errDetails.English;
                    errorList.Localized += string.Format(Localizer.Str("Header/Footer is incorrect on page {0}."), page.Name) + errDetails.Localized;
                }
                validated = false;
            }
            // Helper pages built for a neighbour do not take the selection.
            if (!createAsPrevPage) SBBodyFrame.IDTextFrame.Select();
            return validated;
        }

        public SBFrame GetSBFrame(string label)
        {
            // Matches the label exactly and returns null when no frame has it; the Shrink, Expand
            // and Reset note-frame methods then return false.
            return SBFrames.FirstOrDefault(sbf => sbf.SbfName == label);
        }

        private void MoveFramesOffOfBody()
        {
            // Moves each non-body frame off the body frame's area.
            foreach (var fs in SBFrames)
            {
                if (string.Compare(fs.SbfName, "body", StringComparison.InvariantCultureIgnoreCase) != 0)
                {
                    fs.MoveOffFrame(SBBodyFrame.IDTextFrame);
                }
                CancelUtilities.CheckCancel();
            }
        }

        public bool ShrinkBody()
        {
            // Delegates to the body wrapper's ShrinkAllParas; the matching note-frame methods
            // below look the frame up by label.
            return SBBodyFrame.ShrinkAllParas();
        }

        public bool ShrinkNoteFrame(IDTextFrame tf)
        {
            var theFrame = GetSBFrame(tf.Label);
            return theFrame != null ? theFrame.ShrinkAllParas() : false;
        }

        public bool ExpandBody()
        {
            return SBBodyFrame.ExpandAllParas();
        }

        public bool ExpandNoteFrame(IDTextFrame tf)
        {
            var theFrame = GetSBFrame(tf.Label);
            return theFrame != null ? theFrame.ExpandAllParas() : false;
        }

        public bool ResetNoteFrame(IDTextFrame tf)
        {
            var theFrame = GetSBFrame(tf.Label);
            return theFrame != null ? theFrame.ResetAllParas() : false;
        }

        public bool ResetBody()
        {
            return SBBodyFrame.ResetAllParas();
        }

        protected override void PageHeaderFooterStrings(out string headerString, out string footerString, OperationOptions options)
        {
            // The local list holds only SBBodyFrame's frame and shadows the bodyFrames field, so
            // header and footer text come from that frame alone.
            var bodyFrames = new List<IDTextFrame>();
            bodyFrames.Add(BodyFrame);
            headerString = SBDocument.Gatherer.CalculateHeaderFooterDataForFrames(true, page, bodyFrames, null, DocumentPreferences, options);
            footerString = SBDocument.Gatherer.CalculateHeaderFooterDataForFrames(false, page, bodyFrames, null, DocumentPreferences, options);
            
            // On the first page the footer becomes a centred page number when special first-page
            // numbers are needed, or is emptied when first pages have no headers; the header is
            // emptied unless first-page headers are normal.
            if (page.Id == Document.Pages.IDFirst().Id)
            {
                if (DocumentPreferences.NeedSpecialFirstPageFooterPageNumbers)
                {
                    footerString = SBDocument.Gatherer.CalculateCenteredPageNumberForFrames(page.Name);
                }
                else if (DocumentPreferences.FirstPageHeaders == FirstPageHeadersOptions.NoHeaders)
                {
                    footerString = "";
                }
                if (DocumentPreferences.FirstPageHeaders != FirstPageHeadersOptions.NormalHeaders)
                {
                    headerString = "";
                }
            }
        }

        public void UpdateSBHeader(OperationOptions options)
        {
            UpdateHeaderFooter(options);
        }

        public override bool ValidateHeaderFooter(out LocalizedString details, OperationOptions options)
        {
            // Without both a header and a footer frame, nothing else on the page is checked.
            if (headerFrame == null || footerFrame == null)
            {
                details =
                    new LocalizedString(
                        " " +
                        string.Format("A header or footer frame is missing from page \"{0}\". The rest of the page cannot be validated.", page.Name),
                        " " +
                        string.Format(Localizer.Str("A header or footer frame is missing from page \"{0}\". The rest of the page cannot be validated."), page.Name));
                return false;
            }
            string unused1;
            string unused2;
            PageHeaderFooterStrings(out unused1, out unused2, options);
            // The && stops after a failing header check, so its details are kept; when the header
            // passes, the footer check's details replace them.
            return IDUtilities.CheckMappedHeaderFooter(page, headerFrame, Job, unused1, true, out details)
                && IDUtilities.CheckMappedHeaderFooter(page, footerFrame, Job, unused2, false, out details);
        }

        protected SBFrame[] FindSBFrameByNames(params string[] names)
        {
            // Returns the frames whose SbfName is in names, in SBFrames order.
            return SBFrames.Where(frame => names.Contains(frame.SbfName)).ToArray();
        }

        public void PopulateSBFramesExceptManualSidebars(OperationOptions options)
        {
            // Holds every text frame label on the page; it is filled before AddSBFrame is called,
            // and a count over 1 means the label is duplicated.
            List<string> frameLabels = new List<string>();
            void AddSBFrame(SBFrameProperties fProps)
            {
                bool isManualSideBar = fProps.SbfName == "sbar";
                if (SBPageDefinition.ManualSideBars && isManualSideBar) return;
                var theIDFrame = page.GetFrameByLabel(fProps.SbfName, true);
                if (theIDFrame == null)
                {
                    // A missing frame is skipped silently under AllowMissingFrames, logged and
                    // skipped under ContinueAfterErrors, and otherwise thrown.
                    var (ignoreException, frameNotFound) = FrameNotFoundException(fProps, options);
                    if (ignoreException) return;
                    throw frameNotFound;
                }
                if (frameLabels.Count(l => l == fProps.SbfName) > 1)
                {
                    // A duplicated label is skipped only under ContinueAfterErrors;
                    // AllowMissingFrames does not cover it.
                    var (ignoreException, tooMany) = TooManyFramesException(fProps, options);
                    if (ignoreException) return;
                    throw tooMany;
                }
                SBFrame frame;
                if (theIDFrame.IsEFNotesFrame(SBDocument))
                {
                    frame = new EFNotesFrame(theIDFrame, this);
                }
                else
                {
                    frame = new SBFrame(Document, this, DocumentPreferences, theIDFrame, fProps, SBPageDefinition.CategoryDefs, this, AdjustmentProps, Project, createAsPrevPage, Job, breakingChanges);
                }
                SBFrames.Add(frame);
      
                if (string.Compare(frame.SbfName, "body", StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    SBBodyFrame = frame;
                }
            }
            foreach (var item in page.TextFrames.IDToEnumerable())
            {
                frameLabels.Add(item.Label);
            }
            
            // The list is replaced here, so the wrappers from CreateMissingFrames are dropped and
            // SBFrames follows FrameDefs.Values order.
            SBFrames = new List<SBFrame>();
            foreach (var fProps in SBPageDefinition.FrameDefs.Values)
            {
                AddSBFrame(fProps);
            }
            // Glue and grow setup runs only after every frame is in the list.
            foreach (var frame in SBFrames)
            {
                frame.SetupGlueAndGrow();
            }

            // A missing header ("headerref") or footer frame is created through SBDocument;
            // options are not consulted for this.
            headerFrame = page.GetFrameByLabel("headerref", true) ?? SBDocument.CreateHeaderFrame(page, "");
            footerFrame = page.GetFrameByLabel("footer", true) ?? SBDocument.CreateFooterFrame(page);

            // The text-variable frame is created only when the job's development option asks for
            // it.
            if (Job.JobSettings.GetDevelopmentOption(DevelopmentOption.CreateTextFrameTextVariables))
            {
                textVariableFrame = CreateTextVariableTextFrame(page, Document, DocumentPreferences, Job, options);
            }
        }

        private void ThreadFrameToPreviousPage(IDTextFrame tf, string name)
        {
            // The first page has no predecessor, and a previous page without a frame of that label
            // leaves tf unthreaded.
            if (page.Id != Document.Pages.IDFirst().Id)
            {
                var pageTfField = Document.Pages.IDPrevious(page).GetFrameByLabel(name, true);
                if (pageTfField != null)
                {
                    tf.PreviousTextFrame = pageTfField;
                }
            }
        }

        private List<NoteInfo> GatherNotesInBodyFrame(bool noteFramesAreThreaded)
        {
            var fNames = new List<string>();
            foreach (var fProps in SBPageDefinition.FrameDefs.Values)
            {
                // The SFM names from every frame definition decide which markers count as notes in
                // the body text.
                fNames.AddRange(fProps.SbfSfms.Select(sfm => sfm.SFMName));
            }
            var theseNotes = NoteUtilities.GatherNotesInObject(SBBodyFrame.IDTextFrame, Document, DocumentPreferences, fNames.ToArray());
            if (!noteFramesAreThreaded) return theseNotes;
            // GetOppositePage builds a full SBPage for the facing page through Create with fresh
            // OperationOptions, so gathering notes also runs that page's construction steps.
            var otherPage = GetOppositePage();
            if (otherPage == null) return theseNotes;

            var theseNotesOnOppositePage = NoteUtilities.GatherNotesInObject(otherPage.SBBodyFrame.IDTextFrame, Document, DocumentPreferences, fNames.ToArray());
            // The two lists are joined in page order, so the lower-indexed page's notes come
            // first: with this page at index 4 and the facing page at 5, this page's notes lead.
            if (otherPage.Page.Index > Page.Index)
            {
                return theseNotes.Concat(theseNotesOnOppositePage).ToList();
            }
            return theseNotesOnOppositePage.Concat(theseNotes).ToList();
        }

        /// <summary>
        /// Make sure you don't call this for a master spread, or null will be returned.
        /// </summary>
        public SBPage GetOppositePage()
        {
             // A single-page spread has no facing page. Otherwise the page returned is item 2 when
             // this page is the spread's first page and item 1 otherwise; items are numbered from
             // 1.
             var spread = page.IDParent();
            if (spread.Pages.Count == 1)
            {
                return null;
            }
            var otherPage = spread.Pages.IDItem(spread.Pages.IDFirst().Index == page.Index ? 2 : 1);
            return Create(SBDocument, otherPage, false, false, new OperationOptions());
        }

        /// <summary>
        /// The sidebar frame must sit in a Group, since the cast throws otherwise. The group's
        /// bottom moves to its vertical midpoint (top 100 and bottom 300 give a bottom of 200), and
        /// a new frame with those bounds is moved to the pasteboard and linked after sbar in its
        /// thread.
        /// </summary>
        private void SplitManualSidebarFrame(IDTextFrame sbar)
        {
            var newFrame = page.TextFrames.IDAdd();
            var group = (Group)sbar.Parent;
            var bounds = group.IDGeometricBounds();
            bounds[2] = (bounds[0] + bounds[2]) / 2;
            group.GeometricBounds = bounds;
            newFrame.GeometricBounds = bounds;
            MoveFrameToPasteboard(newFrame);
            if (sbar.NextTextFrame != null)
            {
                newFrame.NextTextFrame = sbar.NextTextFrame;
            }
            sbar.NextTextFrame = newFrame;
            // The new frame takes sbar's object style and is fitted to the text that flows into
            // it.
            newFrame.AppliedObjectStyle = sbar.AppliedObjectStyle;
            newFrame.Fit(idFitOptions.idFrameToContent);
        }

        private void MoveFrameToPasteboard(IDTextFrame tf)
        {
            // Left-hand pages pass -(page width) + left margin as the x value to Move, right-hand
            // pages pass page width - right margin, and y is 0.
            var pageWidth = page.IDBound(3) - page.IDBound(1);
            if (page.Side == idPageSideOptions.idLeftHand)
            {
                tf.Move(new double[] {
                    -pageWidth + page.MarginPreferences.IDLeft(), 0.0 });
            }
            else
            {
                tf.Move(new double[] {
                    pageWidth - page.MarginPreferences.IDRight(), 0.0 });
            }
        }

        public void ThreadNoteFrames(IDTextFrame tf, OperationOptions options)
        {
            // A frame that already has a previous or next frame is refused.
            if (tf.PreviousTextFrame != null || tf.NextTextFrame != null)
            {
                LogError("This frame has already been threaded.", Localizer.Str("This frame has already been threaded."), Localizer.Str("Publishing Assistant"), options);
                return ;
            }
            // A manual sidebar is split into a pasteboard extension instead of being threaded
            // across the spread.
            if (SBPageDefinition.ManualSideBars && tf.Label == "sbar")
            {
                SplitManualSidebarFrame(tf);
                return;
            }

            var otherPage = GetOppositePage();
            if (otherPage == null) return;
            var linkedFrame = IDUtilities.GetFrameByLabel(tf.Label, otherPage.Page, true);
            if (linkedFrame == null)
            {
                LogError("There is no corresponding note frame on the other side of this spread.", Localizer.Str("There is no corresponding note frame on the other side of this spread."), Localizer.Str("Threading Problems"), options);
                return;
            }

            bool tfIsEmpty = string.IsNullOrWhiteSpace(tf.ParentStory.IDContents());
            bool linkedFrameIsEmpty = string.IsNullOrWhiteSpace(linkedFrame.ParentStory.IDContents());
            bool linkedFrameOnRight = false;
            // The thread always runs from the left page's frame to the right page's frame; story
            // metadata is renumbered and the leading frame is refreshed.
            if (otherPage.Page.Index > Page.Index)
            {
                linkedFrameOnRight = true;
                tf.NextTextFrame = linkedFrame;
                TextMetadataUtilities.RenumberTextMetadata(tf.ParentStory, breakingChanges);
                SBDocument.DoSbRefreshNoteFrameOnPage(tf, true, false, false, options);
            }
            else
            {
                linkedFrame.NextTextFrame = tf;
                TextMetadataUtilities.RenumberTextMetadata(tf.ParentStory, breakingChanges);
                SBDocument.DoSbRefreshNoteFrameOnPage(linkedFrame, true, false, false, options);
            }
            // Object styles follow the frame that has content: a non-empty tf gives its style to
            // an empty linked frame or to one on the right page, and an empty tf takes the style
            // of a non-empty linked frame.
            if (!tfIsEmpty && (linkedFrameIsEmpty || linkedFrameOnRight))
            {
                IDUtilities.ApplyObjectStyleToObject(Document, linkedFrame, tf.AppliedObjectStyle);
            }
            else if (tfIsEmpty && !linkedFrameIsEmpty)
            {
                IDUtilities.ApplyObjectStyleToObject(Document, tf, linkedFrame.AppliedObjectStyle);
            }
        }

        public void UnthreadNoteFrames(IDTextFrame tf, OperationOptions options)
        {
            var frame = tf;
            // Walks back to the first frame of the thread, which decides whether this is a manual
            // sidebar group.
            while (frame.PreviousTextFrame != null)
            {
	            frame = frame.IDPreviousTextFrame();
            }
            // A thread that starts in a group named after a used-library sidebar asset is a manual
            // sidebar extension, and it is not unthreaded here.
            if (frame.Parent is Group group &&  SBDocument.UsedItemsLibrary().AssetGet(group.Name).TypeGet() == IDExtensionsForSBAssets.AssetTypes.Sidebar)
			{
                LogError(
					"Manual sidebars do not need special un-threading. Just delete the extended frame",
					Localizer.Str("Manual sidebars do not need special un-threading. Just delete the extended frame"),
					Localizer.Str("Publishing Assistant"),
					options);
                return;
            }
            InDesign.Page otherPage;
            var spread = page.IDParent();
            if (tf.PreviousTextFrame == null && tf.NextTextFrame == null)
            {
                LogError("This frame has not been extended.", Localizer.Str("This frame has not been extended."), Localizer.Str("Publishing Assistant"), options);
                return;
            }

            IDTextFrame linkedFrame;
            // On a single-page spread the thread must reach a frame on another spread; this is
            // logged under ContinueAfterErrors and thrown otherwise.
            if (spread.Pages.Count == 1)
            {
                var logMessage = string.Format("The \"{0}\" frame on page {1} has been threaded to a frame on another page. You need to unlink them.", tf.Label, page.Name);
                var logMessageInOtherLanguage = string.Format(Localizer.Str("The \"{0}\" frame on page {1} has been threaded to a frame on another page. You need to unlink them."), tf.Label, page.Name);
                if (options.ContinueAfterErrors)
                {
                    LogError(logMessage, logMessageInOtherLanguage, Localizer.Str("Threading Problems"), options);
                    return;
                }
                throw new InvalidPADataException(logMessage, logMessageInOtherLanguage);
            }
            if (spread.Pages.IDItem(1).Index == page.Index)
            {
                otherPage = spread.Pages.IDItem(2);
            }
            else
            {
                otherPage = spread.Pages.IDItem(1);
            }
            linkedFrame = IDUtilities.GetFrameByLabel(tf.Label, otherPage, true);
            
            if (linkedFrame == null)
            {
                var message = Localizer.Str("There is no corresponding note frame on the other side of this spread.");
                if (options.ContinueAfterErrors)
                {
                    LogError("There is no corresponding note frame on the other side of this spread.", message, Localizer.Str("Threading Problems"), options);
                    return;
                }
                throw new InvalidPADataException("There is no corresponding note frame on the other side of this spread.", message);
            }
            // Threading status is reset document-wide, then the assets in both frames are marked
            // InsertWithoutAsking so that PromptUserToPlaceLibraryItemOnPage places them without a
            // dialog.
            SBDocument.ResetLibraryItemsInNoteFrameThreadingStatus();
            tf.SetTfAssetsInNoteFrameThreadingStatus(PAssetInNoteFrameThreadingType.InsertWithoutAsking, this);
            linkedFrame.SetTfAssetsInNoteFrameThreadingStatus(PAssetInNoteFrameThreadingType.InsertWithoutAsking, this);
            // Threaded frames share one parent story, so clearing it empties both frames before
            // the links are broken; the two refreshes below refill each frame separately.
            tf.ParentStory.Contents = "";
            tf.PreviousTextFrame = idNothingEnum.idNothing;
            tf.NextTextFrame = idNothingEnum.idNothing;
            linkedFrame.PreviousTextFrame = idNothingEnum.idNothing;
            linkedFrame.NextTextFrame = idNothingEnum.idNothing;
            SBDocument.DoSbRefreshNoteFrameOnPage(tf, true, false, false, options);
            SBDocument.DoSbRefreshNoteFrameOnPage(linkedFrame, true, false, false, options);
        }

        public TextMetadata SelectEntireNote(IDTextFrame tf, InsertionPoint idSel)
        {
            // GetSBFrame returns null for an unknown label, and the next line uses the result
            // without a check.
            var frame = GetSBFrame(tf.Label);
            frame.SelectEntireNote(idSel, out var noteIdText);
            // The selected note's ID text is matched against the Data of notes gathered from the
            // body, so a note from another page finds no match and throws.
            var noteInfo = GatherNotesInBodyFrame(tf.IsFrameThreaded()).FirstOrDefault(x => x.NoteText.Data == noteIdText);
            if (noteInfo == null)
            {
				var logMessage = "This note should be on another page. Trying placing the notes on this page.";
				var logMessageInOtherLanguage = Localizer.Str("This note should be on another page. Trying placing the notes on this page.");
				throw new InvalidPADataException(logMessage, logMessageInOtherLanguage);
			}
            return noteInfo.NoteText;
        }

        protected PARectangle PlaceImageInRectangle(IllustrationInfo illustrationInfo, string groupStyleName, OperationOptions options)
        {
            // With no image file, no rectangle is added to the page.
            if (illustrationInfo.FilePath == null) return null;
            var pageRectangle = page.Rectangles.Add(Type.Missing, idLocationOptions.idUnknown, Type.Missing);
            var placedRectangle = new PARectangle(pageRectangle, breakingChanges);
            // PARectangle.PlaceImage receives the group style, page definition, image-to-caption
            // space and RTL flag.
            return placedRectangle.PlaceImage(illustrationInfo, groupStyleName, SBPageDefinition, DocumentPreferences.ImageToCaptionSpace, DocumentPreferences.RTL);
        }

        internal IllustrationCaption PlaceCaption(IllustrationInfo illustrationInfo, PARectangle rectangle)
        {
            var captionTf = page.TextFrames.IDAdd();
            var caption = new IllustrationCaption(captionTf);
            captionTf.SetStoryDirection(DocumentPreferences);
            var captionStyle = Document.ObjectStyles.IDItem("ImageCaption");
            var captionB = captionTf.Bounds;
            var imageB = rectangle.Bounds;
            var imageContainerBounds = rectangle.ImageBounds;
            var pageBounds = page.GetBounds();
            // The caption starts at the image's bottom with margins adjusted for RTL, is
            // left-aligned to the image and is as wide as the image. For example, an image with
            // left 50, width 200 and bottom 400, with 12 pt leading, gives top 400, left 50, right
            // 250 and bottom 412.
            var newCaptionB = captionB.WithTop(imageB.Bottom);
            newCaptionB = GeometryUtilities.AdjustLeftRightMargins(newCaptionB, page, DocumentPreferences.RTL);
            // On a right-hand page, when the caption lies on the page but the image starts left of
            // it, the caption's left is offset by the page's left bound.
            if (page.Side == idPageSideOptions.idRightHand && captionB.Left >= pageBounds.Left && imageB.Left < pageBounds.Left)
            {
                newCaptionB = newCaptionB.WithLeft(imageB.Left + pageBounds.Left);
            }
            else
            {
                newCaptionB = newCaptionB.WithLeft(imageB.Left);
            }
            captionB = newCaptionB.WithRight(newCaptionB.Left + imageB.Width);
            newCaptionB = captionB.WithBottom(newCaptionB.Top + DocumentPreferences.BodyLeading);
            caption.Bounds = newCaptionB;
            // An ImageCaption style with no paragraph style, or with the document's first
            // paragraph style, is given the "caption" paragraph style.
            if (captionStyle.AppliedParagraphStyle == null || captionStyle.IDAppliedParagraphStyle().Index == Document.ParagraphStyles.IDFirst().Index)
            {
                captionStyle.AppliedParagraphStyle = Document.ParagraphStyles["caption"];
                captionStyle.EnableParagraphStyle = true;
            }
            var captionIsPlaced = caption.CreateAndPlaceCaptionFile(illustrationInfo, page, Document, Job, DocumentPreferences);
            if (!captionIsPlaced)
            {
                captionTf.Delete();
                return null;
            }
            // For a shown or hidden caption, the image container bounds are reapplied and the
            // caption moves so its top sits on the container's bottom.
            if ((caption.State == CaptionState.Shown) || caption.State == CaptionState.Hidden)
            {
                imageContainerBounds.SetOn(rectangle);
                newCaptionB = caption.Bounds;
                newCaptionB = newCaptionB.TranslateWithTopAt(imageContainerBounds.Bottom);
                newCaptionB.SetOn(caption.CaptionFrame);
            }
            // The caption frame's sides are reset to the image's, and its label gets FullLinkID,
            // the same name the group receives.
            captionTf.Bounds = captionTf.Bounds.WithLeft(imageB.Left)
                .WithRight(imageB.Right);
            captionTf.Label = illustrationInfo.FullLinkID;
            var capTf = new IllustrationCaption(captionTf);
            return capTf;
        }

        public override bool IsNoteFrame(IDTextFrame frame)
        {
            // The body is never a note frame; any other label counts only when it is a key in
            // FrameDefs.
            if (frame.Label == "body") return false;
            return SBPageDefinition.FrameDefs.ContainsKey(frame.Label);
        }

        public override bool ValidateSpreadLocation(OperationOptions options)
        {
            // Only mirrored layouts can be on the wrong side of the spread.
            if (!SBPageDefinition.MirroredPages) return true;
            var horizontalUnits = Document.ViewPreferences.HorizontalMeasurementUnits.IDUnitsToMeasuringUnits();
            var pageWidth = Math.Abs(page.IDBound(3) - page.MarginPreferences.IDRight()
                                     - (page.IDBound(1) + page.MarginPreferences.IDLeft()));
            // For each non-sidebar definition, the left and right bound settings are converted to
            // millimetres, using the width between the margins, and summed.
            var idealDistFromGutterInMM = SBPageDefinition.FrameDefs
                .Where(fd => fd.Value.SbfName != "sbar")
                .Select(fd => new Tuple<string, double>(fd.Value.SbfName,
                    fd.Value.SbfGeometricBounds[1].ConvertStringValueToUnits(horizontalUnits, pageWidth, MeasuringUnits.MuMillimeters) +
                    fd.Value.SbfGeometricBounds[3].ConvertStringValueToUnits(horizontalUnits, pageWidth, MeasuringUnits.MuMillimeters)))
                .ToList();
            // The definitions with the smallest and the largest sum are the reference frames. For
            // example, with sums of 20 for A and 80 for B, A's Left + Right must be smaller than
            // B's exactly when the page is right-hand.
            var leastDistance = idealDistFromGutterInMM.Min(d => d.Item2);
            var leftFrameName = idealDistFromGutterInMM.FirstOrDefault(d => d.Item2 == leastDistance).Item1;
            var leftFrame = SBFrames.FirstOrDefault(f => f.SbfName == leftFrameName);
            var mostDistance = idealDistFromGutterInMM.Max(d => d.Item2);
            var rightFrameName = idealDistFromGutterInMM.FirstOrDefault(d => d.Item2 == mostDistance).Item1;
            var rightFrame = SBFrames.FirstOrDefault(f => f.SbfName == rightFrameName);
            var isValid =  leftFrame.Left + leftFrame.Right < rightFrame.Left + rightFrame.Right == (page.Side == idPageSideOptions.idRightHand);
            if (!isValid)
            {
                LogError(string.Format("It looks like page \"{0}\" needs to be reflected.", page.Name), string.Format(Localizer.Str("It looks like page \"{0}\" needs to be reflected."), page.Name), Localizer.Str("Page Problem"), options);
            }
            return isValid;
        }

        private bool AssertAtLeastOneBodyFrame(OperationOptions options)
        {
            // A false result means the missing body was allowed or logged; without either option,
            // the exception is thrown.
            if (bodyFrames.Count == 0)
            {
                var (ignoreException, noBodyFrameEx) = NoBodyFrameException(options);
                if (ignoreException) return false;
                throw noBodyFrameEx;
            }
            return true;
        }

        private void AssertColorYellowExists()
        {
            // Throws when colorYellow is null.
            if (colorYellow is null) throw NoYellowException();
        }

        /// <summary>
        /// Builds the exception that FindPlaceableAssets throws when ContinueAfterErrors is off;
        /// the method below logs the same message instead.
        /// </summary>
        private InvalidPADataException AssetHasInvalidReferenceException(string assetName, string assetDescription)
        {
            var logMessage = string.Format("The available item with name=\"{0}\" and description=\"{1}\" does not have a valid reference. Remove it from your available items library.", assetName, assetDescription); 
            var logMessageInOtherLanguage = string.Format(Localizer.Str("The available item with name=\"{0}\" and description=\"{1}\" does not have a valid reference. Remove it from your available items library."), assetName, assetDescription);
            return new InvalidPADataException(logMessage, logMessageInOtherLanguage);
        }

        void LogAssetHasInvalidReferenceException(string assetName, string assetDescription, OperationOptions options)
        {
            var logMessage = string.Format("The available item with name=\"{0}\" and description=\"{1}\" does not have a valid reference. Remove it from your available items library.", assetName, assetDescription);
            var logMessageInOtherLanguage = string.Format(Localizer.Str("The available item with name=\"{0}\" and description=\"{1}\" does not have a valid reference. Remove it from your available items library."), assetName, assetDescription);
            LogError(logMessage, logMessageInOtherLanguage, null, options);
        }

        /// <summary>
        /// A (true, null) result tells the caller to skip the frame; (false, exception) tells it to
        /// throw. AllowMissingFrames skips silently, and ContinueAfterErrors logs before skipping.
        /// </summary>
        private (bool ignoreException, InvalidPADataException exception) FrameNotFoundException(SBFrameProperties fProps, OperationOptions options)
        {
            var normalMessage = string.Format("Page {0} does not contain a \"{1}\" frame. You could try adjusting the page or you could delete the page and start again.", page.Name, fProps.SbfName);
            var localizedMessage = string.Format(Localizer.Str("Page {0} does not contain a \"{1}\" frame. You could try adjusting the page or you could delete the page and start again."), page.Name, fProps.SbfName);
            if (options.AllowMissingFrames) return (true, null);
            if (options.ContinueAfterErrors)
            {
                LogError(normalMessage, localizedMessage, Localizer.Str("Document Problem"), options);
                return (true, null);
            }
            return (false, new InvalidPADataException(normalMessage, localizedMessage));
        }

        /// <summary>
        /// Unlike a missing frame, a duplicated frame is tolerated only under ContinueAfterErrors.
        /// </summary>
        private (bool ignoreException, InvalidPADataException exception) TooManyFramesException(SBFrameProperties fProps, OperationOptions options)
        {
            var normalMessage = string.Format("Page {0} contains more than one \"{1}\" frame. You could delete the page and start again.", page.Name, fProps.SbfName);
            var localizedMessage = string.Format(Localizer.Str("Page {0} contains more than one \"{1}\" frame. You could delete the page and start again."), page.Name, fProps.SbfName);
            if (options.ContinueAfterErrors)
            {
                LogError(normalMessage, localizedMessage, Localizer.Str("Document Problem"), options);
                return (true, null);
            }
            return (false, new InvalidPADataException(normalMessage, localizedMessage));
        }

        /// <summary>
        /// Follows the same rules as a missing frame: allowed silently, logged under
        /// ContinueAfterErrors, and otherwise returned for the caller to throw.
        /// </summary>
        private (bool ignoreException, InvalidPADataException exception) NoBodyFrameException(OperationOptions options)
        {
            var normalMessage = string.Format("Page \"{0}\" has no body frames. Delete the page and add it again. Instead, if you prefer, you can create the entire document again.", page.Name);
            var localizedMessage = string.Format(Localizer.Str("Page \"{0}\" has no body frames. Delete the page and add it again. Instead, if you prefer, you can create the entire document again."), page.Name);
            if (options.AllowMissingFrames) return (true, null);
            if (options.ContinueAfterErrors)
            {
                LogError(normalMessage, localizedMessage, Localizer.Str("Document Problem"), options);
                return (true, null);
            }
            return (false, new InvalidPADataException(normalMessage, localizedMessage));
        }

        private InvalidPADataException NoYellowException()
        {
            // The message names the missing color as "Note Error".
            var normalMessage = string.Format("The \"{0}\" color is missing from this document. Close Publishing Assistant and open it again.", "Note Error");
            var localizedMessage = string.Format(Localizer.Str("The \"{0}\" color is missing from this document. Close Publishing Assistant and open it again."), "Note Error");
            return new InvalidPADataException(normalMessage, localizedMessage);
        }
    }
}
