/*
 * Turns InDesign scripting objects of several types into lists of text lines for debug output,
 * with one private static Print overload per type, picked by the compile-time type of the
 * argument. Each overload returns a new list whose first string is PrintLine applied to the object
 * itself. After it comes one indented string per property: two spaces, the property name, "== "
 * and the PrintLine text of that property's value. Every property read sits in a lambda passed to
 * ErrorTrapper, so the read runs inside that call rather than while the string is being assembled.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace PublishingAssistant
{
    public static partial class PADebug
    {
        /// <summary>
        /// Only this overload and the Link one return a one-item list holding "(null)" for a null
        /// argument, so the caller still gets a list and none of the property lambdas below runs.
        /// </summary>
        private static List<String> Print(InDesign.Line o) { if (o == null) return new List<string> { "(null)" };
            // The list length is fixed by this initializer, not by the data. Collection-valued
            // properties such as Characters, Words or Paragraphs each still take exactly one
            // entry, holding the single string PrintLine returns for the whole collection.
            return new List<String> {
            PrintLine(o),
            "  AlignToBaseline== "+ErrorTrapper(()=>PrintLine(o.AlignToBaseline)),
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
            "  KeepWithNext== "+ErrorTrapper(()=>PrintLine(o.KeepWithNext)),
            "  KeepWithPrevious== "+ErrorTrapper(()=>PrintLine(o.KeepWithPrevious)),
            "  Leading== "+ErrorTrapper(()=>PrintLine(o.Leading)),
            "  LeftIndent== "+ErrorTrapper(()=>PrintLine(o.LeftIndent)),
            "  Length== "+ErrorTrapper(()=>PrintLine(o.Length)),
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
            "  TextStyleRanges== "+ErrorTrapper(()=>PrintLine(o.TextStyleRanges)),
            "  Texts== "+ErrorTrapper(()=>PrintLine(o.Texts)),
            "  Tracking== "+ErrorTrapper(()=>PrintLine(o.Tracking)),
            "  VerticalScale== "+ErrorTrapper(()=>PrintLine(o.VerticalScale)),
            "  Words== "+ErrorTrapper(()=>PrintLine(o.Words)),
                };
        }
        /// <summary>
        /// Like the Line overload, a null Link yields the single entry "(null)" instead of reading
        /// any property.
        /// </summary>
        private static List<String> Print(InDesign.Link o) { if (o == null) return new List<string> { "(null)" };
            // For a Link the list holds the PrintLine header and then one entry per property, from
            // AssetID to VersionState in alphabetical order. An entry looks like "  Status== "
            // followed by the PrintLine text of o.Status, with the two leading spaces setting it
            // under the header.
            return new List<String> {
            PrintLine(o),
            "  AssetID== "+ErrorTrapper(()=>PrintLine(o.AssetID)),
            "  AssetURL== "+ErrorTrapper(()=>PrintLine(o.AssetURL)),
            "  Edited== "+ErrorTrapper(()=>PrintLine(o.Edited)),
            "  EditingState== "+ErrorTrapper(()=>PrintLine(o.EditingState)),
            "  FilePath== "+ErrorTrapper(()=>PrintLine(o.FilePath)),
            "  Id== "+ErrorTrapper(()=>PrintLine(o.Id)),
            "  Index== "+ErrorTrapper(()=>PrintLine(o.Index)),
            "  Label== "+ErrorTrapper(()=>PrintLine(o.Label)),
            "  LinkType== "+ErrorTrapper(()=>PrintLine(o.LinkType)),
            "  Links== "+ErrorTrapper(()=>PrintLine(o.Links)),
            "  Name== "+ErrorTrapper(()=>PrintLine(o.Name)),
            "  Needed== "+ErrorTrapper(()=>PrintLine(o.Needed)),
            "  Parent== "+ErrorTrapper(()=>PrintLine(o.Parent)),
            "  Preferences== "+ErrorTrapper(()=>PrintLine(o.Preferences)),
            "  Size== "+ErrorTrapper(()=>PrintLine(o.Size)),
            "  Status== "+ErrorTrapper(()=>PrintLine(o.Status)),
            "  VersionState== "+ErrorTrapper(()=>PrintLine(o.VersionState)),
                };
        }
        /// <summary>
        /// There is no null guard here. A null argument goes straight to PrintLine(o), and each
        /// lambda's property read on null would raise a NullReferenceException inside its
        /// ErrorTrapper call.
        /// </summary>
        private static List<String> Print(InDesign.MarginPreference o) {
            // The labels "Left/Inside" and "Right/Outside" differ from the properties actually
            // read, o.Left and o.Right. Searching the output for "Left== " will not find this
            // entry.
            return new List<String> {
            PrintLine(o),
            "  Bottom== "+ErrorTrapper(()=>PrintLine(o.Bottom)),
            "  ColumnCount== "+ErrorTrapper(()=>PrintLine(o.ColumnCount)),
            "  ColumnDirection== "+ErrorTrapper(()=>PrintLine(o.ColumnDirection)),
            "  ColumnGutter== "+ErrorTrapper(()=>PrintLine(o.ColumnGutter)),
            "  ColumnsPositions== "+ErrorTrapper(()=>PrintLine(o.ColumnsPositions)),
            "  CustomColumns== "+ErrorTrapper(()=>PrintLine(o.CustomColumns)),
            "  EventListeners== "+ErrorTrapper(()=>PrintLine(o.EventListeners)),
            "  Events== "+ErrorTrapper(()=>PrintLine(o.Events)),
            "  Left/Inside== "+ErrorTrapper(()=>PrintLine(o.Left)),
            "  Parent== "+ErrorTrapper(()=>PrintLine(o.Parent)),
            "  Right/Outside== "+ErrorTrapper(()=>PrintLine(o.Right)),
            "  Top== "+ErrorTrapper(()=>PrintLine(o.Top)),
                };
        }
        /// <summary>
        /// Collection properties such as Pages, Guides or TextFrames appear as one PrintLine string
        /// each; this overload does not expand them member by member.
        /// </summary>
        private static List<String> Print(InDesign.MasterSpread o) {
            // The header from PrintLine(o) is evaluated directly, outside ErrorTrapper, unlike
            // every property entry. The same holds in each overload in this file.
            return new List<String> {
            PrintLine(o),
            "  AllGraphics== "+ErrorTrapper(()=>PrintLine(o.AllGraphics)),
            "  AllPageItems== "+ErrorTrapper(()=>PrintLine(o.AllPageItems)),
            "  AppliedMaster== "+ErrorTrapper(()=>PrintLine(o.AppliedMaster)),
            "  BaseName== "+ErrorTrapper(()=>PrintLine(o.BaseName)),
            "  EventListeners== "+ErrorTrapper(()=>PrintLine(o.EventListeners)),
            "  Events== "+ErrorTrapper(()=>PrintLine(o.Events)),
            "  Groups== "+ErrorTrapper(()=>PrintLine(o.Groups)),
            "  Guides== "+ErrorTrapper(()=>PrintLine(o.Guides)),
            "  Id== "+ErrorTrapper(()=>PrintLine(o.Id)),
            "  Index== "+ErrorTrapper(()=>PrintLine(o.Index)),
            "  Label== "+ErrorTrapper(()=>PrintLine(o.Label)),
            "  Name== "+ErrorTrapper(()=>PrintLine(o.Name)),
            "  NamePrefix== "+ErrorTrapper(()=>PrintLine(o.NamePrefix)),
            "  PageItems== "+ErrorTrapper(()=>PrintLine(o.PageItems)),
            "  Pages== "+ErrorTrapper(()=>PrintLine(o.Pages)),
            "  Parent== "+ErrorTrapper(()=>PrintLine(o.Parent)),
            "  Preferences== "+ErrorTrapper(()=>PrintLine(o.Preferences)),
            "  PrimaryTextFrame== "+ErrorTrapper(()=>PrintLine(o.PrimaryTextFrame)),
            "  TextFrames== "+ErrorTrapper(()=>PrintLine(o.TextFrames)),
                };
        }
        /// <summary>
        /// Has the same shape as the MatchParagraphStylePreference overload below. The only
        /// difference is the first property: AppliedCharacterStyle here, AppliedParagraphStyle
        /// there.
        /// </summary>
        private static List<String> Print(InDesign.MatchCharacterStylePreference o) {
            // Each lambda captures the parameter o. C# evaluates collection initializer elements
            // in sequence, so the ErrorTrapper calls, and with them the property reads, happen top
            // to bottom in the order written.
            return new List<String> {
            PrintLine(o),
            "  AppliedCharacterStyle== "+ErrorTrapper(()=>PrintLine(o.AppliedCharacterStyle)),
            "  Changecase== "+ErrorTrapper(()=>PrintLine(o.Changecase)),
            "  DeleteEndPunctuation== "+ErrorTrapper(()=>PrintLine(o.DeleteEndPunctuation)),
            "  EventListeners== "+ErrorTrapper(()=>PrintLine(o.EventListeners)),
            "  Events== "+ErrorTrapper(()=>PrintLine(o.Events)),
            "  Parent== "+ErrorTrapper(()=>PrintLine(o.Parent)),
            "  SearchStrategy== "+ErrorTrapper(()=>PrintLine(o.SearchStrategy)),
            "  TextAfter== "+ErrorTrapper(()=>PrintLine(o.TextAfter)),
            "  TextBefore== "+ErrorTrapper(()=>PrintLine(o.TextBefore)),
                };
        }
        /// <summary>
        /// Paragraph-style counterpart of the overload above. Apart from the first, the labels are
        /// identical, so the two outputs line up entry for entry when compared.
        /// </summary>
        private static List<String> Print(InDesign.MatchParagraphStylePreference o) {
            // Nine property entries follow the header, so this list always has ten strings when it
            // returns.
            return new List<String> {
            PrintLine(o),
            "  AppliedParagraphStyle== "+ErrorTrapper(()=>PrintLine(o.AppliedParagraphStyle)),
            "  Changecase== "+ErrorTrapper(()=>PrintLine(o.Changecase)),
            "  DeleteEndPunctuation== "+ErrorTrapper(()=>PrintLine(o.DeleteEndPunctuation)),
            "  EventListeners== "+ErrorTrapper(()=>PrintLine(o.EventListeners)),
            "  Events== "+ErrorTrapper(()=>PrintLine(o.Events)),
            "  Parent== "+ErrorTrapper(()=>PrintLine(o.Parent)),
            "  SearchStrategy== "+ErrorTrapper(()=>PrintLine(o.SearchStrategy)),
            "  TextAfter== "+ErrorTrapper(()=>PrintLine(o.TextAfter)),
            "  TextBefore== "+ErrorTrapper(()=>PrintLine(o.TextBefore)),
                };
        }
        /// <summary>
        /// Reads seven properties of a MojikumiTable. OverrideMojikumiAkiList is rendered through
        /// PrintLine like any other value.
        /// </summary>
        private static List<String> Print(InDesign.MojikumiTable o) {
            return new List<String> {
            PrintLine(o),
            "  BasedOnMojikumiSet== "+ErrorTrapper(()=>PrintLine(o.BasedOnMojikumiSet)),
            "  Id== "+ErrorTrapper(()=>PrintLine(o.Id)),
            "  Index== "+ErrorTrapper(()=>PrintLine(o.Index)),
            "  Label== "+ErrorTrapper(()=>PrintLine(o.Label)),
            "  Name== "+ErrorTrapper(()=>PrintLine(o.Name)),
            "  OverrideMojikumiAkiList== "+ErrorTrapper(()=>PrintLine(o.OverrideMojikumiAkiList)),
            "  Parent== "+ErrorTrapper(()=>PrintLine(o.Parent)),
                };
        }
        /// <summary>
        /// Labels are typed by hand in each string, separately from the lambda. Renaming or adding
        /// a property means editing both, and a mismatch would mislabel a value without any compile
        /// error.
        /// </summary>
        private static List<String> Print(InDesign.MojikumiUiPreference o) {
            return new List<String> {
            PrintLine(o),
            "  LineEndAllOneEm== "+ErrorTrapper(()=>PrintLine(o.LineEndAllOneEm)),
            "  LineEndAllOneHalfEm== "+ErrorTrapper(()=>PrintLine(o.LineEndAllOneHalfEm)),
            "  LineEndPeriodOneEm== "+ErrorTrapper(()=>PrintLine(o.LineEndPeriodOneEm)),
            "  LineEndUkeNoFloat== "+ErrorTrapper(()=>PrintLine(o.LineEndUkeNoFloat)),
            "  OneEmIndentLineEndAllNoFloat== "+ErrorTrapper(()=>PrintLine(o.OneEmIndentLineEndAllNoFloat)),
            "  OneEmIndentLineEndAllOneEm== "+ErrorTrapper(()=>PrintLine(o.OneEmIndentLineEndAllOneEm)),
            "  OneEmIndentLineEndAllOneHalfEm== "+ErrorTrapper(()=>PrintLine(o.OneEmIndentLineEndAllOneHalfEm)),
            "  OneEmIndentLineEndPeriodOneEm== "+ErrorTrapper(()=>PrintLine(o.OneEmIndentLineEndPeriodOneEm)),
            "  OneEmIndentLineEndUkeNoFloat== "+ErrorTrapper(()=>PrintLine(o.OneEmIndentLineEndUkeNoFloat)),
            "  OneEmIndentLineEndUkeOneHalfEm== "+ErrorTrapper(()=>PrintLine(o.OneEmIndentLineEndUkeOneHalfEm)),
            "  OneOrOneHalfEmIndentLineEndAllOneEm== "+ErrorTrapper(()=>PrintLine(o.OneOrOneHalfEmIndentLineEndAllOneEm)),
            "  OneOrOneHalfEmIndentLineEndPeriodOneEm== "+ErrorTrapper(()=>PrintLine(o.OneOrOneHalfEmIndentLineEndPeriodOneEm)),
            "  OneOrOneHalfEmIndentLineEndUkeNoFloat== "+ErrorTrapper(()=>PrintLine(o.OneOrOneHalfEmIndentLineEndUkeNoFloat)),
            "  OneOrOneHalfEmIndentLineEndUkeOneHalfEm== "+ErrorTrapper(()=>PrintLine(o.OneOrOneHalfEmIndentLineEndUkeOneHalfEm)),
            "  Parent== "+ErrorTrapper(()=>PrintLine(o.Parent)),
                };
        }
        /// <summary>
        /// Property values go through PrintLine, not through these Print overloads. Object-valued
        /// entries such as GridData and Preferences therefore come out as whatever single string
        /// PrintLine returns.
        /// </summary>
        private static List<String> Print(InDesign.NamedGrid o) {
            return new List<String> {
            PrintLine(o),
            "  GridData== "+ErrorTrapper(()=>PrintLine(o.GridData)),
            "  Id== "+ErrorTrapper(()=>PrintLine(o.Id)),
            "  Index== "+ErrorTrapper(()=>PrintLine(o.Index)),
            "  Label== "+ErrorTrapper(()=>PrintLine(o.Label)),
            "  Name== "+ErrorTrapper(()=>PrintLine(o.Name)),
            "  Parent== "+ErrorTrapper(()=>PrintLine(o.Parent)),
            "  Preferences== "+ErrorTrapper(()=>PrintLine(o.Preferences)),
                };
        }
        /// <summary>
        /// This is the smallest list in the file: the header plus four entries, five strings in
        /// all. For example, the second string is "  AppliedCharacterStyle== " joined with the
        /// PrintLine text of o.AppliedCharacterStyle.
        /// </summary>
        private static List<String> Print(InDesign.NestedGrepStyle o) {
            return new List<String> {
            PrintLine(o),
            "  AppliedCharacterStyle== "+ErrorTrapper(()=>PrintLine(o.AppliedCharacterStyle)),
            "  GrepExpression== "+ErrorTrapper(()=>PrintLine(o.GrepExpression)),
            "  Index== "+ErrorTrapper(()=>PrintLine(o.Index)),
            "  Parent== "+ErrorTrapper(()=>PrintLine(o.Parent)),
                };
        }
        /// <summary>
        /// Like most overloads here and unlike Line and Link, this one has no early return for
        /// null. Its entries run alphabetically from Characters to Words, and text collections such
        /// as Lines, TextColumns and TextVariableInstances take one entry each.
        /// </summary>
        private static List<String> Print(InDesign.Note o) {
            return new List<String> {
            PrintLine(o),
            "  Characters== "+ErrorTrapper(()=>PrintLine(o.Characters)),
            "  Collapsed== "+ErrorTrapper(()=>PrintLine(o.Collapsed)),
            "  HiddenTexts== "+ErrorTrapper(()=>PrintLine(o.HiddenTexts)),
            "  Id== "+ErrorTrapper(()=>PrintLine(o.Id)),
            "  Index== "+ErrorTrapper(()=>PrintLine(o.Index)),
            "  InsertionPoints== "+ErrorTrapper(()=>PrintLine(o.InsertionPoints)),
            "  Label== "+ErrorTrapper(()=>PrintLine(o.Label)),
            "  Lines== "+ErrorTrapper(()=>PrintLine(o.Lines)),
            "  Name== "+ErrorTrapper(()=>PrintLine(o.Name)),
            "  Paragraphs== "+ErrorTrapper(()=>PrintLine(o.Paragraphs)),
            "  Parent== "+ErrorTrapper(()=>PrintLine(o.Parent)),
            "  StoryOffset== "+ErrorTrapper(()=>PrintLine(o.StoryOffset)),
            "  TextColumns== "+ErrorTrapper(()=>PrintLine(o.TextColumns)),
            "  TextStyleRanges== "+ErrorTrapper(()=>PrintLine(o.TextStyleRanges)),
            "  TextVariableInstances== "+ErrorTrapper(()=>PrintLine(o.TextVariableInstances)),
            "  Texts== "+ErrorTrapper(()=>PrintLine(o.Texts)),
            "  UserName== "+ErrorTrapper(()=>PrintLine(o.UserName)),
            "  Words== "+ErrorTrapper(()=>PrintLine(o.Words)),
                };
        }
    }
}
