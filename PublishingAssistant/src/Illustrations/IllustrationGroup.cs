namespace PublishingAssistant.Illustrations
{
    using InDesign;
    using NetLoc;
    using PublishingAssistant.Documents;
    using PublishingAssistant.Extensions;
    using PublishingAssistant.Geometry;
    using PublishingAssistant.StudyBible;
    using PublishingAssistant.Utilities;
    using PublishingAssistant.Validation;
    using System;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Globalization;
    using System.Linq;
    using System.Runtime.InteropServices;

    public abstract class IllustrationGroup : IllustrationBase, IAnchorable
    {
        public IllustrationContext Context
        {
            get
            {
                // The ESB note check comes first because it needs no page definition. The EF note
                // check does need one.
                if (Group.InESBNoteFrame())
                {
                    return IllustrationContext.ESBNote;
                }

                SBPageDefinition? pageDefinition = ActiveCacheUtilities.ActiveJob?.SBPageDefinition;
                if (pageDefinition == null)
                {
                    return IllustrationContext.None;
                }

                if (Group.InEFNoteFrame(pageDefinition))
                {
                    return IllustrationContext.EFNote;
                }

                return IllustrationContext.Page;
            }
        }

        /// <summary>
        /// The caption associated with this image. If the image has associated OSIS links, the caption was paired with the image at
        /// the time of the association, associating that caption with this image for studying purposes only. I.e. when the image is
        /// later resized to fit the page, the caption won't be moved accordingly.
        /// 
        /// None of this caption related stuff considers the current positioning of this caption on the page. In most cases you'll need
        /// to use <see cref="CaptionIsHidden"/>
        /// </summary>
        public IllustrationCaption Caption { get; protected set; }
        public Bounds CaptionBounds => Caption.Bounds;
        public bool CaptionIsHidden => Caption.IsHidden;

        public InDesign.Group Group { get; protected set; }
        public override Bounds Bounds => Group.GetBounds();

        public string Label { get => Group.Label; set => Group.Label = value; }
        public string Name { get => Group.Name; set => Group.Name = value; }
        public string FullLinkID => Name;
        public bool AnchoredToColumn => AnchorXRef == idAnchoredRelativeTo.idColumnEdge;

        public ObjectStyle AppliedObjectStyle => Group.AppliedObjectStyle;
        public double? ObjectStyleWidth => AppliedObjectStyle.GetWidth(false);

        protected override InDesign.Page Page
        {
            // The page is looked up from the rectangle on first use and cached. The constructor
            // sets it from the group instead.
            get => page ??= Rectangle.MyParentPage();
            set => page = value;
        }

        //-------------------------

        public InsertionPoint? ParentCharacterInsertionPoint => ParentCharacter?.InsertionPoints.IDFirst();
        public int? ParentCharacterIndex => ParentCharacter?.Index;
        public Character? ParentCharacter => Group.Parent as Character;

        /// <summary>
        /// Includes the parent character that the image is anchored to.
        /// </summary>
        public virtual TextColumn? ParentTextColumn => ParentCharacter?.TextColumns.IDFirst();

        public virtual IDTextFrame? ParentIDTextFrame => IDUtilities.MyParentTextFrame(this);

        public Paragraph? ParentParagraph => ParentCharacter?.Paragraphs.IDFirst();
        public ParagraphStyle? AnchorParagraphStyle => (ParagraphStyle?)(object?)ParentCharacter?.AppliedParagraphStyle;
        public Point? ParentCharacterInsertionPointLocation => ParentCharacterInsertionPoint?.Location();
        /// <summary>
        /// The first line is read only when the character is laid out in at least one line.
        /// Otherwise the result is null.
        /// </summary>
        public Line? ParentLine => ParentCharacter?.Lines.Count > 0 ? ParentCharacter?.Lines.IDFirst() : null;
        public double? ParentLineLeading => ParentLine?.IDLeading().ConvertUnits(MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits);
        //-------------------------

        public Vector? AnchorOffset
        {
            get
            {
                if (!IsAnchored)
                {
                    return null;
                }

                // A missing x or y offset reads as 0 in the returned vector.
                return new Vector(AnchorXOffset.GetValueOrDefault(), AnchorYOffset.GetValueOrDefault());
            }
            set
            {
                // A null offset is ignored rather than clearing the current offsets.
                if (value == null)
                {
                    return;
                }

                AnchorXOffset = value.Value.X;
                AnchorYOffset = value.Value.Y;
            }
        }

        public double? AnchorXOffset { get => (double?)Group.AnchoredObjectSettings.AnchorXoffset; set => Group.AnchoredObjectSettings.AnchorXoffset = value; }
        public double? AnchorYOffset { get => (double?)Group.AnchoredObjectSettings.AnchorYoffset; set => Group.AnchoredObjectSettings.AnchorYoffset = value; }
        public idAnchoredRelativeTo AnchorXRef { get => Group.AnchoredObjectSettings.HorizontalReferencePoint; set => Group.AnchoredObjectSettings.HorizontalReferencePoint = value; }
        public idVerticallyRelativeTo AnchorYRef { get => Group.AnchoredObjectSettings.VerticalReferencePoint; set => Group.AnchoredObjectSettings.VerticalReferencePoint = value; }
        public idAnchorPoint AnchorPoint { get => Group.AnchoredObjectSettings.AnchorPoint; set => Group.AnchoredObjectSettings.AnchorPoint = value; }
        public IDAnchorPointExtensions.XAnchorPoint AnchorPointX { get => AnchorPoint.X(); set => AnchorPoint = AnchorPoint.WithX(value); }
        public IDAnchorPointExtensions.YAnchorPoint AnchorPointY { get => AnchorPoint.Y(); set => AnchorPoint = AnchorPoint.WithY(value); }

        public AnchorProps AnchorProps
        {
            get
            {
                return new(AnchorOffset, AnchorXRef, AnchorYRef, AnchorPointX, AnchorPointY);
            }
            set
            {
                // Only the non-null parts of the props are applied. The anchor settings the props
                // leave out keep their current values.
                if (value.AnchorXRef != null)
                {
                    AnchorXRef = (idAnchoredRelativeTo)value.AnchorXRef;
                }

                if (value.AnchorYRef != null)
                {
                    AnchorYRef = (idVerticallyRelativeTo)value.AnchorYRef;
                }

                if (value.AnchorOffset != null)
                {
                    AnchorOffset = (Vector)value.AnchorOffset;
                }

                if (value.AnchorPointX != null)
                {
                    AnchorPointX = (IDAnchorPointExtensions.XAnchorPoint)value.AnchorPointX;
                }

                if (value.AnchorPointY != null)
                {
                    AnchorPointY = (IDAnchorPointExtensions.YAnchorPoint)value.AnchorPointY;
                }
            }
        }

        /// <summary>
        /// A group counts as anchored only when its parent is a text character, which gives it an
        /// insertion point.
        /// </summary>
        public bool IsAnchored => ParentCharacterInsertionPoint != null;

        /// <summary>
        /// If the bounding box text wrap mode is used this returns the bounds. Otherwise null. A null result however doesn't
        /// mean that the bounding box text wrap mode won't be used - just it won't be used at the present time.
        /// </summary>
        public Bounds? BoundingBoxTextWrapOffset
        {
            get
            {
                if (Group.TextWrapPreferences.TextWrapMode == idTextWrapModes.idBoundingBoxTextWrap)
                {
                    try
                    {
                        return Bounds.FromIDBounds(Group.TextWrapPreferences.IDTextWrapOffset());
                    }
                    catch (Exception)
                    {
                        return null;
                    }
                }

                return null;
            }
        }
        //-------------------------

        public IllustrationGroup(IllustrationGroup illustrationGroup) : this(illustrationGroup.Group) { }

        protected IllustrationGroup(InDesign.Group group)
        {
            Group = group;

            try
            {
                Caption = new(group.TextFrames.IDFirst());
                Rectangle = group.Rectangles.IDFirst();
            }
            catch (COMException ex) when (ex.ErrorCode == 30475)
            {
                throw new QuietPACancel("The user is messing around with groups in InDesign. Maybe the user selected a " +
                    "group which isn't a PA image group or maybe the user is ungrouping/grouping a PA image group.");
            }

            try
            {
                Image = group.AllGraphics.IDFirst();
            }
            catch (COMException ex) when (ex.ErrorCode == 30475)
            {
                throw new QuietPACancel("It looks like the illustration was deleted.");
            }

            // Unknown graphic types are only traced. Construction continues with whatever graphic
            // was found.
            if (!IllustrationUtilities.IsKnownImageType(Image))
            {
                Trace.TraceInformation("Unknown InDesign graphic type: {0}.", Image.GetTypeName());
            }

            Page = group.MyParentPage();
            Document = group.IDParentUntilClassEncountered<InDesign.Document>();
            string[] sizes = group.Label.Split(new char[] { '|' });

            PADocument? paBook;
            // A label written by SetLabelFromImageBounds or SaveSizeSettings has six '|' fields
            // (upper bound 5), and its first two fields hold the original width and height in
            // millimetres. Any other label, including an empty one, falls back to measuring the
            // image as it is now.
            if (sizes.GetUpperBound(0) == 5)
            {
                this.OriginalXMMs = ParseUtilities.ParseDouble(sizes[0]);
                this.OriginalYMMs = ParseUtilities.ParseDouble(sizes[1]);
            }
            else
            {
                // Geometric bounds are [top, left, bottom, right]. Width is right minus left,
                // height is bottom minus top, each converted from ruler units to millimetres
                // before subtracting.
                double[] boundingbox = IDO.GeometricBounds(Image);
                this.OriginalXMMs = boundingbox[3].ConvertUnits(MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 1, Document) - boundingbox[1].ConvertUnits(MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 1, Document);
                this.OriginalYMMs = boundingbox[2].ConvertUnits(MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 2, Document) - boundingbox[0].ConvertUnits(MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 2, Document);
            }

            // The document's preferences come from the active document, not from the group's own
            // document. Its location is not checked here: the VB program's documents, under
            // <project>/InDesign/<job>, hold groups too.
            ActiveCacheUtilities.GetActiveDocument(out paBook, out PABook? _);
            this.PADocument = paBook;
            this.DocPrefs = paBook.Preferences;
            this.ReportSelection("Group");
        }

        public double CalculateImageToCaptionSpace()
        {
            Bounds imageBounds = IDO.GetBounds(Image);
            return Caption.Bounds.Top - imageBounds.Bottom;
        }

        /// <summary>
        /// Removes formatting added to the objects by hand in InDesign. Designed to be run as part of the 'init' process.
        /// 
        /// Called from Resize and Repostion. May be called several times because illustration groups are only created once
        /// (with Instances and Customizers).
        /// </summary>
        public void ClearObjectStyleOverrides()
        {
            // This must be called in this order, since caption frame is the rectangle's grandchildrem.
            Rectangle.ClearObjectStyleOverrides();
            Group.ClearObjectStyleOverrides();
            IDO.ClearObjectStyleOverrides(Image);
            Caption.ClearObjectStyleOverrides();
        }

        public void DoActionResettingTextWrapMode(Action<IllustrationGroup> action)
        {
            // This wasn't originally introduced in isolation. It was added due to an issue InDesign was having on one particular
            // layout. A literature layout. I don't know whether it's still needed there. I'm fairly certain that there are no issues on study bible layouts.

            // The problem was this: in some circumstances repeatedly repositioning an image only worked the first time. After that the
            // a resize _up_ to fit the column would be applied instead - often more than once. A resize up would be applied even when there
            // was enough space for the image.

            // Resetting the text wrap fixed the issue on the layout on which the issue was identified. As mentioned, I assumed this
            // issue was specific to literature layouts, but on at least one layout report on 2020-05-07 this issue also appears. And
            // the fix work as expected.

            // Note: Before adding this all text wrap related operations were performed while the image was visible
            // and not grouped. All text wrap operations are now preformmed after the image is made invisible, and
            // we consider where possible reset the text wrap after the operations are complete. 

            idTextWrapModes temp = Group.TextWrapPreferences.TextWrapMode;
            action(this);
            // Switching to no wrap and back to the saved mode makes InDesign recompute the wrap
            // around the group's new geometry. The saved mode is restored, so the wrap type itself
            // is unchanged.
            Group.TextWrapPreferences.TextWrapMode = idTextWrapModes.idNoTextWrap;
            Group.TextWrapPreferences.TextWrapMode = temp;
        }

        public void Delete()
        {
            // After deletion Group is null, so any member that reads Group throws.
            Group.Delete();
            Group = null;
        }

        // We used to cache illustrationInfos based on anchor character. We no longer need do that because we
        // no longer move illustrations to within their captions, thus anchors (which point at illustrations,
        // not text) won't move, and thus anchor characters won't change either. There won't be two different
        // images anchored to the same anchor character.
        public static IllustrationGroup CreateFrom(InDesign.Group group, IllustrationInfo? info = null)
        {
            // Note: IllustrationInfo will be null in an IllustrationInstance's constructor.
            SBPageDefinition? pageDefinition = ActiveCacheUtilities.ActiveJob?.SBPageDefinition;

            // Without an active job page definition, every group is treated as a body
            // illustration.
            if (pageDefinition == null)
            {
                return new IllustrationGroupInBody(group);
            }

            if (group.InESBNoteFrame())
            {
                return new IllustrationGroupInESB(group);
            }

            if (group.InEFNoteFrame(pageDefinition))
            {
                return new IllustrationGroupInEF(group, info);
            }

            return new IllustrationGroupInBody(group);
        }

        /// <summary>
        /// Moves an illustration's top left to a new location, optionally resetting the text wrap afterwards.
        /// 
        /// Resetting the textwrap [after the move] is almost always useful for illustrations whose textwrap is "envelope wrap" rather than
        /// '...BoundsTextwrap'. But if the move is only going to be a small one, resetting this is a massive waste of time.
        /// </summary>
        /// <param name="topLeftPoint"></param>
        public IllustrationGroup MoveTo(Point topLeftPoint, bool resetTextWrapAfter)
        {
            Point currentPosition = Bounds.TopLeft;
            // Moves to a point very close to the current top-left do nothing. This also skips the
            // text wrap reset for tiny moves.
            if (topLeftPoint.IsVeryCloseTo(currentPosition))
            {
                return this;
            }

            if (resetTextWrapAfter)
            {
                DoActionResettingTextWrapMode(group => group.Group.Move(topLeftPoint.ToArray()));
            }
            else
            {
                Group.Move(topLeftPoint.ToArray());
            }

            return this;
        }

        protected override void ResizeByRelativePercent(double amountX, double amountY, OperationOptions options)
        {
            ProcessAdjustment(() => base.ResizeByRelativePercent(amountX, amountY, options), options);
        }

        public override void ResizeByAbsolutePercent(double amountX, double amountY, OperationOptions options)
        {
            ProcessAdjustment(() => base.ResizeByAbsolutePercent(amountX, amountY, Group.Label), options);
        }

        public override void ResizeByExplicit(string amountX, string amountY, OperationOptions options)
        {
            ProcessAdjustment(() => base.ResizeByExplicit(amountX, amountY, options), options);
        }

        /// <summary>
        /// Expands or shrinks an illustration so that it occupies a specfic number of columns. See issue 3 on GH.
        /// 
        /// Note: The option to maintain aspect ratio isn't exposed through the UI.
        /// 
        /// For emphasis illustrations it might be a good idea to disable 'Lock Size' option in Create Illustrations prior to use.
        /// </summary>
        /// <param name="numberOfCols">Number of columns the image should span. 'On a single column page at least one page is a minimum.'</param>
        /// <param name="maintainAspectRatio">Whether to maintain the original aspect ratio.</param>
        public override void ResizeByColumns(int numberOfCols, bool maintainAspectRatio, OperationOptions options)
        {
            // The image top and the blank space between the image bottom and the rectangle bottom
            // are saved before resizing. The rectangle is later rebuilt with that same space below
            // the image.
            SavedImageTop = IDO.GeometricBounds(Image)[0];
            SavedBlankSpace = Rectangle.IDGeometricBounds()[2] - IDO.GeometricBounds(Image)[2];

            double newImageHeight;
            double[] newImagePosition = new double[2];
            List<IDTextFrame> copyOfPageItems = GetBodyFrames(Page);

            // I could create a new get body column function, but we only need it here,
            // and we have got all the text frames already.
            IDTextFrame textColumn1;
            IDTextFrame textColumn2;
            if (PADocument.Preferences.StudyBible)
            {
                textColumn1 = copyOfPageItems[0];
                textColumn2 = textColumn1;
            }
            else if (copyOfPageItems.Count == 2)
            {
                // As in CalculateInColumnColumnBounds, the leftmost frame becomes textColumn1.
                // textColumn2 is the other frame, picked by comparing Index.
                textColumn1 = copyOfPageItems[0].IDGeometricBound(1) < copyOfPageItems[1].IDGeometricBound(1) ?
                    copyOfPageItems[0] : copyOfPageItems[1];
                textColumn2 = (textColumn1.Index != copyOfPageItems[0].Index) ? copyOfPageItems[0] : copyOfPageItems[1];
            }
            else
            {
                // Only a page with a single body frame reaches here with more than one requested
                // column, and such a page cannot take a multi-column image.
                if ((numberOfCols > 1) && (copyOfPageItems.Count < 2))
                {
                    throw new InvalidPADataException("This page only has one column. The illustration cannot be adjusted wider than that.",
                        Localizer.Str("This page only has one column. The illustration cannot be adjusted wider than that."));
                }
                textColumn1 = copyOfPageItems[0];
                textColumn2 = textColumn1;
            }

            double[] textBounds1 = textColumn1.IDGeometricBounds();
            double[] textBounds2 = textColumn2.IDGeometricBounds();
            double textWidth1 = textBounds1[3] - textBounds1[1];
            double textWidth2 = textBounds2[3] - textBounds2[1];

            double[] groupPosition = Group.IDGeometricBounds();
            double[] imagePosition = IDO.GeometricBounds(Image);

            // Get image dimensions.
            double imageHeightOld = imagePosition[3] - imagePosition[1];
            double imageWidthOld = imagePosition[2] - imagePosition[0];

            // This y value is the group's current top (index 0), so the resize never moves the
            // group vertically.
            newImagePosition[1] = groupPosition[0];

            if (numberOfCols == 1)
            {
                if (PADocument.Preferences.StudyBible)
                {
                    newImagePosition[0] = textBounds1[1];
                    newImageHeight = textWidth1 / 2;
                }
                else
                {
                    double intersectionArea1 = 0, intersectionArea2 = 0;
                    // Each overlap is stored as a fraction of its column's width, so when the
                    // group touches both columns the column holding more of it wins.
                    double[]? boundsIntersection = textBounds1.GbIntersection(groupPosition);
                    if (boundsIntersection != null)
                        intersectionArea1 = (boundsIntersection[3] - boundsIntersection[1]) / textWidth1;
                    boundsIntersection = textBounds2.GbIntersection(groupPosition);
                    if (boundsIntersection != null)
                        intersectionArea2 = (boundsIntersection[3] - boundsIntersection[1]) / textWidth2;

                    if (intersectionArea1 > 0 && intersectionArea2 > 0)
                    {
                        newImageHeight = intersectionArea1 > intersectionArea2 ? textWidth1 : textWidth2;
                        newImagePosition[0] = intersectionArea1 > intersectionArea2 ? textBounds1[1] : textBounds2[1];
                    }
                    else if (intersectionArea1 > 0)
                    {
                        newImagePosition[0] = textBounds1[1];
                        newImageHeight = textBounds1[3] - textBounds1[1];
                    }
                    else
                    {
                        newImagePosition[0] = textBounds2[1];
                        newImageHeight = textBounds2[3] - textBounds2[1];
                    }
                }

            }
            else
            {
                newImagePosition[0] = textBounds1[1];
                // Across several columns the size runs from the left edge of the left column to
                // the right edge of the right column, taking in the gutter.
                newImageHeight = textBounds2[3] - textBounds1[1];
            }

            // Adjust height.
            imagePosition[3] = imagePosition[1] + (newImageHeight);

            // Adjust width.
            double ratio = (newImageHeight) / imageHeightOld;
            if (maintainAspectRatio)
            {
                imagePosition[2] = imagePosition[0] + (ratio * imageWidthOld);
            }

            // Set new bounding box then set the values we have to adjust the rectangle and
            // then reposition the image so it overlaps it properly.
            IDO.SetGeometricBounds(Image, imagePosition);
            Bounds newBounds = IDO.GetBounds(Image);
            Bounds rectBounds = newBounds.WithBottomLowerBy(SavedBlankSpace);
            rectBounds.SetOn(Rectangle);

            // The caption is placed before the move, so the whole group, caption included, is
            // moved to newImagePosition.
            PositionCaptionUnderIllustrationAndFitText();
            Group.Move(newImagePosition);
        }

        public static void ResizeIllustration(bool makeSmaller, IllustrationGroup illustrationGroup, OperationOptions options, double amount = 0.0)
        {
            // A null group is ignored, and the idle flag is left untouched.
            if (illustrationGroup == null) return;

            // Idling is switched off while the resize runs and back on afterwards, including when
            // no document or job is active.
            FontCatalog.JustIdling = false; // Doing something. stop additional menu building calls.

            if (IDUtilities.IsIDAppRunning() && PAGlobal.IDApp.Documents.Count > 0 &&
                ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out PADocument? paBook, out _, out Job? job))
            {
                paBook.Preferences.TrackProjectUsage("ResizeIllustration");

                if (job != null)
                {
                    // An amount of zero means the caller gave none, so the job's configured
                    // adjustment amount is used instead.
                    if (amount == 0)
                    {
                        amount = job.AdjustmentProps.IllustrationAdjustAmount;
                    }

                    if (makeSmaller)
                    {
                        // Shrinking by p = 100a/(a+100) percent exactly undoes a grow of a
                        // percent. For a = 10: 10 - (10/110 × 10) = 9.09, so the amount becomes
                        // -9.09, and 1.10 × (1 - 0.0909) = 1.0. Repeated grow and shrink steps
                        // therefore return to the same size.
                        amount = -(amount - (amount / (amount + 100) * amount));
                    }

                    illustrationGroup.ResizeByRelativePercent(amount, amount, options);
                }
            }

            FontCatalog.JustIdling = true; // stop additional menu building calls.
        }

        public override void ResizeByLines(double lines, bool maintainAspectRatio, OperationOptions options)
        {
            ProcessAdjustment(() => base.ResizeByLines(lines, maintainAspectRatio, options), options);
        }

        public override void SetTextWrap(bool columnWide)
        {
            if (columnWide)
            {
                if (IDUtilities.MyGetTextWrapType(Group) != IDUtilities.MyTextWrapTypes("idJumpObjectTextWrap"))
                    IDUtilities.MySetTextWrapType(Group, "idJumpObjectTextWrap");
            }
            else
            {
                if (IDUtilities.MyGetTextWrapType(Group) != IDUtilities.MyTextWrapTypes("idBoundingBoxTextWrap"))
                    IDUtilities.MySetTextWrapType(Group, "idBoundingBoxTextWrap");
            }
        }

        public IllustrationGroup SetTextWrapType(string textWrapType)
        {
            IDUtilities.MySetTextWrapType(Group, textWrapType);
            return this;
        }

        public override bool GetTextWrap() => IDUtilities.MyGetTextWrapType(Group) == IDUtilities.MyTextWrapTypes("idJumpObjectTextWrap");

        /// <summary>
        /// Expects value to be in RulerUnits. Consider <see cref="UnitUtilities.ConvertUnits(double, string, string, int, object)"/>
        /// </summary>
        protected void SetXAnchorOffset(double anchorXOffset, idAnchoredRelativeTo relativeTo)
        {
            // The reference point is set before the offset, so the offset is interpreted relative
            // to the new reference.
            AnchorXRef = relativeTo;
            AnchorXOffset = anchorXOffset;
        }

        /// <summary>
        /// Expects value to be in RulerUnits. Consider <see cref="UnitUtilities.ConvertUnits(double, string, string, int, object)"/>
        /// </summary>
        protected void SetYAnchorOffset(double anchorYOffset, idVerticallyRelativeTo relativeTo)
        {
            // The same ordering applies here: the vertical reference first, then the offset.
            AnchorYRef = relativeTo;
            AnchorYOffset = anchorYOffset;
        }

        /// <summary>
        /// Flips an illustration horizontally or vertically.
        /// 
        /// If the image is flipped it's flipped in the direction the Page object is facing. Scripting doesn't see linked objects as something that has this capability.
        /// This might be a bug or documentation error in InDesign's scripting.
        /// 
        /// If the image is moved to the other side because of this flipping it will be returned to its original position.
        /// </summary>
        /// <param name="flipOption"></param>
        public override void FlipIllustration(idFlip flipOption)
        {
            // The default flip value means no flip, so nothing is changed.
            if (flipOption == default)
            {
                return;
            }

            double[] group = IDO.GeometricBounds(Image);

            IDO.FlipItem(Image, flipOption);

            // Restoring the bounds taken before the flip keeps the image's size and position. Only
            // its orientation changes.
            IDO.SetGeometricBounds(Image, group);

            // Flipping can carry the image onto the page on the other side of the spread. Adding
            // the page's left bound to both x edges shifts it back by one page width.
            if (Image.MyParentPage().Side != Page.Side)
            {
                group[1] += Page.IDBound(1);
                group[3] += Page.IDBound(1);
                IDO.SetGeometricBounds(Image, group);
            }
        }

        /// <summary>
        /// See <see cref="IDUtilities.GetBodyFrames(Page)"/>
        /// </summary>
        protected static List<IDTextFrame> GetBodyFrames(InDesign.Page page, bool throwIfNotFound = true)
        {
            List<IDTextFrame> textFrames = page.GetBodyFrames();

            // With throwIfNotFound false, an empty list is returned for the caller to handle.
            if (textFrames.Count == 0 & throwIfNotFound)
            {
                string frameNotFound = $"Page {page.Name} doesn't have any body frames. You could try deleting the page or creating the document again.";
                string notFoundLocalized = string.Format(Localizer.Str("Page {0} doesn't have any body frames. You could try deleting the page or creating the document again."), page.Name);

                throw new InvalidPADataException(frameNotFound, notFoundLocalized);
            }

            return textFrames;
        }

        protected static Bounds CalculateInColumnColumnBounds(IDTextFrame[] bodyFrames, double[] groupBounds, double gutterWidth, bool isStudyBible, int presetColumnCount)
        {
            double[] inColumnCalculatedBounds;
            double[] columnBounds1, columnBounds2;
            bool isTwoColumns = false;

            if (isStudyBible)
            {
                IDTextFrame textFrame = bodyFrames[0];
                // Each column gets its own bounds array, because the two are changed independently
                // just below.
                columnBounds1 = textFrame.IDGeometricBounds();
                columnBounds2 = textFrame.IDGeometricBounds();
                if (presetColumnCount == 2)
                {
                    // This splits one study bible frame into two columns around its midpoint,
                    // leaving a gutter between them. For left 0, right 200 and gutter 10: the
                    // first column's right edge is (200 - 10) / 2 = 95, and the second column's
                    // left edge is (200 + 10) / 2 = 105.
                    double newRight = ((columnBounds1[1] + columnBounds1[3]) - gutterWidth) / 2;
                    double newLeft = ((columnBounds2[1] + columnBounds2[3]) + gutterWidth) / 2;
                    columnBounds1[3] = newRight;
                    columnBounds2[1] = newLeft;
                    isTwoColumns = true;
                }
            }
            else if (bodyFrames.Length == 2) // The page has two columns - this is the second frame we get the bounds ...
            {
                // Frames are ordered by their left edge (index 1), so textColumn1 is always the
                // leftmost column, whatever order GetBodyFrames returns them in.
                IDTextFrame textColumn1 = bodyFrames[0].IDGeometricBound(1) < bodyFrames[1].IDGeometricBound(1) ?
                    bodyFrames[0] : bodyFrames[1];
                IDTextFrame textColumn2 = textColumn1.Index != bodyFrames[0].Index ? bodyFrames[0] : bodyFrames[1];
                columnBounds1 = textColumn1.IDGeometricBounds();
                columnBounds2 = textColumn2.IDGeometricBounds();
                isTwoColumns = true;
            }
            else
            {
                IDTextFrame textFrame = bodyFrames[0];
                columnBounds1 = textFrame.IDGeometricBounds();
                columnBounds2 = textFrame.IDGeometricBounds();
            }

            if (!isTwoColumns)
            {
                inColumnCalculatedBounds = columnBounds1;
            }
            else if (MathUtilities.PrettyDarnClose(groupBounds[3] - groupBounds[1], columnBounds2[3] - columnBounds1[1]))
            {
                // If the page is single column anyway or the image is the width of both columns on a 2 column page
                // use the whole type area regardless of the resulting width of the columns. We don't need to worry
                // about how big the intersection might be.
                inColumnCalculatedBounds = columnBounds1;
                // This writes into columnBounds1's array. That array is local to this call, so the
                // frame itself is not changed.
                inColumnCalculatedBounds[3] = columnBounds2[3];
            }
            else if (GeometryUtilities.GbIntersection(columnBounds2, groupBounds) == null)
            {
                // If the smaller column's available width is bigger than the image's width just use the smaller width since that
                // ensures we won't jump into the other column.
                inColumnCalculatedBounds = columnBounds1;
            }
            else if (GeometryUtilities.GbIntersection(columnBounds1, groupBounds) == null)
            {
                // Assume if there is enough space in the smaller column and the image is off to the side then they want
                // used the whole of the space (including the bigger column's). This used to be in the onpage column, but this
                // means that anchored images that are positioned to a side in the smaller column react as we expect them to when
                // ranged, even though their position might be changed several several times due to other ranging decisions.
                inColumnCalculatedBounds = columnBounds2;
            }
            else if ((columnBounds1.GbIntersection(groupBounds)).GbArea() >= (columnBounds2.GbIntersection(groupBounds)).GbArea())
            {
                // Use the first column. If this intersects there it's definitely inside the column.
                inColumnCalculatedBounds = columnBounds1;
            }
            else // must intersect the second column
            {
                inColumnCalculatedBounds = columnBounds2;
            }

            return Bounds.FromIDBounds(inColumnCalculatedBounds);
        }

        protected static Bounds CalculatePageColumnBounds(IDTextFrame[] bodyFrames)
        {
            Bounds inColumnCalculatedBounds;

            if (bodyFrames.Length == 2) // The page has two columns - this is the second frame we get the bounds ...
            {
                IDTextFrame textColumn1 = bodyFrames[0].IDGeometricBound(1) < bodyFrames[1].IDGeometricBound(1) ?
                    bodyFrames[0] : bodyFrames[1];
                IDTextFrame textColumn2 = textColumn1.Index != bodyFrames[0].Index ? bodyFrames[0] : bodyFrames[1];
                double[] onPageBounds = textColumn1.IDGeometricBounds();
                onPageBounds[3] = textColumn2.IDGeometricBound(3);
                inColumnCalculatedBounds = Bounds.FromIDBounds(onPageBounds);
            }
            else
            {
                // With one frame, or more than two, only the first frame's bounds are used.
                inColumnCalculatedBounds = bodyFrames[0].Bounds;
            }

            return inColumnCalculatedBounds;
        }

        protected virtual Point CalculateTopLeftPoint((HorizontalPosition, VerticalPosition) position, Bounds containerBounds,
            double columnBottom, Bounds groupBounds, bool isStudyBible)
        {
            Bounds calculatedCoordinates;
            switch (position.Item1)
            {
                case HorizontalPosition.Left:
                    calculatedCoordinates = groupBounds.TranslateWithLeftAt(containerBounds.Left);
                    break;
                case HorizontalPosition.Center:
                    calculatedCoordinates = groupBounds.TranslateCentreXTo(containerBounds.CentreX);
                    break;
                case HorizontalPosition.Right:
                    calculatedCoordinates = groupBounds.TranslateWithRightAt(containerBounds.Right);
                    break;
                // An unrecognised horizontal position leaves the x coordinate where it was. An
                // unrecognised vertical position likewise leaves y unchanged.
                default:
                    calculatedCoordinates = groupBounds;
                    break;
            }

            switch (position.Item2)
            {
                case VerticalPosition.Top:
                    calculatedCoordinates = calculatedCoordinates.WithTop(
                        containerBounds.Top);
                    break;
                case VerticalPosition.Center:
                    // This top edge centres the group between the container top and the column
                    // bottom. For top 20, bottom 220 and height 50: (20 + 220 - 50) / 2 = 95, so
                    // the group spans 95 to 145 and its centre is 120.
                    double targetBottomLeft = ((containerBounds.Top) + columnBottom - groupBounds.Height) / 2;
                    calculatedCoordinates = calculatedCoordinates.TranslateWithTopAt(targetBottomLeft);
                    break;
                case VerticalPosition.Bottom:
                    calculatedCoordinates = calculatedCoordinates.TranslateWithBottomAt(columnBottom);
                    break;
            }

            return calculatedCoordinates.TopLeft;
        }

        public void GetSizeSettings(ref string setting, ref string x, ref string y, ref bool maintainAspectRatio)
        {
            string groupLabel = Group.Label;
            base.GetSizeSettings(ref setting, ref x, ref y, ref maintainAspectRatio, ref groupLabel);
            // The base method may rewrite the label, so the possibly changed copy is written back
            // to the group.
            Group.Label = groupLabel;
        }

        protected void NudgeIllustrationToClosestBaseline(bool mustMoveUp)
        {
            Group.SetFrameBottomToClosestBaselineGrid(Page, false, mustMoveUp, true, PADocument.Preferences);
        }

        /// <summary>
        /// Determines whether this illustration intersects ANY other columns - if so return that column, otherwise null.
        /// </summary>
        public IDTextFrame? IllustrationIsNotInOtherCol()
        {
            List<IDTextFrame> frames = Page.GetBodyFrames();

            // This assumes the page has at least two body frames. With fewer, the index of 1
            // throws.
            double[] col1 = frames[0].IDGeometricBounds();
            double[] col2 = frames[1].IDGeometricBounds();

            double[] colGroup = Group.IDGeometricBounds();

            bool hasCol1 = col1.GbIntersection(colGroup) != null;
            bool hasCol2 = col2.GbIntersection(colGroup) != null;

            // The result is the column the group does not touch when it touches exactly one. When
            // it touches both columns or neither, the result is null.
            return hasCol1 && !hasCol2 ? frames[1] : hasCol2 && !hasCol1 ? frames[0] : null;
        }

        public override void RotateIllustration(bool rotateCCW, OperationOptions options)
        {
            ProcessAdjustment(() => RotateIllustration(rotateCCW, Group.Label), options);
        }

        /// <summary>
        /// Positions a text column [beneath a bottommost illustration]'s below it] and sets the in-column-bounds on it. No checks
        /// are performed about the bounds provided the text column.
        /// </summary>
        private void FitCaptionTextStartingAboveBottomMargin()
        {
            Caption.FitToContent(Page, DocPrefs);

            // Move to bottom of the group.
            Bounds imgBound = Caption.Bounds.TranslateWithTopAt(RectangleBounds.Bottom)
                .WithLeft(RectangleBounds.Left)
                .WithRight(RectangleBounds.Right);
            imgBound.SetOn(Caption.CaptionFrame);
        }

        /// <summary>
        /// Places the caption, if it exists, under the illustration and fits the caption area correctly. Rejection [of a user's input]
        /// mentions this method, though it is more general that this.
        /// </summary>
        public void PositionCaptionUnderIllustrationAndFitText()
        {
            Bounds rectangleBounds;

            // The image-to-caption gap is added to the rectangle only when the caption is visible
            // and has content. Otherwise the rectangle matches the image exactly.
            if (!Caption.IsEmpty && !Caption.IsHidden)
            {
                Bounds imgBound = ImageBounds;
                rectangleBounds = imgBound.WithBottomLowerBy(DocPrefs.ImageToCaptionSpace);
            }
            else
            {
                rectangleBounds = ImageBounds;
            }

            RectangleBounds = rectangleBounds;

            // A background might have existed behind the image, behind the caption, or both. If the background behind the image is
            // smaller than the background behind the caption (y-axis) then 'while fitting' InDesign seems to take the size of the
            // image background as the maximum size and scalesdown the text in the caption to fit the background. This looks bad and
            // it's inconsistent with what we report when appropriate, so clear overrides first since this also clears the background
            // (since it's also an override).

            Bounds captionFrameBounds = Bounds.Default();
            // The caption frame keeps its current height, sits directly under the rectangle, and
            // spans the rectangle's full width.
            captionFrameBounds = captionFrameBounds
                .WithBottom((RectangleBounds.Bottom) + CaptionBounds.Height)
                .WithTop(RectangleBounds.Bottom)
                .WithLeft(RectangleBounds.Left)
                .WithRight(RectangleBounds.Right);
            captionFrameBounds.SetOn(Caption.CaptionFrame);

            Rectangle.ClearObjectStyleOverrides();

            // Check that group is fully on page.
            double captionBottom = captionFrameBounds.Bottom;
            Bounds textMargin = Page.GetMarginBounds();

            // The fitting strategy depends on whether the caption's bottom would fall below the
            // page's bottom margin.
            if (captionBottom > textMargin.Bottom)
            {
                FitCaptionTextStartingBelowMargin();
            }
            else
            {
                FitCaptionTextStartingAboveBottomMargin();
            }
        }

        protected abstract void MoveXTo(HorizontalPosition position, bool inColumn);
        protected abstract void MoveYTo(VerticalPosition position, bool inColumn);

        /// <summary>
        /// Positions a text column [beneath an illustration]'s below it] and sets the in-column-bounds on it. No checks
        /// are performed about the bounds provided the text column.
        /// </summary>
        protected abstract void FitCaptionTextStartingBelowMargin();

        protected virtual void ProcessAdjustment(Action adjust, OperationOptions options)
        {
            // To reduce flicker the rectangle, image and caption are hidden until they're ready to look pretty.
            Group.Visible = false;

            adjust();

            // Before the effects of an illustration's adjustment (or possibly its suggested adjustment if this is a check and reports) are known
            // we need to assume that its bounds might change and move the its caption to some safe position that isn't on the page. This way the
            // fit command doesn't result in the caption spilling outside its column.
            PositionCaptionUnderIllustrationAndFitText();

            Group.Visible = true;
        }

        public virtual IllustrationCaption HideCaption()
        {
            CaptionUtilities.SetupHiddenCaptionObjectStyle(Document);
            IDUtilities.ApplyObjectStyleToObject(Document, Caption.CaptionFrame, "ImageHiddenCaption", false, false);
            // The frame is shrunk to its minimum height first, so that fitting the rectangle to
            // content afterwards leaves only a sliver for the hidden caption.
            Caption.CaptionFrame.SetFrameHeightToMinimumAllowedSize();

            Rectangle.Fit(idFitOptions.idFrameToContent);

            // Translate the caption so that it is facing the image.
            Bounds captionFrameBounds = Caption.CaptionFrame.Bounds;
            // Only the frame's vertical position changes, placing its top at the image bottom. Its
            // width and x position are kept.
            captionFrameBounds = captionFrameBounds.TranslateWithTopAt(ImageBounds.Bottom);
            captionFrameBounds.SetOn(Caption.CaptionFrame);

            // If the caption was hidden this normally means that the user is deliberately requesting a hidden caption to preserve their
            // 'template' (with our without actual rejected text). We have to clear the background because PA removes the hidden object style
            // if captioned is reattached.
            Rectangle.ClearObjectStyleOverrides();

            return Caption;
        }

        public void ReleaseAnchor()
        {
            Group.AnchoredObjectSettings.ReleaseAnchoredObject();
        }

        public IllustrationGroup SetName(string name)
        {
            Name = name;
            return this;
        }

        public IllustrationGroup SetLabelFromImageBounds()
        {
            // This writes the six-field label that the constructor parses: width and height in
            // millimetres, then "Percentage", 100, 100 and True.
            Label = ImageBounds.Width.ConvertUnits(MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 1, Document)
                .ToString(CultureInfo.InvariantCulture)
                + "|"
                + ImageBounds.Height.ConvertUnits(MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 2, Document)
                .ToString(CultureInfo.InvariantCulture)
                + "|"
                + "Percentage|"
                + "100|"
                + "100|"
                + "True";
            return this;
        }

        public IllustrationGroup SetAppliedObjectStyle(string styleName)
        {
            IDUtilities.ApplyObjectStyleToObject(Document, Group, styleName, true, false);
            IDUtilities.RemoveRectangleBottomOffset(Group);
            IDUtilities.ClearNestedOverrides(Group, Document);
            return this;
        }

        public virtual IllustrationCaption ShowCaption()
        {
            InDesign.Document doc = Page.IDParent().Parent;
            CaptionUtilities.SetupHiddenCaptionObjectStyle(Document);
            IDUtilities.ApplyObjectStyleToObject(doc, Caption.CaptionFrame, "ImageCaption", false, false);
            IDUtilities.ApplyObjectStyleToObject(doc, Rectangle, "ImageRectangle", false, false);
            PositionCaptionUnderIllustrationAndFitText();
            return Caption;
        }

        public override void ShowHideCaption(bool showCaption)
        {
            if (showCaption)
            {
                ShowCaption();
            }
            else
            {
                HideCaption();
            }
        }
        public override void SaveSizeSettings(string setting, string x, string y, bool maintainAspectRatio)
        {
            string originalFormattedXMMs = OriginalXMMs.ToString(CultureInfo.InvariantCulture),
                originalFormattedYMMs = OriginalYMMs.ToString(CultureInfo.InvariantCulture);

            // The original size in millimetres is preserved in the label alongside the new
            // settings, using the invariant culture so that it parses back the same way.
            Group.Label = BaseSaveSizeSettings(setting, x, y, maintainAspectRatio, originalFormattedXMMs, originalFormattedYMMs);
        }

        public bool OverlapsWith(IllustrationGroup other)
        {
            // A group is never reported as overlapping itself.
            if (ReferenceEquals(this, other))
            {
                return false;
            }

            return Bounds.OverlapsWith(other.Bounds);
        }

        public ValidationResult ValidatePositions(Bounds imageBounds, Bounds rectangleBounds, Bounds captionBounds, double tolerance)
        {
            var result1 = ValidateImagePosition(Image, imageBounds, tolerance);
            var result2 = ValidateRectanglePosition(Rectangle, rectangleBounds, tolerance);
            var result3 = ValidateCaptionPosition(Caption.CaptionFrame, captionBounds, tolerance);
            // The non-short-circuit & evaluates all three checks, so every mismatch is validated
            // rather than only the first.
            return result1 & result2 & result3;
        }

        public static ValidationResult ValidateImagePosition(object imageObject, Bounds imageBounds, double tolerance)
        {
            return Validator.ValidateObjectBounds(imageObject, imageBounds, tolerance, "Image was not in the expected location.");
        }

        public static ValidationResult ValidateRectanglePosition(Rectangle rectangle, Bounds rectangleBounds, double tolerance)
        {
            return Validator.ValidateObjectBounds(rectangle, rectangleBounds, tolerance, "Rectangle was not in the expected location.");
        }

        public static ValidationResult ValidateCaptionPosition(IDTextFrame captionFrame, Bounds captionBounds, double tolerance)
        {
            return Validator.ValidateObjectBounds(captionFrame, captionBounds, tolerance, "Caption was not in the expected location.");
        }

        public InvalidPADataException AnchorNotFoundException()
        {
            string errorString = $"The anchor for illustration {FullLinkID} cannot be found. Please anchor the illustration in the text. Alternatively you could check that anchors have been released and try again.";

            string localized = string.Format(Localizer.Str("The anchor for illustration {0} cannot be found. Please anchor the illustration in the text. Alternatively you could check that anchors have been released and try again."), FullLinkID);
            return new InvalidPADataException(errorString, localized);
        }
    }
}
