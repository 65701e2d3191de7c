/*
 * Turns four kinds of InDesign objects (object styles, pages, panels and paragraphs) into lists of
 * text lines for debug output. Each Print overload returns a header line from PrintLine for the
 * object itself, then one line per property. Each property line is a two-space indent, the
 * property name, "== ", and whatever string ErrorTrapper returns for a lambda that formats that
 * one property with PrintLine. Because the property reads sit inside lambdas, none of them runs
 * while the list is being built; each runs only when ErrorTrapper invokes its delegate. The
 * overloads share no state and can be called in any order.
 */
using System;
using System.Collections.Generic;

namespace PublishingAssistant
{
    public static partial class PADebug
    {
        /// <summary>
        /// Builds a 52-entry list for an object style: the PrintLine header plus 51 property lines,
        /// in alphabetical order by property name, so a new property is easiest to slot in by name.
        /// The compiler picks this overload by the static type at the call site, so an object style
        /// held in a variable of some other type will not reach it. Being private and static, it is
        /// callable only from within PADebug.
        /// </summary>
        static List<string> Print ( InDesign.ObjectStyle o )
        {
            // A null style yields a one-line list and stops here. Neither PrintLine(o) nor any
            // property lambda is reached, so no member is read through a null reference.
            if ( o == null )
                return new List<string>{ "(null)" };

            // Entries appear in the order written, with the header first. Each lambda captures o
            // and reads one property only when ErrorTrapper runs it, so formatting one property
            // and formatting the next are separate calls. C# concatenation treats a null
            // right-hand operand as empty. For example, if ErrorTrapper returned null for Label,
            // that entry would read "  Label== ".
            return new List<string>
            {
                PrintLine(o),
                "  AppliedParagraphStyle== " + ErrorTrapper(() => PrintLine(o.AppliedParagraphStyle)),
                "  ApplyNextParagraphStyle== " + ErrorTrapper(() => PrintLine(o.ApplyNextParagraphStyle)),
                "  BasedOn== " + ErrorTrapper(() => PrintLine(o.BasedOn)),
                "  BaselineFrameGridOptions== " + ErrorTrapper(() => PrintLine(o.BaselineFrameGridOptions)),
                "  BottomLeftCornerOption== " + ErrorTrapper(() => PrintLine(o.BottomLeftCornerOption)),
                "  BottomLeftCornerRadius== " + ErrorTrapper(() => PrintLine(o.BottomLeftCornerRadius)),
                "  BottomRightCornerOption== " + ErrorTrapper(() => PrintLine(o.BottomRightCornerOption)),
                "  BottomRightCornerRadius== " + ErrorTrapper(() => PrintLine(o.BottomRightCornerRadius)),
                "  EnableAnchoredObjectOptions== " + ErrorTrapper(() => PrintLine(o.EnableAnchoredObjectOptions)),
                "  EnableExportTagging== " + ErrorTrapper(() => PrintLine(o.EnableExportTagging)),
                "  EnableFill== " + ErrorTrapper(() => PrintLine(o.EnableFill)),
                "  EnableFrameFittingOptions== " + ErrorTrapper(() => PrintLine(o.EnableFrameFittingOptions)),
                "  EnableObjectExportAltTextOptions== " + ErrorTrapper(() => PrintLine(o.EnableObjectExportAltTextOptions)),
                "  EnableObjectExportEpubOptions== " + ErrorTrapper(() => PrintLine(o.EnableObjectExportEpubOptions)),
                "  EnableObjectExportTaggedPdfOptions== " + ErrorTrapper(() => PrintLine(o.EnableObjectExportTaggedPdfOptions)),
                "  EnableParagraphStyle== " + ErrorTrapper(() => PrintLine(o.EnableParagraphStyle)),
                "  EnableStoryOptions== " + ErrorTrapper(() => PrintLine(o.EnableStoryOptions)),
                "  EnableStroke== " + ErrorTrapper(() => PrintLine(o.EnableStroke)),
                "  EnableStrokeAndCornerOptions== " + ErrorTrapper(() => PrintLine(o.EnableStrokeAndCornerOptions)),
                "  EnableTextFrameAutoSizingOptions== " + ErrorTrapper(() => PrintLine(o.EnableTextFrameAutoSizingOptions)),
                "  EnableTextFrameBaselineOptions== " + ErrorTrapper(() => PrintLine(o.EnableTextFrameBaselineOptions)),
                "  EnableTextFrameGeneralOptions== " + ErrorTrapper(() => PrintLine(o.EnableTextFrameGeneralOptions)),
                "  EnableTextWrapAndOthers== " + ErrorTrapper(() => PrintLine(o.EnableTextWrapAndOthers)),
                "  EndCap== " + ErrorTrapper(() => PrintLine(o.EndCap)),
                "  EndJoin== " + ErrorTrapper(() => PrintLine(o.EndJoin)),
                "  FillColor== " + ErrorTrapper(() => PrintLine(o.FillColor)),
                "  FillTint== " + ErrorTrapper(() => PrintLine(o.FillTint)),
                "  FillTransparencySettings== " + ErrorTrapper(() => PrintLine(o.FillTransparencySettings)),
                "  FrameFittingOptions== " + ErrorTrapper(() => PrintLine(o.FrameFittingOptions)),
                "  GapColor== " + ErrorTrapper(() => PrintLine(o.GapColor)),
                "  GapTint== " + ErrorTrapper(() => PrintLine(o.GapTint)),
                "  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
                "  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
                "  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
                "  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
                "  Nonprinting== " + ErrorTrapper(() => PrintLine(o.Nonprinting)),
                "  OverprintFill== " + ErrorTrapper(() => PrintLine(o.OverprintFill)),
                "  OverprintStroke== " + ErrorTrapper(() => PrintLine(o.OverprintStroke)),
                "  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
                "  Preferences== " + ErrorTrapper(() => PrintLine(o.Preferences)),
                "  StoryPreferences== " + ErrorTrapper(() => PrintLine(o.StoryPreferences)),
                "  StrokeAlignment== " + ErrorTrapper(() => PrintLine(o.StrokeAlignment)),
                "  StrokeColor== " + ErrorTrapper(() => PrintLine(o.StrokeColor)),
                "  StrokeTint== " + ErrorTrapper(() => PrintLine(o.StrokeTint)),
                "  TextFramePreferences== " + ErrorTrapper(() => PrintLine(o.TextFramePreferences)),
                "  TextWrapPreferences== " + ErrorTrapper(() => PrintLine(o.TextWrapPreferences)),
                "  TopLeftCornerOption== " + ErrorTrapper(() => PrintLine(o.TopLeftCornerOption)),
                "  TopLeftCornerRadius== " + ErrorTrapper(() => PrintLine(o.TopLeftCornerRadius)),
                "  TopRightCornerOption== " + ErrorTrapper(() => PrintLine(o.TopRightCornerOption)),
                "  TopRightCornerRadius== " + ErrorTrapper(() => PrintLine(o.TopRightCornerRadius)),
                "  TransparencySettings== " + ErrorTrapper(() => PrintLine(o.TransparencySettings))
            };
        }

