/*
 * Helpers that turn hidden illustration text into illustration entries, place image and caption
 * files into InDesign frames, put illustrations on the pages where their tags sit, and store
 * illustration groups in InDesign libraries. GatherFigFieldsInObject reads hidden
 * "HiddenIllustration" text from an object and builds a dictionary keyed by "fig" plus each link
 * id; InsertIllustrationsOnPage walks such a dictionary for one page and calls back into the
 * caller to add each illustration. Placing goes through PlaceImageFileInRectangle and
 * CreateAndPlaceFigCaptionFile, which turn InDesign COM error codes into InvalidPADataException
 * messages, each built in a logged form and a localized form. CalculateIllustrationWidth derives
 * the width an illustration may take from its size, page margins, text frame columns or a "sbar"
 * frame definition.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using InDesign;
using NetLoc;
using PtxUtils;
using System.Text.RegularExpressions;
using Group = InDesign.Group;
using IText = InDesign.Text;
using static PublishingAssistant.Utilities.IDUtilities;
using System.Windows.Forms;
using PublishingAssistant.Illustrations;
using static PublishingAssistant.Utilities.CaptionUtilities;
using PublishingAssistant.Documents;
using static PublishingAssistant.MeasuringUnits;
using static PublishingAssistant.Utilities.UnitUtilities;
using SIL.Extensions;
using PublishingAssistant.Extensions;
using static PublishingAssistant.Extensions.IDCollectionExtensions;
using static PublishingAssistant.Extensions.IDExtensionsForSBAssets;
using PublishingAssistant.StudyBible;
using PublishingAssistant.PALibraries;

namespace PublishingAssistant.Utilities
{
    /// <summary>
    /// All members are static, and the class holds no state of its own.
    /// </summary>
    public class IllustrationUtilities
    {
        /// <summary>
        /// Determines whether the specified illustration is a duplicate.
        /// </summary>
        /// <exception cref="InvalidPADataException">
        /// There are two illustrations in this document with the same identification code: "i{0}". You may need to create this document again.
        /// </exception>
        private static void EnsureIsNotDuplicate(Illustration illustration, Dictionary<string, Illustration> figFieldCollection)
        {
            // The key is "fig" plus the link id, while the message shows "i" plus the link id;
            // with LinkID "12" the key is "fig12" and the user sees "i12".
            string key = "fig" + illustration.LinkID;
            if (figFieldCollection.ContainsKey(key))
            {
                string messageToLog = String.Format("There are two illustrations in this document with the same identification code: \"{0}\". You may need to create this document again.", "i" + illustration.LinkID);
                string messageToIsolate = String.Format(Localizer.Str("There are two illustrations in this document with the same identification code: \"{0}\". You may need to create this document again."), "i" + illustration.LinkID);
                throw new InvalidPADataException(messageToLog, messageToIsolate);
            }
        }

        /// <summary>
        /// Creates the illustrations from hidden texts.
        /// </summary>
        private static Dictionary<string, Illustration> CreateIllustrationsFromHiddenTexts(List<TextMetadata> hiddenTexts, Job job)
        {
            // Only entries whose Parse returns true are added, so hidden text that fails to parse
            // is dropped without any message.
            Dictionary<string, Illustration> figFields = new Dictionary<string, Illustration>();
            foreach (TextMetadata textMetadata in hiddenTexts)
            {
                Illustration f = new IllustrationInfo(textMetadata, job);
                bool success = f.Parse();
                string key = "fig" + f.LinkID;

                // A second entry with the same link id throws through EnsureIsNotDuplicate instead
                // of letting Dictionary.Add raise its own duplicate key error.
                if (success)
                {
                    EnsureIsNotDuplicate(f, figFields);
                    figFields.Add(key, f);
                }
            }
            return figFields;
        }

        /// <summary>
        /// Gathers the fig fields in object.
        /// </summary>
        public static IllustrationCollection GatherFigFieldsInObject(
            object obj,
            Job job,
            BreakingChanges breakingChanges,
            PADocPreferences docPreferences,
            Dictionary<string, Illustration> existingFigs = null)
        {
            // When existingFigs is given, the new entries are added to the caller's own
            // dictionary, so the caller sees them after the call as well.
            Dictionary<string, Illustration> figFields = existingFigs ?? new Dictionary<string, Illustration>();

            // This may be for the (empty or nonempty) pasteboard, a (nonempty) text frame, etc:
            if (obj == null || IDO.Contents(obj).Length == 0)
                return ToCollection(figFields);

            // Only hidden text of the "HiddenIllustration" kind is taken from the object, and
            // breakingChanges is passed on to the extraction.
            List<TextMetadata> textMetadatas = TextMetadataUtilities.ExtractTextMetadata(obj, "HiddenIllustration", breakingChanges);
            Dictionary<string, Illustration> hiddenTextIllustrations = CreateIllustrationsFromHiddenTexts(textMetadatas, job);
            // The duplicate check inside CreateIllustrationsFromHiddenTexts only compares the new
            // entries with each other, not with the entries that existingFigs already holds.
            figFields.AddRange(hiddenTextIllustrations);

            // The collection is built from a new dictionary, and each value is cast to
            // IllustrationInfo.
            return ToCollection(figFields);
        }

        // The fig fields are made as IllustrationInfo (CreateIllustrationsFromHiddenTexts).
        private static IllustrationCollection ToCollection(Dictionary<string, Illustration> figFields) =>
            new IllustrationCollection(figFields.ToDictionary(f => f.Key, f => (IllustrationInfo)f.Value));
        /// <summary>
        /// Places the image file in the given rectangle and returns the placed item.
        /// </summary>
        public static object PlaceImageFileInRectangle(InDesign.Rectangle rectangle, string fileName)
        {
            try
            {
                object sto = null;
                // Place runs inside RunWithIDWarning, and its result is kept in sto so that its
                // first item can be taken once the call returns.
                IDWarningUtilities.RunWithIDWarning(() => sto = rectangle.Place(fileName, false));
                var item = IDO.FirstItem(sto);
                // Placing a text file into the rectangle yields a Story rather than an image, and
                // that case is reported to the user as an error.
                if (item is Story)
                {
                    string messageToLog = String.Format("{0} does not contain a illustration; it contains text. Try downloading it again.", fileName);
                    string messageToIsolate = String.Format(Localizer.Str("{0} does not contain a illustration; it contains text. Try downloading it again."), fileName);
                    throw new InvalidPADataException(messageToLog, messageToIsolate);
                }
                return item;
            }
            catch (COMException ex)
            {
                // Each COM error code listed below is turned into an InvalidPADataException with a
                // message naming the file; a code that matches none of them falls through to the
                // rethrow at the end.
                if (ex.ErrorCode == 10753 || ex.ErrorCode == 37382)
                {
                    string messageToLog = String.Format(
                        "InDesign could not read {0}. Try opening and " +
                        "saving it with a graphics editor. If this is a TIFF file it should not be compressed.",
                        fileName);
                    string messageToIsolate = String.Format(Localizer.Str(
                        "InDesign could not read {0}. Try opening and " +
                        "saving it with a graphics editor. If this is a TIFF file it should not be compressed."),
                        fileName);
                    throw new InvalidPADataException(messageToLog, messageToIsolate);
                }
                if (ex.ErrorCode == 5890)
                {
                    string messageToLog = String.Format("InDesign could not read {0}. The image may be damaged or incompatible. Try saving the image with different settings.", fileName);
                    string messageToIsolate = String.Format(Localizer.Str("InDesign could not read {0}. The image may be damaged or incompatible. Try saving the image with different settings."), fileName);
                    throw new InvalidPADataException(messageToLog, messageToIsolate);
                }
                if (ex.ErrorCode == 29441)
                {
                    string messageToLog = String.Format(
                        "InDesign tried to place {0} but doesn't know how to " +
                        "place a file of this type.",
                        fileName);
                    string messageToIsolate = String.Format(Localizer.Str(
                        "InDesign tried to place {0} but doesn't know how to " +
                        "place a file of this type."),
                        fileName);
                    throw new InvalidPADataException(messageToLog, messageToIsolate);
                }
                // This code gets its specific message only when the file is an InDesign document
                // (.indd, compared without regard to case); for any other file type it reaches the
                // generic rethrow.
                if (ex.ErrorCode == 29442 &&
                    fileName.EndsWith(".indd", StringComparison.InvariantCultureIgnoreCase))
                {
                    string messageToLog = String.Format(
                        "InDesign tried to place {0} but it might be corrupted or " +
                        "it might be from a later version of InDesign.",
                        fileName);
                    string messageToIsolate = String.Format(Localizer.Str(
                        "InDesign tried to place {0} but it might be corrupted or " +
                        "it might be from a later version of InDesign."),
                        fileName);
                    throw new InvalidPADataException(messageToLog, messageToIsolate);
                }

                // Code 2 is turned into a QuietPACancel, and CreateAndPlaceFigCaptionFile likewise
                // passes over code 2 when it places a caption.
                if (ex.ErrorCode == 2)
                {
                    throw new QuietPACancel("The user cancelled the operation.");
                }
                // The file name is logged before the original exception is rethrown unchanged, so
                // the stack trace is kept.
                ErrorUtils.LogParameters(fileName);
                // No wrapper at this level; let the exception thrower decide what level of localization gets used:
                throw;
            }
        }
        #region CaptionUtilities
        /// <summary>
        /// Creates and places fig caption file.
        /// </summary>
        public static bool CreateAndPlaceFigCaptionFile(Job job, IDTextFrame tf, Illustration f, InDesign.Document idDoc, PADocPreferences docPreferences, InDesign.Page page)
        {
            // creates a temp caption file from the illustration caption and
            // reference, places it and applies the object style.
            string captionText = "";
            // The temporary file sits in the folder of the active document, not of idDoc, and it
            // is overwritten each time a caption is placed.
            string tempCaptionFile = Path.Combine(PAGlobal.IDApp.ActiveDocument.FilePath, "temp_caption.txt");
           
            if (f.Caption.Length > 0)
            {
                // caption information
                captionText = f.Caption;
            }
            // The reference is added only when one exists and ShowFigReference is on, and then
            // either the caption is not blank or the IllustrationReferenceOnlyWithCaption breaking
            // change is off. For example, caption "Jesus teaching" with reference "MAT 5:1"
            // becomes "Jesus teaching (" + localized reference + ")".
            if (f.Reference.Length > 0 && docPreferences.ShowFigReference && (captionText.Trim().Length > 0 || !BreakingChanges.GetValue(job.JobSpecs.GetSavedSpecs(), BreakingChangesEnum.IllustrationReferenceOnlyWithCaption)))
            {
                // prepare reference information
                captionText = captionText + " (" + Utilities.ReferenceUtilities.LocalizeReference(f.Reference, docPreferences) + ")";
            }

            // Any non-empty text takes the placed-caption path, even when it is a reference alone.
            if (captionText.Length > 0)
            {
                // place caption text frame
                captionText = Utilities.TaggedTextUtilities.RemoveEscapeChars(captionText, true);
                // replace line breaks
                captionText = captionText.Replace("//", "\n");
                // FinalChanges is applied before CaptionChanges, so the caption table sees text
                // that the final table has already changed.
                captionText = ChangesTables.MapText(captionText, "FinalChanges", job, @"Caption");
                captionText = ChangesTables.MapText(captionText, "CaptionChanges", job, @"Caption");
                // The file is written as UTF-16 with a "<UNICODE-WIN>" header and a "caption"
                // paragraph style tag, which makes InDesign read it as tagged text with that style
                // applied.
                File.WriteAllText(tempCaptionFile, @"<UNICODE-WIN>" + "\r\n" + @"<ParaStyle:caption>" + captionText, Encoding.Unicode);
                try
                {
                    MyTextFramePlace(tf, tempCaptionFile);
                }
                catch (COMException ex)
                {
                    // Error code 2 is ignored here and the caption styling goes ahead; every other
                    // COM error is rethrown.
                    if (ex.ErrorCode != 2)
                    {
                        throw;
                    }
                }

                // Hidden captions get their own paragraph style and the minimum frame height,
                // while visible captions get the frame bottom fitted to the text on the page.
                if (docPreferences.HideCaptions)
                {
                    SetupHiddenCaptionParagraphStyle(idDoc);
                    ApplyObjectStyleToObject(idDoc, tf, "ImageHiddenCaption", false, false, false);
                    SetFrameHeightToMinimumAllowedSize(tf);
                }
                else
                {
                    ApplyObjectStyleToObject(idDoc, tf, "ImageCaption", false, false, false);
                    FitFrameBottomToText(tf, page, docPreferences);
                }
            }
            else
            {
                // A figure space (U+2007) stands in for the missing caption, so the frame still
                // holds text that the empty caption style can act on.
                tf.ParentStory.Contents = "\u2007";
                SetupEmptyCaptionParagraphStyle(idDoc);
                ApplyObjectStyleToObject(idDoc, tf, "ImageEmptyCaption", false, false, false);
                SetFrameHeightToMinimumAllowedSize(tf);
            }
            // The method returns true on every path that does not throw.
            return true;
        }
        #endregion

        /// <summary>
        /// Inserts the illustrations that belong on the parent page.
        /// </summary>
        /// <returns>a tuple holding the page an illustration was moved from (or null) and a bool that is false if the operation was stopped</returns>
        public static Tuple<InDesign.Page, bool> InsertIllustrationsOnPage(
            Dictionary<string, Illustration> figFields,
            Documents.PAPage parentPage,
            Func<Illustration, OperationOptions, bool> AddIllustration,
            OperationOptions options)
        {
            // Holds the page that an illustration was taken from when it was moved; it is returned
            // as soon as the moved illustration has been added again.
            InDesign.Page prevNewPage = null;
            InDesign.Page pageWeWant = parentPage.IDPage;
            foreach (KeyValuePair<string, Illustration> kvp in figFields)
            {
                // Cancellation is checked once for each illustration, and once more before any
                // move is made.
                CancelUtilities.CheckCancel();
                Illustration figure = kvp.Value;
                // A figure without a file path is logged for this page and skipped, and the loop
                // carries on with the other figures.
                if (figure.FilePath == null)
                {
                    string wantedPageName = pageWeWant.Name;
                    string messageToLog = String.Format("Publishing Assistant could not find the illustration file " +
                        "\"{0}\" on your computer. It is needed for page \"{1}\".",
                        figure.ParatextFileName, wantedPageName);
                    string messageToIsolate = String.Format(Localizer.Str("Publishing Assistant could not find the " +
                        "illustration file \"{0}\" on your computer. It is needed for page " +
                        "\"{1}\"."), figure.ParatextFileName, wantedPageName);
                    parentPage.LogError(messageToLog, messageToIsolate, Localizer.Str("Publishing Assistant"), options);
                    continue;
                }
                bool toContinue;
                // A tag that sits in overset text has no page, so its figure is skipped.
                if (InOverflow(figure.illustrationTextMetadata.StartOffset))
                {
                    toContinue = false;
                }
                else
                {
                    // Only figures whose tag lies on the page being filled are handled, with pages
                    // compared by Id.
                    var d = MyParentPage(figure.illustrationTextMetadata.StartOffset);
                    toContinue = d != null && d.Id == pageWeWant.Id;
                }
                // A figure whose "fig" id is already on this page is left as it is.
                if (!toContinue ||
                    parentPage.ImageExistsOnPage("fig" + figure.LinkID))
                {
                    continue;
                }

                // An image with this id elsewhere in the document means the figure was put on
                // another page or on the pasteboard.
                object existingIllustration = parentPage.ImageInDocument("fig" + figure.LinkID);

                if (existingIllustration != null)
                {
                    // Problem: illustration exists, but not on the intended page
                    object existingIllustrationParent =
                        IDO.Parent(existingIllustration);
                    // The image's parent is its frame, and the frame's parent is checked for a
                    // Group; a frame that is not in a group takes the branch below.
                    Group illustrationGroup = IDO.Parent(existingIllustrationParent) as Group;
                    string hintOfProblem, hintOfProblemLoc;
                    // Every path in this branch throws, so finding an ungrouped image always stops
                    // the insertion; deleting a rectangle or polygon frame is followed by a
                    // request to run the insertion again.
                    if (illustrationGroup == null)
                    {
                        var p = MyParentPage(existingIllustrationParent);
                        hintOfProblem = p == null
                            ? $@"The tagging is wrong for illustration ""{figure.FigText}"". It is currently on the pasteboard. Would you like Publishing Assistant to delete it?"
                            : $@"The tagging is wrong for illustration ""{figure.FigText}"". It is currently on page ""{p.Name}"". Would you like Publishing Assistant to delete it?";
                        hintOfProblemLoc = p == null
                            ? String.Format(Localizer.Str(@"The tagging is wrong for illustration ""{0}"". It is currently on the pasteboard. Would you like Publishing Assistant to delete it?"), figure.FigText)
                            : String.Format(Localizer.Str(@"The tagging is wrong for illustration ""{0}"". It is currently on page ""{1}"". Would you like Publishing Assistant to delete it?"), figure.FigText, p.Name);
                        if (UI.TestableMessageBox(hintOfProblem, hintOfProblemLoc, Localizer.Str("Illustration Problem"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                        {
                            if (existingIllustrationParent is InDesign.Rectangle rect)
                            {
                                rect.Delete();
                                hintOfProblemLoc = Localizer.Str("Try inserting illustrations again.");
                                throw new InvalidPADataException("Try inserting illustrations again.", hintOfProblemLoc);
                            }
                            else if (existingIllustrationParent is Polygon poly)
                            {
                                poly.Delete();
                                hintOfProblemLoc = Localizer.Str("Try inserting illustrations again.");
                                throw new InvalidPADataException("Try inserting illustrations again.", hintOfProblemLoc);
                            }
                            // The user agreed to delete, but the frame is neither a Rectangle nor
                            // a Polygon, so nothing is deleted.
                            hintOfProblemLoc = Localizer.Str("This illustration is not a standard Publishing Assistant illustration, but it may be okay. If not, you should manually delete it.");
                            throw new InvalidPADataException("This illustration is not a standard Publishing Assistant illustration, but it may be okay. If not, you should manually delete it.", hintOfProblemLoc);
                        }

                        hintOfProblemLoc = Localizer.Str("You should fix the problem with this illustration and then try inserting illustrations again.");
                        throw new InvalidPADataException("You should fix the problem with this illustration and then try inserting illustrations again.", hintOfProblemLoc);
                    }
                    // A group with no parent page lies on the pasteboard, and the prompt text is
                    // built to say so.
                    if (MyParentPage(illustrationGroup) == null)
                    {
                        hintOfProblemLoc = (String.Format(Localizer.Str(@"Page ""{0}"" has a tag for illustration file ""{1}"" whose caption says ""{2}"". This illustration is currently located on the pasteboard. Is this" +
                            " OK?"), pageWeWant.Name, figure.ParatextFileName, figure.Caption + " (" + figure.Reference + ")") + "\r\n" +
                            "\r\n" + String.Format(Localizer.Str(@"Click ""Yes"" if this is correct. Click ""No"" to move it to page ""{0}"". Click ""Cancel"" to stop and correct this yourself."), pageWeWant.Name));
                        hintOfProblem = $@"Page ""{pageWeWant.Name}"" has a tag for illustration file ""{figure.ParatextFileName}"" whose caption says ""{figure.Caption + " (" + figure.Reference + ")"}"". This illustration is currently located on the pasteboard. Is this" +
                            " OK?" + " " + $@"Click ""Yes"" if this is correct. Click ""No"" to move it to page ""{pageWeWant.Name}"". Click ""Cancel"" to stop and correct this yourself.";
                    }
                    else
                    {
                        hintOfProblemLoc = (String.Format(Localizer.Str(@"Page ""{0}"" has a tag for illustration file ""{1}"" whose caption says ""{2}"". This illustration is currently located on page ""{3}"". Is this" +
                            " OK?"), pageWeWant.Name, figure.ParatextFileName, figure.Caption + " (" + figure.Reference + ")", MyParentPage(illustrationGroup).Name) + "\r\n" +
                            "\r\n" + String.Format(Localizer.Str(@"Click ""Yes"" if this is correct. Click ""No"" to move it to page ""{0}"". Click ""Cancel"" to stop and correct this yourself."), pageWeWant.Name));
                        hintOfProblem = $@"Page ""{pageWeWant.Name}"" has a tag for illustration file ""{figure.ParatextFileName}"" whose caption says ""{figure.Caption + " (" + figure.Reference + ")"}"". This illustration is currently located on page ""{MyParentPage(illustrationGroup).Name}"". Is this" +
                            " OK?" + " " + $@"Click ""Yes"" if this is correct. Click ""No"" to move it to page ""{pageWeWant.Name}"". Click ""Cancel"" to stop and correct this yourself.";
                    }

                    const string shortTitle = "Illustration may be wrongly placed!";
                    string shortTitleLoc = Localizer.Str(shortTitle);
                    // A true answer means the user accepts the current position, so the figure is
                    // left where it is; when the group is on the pasteboard, the wanted page's
                    // offset is passed as its current offset as well.
                    if (parentPage.AskUserAboutIllustration(hintOfProblem, hintOfProblemLoc,
                        shortTitleLoc, true,
                        existingIllustrationParent, pageWeWant.DocumentOffset, (MyParentPage(illustrationGroup) ?? pageWeWant).DocumentOffset,
                        options))
                        continue; // it is where it should be

                    // Check for cancellation before moving the illustration
                    CancelUtilities.CheckCancel();

                    // Move it
                    InDesign.Page existingIllustrationPage = MyParentPage(illustrationGroup);
                    // The place the image is being moved from is named in localized form and
                    // reused in both the confirmation prompt and the warning below.
                    string existingIllustrationParentStr = existingIllustrationPage == null
                        ? Localizer.Str("the pasteboard")
                        : String.Format(Localizer.Str("page {0}"), existingIllustrationPage.Name);
                    hintOfProblemLoc = (String.Format(Localizer.Str("Ok to delete image on {0} and reinsert it on page {1}?"), existingIllustrationParentStr, pageWeWant.Name));
                    hintOfProblem = $"Ok to delete image on" + " " + $"{existingIllustrationParentStr}" + " " + $"and reinsert it on page" + " " + $"{pageWeWant.Name}" + "?";
                    // Answering No here returns a false flag, which stops the whole operation
                    // rather than skipping this one figure.
                    if (UI.TestableMessageBox(hintOfProblem, hintOfProblemLoc, Localizer.Str("Move illustration"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
					{
                        // Warn when the illustration is moved away from an earlier page
                        if (existingIllustrationPage != null
                            && ParseUtilities.PageValue(existingIllustrationPage) < ParseUtilities.PageValue(pageWeWant))
                        {
                            // This warning is shown only when the image's current page has a lower
                            // PageValue than the wanted page, for example moving from page 3 to
                            // page 5.
                            hintOfProblemLoc = (String.Format(Localizer.Str("WARNING! Removing the image from {0} may reflow your text causing notes on that page to be incomplete and possibly even causing the \\fig tag to move off of the current page. Are you sure you want to move this image?"), existingIllustrationParentStr));
                            hintOfProblem = $"WARNING! Removing the image from {existingIllustrationParentStr} may reflow your text causing notes on that page to be incomplete and possibly even causing the \\fig tag to move off of the current page. Are you sure you want to move this image?";
                            if (UI.TestableMessageBox(hintOfProblem, hintOfProblemLoc, Localizer.Str("Move illustration"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                            {
                                return new Tuple<InDesign.Page, bool>(null, false);
                            }
                        }
                        // Null when the group was on the pasteboard; in that case the loop goes on
                        // after adding the figure instead of returning early.
                        prevNewPage = existingIllustrationPage;
                        // The whole group is deleted, not just the image, so AddIllustration
                        // builds it afresh on the wanted page.
                        illustrationGroup.Delete();
                    }
                    else
                    {
                        return new Tuple<InDesign.Page, bool>(null, false);
                    }
                }

                // A false result from the caller's AddIllustration stops the operation with a
                // false flag.
                if (!AddIllustration(figure, options))
                {
                    return new Tuple<InDesign.Page, bool>(null, false);
                }

                // Returning right after a move lets the caller deal with the page the image was
                // taken from, since its text may reflow; the remaining figures in the dictionary
                // are not visited in this call.
                if (prevNewPage != null)
                {
                    return new Tuple<InDesign.Page, bool>(prevNewPage, true);
                }
            }
            // Reached only when every figure was handled without a move from another page and
            // without a stop.
            return new Tuple<InDesign.Page, bool>(null, true);
        }

        /// <summary>
        /// Calculates the width available for the given illustration.
        /// </summary>
        public static double CalculateIllustrationWidth(
            Illustration illustration,
            InDesign.Page page,
            SBPageDefinition sbPageDefs)
        {
            // Width is in the document's units as returned by the IDBound and margin helpers;
            // "col" size gets a column-based width, and any other size gets the live width between
            // the page margins.
            double width;
            InDesign.Document document = page.IDParent().Parent;
            if (illustration.Size == "col")
            {
                IDTextFrame textFrame;

                // A figure without hidden text metadata has no tag position, so the width comes
                // from the page definition or from the first page's body frame.
                if (illustration.illustrationTextMetadata == null)
                {
                    if (sbPageDefs.FrameDefs.Keys.Contains("sbar"))
                    {
                        SBFrameProperties sbarProperties = sbPageDefs.FrameDefs["sbar"];
                        // The page width less its left and right margins is passed into the
                        // conversion together with the sidebar's fourth geometric bound, and the
                        // result replaces it.
                        width = (page.IDBound(3) - page.IDBound(1) - page.MarginPreferences.IDLeft() - page.MarginPreferences.IDRight());
                        width = ConvertStringValueToUnits(sbarProperties.SbfGeometricBounds[3],
                                     IDUnitsToMeasuringUnits(document.ViewPreferences.HorizontalMeasurementUnits), width, MuMillimeters);
                        // Converted width 170 with gutter 5 in a two-column sidebar gives (170 -
                        // 5) / 2 = 82.5; a one-column sidebar of width 170 gives 85.
                        if (sbarProperties.SbfCols > 1)
                            width = (width - ConvertStringValueToUnits(sbarProperties.Gutter,
                                 IDUnitsToMeasuringUnits(document.ViewPreferences.HorizontalMeasurementUnits), width, MuMillimeters)) / 2;
                        else
                            width = width / 2;
                    }
                    else
                    {
                        // Without a "sbar" definition, the body frame on the first page of the
                        // document stands in for the column width.
                        textFrame = GetFrameByLabel("body", document.Pages.IDFirst(), true);
                        width = textFrame.TextFramePreferences.IDTextColumnFixedWidth();
                        // A single-column frame yields half its fixed column width, for example
                        // 120 gives 60; with more columns the fixed column width is used as it is.
                        if (textFrame.TextFramePreferences.TextColumnCount == 1)
                            width = width / 2;
                        // else use width
                    }
                }
                else
                {
                    // The text frame that holds the figure's tag is used; when none is found, the
                    // first page's body frame is used instead.
                    textFrame = IDUtilities.MyParentTextFrame(illustration.illustrationTextMetadata.StartOffset);
                    if (textFrame == null)
                    {
                        textFrame = GetFrameByLabel("body", document.Pages.IDFirst(), true);
                    }
                    width = textFrame.TextFramePreferences.IDTextColumnFixedWidth();
                    if (textFrame.TextFramePreferences.TextColumnCount == 1)
                        width = width / 2;
                    // else use width
                }
            }
            else
            {
                // The difference of the two bounds is made positive, so their order does not
                // matter; bounds 0 and 210 with margins of 15 each give 210 - 15 - 15 = 180.
                width = page.IDBound(1) - page.IDBound(3);
                if (width < 0)
                    width = -width;
                width = width
                        - page.MarginPreferences.IDLeft()
                        - page.MarginPreferences.IDRight();
            }
            return width;
        }

        /// <summary>
        /// True only for the five placed content types InDesign uses for graphics and imported
        /// pages: images, PDF, EPS, PICT and imported pages.
        /// </summary>
        public static bool IsKnownImageType(object o)
        {
            return o is InDesign.Image || o is PDF || o is EPS || o is PICT || o is ImportedPage;
        }

        /// <summary>
        /// Changes the document's "ImageRectangle" object style in place so that it fits content to
        /// the top centre, and returns null when the document has no style by that name.
        /// </summary>
        public static InDesign.ObjectStyle AlignImageTopCentreInRectangle(InDesign.Document document)
        {
            const string objectStyleName = "ImageRectangle";
            foreach (InDesign.ObjectStyle currentObjectStyle in document.ObjectStyles)
            {
                if (currentObjectStyle.Name == objectStyleName)
                {
                    // Frame fitting must be enabled on the style for the fitting alignment set on
                    // the next line to take effect.
                    currentObjectStyle.EnableFrameFittingOptions = true;
                    currentObjectStyle.FrameFittingOptions.FittingAlignment = idAnchorPoint.idTopCenterAnchor;
                    return currentObjectStyle;
                }
            }
            return null;
        }

        public static InDesign.ObjectStyle AlignImageTopCentreInGroup(InDesign.Document document)
        {
            // Works like AlignImageTopCentreInRectangle, but on the "ImageGroup" object style.
            const string objectStyleName = "ImageGroup";
            foreach (InDesign.ObjectStyle currentObjectStyle in document.ObjectStyles)
            {
                if (currentObjectStyle.Name == objectStyleName)
                {
                    currentObjectStyle.EnableFrameFittingOptions = true;
                    currentObjectStyle.FrameFittingOptions.FittingAlignment = idAnchorPoint.idTopCenterAnchor;
                    return currentObjectStyle;
                }
            }
            return null;
        }
        /// <summary>
        /// The library item of an illustration (as NoteUtilities.CreateSideBarLibraryItem makes a
        /// sidebar's): its group is placed on the page, stored in the library and taken off again
        /// (nothing when it could not be placed).
        /// </summary>
        public static void CreateIllustrationLibraryItem(ManualInsertionItem mii, InDesign.Library library, SBPage sbPage, OperationOptions options)
        {
            // The group is built from the manual insertion item and placed on the page so that it
            // can be stored in the library.
            var group = sbPage.CreateGroupFromManualInsertionItemThenPlace(mii, IDUtilities.IMAGE_GROUP_STYLE_NAME, options);
            // A null group means nothing could be placed, so nothing is stored in the library.
            if (group == null)
                return;
            AddIllustrationGroupToLibrary(library, mii, group.Group);
            // The placed group is deleted once stored, so the page keeps no copy of it.
            group.Group.Delete();
        }

        /// <summary>
        /// Stores the group that includes the illustration in the library and sets the asset's key, type, reference and identifying text
        /// </summary>
        /// <param name="l"> The library to store the group in </param>
        /// <param name="mii"> Reference to asset traits </param>
        /// <param name="illustrationGroup"> InDesign element to store as InDesign library asset </param>
        public static void AddIllustrationGroupToLibrary(InDesign.Library l, ManualInsertionItem mii, Group illustrationGroup)
        {
            Asset libraryAsset = l.Store(illustrationGroup);
            // The asset key is the group's name, which MoveAssetByPlacing later looks up through
            // KeyGet when it checks the destination library for conflicts.
            libraryAsset.KeySet(illustrationGroup.Name);
            libraryAsset.TypeSet(AssetTypes.Fig);
            libraryAsset.ReferenceSet(mii.HiddenChapText);
            libraryAsset.IdentifyingTextSet(mii.illustrationInfoItem.Caption); // caption text
            // HiddenChapText is split on '|'; with "5|12" the asset is named "fig [5:12]", while
            // text without a '|' leaves the default asset name in place.
            var hiddenTextStringA = mii.HiddenChapText.Split('|');
            if (hiddenTextStringA.GetLength(0) > 1)
                libraryAsset.Name = "fig" + " [" + hiddenTextStringA[0] + ":" + hiddenTextStringA[1] + "]";// Chapter:verse to identify the library asset
        }
    }
}
