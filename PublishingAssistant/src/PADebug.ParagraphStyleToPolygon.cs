/*
 * Builds debug dumps of InDesign objects as lists of text lines, one private Print overload per
 * type: paragraph styles, placed PDFs, PDF place and export preferences, and polygons. Each
 * overload turns a null argument into the single line "(null)". Otherwise it emits a header line
 * from PrintLine for the object itself, then one indented "  Name== value" line per listed
 * property. Each property read is wrapped in a lambda handed to ErrorTrapper, so every getter runs
 * under ErrorTrapper's control on its own rather than in the body of Print. The overloads share no
 * state, and any of them can be called in any order.
 */
using InDesign;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
namespace PublishingAssistant
{
	/// <summary>
	/// Use this in debugging only.
	/// </summary>
	public static partial class PADebug
    {
        #region PRIVATE DebugInDesignState 
        /// <summary>
        /// If the object o equals null, returns "(null)"
        /// </summary>
        private static List<string> Print(ParagraphStyle o)
        {
            // Callers get back a list in every case, so they can append or join the result without
            // checking for null first. Without this guard, PrintLine(o) below would receive null,
            // and each of the 83 property lambdas would dereference a null reference inside
            // ErrorTrapper. Which overload runs is fixed at compile time by the static type of the
            // argument, so a ParagraphStyle-typed variable holding null still lands here.
            if (o == null)
                return new List<string> { "(null)" };
            // On success the list has 84 entries: the header from PrintLine(o), then 83 property
            // lines in the order written. The collection initializer evaluates its elements top to
            // bottom, so ErrorTrapper is called once per property in that same order. Each line is
            // the fixed label, such as "  Leading== ", concatenated with whatever ErrorTrapper
            // returns. If ErrorTrapper returned "12", the line would read "  Leading== 12". The
            // header is not wrapped in ErrorTrapper, so anything PrintLine(o) raises reaches the
            // caller of Print.
            return new List<string>
		    {
		   	    PrintLine(o),
                "  AlignToBaseline== " + ErrorTrapper(()=>PrintLine(o.AlignToBaseline)),
                "  AppliedFont== " + ErrorTrapper(()=>PrintLine(o.AppliedFont)),
                "  AppliedLanguage== " + ErrorTrapper(()=>PrintLine(o.AppliedLanguage)),
                "  AutoLeading== " + ErrorTrapper(()=>PrintLine(o.AutoLeading)),
                "  AutoTcy== " + ErrorTrapper(()=>PrintLine(o.AutoTcy)),
                "  AutoTcyIncludeRoman== " + ErrorTrapper(()=>PrintLine(o.AutoTcyIncludeRoman)),
                "  BasedOn== " + ErrorTrapper(()=>PrintLine(o.BasedOn)),
                "  BaselineShift== " + ErrorTrapper(()=>PrintLine(o.BaselineShift)),
                "  BunriKinshi== " + ErrorTrapper(()=>PrintLine(o.BunriKinshi)),
                "  CharacterDirection== " + ErrorTrapper(()=>PrintLine(o.CharacterDirection)),
                "  Composer== " + ErrorTrapper(()=>PrintLine(o.Composer)),
                "  DesiredGlyphScaling== " + ErrorTrapper(()=>PrintLine(o.DesiredGlyphScaling)),
                "  DesiredLetterSpacing== " + ErrorTrapper(()=>PrintLine(o.DesiredLetterSpacing)),
                "  DesiredWordSpacing== " + ErrorTrapper(()=>PrintLine(o.DesiredWordSpacing)),
                "  DigitsType== " + ErrorTrapper(()=>PrintLine(o.DigitsType)),
                "  DropCapCharacters== " + ErrorTrapper(()=>PrintLine(o.DropCapCharacters)),
                "  DropCapLines== " + ErrorTrapper(()=>PrintLine(o.DropCapLines)),
                "  DropCapStyle== " + ErrorTrapper(()=>PrintLine(o.DropCapStyle)),
                "  FillColor== " + ErrorTrapper(()=>PrintLine(o.FillColor)),
                "  FirstLineIndent== " + ErrorTrapper(()=>PrintLine(o.FirstLineIndent)),
                "  FontStyle== " + ErrorTrapper(()=>PrintLine(o.FontStyle)),
                "  GridAlignFirstLineOnly== " + ErrorTrapper(()=>PrintLine(o.GridAlignFirstLineOnly)),
                "  HorizontalScale== " + ErrorTrapper(()=>PrintLine(o.HorizontalScale)),
                "  HyphenateAcrossColumns== " + ErrorTrapper(()=>PrintLine(o.HyphenateAcrossColumns)),
                "  HyphenateAfterFirst== " + ErrorTrapper(()=>PrintLine(o.HyphenateAfterFirst)),
                "  HyphenateBeforeLast== " + ErrorTrapper(()=>PrintLine(o.HyphenateBeforeLast)),
                "  HyphenateCapitalizedWords== " + ErrorTrapper(()=>PrintLine(o.HyphenateCapitalizedWords)),
                "  HyphenateLadderLimit== " + ErrorTrapper(()=>PrintLine(o.HyphenateLadderLimit)),
                "  HyphenateLastWord== " + ErrorTrapper(()=>PrintLine(o.HyphenateLastWord)),
                "  HyphenateWordsLongerThan== " + ErrorTrapper(()=>PrintLine(o.HyphenateWordsLongerThan)),
                "  Hyphenation== " + ErrorTrapper(()=>PrintLine(o.Hyphenation)),
                "  HyphenationZone== " + ErrorTrapper(()=>PrintLine(o.HyphenationZone)),
                "  HyphenWeight== " + ErrorTrapper(()=>PrintLine(o.HyphenWeight)),
                "  Id== " + ErrorTrapper(()=>PrintLine(o.Id)),
                "  IgnoreEdgeAlignment== " + ErrorTrapper(()=>PrintLine(o.IgnoreEdgeAlignment)),
                "  Imported== " + ErrorTrapper(()=>PrintLine(o.Imported)),
                "  Index== " + ErrorTrapper(()=>PrintLine(o.Index)),
                "  Justification== " + ErrorTrapper(()=>PrintLine(o.Justification)),
                "  KeepAllLinesTogether== " + ErrorTrapper(()=>PrintLine(o.KeepAllLinesTogether)),
                "  KeepWithNext== " + ErrorTrapper(()=>PrintLine(o.KeepWithNext)),
                "  KerningMethod== " + ErrorTrapper(()=>PrintLine(o.KerningMethod)),
                "  KinsokuHangType== " + ErrorTrapper(()=>PrintLine(o.KinsokuHangType)),
                "  KinsokuSet== " + ErrorTrapper(()=>PrintLine(o.KinsokuSet)),
                "  KinsokuType== " + ErrorTrapper(()=>PrintLine(o.KinsokuType)),
                "  Label== " + ErrorTrapper(()=>PrintLine(o.Label)),
                "  Leading== " + ErrorTrapper(()=>PrintLine(o.Leading)),
                "  LeftIndent== " + ErrorTrapper(()=>PrintLine(o.LeftIndent)),
                "  MaximumGlyphScaling== " + ErrorTrapper(()=>PrintLine(o.MaximumGlyphScaling)),
                "  MaximumLetterSpacing== " + ErrorTrapper(()=>PrintLine(o.MaximumLetterSpacing)),
                "  MaximumWordSpacing== " + ErrorTrapper(()=>PrintLine(o.MaximumWordSpacing)),
                "  MinimumGlyphScaling== " + ErrorTrapper(()=>PrintLine(o.MinimumGlyphScaling)),
                "  MinimumLetterSpacing== " + ErrorTrapper(()=>PrintLine(o.MinimumLetterSpacing)),
                "  MinimumWordSpacing== " + ErrorTrapper(()=>PrintLine(o.MinimumWordSpacing)),
                "  Mojikumi== " + ErrorTrapper(()=>PrintLine(o.Mojikumi)),
                "  Name== " + ErrorTrapper(()=>PrintLine(o.Name)),
                "  NextStyle== " + ErrorTrapper(()=>PrintLine(o.NextStyle)),
                "  NoBreak== " + ErrorTrapper(()=>PrintLine(o.NoBreak)),
                "  ParagraphDirection== " + ErrorTrapper(()=>PrintLine(o.ParagraphDirection)),
                "  ParagraphShadingColor== " + ErrorTrapper(()=>PrintLine(o.ParagraphShadingColor)),
                "  ParagraphShadingTint== " + ErrorTrapper(()=>PrintLine(o.ParagraphShadingTint)),
                "  Parent== " + ErrorTrapper(()=>PrintLine(o.Parent)),
                "  PointSize== " + ErrorTrapper(()=>PrintLine(o.PointSize)),
                "  Position== " + ErrorTrapper(()=>PrintLine(o.Position)),
                "  RightIndent== " + ErrorTrapper(()=>PrintLine(o.RightIndent)),
                "  RuleAbove== " + ErrorTrapper(()=>PrintLine(o.RuleAbove)),
                "  RuleAboveLeftIndent== " + ErrorTrapper(()=>PrintLine(o.RuleAboveLeftIndent)),
                "  RuleAboveLineWeight== " + ErrorTrapper(()=>PrintLine(o.RuleAboveLineWeight)),
                "  RuleAboveOffset== " + ErrorTrapper(()=>PrintLine(o.RuleAboveOffset)),
                "  RuleAboveRightIndent== " + ErrorTrapper(()=>PrintLine(o.RuleAboveRightIndent)),
                "  RuleAboveWidth== " + ErrorTrapper(()=>PrintLine(o.RuleAboveWidth)),
                "  RuleBelow== " + ErrorTrapper(()=>PrintLine(o.RuleBelow)),
                "  RuleBelowLeftIndent== " + ErrorTrapper(()=>PrintLine(o.RuleBelowLeftIndent)),
                "  RuleBelowLineWeight== " + ErrorTrapper(()=>PrintLine(o.RuleBelowLineWeight)),
                "  RuleBelowOffset== " + ErrorTrapper(()=>PrintLine(o.RuleBelowOffset)),
                "  RuleBelowRightIndent== " + ErrorTrapper(()=>PrintLine(o.RuleBelowRightIndent)),
                "  RuleBelowWidth== " + ErrorTrapper(()=>PrintLine(o.RuleBelowWidth)),
                "  SpaceAfter== " + ErrorTrapper(()=>PrintLine(o.SpaceAfter)),
                "  SpaceBefore== " + ErrorTrapper(()=>PrintLine(o.SpaceBefore)),
                "  StrikeThru== " + ErrorTrapper(()=>PrintLine(o.StrikeThru)),
                "  TabStops== " + ErrorTrapper(()=>PrintLine(o.TabStops)),
                "  Tracking== " + ErrorTrapper(()=>PrintLine(o.Tracking)),
                "  Underline== " + ErrorTrapper(()=>PrintLine(o.Underline)),
                "  VerticalScale== " + ErrorTrapper(()=>PrintLine(o.VerticalScale))
		   };
        }
        /// <summary>
        /// If the object o equals null, returns "(null)"
        /// </summary>
        private static List<string> Print(PDF o)
        {
            // This guard works like the ParagraphStyle one. A null PDF yields the one-element list
            // ["(null)"] instead of letting the 34 property lambdas below each read from a null
            // reference. The caller's line count for a missing PDF is therefore always exactly
            // one.
            if (o == null)
                return new List<string> { "(null)" };
            // On success the list has 35 entries: the PrintLine header and 34 property lines. Only
            // the properties named here are dumped, and the set differs from the Polygon overload
            // even where the two objects share properties. For example, EventListeners and Events
            // appear for Polygon but not here. To dump another property, add a line with the same
            // label pattern; its getter then also runs inside its own ErrorTrapper call.
            return new List<string>
		    {
		   	    PrintLine(o),
                "  AbsoluteFlip== " + ErrorTrapper(()=>PrintLine(o.AbsoluteFlip)),
                "  AbsoluteHorizontalScale== " + ErrorTrapper(()=>PrintLine(o.AbsoluteHorizontalScale)),
                "  AbsoluteRotationAngle== " + ErrorTrapper(()=>PrintLine(o.AbsoluteRotationAngle)),
                "  AbsoluteVerticalScale== " + ErrorTrapper(()=>PrintLine(o.AbsoluteVerticalScale)),
                "  AppliedObjectStyle== " + ErrorTrapper(()=>PrintLine(o.AppliedObjectStyle)),
                "  FillColor== " + ErrorTrapper(()=>PrintLine(o.FillColor)),
                "  FillTint== " + ErrorTrapper(()=>PrintLine(o.FillTint)),
                "  FillTransparencySettings== " + ErrorTrapper(()=>PrintLine(o.FillTransparencySettings)),
                "  Flip== " + ErrorTrapper(()=>PrintLine(o.Flip)),
                "  GeometricBounds== " + ErrorTrapper(()=>PrintLine(o.GeometricBounds)),
                "  HorizontalLayoutConstraints== " + ErrorTrapper(()=>PrintLine(o.HorizontalLayoutConstraints)),
                "  HorizontalScale== " + ErrorTrapper(()=>PrintLine(o.HorizontalScale)),
                "  Id== " + ErrorTrapper(()=>PrintLine(o.Id)),
                "  ImageTypeName== " + ErrorTrapper(()=>PrintLine(o.ImageTypeName)),
                "  Index== " + ErrorTrapper(()=>PrintLine(o.Index)),
                "  ItemLayer== " + ErrorTrapper(()=>PrintLine(o.ItemLayer)),
                "  ItemLink== " + ErrorTrapper(()=>PrintLine(o.ItemLink)),
                "  Label== " + ErrorTrapper(()=>PrintLine(o.Label)),
                "  LocalDisplaySetting== " + ErrorTrapper(()=>PrintLine(o.LocalDisplaySetting)),
                "  Locked== " + ErrorTrapper(()=>PrintLine(o.Locked)),
                "  Name== " + ErrorTrapper(()=>PrintLine(o.Name)),
                "  Nonprinting== " + ErrorTrapper(()=>PrintLine(o.Nonprinting)),
                "  Overridden== " + ErrorTrapper(()=>PrintLine(o.Overridden)),
                "  OverriddenMasterPageItem== " + ErrorTrapper(()=>PrintLine(o.OverriddenMasterPageItem)),
                "  Parent== " + ErrorTrapper(()=>PrintLine(o.Parent)),
                "  ParentPage== " + ErrorTrapper(()=>PrintLine(o.ParentPage)),
                "  RotationAngle== " + ErrorTrapper(()=>PrintLine(o.RotationAngle)),
                "  ShearAngle== " + ErrorTrapper(()=>PrintLine(o.ShearAngle)),
                "  TextWrapPreferences== " + ErrorTrapper(()=>PrintLine(o.TextWrapPreferences)),
                "  TransparencySettings== " + ErrorTrapper(()=>PrintLine(o.TransparencySettings)),
                "  VerticalLayoutConstraints== " + ErrorTrapper(()=>PrintLine(o.VerticalLayoutConstraints)),
                "  VerticalScale== " + ErrorTrapper(()=>PrintLine(o.VerticalScale)),
                "  Visible== " + ErrorTrapper(()=>PrintLine(o.Visible)),
                "  VisibleBounds== " + ErrorTrapper(()=>PrintLine(o.VisibleBounds))
		   };
        }
        /// <summary>
        /// If the object o equals null, returns "(null)"
        /// </summary>
        private static List<string> Print(PDFPlacePreference o)
        {
            // A null preferences object yields the single line "(null)". This keeps the output
            // shape the same as for the other overloads: a list whose first entry stands for the
            // object itself.
            if (o == null)
                return new List<string> { "(null)" };
            // This is the shortest dump in the file: 7 entries, the header plus 6 property lines.
            // They cover the event collections, the page number, the parent, the crop setting and
            // the background flag. Each getter is deferred into its own lambda. A failure in one,
            // such as PDFCrop, is handled by ErrorTrapper for that line alone and does not stop
            // the lines after it from being built.
            return new List<string>
		    {
		   	    PrintLine(o),
                "  EventListeners== " + ErrorTrapper(()=>PrintLine(o.EventListeners)),
                "  Events== " + ErrorTrapper(()=>PrintLine(o.Events)),
                "  PageNumber== " + ErrorTrapper(()=>PrintLine(o.PageNumber)),
                "  Parent== " + ErrorTrapper(()=>PrintLine(o.Parent)),
                "  PDFCrop== " + ErrorTrapper(()=>PrintLine(o.PDFCrop)),
                "  TransparentBackground== " + ErrorTrapper(()=>PrintLine(o.TransparentBackground))
		   };
        }
        /// <summary>
        /// If the object o equals null, returns "(null)"
        /// </summary>
        private static List<string> Print(PDFExportPreference o)
        {
            // A null export-preferences object produces ["(null)"] rather than a list of 31
            // property lines whose lambdas would each dereference null.
            if (o == null)
                return new List<string> { "(null)" };
            // On success the list has 32 entries: the PrintLine header and 31 property lines. They
            // run from AcrobatCompatibility down to ViewPDF, in the order written, and cover the
            // bleed, mark, bitmap, compression, layer, page-range and standards settings. The
            // lines are plain strings, so a caller that wants a single block of text must join
            // them itself. The labels use two leading spaces so that, once joined, the property
            // lines sit indented under the header line.
            return new List<string>
		    {
		   	    PrintLine(o),
                "  AcrobatCompatibility== " + ErrorTrapper(()=>PrintLine(o.AcrobatCompatibility)),
                "  AppliedFlattenerPreset== " + ErrorTrapper(()=>PrintLine(o.AppliedFlattenerPreset)),
                "  BleedBottom== " + ErrorTrapper(()=>PrintLine(o.BleedBottom)),
                "  BleedInside== " + ErrorTrapper(()=>PrintLine(o.BleedInside)),
                "  BleedMarks== " + ErrorTrapper(()=>PrintLine(o.BleedMarks)),
                "  BleedOutside== " + ErrorTrapper(()=>PrintLine(o.BleedOutside)),
                "  BleedTop== " + ErrorTrapper(()=>PrintLine(o.BleedTop)),
                "  ColorBars== " + ErrorTrapper(()=>PrintLine(o.ColorBars)),
                "  ColorBitmapCompression== " + ErrorTrapper(()=>PrintLine(o.ColorBitmapCompression)),
                "  ColorBitmapQuality== " + ErrorTrapper(()=>PrintLine(o.ColorBitmapQuality)),
                "  ColorBitmapSampling== " + ErrorTrapper(()=>PrintLine(o.ColorBitmapSampling)),
                "  ColorBitmapSamplingDPI== " + ErrorTrapper(()=>PrintLine(o.ColorBitmapSamplingDPI)),
                "  ColorTileSize== " + ErrorTrapper(()=>PrintLine(o.ColorTileSize)),
                "  CompressionType== " + ErrorTrapper(()=>PrintLine(o.CompressionType)),
                "  CropImagesToFrames== " + ErrorTrapper(()=>PrintLine(o.CropImagesToFrames)),
                "  CropMarks== " + ErrorTrapper(()=>PrintLine(o.CropMarks)),
                "  EventListeners== " + ErrorTrapper(()=>PrintLine(o.EventListeners)),
                "  Events== " + ErrorTrapper(()=>PrintLine(o.Events)),
                "  ExportGuidesAndGrids== " + ErrorTrapper(()=>PrintLine(o.ExportGuidesAndGrids)),
                "  ExportLayers== " + ErrorTrapper(()=>PrintLine(o.ExportLayers)),
                "  ExportWhichLayers== " + ErrorTrapper(()=>PrintLine(o.ExportWhichLayers)),
                "  OptimizePDF== " + ErrorTrapper(()=>PrintLine(o.OptimizePDF)),
                "  PageMarksOffset== " + ErrorTrapper(()=>PrintLine(o.PageMarksOffset)),
                "  PageRange== " + ErrorTrapper(()=>PrintLine(o.PageRange)),
                "  Parent== " + ErrorTrapper(()=>PrintLine(o.Parent)),
                "  PDFColorSpace== " + ErrorTrapper(()=>PrintLine(o.PDFColorSpace)),
                "  StandardsCompliance== " + ErrorTrapper(()=>PrintLine(o.StandardsCompliance)),
                "  SubsetFontsBelow== " + ErrorTrapper(()=>PrintLine(o.SubsetFontsBelow)),
                "  UseDocumentBleedWithPDF== " + ErrorTrapper(()=>PrintLine(o.UseDocumentBleedWithPDF)),
                "  UseSecurity== " + ErrorTrapper(()=>PrintLine(o.UseSecurity)),
                "  ViewPDF== " + ErrorTrapper(()=>PrintLine(o.ViewPDF))
		   };
        }
        /// <summary>
        /// If the object o equals null, returns "(null)"
        /// </summary>
        private static List<string> Print(Polygon o)
        {
            // A null polygon gives the single line "(null)". Without this guard, the 51 property
            // lambdas below would all dereference null. That includes the collection-valued ones
            // such as AllPageItems, Groups and TextFrames.
            if (o == null)
                return new List<string> { "(null)" };
            // This is the longest page-item dump here: 52 entries, the PrintLine header plus 51
            // property lines. Collection-valued properties, such as AllGraphics, PageItems,
            // Polygons, Rectangles and TextFrames, are passed to PrintLine as whole objects. The
            // overload of PrintLine matching each property's type decides what text appears after
            // "== ". The four corner option and radius pairs are listed top-left, top-right,
            // bottom-left and bottom-right by name, but here they are ordered bottom-left,
            // bottom-right, top-left, top-right.
            return new List<string>
		    {
		   	    PrintLine(o),
                "  AbsoluteFlip== " + ErrorTrapper(()=>PrintLine(o.AbsoluteFlip)),
                "  AbsoluteHorizontalScale== " + ErrorTrapper(()=>PrintLine(o.AbsoluteHorizontalScale)),
                "  AbsoluteRotationAngle== " + ErrorTrapper(()=>PrintLine(o.AbsoluteRotationAngle)),
                "  AbsoluteVerticalScale== " + ErrorTrapper(()=>PrintLine(o.AbsoluteVerticalScale)),
                "  AllGraphics== " + ErrorTrapper(()=>PrintLine(o.AllGraphics)),
                "  AllPageItems== " + ErrorTrapper(()=>PrintLine(o.AllPageItems)),
                "  AllowOverrides== " + ErrorTrapper(()=>PrintLine(o.AllowOverrides)),
                "  AppliedObjectStyle== " + ErrorTrapper(()=>PrintLine(o.AppliedObjectStyle)),
                "  BottomLeftCornerOption== " + ErrorTrapper(()=>PrintLine(o.BottomLeftCornerOption)),
                "  BottomLeftCornerRadius== " + ErrorTrapper(()=>PrintLine(o.BottomLeftCornerRadius)),
                "  BottomRightCornerOption== " + ErrorTrapper(()=>PrintLine(o.BottomRightCornerOption)),
                "  BottomRightCornerRadius== " + ErrorTrapper(()=>PrintLine(o.BottomRightCornerRadius)),
                "  ContentType== " + ErrorTrapper(()=>PrintLine(o.ContentType)),
                "  EventListeners== " + ErrorTrapper(()=>PrintLine(o.EventListeners)),
                "  Events== " + ErrorTrapper(()=>PrintLine(o.Events)),
                "  FillColor== " + ErrorTrapper(()=>PrintLine(o.FillColor)),
                "  FillTint== " + ErrorTrapper(()=>PrintLine(o.FillTint)),
                "  FillTransparencySettings== " + ErrorTrapper(()=>PrintLine(o.FillTransparencySettings)),
                "  Flip== " + ErrorTrapper(()=>PrintLine(o.Flip)),
                "  GeometricBounds== " + ErrorTrapper(()=>PrintLine(o.GeometricBounds)),
                "  Groups== " + ErrorTrapper(()=>PrintLine(o.Groups)),
                "  HorizontalLayoutConstraints== " + ErrorTrapper(()=>PrintLine(o.HorizontalLayoutConstraints)),
                "  HorizontalScale== " + ErrorTrapper(()=>PrintLine(o.HorizontalScale)),
                "  Id== " + ErrorTrapper(()=>PrintLine(o.Id)),
                "  Images== " + ErrorTrapper(()=>PrintLine(o.Images)),
                "  Index== " + ErrorTrapper(()=>PrintLine(o.Index)),
                "  ItemLayer== " + ErrorTrapper(()=>PrintLine(o.ItemLayer)),
                "  Label== " + ErrorTrapper(()=>PrintLine(o.Label)),
                "  LocalDisplaySetting== " + ErrorTrapper(()=>PrintLine(o.LocalDisplaySetting)),
                "  Locked== " + ErrorTrapper(()=>PrintLine(o.Locked)),
                "  Name== " + ErrorTrapper(()=>PrintLine(o.Name)),
                "  Overridden== " + ErrorTrapper(()=>PrintLine(o.Overridden)),
                "  OverriddenMasterPageItem== " + ErrorTrapper(()=>PrintLine(o.OverriddenMasterPageItem)),
                "  PageItems== " + ErrorTrapper(()=>PrintLine(o.PageItems)),
                "  Parent== " + ErrorTrapper(()=>PrintLine(o.Parent)),
                "  ParentPage== " + ErrorTrapper(()=>PrintLine(o.ParentPage)),
                "  Polygons== " + ErrorTrapper(()=>PrintLine(o.Polygons)),
                "  Rectangles== " + ErrorTrapper(()=>PrintLine(o.Rectangles)),
                "  RotationAngle== " + ErrorTrapper(()=>PrintLine(o.RotationAngle)),
                "  ShearAngle== " + ErrorTrapper(()=>PrintLine(o.ShearAngle)),
                "  TextFrames== " + ErrorTrapper(()=>PrintLine(o.TextFrames)),
                "  TextWrapPreferences== " + ErrorTrapper(()=>PrintLine(o.TextWrapPreferences)),
                "  TopLeftCornerOption== " + ErrorTrapper(()=>PrintLine(o.TopLeftCornerOption)),
                "  TopLeftCornerRadius== " + ErrorTrapper(()=>PrintLine(o.TopLeftCornerRadius)),
                "  TopRightCornerOption== " + ErrorTrapper(()=>PrintLine(o.TopRightCornerOption)),
                "  TopRightCornerRadius== " + ErrorTrapper(()=>PrintLine(o.TopRightCornerRadius)),
                "  TransparencySettings== " + ErrorTrapper(()=>PrintLine(o.TransparencySettings)),
                "  VerticalLayoutConstraints== " + ErrorTrapper(()=>PrintLine(o.VerticalLayoutConstraints)),
                "  VerticalScale== " + ErrorTrapper(()=>PrintLine(o.VerticalScale)),
                "  Visible== " + ErrorTrapper(()=>PrintLine(o.Visible)),
                "  VisibleBounds== " + ErrorTrapper(()=>PrintLine(o.VisibleBounds))
		   };
        }
        #endregion
    }
}