        /// <summary>
        /// Builds a 21-entry list for a page: the PrintLine header, then 20 property lines in
        /// alphabetical order, covering its items, master, section, geometry, identity and parent.
        /// The layout matches the other overloads, so output from different object kinds lines up
        /// in the same indented "Name== value" form.
        /// </summary>
        static List<string> Print ( InDesign.Page o )
        {
            // The header entry comes from PrintLine(o) directly, outside any ErrorTrapper call,
            // unlike the 20 property entries below it. Collection-valued properties such as
            // AllPageItems, PageItems and TextFrames each take a single line here. How much of
            // each collection appears on that line depends on what PrintLine produces for it.
            return new List<string>
            {
                PrintLine(o),
                "  AllGraphics== " + ErrorTrapper(() => PrintLine(o.AllGraphics)),
                "  AllPageItems== " + ErrorTrapper(() => PrintLine(o.AllPageItems)),
                "  AppliedMaster== " + ErrorTrapper(() => PrintLine(o.AppliedMaster)),
                "  AppliedSection== " + ErrorTrapper(() => PrintLine(o.AppliedSection)),
                "  Bounds== " + ErrorTrapper(() => PrintLine(o.Bounds)),
                "  DocumentOffset== " + ErrorTrapper(() => PrintLine(o.DocumentOffset)),
                "  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
                "  Events== " + ErrorTrapper(() => PrintLine(o.Events)),
                "  Groups== " + ErrorTrapper(() => PrintLine(o.Groups)),
                "  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
                "  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
                "  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
                "  MarginPreferences== " + ErrorTrapper(() => PrintLine(o.MarginPreferences)),
                "  MasterPageItems== " + ErrorTrapper(() => PrintLine(o.MasterPageItems)),
                "  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
                "  PageItems== " + ErrorTrapper(() => PrintLine(o.PageItems)),
                "  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
                "  Preferences== " + ErrorTrapper(() => PrintLine(o.Preferences)),
                "  Side== " + ErrorTrapper(() => PrintLine(o.Side)),
                "  TextFrames== " + ErrorTrapper(() => PrintLine(o.TextFrames))
            };
        }

