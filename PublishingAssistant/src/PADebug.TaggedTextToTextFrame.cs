/*
 * Turns InDesign text objects into lists of readable strings for debugging. Each Print overload
 * takes one object. When the object is null it returns a single "(null)" entry. Otherwise it
 * returns a header line from PrintLine(o), then one "  Name== value" line for each property it
 * lists. Each property value is formatted by PrintLine inside a lambda passed to ErrorTrapper, so
 * the property is read only when ErrorTrapper runs that delegate, and ErrorTrapper decides what a
 * failing read produces. The overloads share no state; the compiler picks one by the argument's
 * static type, and entries keep the order written in each list.
 */
using System;
using System.Collections.Generic;

namespace PublishingAssistant
{
    /// <summary>
    /// Methods to aid debugging
    /// </summary>
    public static partial class PADebug
    {
        /// <summary>
        /// Describes the options used when importing tagged text. For a non-null object the result
        /// always has exactly five strings: the PrintLine header, then the Parent,
        /// RemoveTextFormatting, StyleConflict and UseTypographersQuotes lines in that order. The
        /// four property lines start with two spaces, which marks them off from the header. The
        /// method is private and static, so only members of PADebug can call it.
        /// </summary>
        static List<string> Print(InDesign.TaggedTextImportPreference o)
        {
            // Without this guard the lambdas below would dereference a null o whenever
            // ErrorTrapper ran them. Returning a one-element list keeps the return shape a list,
            // so a caller can append or print it the same way as a full result.
            if (o == null) return new List<string> { "(null)" };
            // The header calls PrintLine(o) directly rather than through ErrorTrapper, so anything
            // it throws leaves this method. Each property entry is its literal label joined by +
            // to whatever ErrorTrapper returns; for example, the second entry is "  Parent== "
            // followed by the text produced for o.Parent.
            return new List<string>
            {
                PrintLine(o),
                "  Parent== "+ErrorTrapper(()=>PrintLine(o.Parent)),
                "  RemoveTextFormatting== "+ErrorTrapper(()=>PrintLine(o.RemoveTextFormatting)),
                "  StyleConflict== "+ErrorTrapper(()=>PrintLine(o.StyleConflict)),
                "  UseTypographersQuotes== "+ErrorTrapper(()=>PrintLine(o.UseTypographersQuotes)),
            };
        }
        /// <summary>
        /// Dumps a range of text. The output covers its styling (font, styles, leading, indents,
        /// word, letter and glyph spacing limits, drop caps), its vertical metrics and offsets
        /// (Ascent, Descent, Baseline, HorizontalOffset), and the collections it holds, such as
        /// Characters, Words, Lines, Paragraphs, Tables and TextFrames. Each collection is passed
        /// whole to PrintLine, so how much of it appears is decided by PrintLine, not by this
        /// method.
        /// </summary>
        static List<string> Print(InDesign.Text o)
        {
            // Same null guard as the other overloads. A null Text yields the single "(null)" line
            // and no property is read.
            if (o == null) return new List<string> { "(null)" };
            // The entries are sorted by property name, and each lambda captures o. As a result,
            // none of the roughly sixty property reads happens while the list is built; each runs
            // only when ErrorTrapper invokes its delegate. To add a property, add one more line in
            // the same "  Name== " form so the output stays uniform.
            return new List<string>
            {
                PrintLine(o),
                "  AlignToBaseline== "+ErrorTrapper(()=>PrintLine(o.AlignToBaseline)),
                "  AllGraphics== "+ErrorTrapper(()=>PrintLine(o.AllGraphics)),
                "  AllPageItems== "+ErrorTrapper(()=>PrintLine(o.AllPageItems)),
                "  AppliedCharacterStyle== "+ErrorTrapper(()=>PrintLine(o.AppliedCharacterStyle)),
                "  AppliedConditions== "+ErrorTrapper(()=>PrintLine(o.AppliedConditions)),
                "  AppliedFont== "+ErrorTrapper(()=>PrintLine(o.AppliedFont)),
                "  AppliedLanguage== "+ErrorTrapper(()=>PrintLine(o.AppliedLanguage)),
                "  AppliedParagraphStyle== "+ErrorTrapper(()=>PrintLine(o.AppliedParagraphStyle)),
                "  Ascent== "+ErrorTrapper(()=>PrintLine(o.Ascent)),
                "  AutoLeading== "+ErrorTrapper(()=>PrintLine(o.AutoLeading)),
                "  Baseline== "+ErrorTrapper(()=>PrintLine(o.Baseline)),
                "  BaselineShift== "+ErrorTrapper(()=>PrintLine(o.BaselineShift)),
                "  Characters== "+ErrorTrapper(()=>PrintLine(o.Characters)),
                "  Composer== "+ErrorTrapper(()=>PrintLine(o.Composer)),
                "  Contents== "+ErrorTrapper(()=>PrintLine(o.Contents)),
                "  Descent== "+ErrorTrapper(()=>PrintLine(o.Descent)),
                "  DesiredGlyphScaling== "+ErrorTrapper(()=>PrintLine(o.DesiredGlyphScaling)),
                "  DesiredLetterSpacing== "+ErrorTrapper(()=>PrintLine(o.DesiredLetterSpacing)),
                "  DesiredWordSpacing== "+ErrorTrapper(()=>PrintLine(o.DesiredWordSpacing)),
                "  DropCapCharacters== "+ErrorTrapper(()=>PrintLine(o.DropCapCharacters)),
                "  DropCapLines== "+ErrorTrapper(()=>PrintLine(o.DropCapLines)),
                "  DropCapStyle== "+ErrorTrapper(()=>PrintLine(o.DropCapStyle)),
                "  EndHorizontalOffset== "+ErrorTrapper(()=>PrintLine(o.EndHorizontalOffset)),
                "  EventListeners== "+ErrorTrapper(()=>PrintLine(o.EventListeners)),
                "  Events== "+ErrorTrapper(()=>PrintLine(o.Events)),
                "  FillColor== "+ErrorTrapper(()=>PrintLine(o.FillColor)),
                "  FirstLineIndent== "+ErrorTrapper(()=>PrintLine(o.FirstLineIndent)),
                "  FontStyle== "+ErrorTrapper(()=>PrintLine(o.FontStyle)),
                "  Groups== "+ErrorTrapper(()=>PrintLine(o.Groups)),
                "  HiddenTexts== "+ErrorTrapper(()=>PrintLine(o.HiddenTexts)),
                "  HorizontalOffset== "+ErrorTrapper(()=>PrintLine(o.HorizontalOffset)),
                "  HorizontalScale== "+ErrorTrapper(()=>PrintLine(o.HorizontalScale)),
                "  Hyphenation== "+ErrorTrapper(()=>PrintLine(o.Hyphenation)),
                "  IgnoreEdgeAlignment== "+ErrorTrapper(()=>PrintLine(o.IgnoreEdgeAlignment)),
                "  Index== "+ErrorTrapper(()=>PrintLine(o.Index)),
                "  InsertionPoints== "+ErrorTrapper(()=>PrintLine(o.InsertionPoints)),
                "  Justification== "+ErrorTrapper(()=>PrintLine(o.Justification)),
                "  Leading== "+ErrorTrapper(()=>PrintLine(o.Leading)),
                "  LeftIndent== "+ErrorTrapper(()=>PrintLine(o.LeftIndent)),
                "  Length== "+ErrorTrapper(()=>PrintLine(o.Length)),
                "  Lines== "+ErrorTrapper(()=>PrintLine(o.Lines)),
                "  MaximumGlyphScaling== "+ErrorTrapper(()=>PrintLine(o.MaximumGlyphScaling)),
                "  MaximumLetterSpacing== "+ErrorTrapper(()=>PrintLine(o.MaximumLetterSpacing)),
                "  MaximumWordSpacing== "+ErrorTrapper(()=>PrintLine(o.MaximumWordSpacing)),
                "  MinimumGlyphScaling== "+ErrorTrapper(()=>PrintLine(o.MinimumGlyphScaling)),
                "  MinimumLetterSpacing== "+ErrorTrapper(()=>PrintLine(o.MinimumLetterSpacing)),
                "  MinimumWordSpacing== "+ErrorTrapper(()=>PrintLine(o.MinimumWordSpacing)),
                "  NoBreak== "+ErrorTrapper(()=>PrintLine(o.NoBreak)),
                "  PageItems== "+ErrorTrapper(()=>PrintLine(o.PageItems)),
                "  Paragraphs== "+ErrorTrapper(()=>PrintLine(o.Paragraphs)),
                "  Parent== "+ErrorTrapper(()=>PrintLine(o.Parent)),
                "  ParentStory== "+ErrorTrapper(()=>PrintLine(o.ParentStory)),
                "  ParentTextFrames== "+ErrorTrapper(()=>PrintLine(o.ParentTextFrames)),
                "  PointSize== "+ErrorTrapper(()=>PrintLine(o.PointSize)),
                "  Position== "+ErrorTrapper(()=>PrintLine(o.Position)),
                "  RightIndent== "+ErrorTrapper(()=>PrintLine(o.RightIndent)),
                "  SpaceAfter== "+ErrorTrapper(()=>PrintLine(o.SpaceAfter)),
                "  SpaceBefore== "+ErrorTrapper(()=>PrintLine(o.SpaceBefore)),
                "  Tables== "+ErrorTrapper(()=>PrintLine(o.Tables)),
                "  TextColumns== "+ErrorTrapper(()=>PrintLine(o.TextColumns)),
                "  TextFrames== "+ErrorTrapper(()=>PrintLine(o.TextFrames)),
                "  TextStyleRanges== "+ErrorTrapper(()=>PrintLine(o.TextStyleRanges)),
                "  Texts== "+ErrorTrapper(()=>PrintLine(o.Texts)),
                "  Tracking== "+ErrorTrapper(()=>PrintLine(o.Tracking)),
                "  VerticalScale== "+ErrorTrapper(()=>PrintLine(o.VerticalScale)),
                "  Words== "+ErrorTrapper(()=>PrintLine(o.Words)),
            };
        }
        /// <summary>
        /// Dumps one text column. Besides the shared text styling lines, it prints column-related
        /// properties such as SpanColumnType, CharacterDirection and GraphicLines. It leaves out
        /// the spacing and scaling limits, drop-cap, leading and point-size lines that the Text
        /// overload prints, so the two dumps cannot be compared line for line.
        /// </summary>
        static List<string> Print(InDesign.TextColumn o)
        {
            // A null column returns the lone "(null)" entry before PrintLine or any property read
            // is reached.
            if (o == null) return new List<string> { "(null)" };
            // As in the other overloads, the header comes first and every later entry starts with
            // two spaces. The entries share no state, so removing or reordering one line changes
            // only that line of output. The list holds exactly one string per initializer line
            // written here.
            return new List<string>
            {
                PrintLine(o),
                "  AllGraphics== "+ErrorTrapper(()=>PrintLine(o.AllGraphics)),
                "  AllPageItems== "+ErrorTrapper(()=>PrintLine(o.AllPageItems)),
                "  AppliedConditions== "+ErrorTrapper(()=>PrintLine(o.AppliedConditions)),
                "  AppliedCharacterStyle== "+ErrorTrapper(()=>PrintLine(o.AppliedCharacterStyle)),
                "  AppliedConditions== "+ErrorTrapper(()=>PrintLine(o.AppliedConditions)),
                "  AppliedFont== "+ErrorTrapper(()=>PrintLine(o.AppliedFont)),
                "  AppliedLanguage== "+ErrorTrapper(()=>PrintLine(o.AppliedLanguage)),
                "  AppliedParagraphStyle== "+ErrorTrapper(()=>PrintLine(o.AppliedParagraphStyle)),
                "  Ascent== "+ErrorTrapper(()=>PrintLine(o.Ascent)),
                "  Baseline== "+ErrorTrapper(()=>PrintLine(o.Baseline)),
                "  BaselineShift== "+ErrorTrapper(()=>PrintLine(o.BaselineShift)),
                "  CharacterDirection== "+ErrorTrapper(()=>PrintLine(o.CharacterDirection)),
                "  Characters== "+ErrorTrapper(()=>PrintLine(o.Characters)),
                "  Composer== "+ErrorTrapper(()=>PrintLine(o.Composer)),
                "  Contents== "+ErrorTrapper(()=>PrintLine(o.Contents)),
                "  Descent== "+ErrorTrapper(()=>PrintLine(o.Descent)),
                "  EndHorizontalOffset== "+ErrorTrapper(()=>PrintLine(o.EndHorizontalOffset)),
                "  FillColor== "+ErrorTrapper(()=>PrintLine(o.FillColor)),
                "  GraphicLines== "+ErrorTrapper(()=>PrintLine(o.GraphicLines)),
                "  Groups== "+ErrorTrapper(()=>PrintLine(o.Groups)),
                "  HiddenTexts== "+ErrorTrapper(()=>PrintLine(o.HiddenTexts)),
                "  HorizontalOffset== "+ErrorTrapper(()=>PrintLine(o.HorizontalOffset)),
                "  HorizontalScale== "+ErrorTrapper(()=>PrintLine(o.HorizontalScale)),
                "  Index== "+ErrorTrapper(()=>PrintLine(o.Index)),
                "  InsertionPoints== "+ErrorTrapper(()=>PrintLine(o.InsertionPoints)),
                "  Lines== "+ErrorTrapper(()=>PrintLine(o.Lines)),
                "  NoBreak== "+ErrorTrapper(()=>PrintLine(o.NoBreak)),
                "  PageItems== "+ErrorTrapper(()=>PrintLine(o.PageItems)),
                "  Paragraphs== "+ErrorTrapper(()=>PrintLine(o.Paragraphs)),
                "  Parent== "+ErrorTrapper(()=>PrintLine(o.Parent)),
                "  ParentStory== "+ErrorTrapper(()=>PrintLine(o.ParentStory)),
                "  ParentTextFrames== "+ErrorTrapper(()=>PrintLine(o.ParentTextFrames)),
                "  SpanColumnType== "+ErrorTrapper(()=>PrintLine(o.SpanColumnType)),
                "  Tables== "+ErrorTrapper(()=>PrintLine(o.Tables)),
                "  TextColumns== "+ErrorTrapper(()=>PrintLine(o.TextColumns)),
                "  TextFrames== "+ErrorTrapper(()=>PrintLine(o.TextFrames)),
                "  TextStyleRanges== "+ErrorTrapper(()=>PrintLine(o.TextStyleRanges)),
                "  Texts== "+ErrorTrapper(()=>PrintLine(o.Texts)),
                "  Words== "+ErrorTrapper(()=>PrintLine(o.Words)),
            };
        }
        /// <summary>
        /// Dumps default text settings, which are mostly paragraph and character formatting:
        /// hyphenation rules, keep options, kerning, rules above and below with their offsets and
        /// widths, tab stops and paragraph shading. Unlike the Text and TextColumn overloads, it
        /// prints no Contents and no content collections such as Characters or Paragraphs, so its
        /// output shows settings only.
        /// </summary>
        static List<string> Print(InDesign.TextDefault o)
        {
            // Guard against a null argument. The caller still gets a non-empty list, holding just
            // "(null)".
            if (o == null) return new List<string> { "(null)" };
            // This is the longest list here. Related groups stay together because the entries are
            // sorted by name: all the Hyphenate and Hyphenation entries sit next to each other, as
            // do all the RuleAbove and RuleBelow entries. Each value still goes through PrintLine
            // inside ErrorTrapper, so reading one property never depends on another.
            return new List<string>
            {
                PrintLine(o),
                "  AlignToBaseline== "+ErrorTrapper(()=>PrintLine(o.AlignToBaseline)),
                "  AppliedCharacterStyle== "+ErrorTrapper(()=>PrintLine(o.AppliedCharacterStyle)),
                "  AppliedFont== "+ErrorTrapper(()=>PrintLine(o.AppliedFont)),
                "  AppliedLanguage== "+ErrorTrapper(()=>PrintLine(o.AppliedLanguage)),
                "  AppliedParagraphStyle== "+ErrorTrapper(()=>PrintLine(o.AppliedParagraphStyle)),
                "  AutoLeading== "+ErrorTrapper(()=>PrintLine(o.AutoLeading)),
                "  BaselineShift== "+ErrorTrapper(()=>PrintLine(o.BaselineShift)),
                "  Capitalization== "+ErrorTrapper(()=>PrintLine(o.Capitalization)),
                "  CharacterAlignment== "+ErrorTrapper(()=>PrintLine(o.CharacterAlignment)),
                "  CharacterDirection== "+ErrorTrapper(()=>PrintLine(o.CharacterDirection)),
                "  CharacterRotation== "+ErrorTrapper(()=>PrintLine(o.CharacterRotation)),
                "  Composer== "+ErrorTrapper(()=>PrintLine(o.Composer)),
                "  DesiredGlyphScaling== "+ErrorTrapper(()=>PrintLine(o.DesiredGlyphScaling)),
                "  DesiredLetterSpacing== "+ErrorTrapper(()=>PrintLine(o.DesiredLetterSpacing)),
                "  DesiredWordSpacing== "+ErrorTrapper(()=>PrintLine(o.DesiredWordSpacing)),
                "  DropCapCharacters== "+ErrorTrapper(()=>PrintLine(o.DropCapCharacters)),
                "  DropCapLines== "+ErrorTrapper(()=>PrintLine(o.DropCapLines)),
                "  DropCapStyle== "+ErrorTrapper(()=>PrintLine(o.DropCapStyle)),
                "  FillColor== "+ErrorTrapper(()=>PrintLine(o.FillColor)),
                "  FirstLineIndent== "+ErrorTrapper(()=>PrintLine(o.FirstLineIndent)),
                "  FontStyle== "+ErrorTrapper(()=>PrintLine(o.FontStyle)),
                "  GridAlignFirstLineOnly== "+ErrorTrapper(()=>PrintLine(o.GridAlignFirstLineOnly)),
                "  HorizontalScale== "+ErrorTrapper(()=>PrintLine(o.HorizontalScale)),
                "  HyphenateAcrossColumns== "+ErrorTrapper(()=>PrintLine(o.HyphenateAcrossColumns)),
                "  HyphenateAfterFirst== "+ErrorTrapper(()=>PrintLine(o.HyphenateAfterFirst)),
                "  HyphenateBeforeLast== "+ErrorTrapper(()=>PrintLine(o.HyphenateBeforeLast)),
                "  HyphenateCapitalizedWords== "+ErrorTrapper(()=>PrintLine(o.HyphenateCapitalizedWords)),
                "  HyphenateLadderLimit== "+ErrorTrapper(()=>PrintLine(o.HyphenateLadderLimit)),
                "  HyphenateLastWord== "+ErrorTrapper(()=>PrintLine(o.HyphenateLastWord)),
                "  HyphenateWordsLongerThan== "+ErrorTrapper(()=>PrintLine(o.HyphenateWordsLongerThan)),
                "  Hyphenation== "+ErrorTrapper(()=>PrintLine(o.Hyphenation)),
                "  HyphenationZone== "+ErrorTrapper(()=>PrintLine(o.HyphenationZone)),
                "  HyphenWeight== "+ErrorTrapper(()=>PrintLine(o.HyphenWeight)),
                "  IgnoreEdgeAlignment== "+ErrorTrapper(()=>PrintLine(o.IgnoreEdgeAlignment)),
                "  Justification== "+ErrorTrapper(()=>PrintLine(o.Justification)),
                "  KeepAllLinesTogether== "+ErrorTrapper(()=>PrintLine(o.KeepAllLinesTogether)),
                "  KeepWithNext== "+ErrorTrapper(()=>PrintLine(o.KeepWithNext)),
                "  KerningMethod== "+ErrorTrapper(()=>PrintLine(o.KerningMethod)),
                "  Leading== "+ErrorTrapper(()=>PrintLine(o.Leading)),
                "  LeftIndent== "+ErrorTrapper(()=>PrintLine(o.LeftIndent)),
                "  MaximumGlyphScaling== "+ErrorTrapper(()=>PrintLine(o.MaximumGlyphScaling)),
                "  MaximumLetterSpacing== "+ErrorTrapper(()=>PrintLine(o.MaximumLetterSpacing)),
                "  MaximumWordSpacing== "+ErrorTrapper(()=>PrintLine(o.MaximumWordSpacing)),
                "  MinimumGlyphScaling== "+ErrorTrapper(()=>PrintLine(o.MinimumGlyphScaling)),
                "  MinimumLetterSpacing== "+ErrorTrapper(()=>PrintLine(o.MinimumLetterSpacing)),
                "  MinimumWordSpacing== "+ErrorTrapper(()=>PrintLine(o.MinimumWordSpacing)),
                "  NoBreak== "+ErrorTrapper(()=>PrintLine(o.NoBreak)),
                "  ParagraphDirection== "+ErrorTrapper(()=>PrintLine(o.ParagraphDirection)),
                "  ParagraphShadingColor== "+ErrorTrapper(()=>PrintLine(o.ParagraphShadingColor)),
                "  ParagraphShadingTint== "+ErrorTrapper(()=>PrintLine(o.ParagraphShadingTint)),
                "  Parent== "+ErrorTrapper(()=>PrintLine(o.Parent)),
                "  PointSize== "+ErrorTrapper(()=>PrintLine(o.PointSize)),
                "  Position== "+ErrorTrapper(()=>PrintLine(o.Position)),
                "  RightIndent== "+ErrorTrapper(()=>PrintLine(o.RightIndent)),
                "  RuleAbove== "+ErrorTrapper(()=>PrintLine(o.RuleAbove)),
                "  RuleAboveLeftIndent== "+ErrorTrapper(()=>PrintLine(o.RuleAboveLeftIndent)),
                "  RuleAboveLineWeight== "+ErrorTrapper(()=>PrintLine(o.RuleAboveLineWeight)),
                "  RuleAboveOffset== "+ErrorTrapper(()=>PrintLine(o.RuleAboveOffset)),
                "  RuleAboveRightIndent== "+ErrorTrapper(()=>PrintLine(o.RuleAboveRightIndent)),
                "  RuleAboveWidth== "+ErrorTrapper(()=>PrintLine(o.RuleAboveWidth)),
                "  RuleBelow== "+ErrorTrapper(()=>PrintLine(o.RuleBelow)),
                "  RuleBelowLeftIndent== "+ErrorTrapper(()=>PrintLine(o.RuleBelowLeftIndent)),
                "  RuleBelowLineWeight== "+ErrorTrapper(()=>PrintLine(o.RuleBelowLineWeight)),
                "  RuleBelowOffset== "+ErrorTrapper(()=>PrintLine(o.RuleBelowOffset)),
                "  RuleBelowRightIndent== "+ErrorTrapper(()=>PrintLine(o.RuleBelowRightIndent)),
                "  RuleBelowWidth== "+ErrorTrapper(()=>PrintLine(o.RuleBelowWidth)),
                "  SpaceAfter== "+ErrorTrapper(()=>PrintLine(o.SpaceAfter)),
                "  SpaceBefore== "+ErrorTrapper(()=>PrintLine(o.SpaceBefore)),
                "  StrikeThru== "+ErrorTrapper(()=>PrintLine(o.StrikeThru)),
                "  TabStops== "+ErrorTrapper(()=>PrintLine(o.TabStops)),
                "  Tracking== "+ErrorTrapper(()=>PrintLine(o.Tracking)),
                "  Underline== "+ErrorTrapper(()=>PrintLine(o.Underline)),
                "  VerticalScale== "+ErrorTrapper(()=>PrintLine(o.VerticalScale)),
            };
        }
        /// <summary>
        /// Dumps a text frame. The output covers its identity (Id, Name, Label, Index), its
        /// placement (GeometricBounds, ItemLayer, ParentPage) and its links to other frames:
        /// PreviousTextFrame, NextTextFrame, StartTextFrame, EndTextFrame and TextFrameIndex,
        /// together with Overflows. The content collections (Characters, Lines, Paragraphs, Words
        /// and others) and the preference objects (TextFramePreferences, TextWrapPreferences,
        /// BaselineFrameGridOptions) are each passed whole to PrintLine.
        /// </summary>
        static List<string> Print(InDesign.TextFrame o)
        {
            // A null frame returns only "(null)". This also keeps the frame-link lambdas below
            // from dereferencing a null o.
            if (o == null) return new List<string> { "(null)" };
            // Related frames such as NextTextFrame are formatted by PrintLine, not by this Print
            // overload. So how much of a neighbouring frame shows up on its line depends on
            // PrintLine. Like every entry, each one is read lazily through its own lambda.
            return new List<string>
            {
                PrintLine(o),
                "  AllPageItems== "+ErrorTrapper(()=>PrintLine(o.AllPageItems)),
                "  AppliedObjectStyle== "+ErrorTrapper(()=>PrintLine(o.AppliedObjectStyle)),
                "  BaselineFrameGridOptions== "+ErrorTrapper(()=>PrintLine(o.BaselineFrameGridOptions)),
                "  Characters== "+ErrorTrapper(()=>PrintLine(o.Characters)),
                "  ContentType== "+ErrorTrapper(()=>PrintLine(o.ContentType)),
                "  Contents== "+ErrorTrapper(()=>PrintLine(o.Contents)),
                "  EndTextFrame== "+ErrorTrapper(()=>PrintLine(o.EndTextFrame)),
                "  FillColor== "+ErrorTrapper(()=>PrintLine(o.FillColor)),
                "  GeometricBounds== "+ErrorTrapper(()=>PrintLine(o.GeometricBounds)),
                "  GridData== "+ErrorTrapper(()=>PrintLine(o.GridData)),
                "  Groups== "+ErrorTrapper(()=>PrintLine(o.Groups)),
                "  HiddenTexts== "+ErrorTrapper(()=>PrintLine(o.HiddenTexts)),
                "  Id== "+ErrorTrapper(()=>PrintLine(o.Id)),
                "  Index== "+ErrorTrapper(()=>PrintLine(o.Index)),
                "  InsertionPoints== "+ErrorTrapper(()=>PrintLine(o.InsertionPoints)),
                "  ItemLayer== "+ErrorTrapper(()=>PrintLine(o.ItemLayer)),
                "  Label== "+ErrorTrapper(()=>PrintLine(o.Label)),
                "  Lines== "+ErrorTrapper(()=>PrintLine(o.Lines)),
                "  Name== "+ErrorTrapper(()=>PrintLine(o.Name)),
                "  NextTextFrame== "+ErrorTrapper(()=>PrintLine(o.NextTextFrame)),
                "  Overflows== "+ErrorTrapper(()=>PrintLine(o.Overflows)),
                "  Overridden== "+ErrorTrapper(()=>PrintLine(o.Overridden)),
                "  PageItems== "+ErrorTrapper(()=>PrintLine(o.PageItems)),
                "  Paragraphs== "+ErrorTrapper(()=>PrintLine(o.Paragraphs)),
                "  Parent== "+ErrorTrapper(()=>PrintLine(o.Parent)),
                "  ParentPage== "+ErrorTrapper(()=>PrintLine(o.ParentPage)),
                "  ParentStory== "+ErrorTrapper(()=>PrintLine(o.ParentStory)),
                "  PreviousTextFrame== "+ErrorTrapper(()=>PrintLine(o.PreviousTextFrame)),
                "  StartTextFrame== "+ErrorTrapper(()=>PrintLine(o.StartTextFrame)),
                "  Tables== "+ErrorTrapper(()=>PrintLine(o.Tables)),
                "  TextColumns== "+ErrorTrapper(()=>PrintLine(o.TextColumns)),
                "  TextFrameIndex== "+ErrorTrapper(()=>PrintLine(o.TextFrameIndex)),
                "  TextFramePreferences== "+ErrorTrapper(()=>PrintLine(o.TextFramePreferences)),
                "  TextStyleRanges== "+ErrorTrapper(()=>PrintLine(o.TextStyleRanges)),
                "  TextWrapPreferences== "+ErrorTrapper(()=>PrintLine(o.TextWrapPreferences)),
                "  Texts== "+ErrorTrapper(()=>PrintLine(o.Texts)),
                "  Words== "+ErrorTrapper(()=>PrintLine(o.Words)),
            };
        }
    }
}