        /// <summary>
        /// Builds a 7-entry list for a panel: the PrintLine header and six property lines
        /// (EventListeners, Events, Index, Name, Parent, Visible), in alphabetical order.
        /// </summary>
        static List<string> Print ( InDesign.Panel o )
        {
            // A null panel is reported as the single line "(null)", the same marker the object
            // style and paragraph overloads return, so callers can treat a null result the same
            // way for each of these kinds.
            if ( o == null )
                return new List<string>{ "(null)" };

            // Each property line is built the same way as in the other overloads. Only the label
            // text and the lambda body differ from line to line, so adding a property means
            // copying one line and changing both names together. If the label and the lambda's
            // property disagree, the output is mislabelled.
            return new List<string>
            {
                PrintLine(o),
                "  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
                "  Events== " + ErrorTrapper(() => PrintLine(o.Events)),
                "  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
                "  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
                "  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
                "  Visible== " + ErrorTrapper(() => PrintLine(o.Visible))
            };
        }

        /// <summary>
        /// Builds a 79-entry list for a paragraph: the PrintLine header plus 78 property lines, in
        /// alphabetical order. The lines cover style, font, spacing, indents, keep options, drop
        /// caps and shading, as well as the text collections inside the paragraph (Characters,
        /// Words, Lines, Texts, Tables and others). This is the longest of the four lists.
        /// </summary>
        static List<string> Print ( InDesign.Paragraph o )
        {
            // Returns the one-line "(null)" list for a null paragraph, so none of the 78 property
            // reads below is attempted.
            if ( o == null )
                return new List<string>{ "(null)" };

            return new List<string>
            {
                PrintLine(o),
                "  AlignToBaseline== " + ErrorTrapper(() => PrintLine(o.AlignToBaseline)),
                "  AllGraphics== " + ErrorTrapper(() => PrintLine(o.AllGraphics)),
                "  AllPageItems== " + ErrorTrapper(() => PrintLine(o.AllPageItems)),
                "  AppliedCharacterStyle== " + ErrorTrapper(() => PrintLine(o.AppliedCharacterStyle)),
                "  AppliedConditions== " + ErrorTrapper(() => PrintLine(o.AppliedConditions)),
                "  AppliedFont== " + ErrorTrapper(() => PrintLine(o.AppliedFont)),
                "  AppliedLanguage== " + ErrorTrapper(() => PrintLine(o.AppliedLanguage)),
                "  AppliedParagraphStyle== " + ErrorTrapper(() => PrintLine(o.AppliedParagraphStyle)),
                "  Ascent== " + ErrorTrapper(() => PrintLine(o.Ascent)),
                "  AutoLeading== " + ErrorTrapper(() => PrintLine(o.AutoLeading)),
                "  Baseline== " + ErrorTrapper(() => PrintLine(o.Baseline)),
                "  BaselineShift== " + ErrorTrapper(() => PrintLine(o.BaselineShift)),
                "  Characters== " + ErrorTrapper(() => PrintLine(o.Characters)),
                "  Composer== " + ErrorTrapper(() => PrintLine(o.Composer)),
                "  Contents== " + ErrorTrapper(() => PrintLine(o.Contents)),
                "  Descent== " + ErrorTrapper(() => PrintLine(o.Descent)),
                "  DesiredGlyphScaling== " + ErrorTrapper(() => PrintLine(o.DesiredGlyphScaling)),
                "  DesiredLetterSpacing== " + ErrorTrapper(() => PrintLine(o.DesiredLetterSpacing)),
                "  DesiredWordSpacing== " + ErrorTrapper(() => PrintLine(o.DesiredWordSpacing)),
                "  DropCapCharacters== " + ErrorTrapper(() => PrintLine(o.DropCapCharacters)),
                "  DropCapLines== " + ErrorTrapper(() => PrintLine(o.DropCapLines)),
                "  DropCapStyle== " + ErrorTrapper(() => PrintLine(o.DropCapStyle)),
                "  EndHorizontalOffset== " + ErrorTrapper(() => PrintLine(o.EndHorizontalOffset)),
                "  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
                "  Events== " + ErrorTrapper(() => PrintLine(o.Events)),
                "  FillColor== " + ErrorTrapper(() => PrintLine(o.FillColor)),
                "  FirstLineIndent== " + ErrorTrapper(() => PrintLine(o.FirstLineIndent)),
                "  FontStyle== " + ErrorTrapper(() => PrintLine(o.FontStyle)),
                "  Groups== " + ErrorTrapper(() => PrintLine(o.Groups)),
                "  HiddenTexts== " + ErrorTrapper(() => PrintLine(o.HiddenTexts)),
                "  HorizontalOffset== " + ErrorTrapper(() => PrintLine(o.HorizontalOffset)),
                "  HorizontalScale== " + ErrorTrapper(() => PrintLine(o.HorizontalScale)),
                "  Hyphenation== " + ErrorTrapper(() => PrintLine(o.Hyphenation)),
                "  IgnoreEdgeAlignment== " + ErrorTrapper(() => PrintLine(o.IgnoreEdgeAlignment)),
                "  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
                "  InsertionPoints== " + ErrorTrapper(() => PrintLine(o.InsertionPoints)),
                "  Justification== " + ErrorTrapper(() => PrintLine(o.Justification)),
                "  KeepAllLinesTogether== " + ErrorTrapper(() => PrintLine(o.KeepAllLinesTogether)),
                "  KeepFirstLines== " + ErrorTrapper(() => PrintLine(o.KeepFirstLines)),
                "  KeepLastLines== " + ErrorTrapper(() => PrintLine(o.KeepLastLines)),
                "  KeepLinesTogether== " + ErrorTrapper(() => PrintLine(o.KeepLinesTogether)),
                "  KeepWithNext== " + ErrorTrapper(() => PrintLine(o.KeepWithNext)),
                "  KeepWithPrevious== " + ErrorTrapper(() => PrintLine(o.KeepWithPrevious)),
                "  KerningMethod== " + ErrorTrapper(() => PrintLine(o.KerningMethod)),
                "  LastLineIndent== " + ErrorTrapper(() => PrintLine(o.LastLineIndent)),
                "  Leading== " + ErrorTrapper(() => PrintLine(o.Leading)),
                "  LeftIndent== " + ErrorTrapper(() => PrintLine(o.LeftIndent)),
                "  Length== " + ErrorTrapper(() => PrintLine(o.Length)),
                "  Lines== " + ErrorTrapper(() => PrintLine(o.Lines)),
                "  MaximumGlyphScaling== " + ErrorTrapper(() => PrintLine(o.MaximumGlyphScaling)),
                "  MaximumLetterSpacing== " + ErrorTrapper(() => PrintLine(o.MaximumLetterSpacing)),
                "  MaximumWordSpacing== " + ErrorTrapper(() => PrintLine(o.MaximumWordSpacing)),
                "  MinimumGlyphScaling== " + ErrorTrapper(() => PrintLine(o.MinimumGlyphScaling)),
                "  MinimumLetterSpacing== " + ErrorTrapper(() => PrintLine(o.MinimumLetterSpacing)),
                "  MinimumWordSpacing== " + ErrorTrapper(() => PrintLine(o.MinimumWordSpacing)),
                "  NoBreak== " + ErrorTrapper(() => PrintLine(o.NoBreak)),
                "  PageItems== " + ErrorTrapper(() => PrintLine(o.PageItems)),
                "  ParagraphShadingColor== " + ErrorTrapper(() => PrintLine(o.ParagraphShadingColor)),
                "  ParagraphShadingTint== " + ErrorTrapper(() => PrintLine(o.ParagraphShadingTint)),
                "  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
                "  ParentStory== " + ErrorTrapper(() => PrintLine(o.ParentStory)),
                "  ParentTextFrames== " + ErrorTrapper(() => PrintLine(o.ParentTextFrames)),
                "  PointSize== " + ErrorTrapper(() => PrintLine(o.PointSize)),
                "  Position== " + ErrorTrapper(() => PrintLine(o.Position)),
                "  RightIndent== " + ErrorTrapper(() => PrintLine(o.RightIndent)),
                "  RuleAbove== " + ErrorTrapper(() => PrintLine(o.RuleAbove)),
                "  RuleBelow== " + ErrorTrapper(() => PrintLine(o.RuleBelow)),
                "  SpaceAfter== " + ErrorTrapper(() => PrintLine(o.SpaceAfter)),
                "  SpaceBefore== " + ErrorTrapper(() => PrintLine(o.SpaceBefore)),
                "  StartParagraph== " + ErrorTrapper(() => PrintLine(o.StartParagraph)),
                "  Tables== " + ErrorTrapper(() => PrintLine(o.Tables)),
                "  TextColumns== " + ErrorTrapper(() => PrintLine(o.TextColumns)),
                "  TextFrames== " + ErrorTrapper(() => PrintLine(o.TextFrames)),
                "  TextStyleRanges== " + ErrorTrapper(() => PrintLine(o.TextStyleRanges)),
                "  Texts== " + ErrorTrapper(() => PrintLine(o.Texts)),
                "  Tracking== " + ErrorTrapper(() => PrintLine(o.Tracking)),
                "  VerticalScale== " + ErrorTrapper(() => PrintLine(o.VerticalScale)),
                "  Words== " + ErrorTrapper(() => PrintLine(o.Words))
            };
        }
    }
}
