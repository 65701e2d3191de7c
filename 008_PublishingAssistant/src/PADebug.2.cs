/*
 * Builds line-by-line text dumps of values for debugging. Each Print overload takes one value and
 * returns a List<string> whose first entry is PrintLine of the value itself, followed by one
 * indented "  Name== " entry per property, one entry per element, or one entry per key/value pair.
 * The argument's compile-time type decides which overload runs, so a caller holding the value as
 * object or as another static type will not reach these overloads. Every reference-type overload
 * checks for null first and then returns the single entry "(null)" without calling PrintLine or
 * reading any property.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Microsoft.VisualBasic;

namespace PublishingAssistant
{
public static partial class PADebug
{
	/// <summary>
	/// Produces a header entry and one entry per text-frame preference setting. The labels are
	/// literal strings, so renaming the property inside a lambda does not change its label, and the
	/// two must be kept in step by hand.
	/// </summary>
	private static List<string> Print(InDesign.TextFramePreference o)
	{
		if (o == null) {
			return new List<string> {"(null)"};
		} else {
			// Each property is read inside its own lambda passed to ErrorTrapper, so the read
			// happens inside that call rather than while the list is built. Whatever ErrorTrapper
			// does with a failing read therefore applies to that entry alone, and its returned
			// string is appended to the label.
			return new List<string> {PrintLine(o), "  AutoSizingReferencePoint== " + ErrorTrapper(() => {return PrintLine(o.AutoSizingReferencePoint);}), "  AutoSizingType== " + ErrorTrapper(() => {return PrintLine(o.AutoSizingType);}), "  FirstBaselineOffset== " + ErrorTrapper(() => {return PrintLine(o.FirstBaselineOffset);}), "  IgnoreWrap== " + ErrorTrapper(() => {return PrintLine(o.IgnoreWrap);}), "  InsetSpacing== " + ErrorTrapper(() => {return PrintLine(o.InsetSpacing);}), "  MinimumFirstBaselineOffset== " + ErrorTrapper(() => {return PrintLine(o.MinimumFirstBaselineOffset);}), "  MinimumHeightForAutoSizing== " + ErrorTrapper(() => {return PrintLine(o.MinimumHeightForAutoSizing);}), "  MinimumWidthForAutoSizing== " + ErrorTrapper(() => {return PrintLine(o.MinimumWidthForAutoSizing);}), "  Parent== " + ErrorTrapper(() => {return PrintLine(o.Parent);}), "  TextColumnCount== " + ErrorTrapper(() => {return PrintLine(o.TextColumnCount);}), "  TextColumnFixedWidth== " + ErrorTrapper(() => {return PrintLine(o.TextColumnFixedWidth);}), "  TextColumnGutter== " + ErrorTrapper(() => {return PrintLine(o.TextColumnGutter);}), "  TextColumnMaxWidth== " + ErrorTrapper(() => {return PrintLine(o.TextColumnMaxWidth);}), "  UseFixedColumnWidth== " + ErrorTrapper(() => {return PrintLine(o.UseFixedColumnWidth);}), "  UseFlexibleColumnWidth== " + ErrorTrapper(() => {return PrintLine(o.UseFlexibleColumnWidth);}), "  UseMinimumHeightForAutoSizing== " + ErrorTrapper(() => {return PrintLine(o.UseMinimumHeightForAutoSizing);}), "  UseMinimumWidthForAutoSizing== " + ErrorTrapper(() => {return PrintLine(o.UseMinimumWidthForAutoSizing);}), "  UseNoLineBreaksForAutoSizing== " + ErrorTrapper(() => {return PrintLine(o.UseNoLineBreaksForAutoSizing);}), "  VerticalBalanceColumns== " + ErrorTrapper(() => {return PrintLine(o.VerticalBalanceColumns);}), "  VerticalJustification== " + ErrorTrapper(() => {return PrintLine(o.VerticalJustification);}), "  VerticalThreshold== " + ErrorTrapper(() => {return PrintLine(o.VerticalThreshold);})};
		}
	}

	/// <summary>
	/// Dumps a text path as a header plus one labelled entry per property. Collection properties
	/// such as Characters, Lines and Words are handed to PrintLine as whole objects, not expanded
	/// element by element here.
	/// </summary>
	private static List<string> Print(InDesign.TextPath o)
	{
		if (o == null) {
			return new List<string> {"(null)"};
		} else {
			// Labels carry two leading spaces so that, when the list is written out, property
			// entries sit indented under the header entry produced by PrintLine(o).
			return new List<string> {PrintLine(o), "  CenterBracket== " + ErrorTrapper(() => {return PrintLine(o.CenterBracket);}), "  Characters== " + ErrorTrapper(() => {return PrintLine(o.Characters);}), "  Contents== " + ErrorTrapper(() => {return PrintLine(o.Contents);}), "  EndBracket== " + ErrorTrapper(() => {return PrintLine(o.EndBracket);}), "  EndTextFrame== " + ErrorTrapper(() => {return PrintLine(o.EndTextFrame);}), "  FlipPathEffect== " + ErrorTrapper(() => {return PrintLine(o.FlipPathEffect);}), "  Id== " + ErrorTrapper(() => {return PrintLine(o.Id);}), "  Index== " + ErrorTrapper(() => {return PrintLine(o.Index);}), "  InsertionPoints== " + ErrorTrapper(() => {return PrintLine(o.InsertionPoints);}), "  Label== " + ErrorTrapper(() => {return PrintLine(o.Label);}), "  Lines== " + ErrorTrapper(() => {return PrintLine(o.Lines);}), "  Name== " + ErrorTrapper(() => {return PrintLine(o.Name);}), "  NextTextFrame== " + ErrorTrapper(() => {return PrintLine(o.NextTextFrame);}), "  Overflows== " + ErrorTrapper(() => {return PrintLine(o.Overflows);}), "  Paragraphs== " + ErrorTrapper(() => {return PrintLine(o.Paragraphs);}), "  Parent== " + ErrorTrapper(() => {return PrintLine(o.Parent);}), "  ParentStory== " + ErrorTrapper(() => {return PrintLine(o.ParentStory);}), "  PathAlignment== " + ErrorTrapper(() => {return PrintLine(o.PathAlignment);}), "  PathEffect== " + ErrorTrapper(() => {return PrintLine(o.PathEffect);}), "  PathSpacing== " + ErrorTrapper(() => {return PrintLine(o.PathSpacing);}), "  PreviousTextFrame== " + ErrorTrapper(() => {return PrintLine(o.PreviousTextFrame);}), "  StartBracket== " + ErrorTrapper(() => {return PrintLine(o.StartBracket);}), "  StartTextFrame== " + ErrorTrapper(() => {return PrintLine(o.StartTextFrame);}), "  TextAlignment== " + ErrorTrapper(() => {return PrintLine(o.TextAlignment);}), "  TextColumns== " + ErrorTrapper(() => {return PrintLine(o.TextColumns);}), "  TextFrameIndex== " + ErrorTrapper(() => {return PrintLine(o.TextFrameIndex);}), "  TextStyleRanges== " + ErrorTrapper(() => {return PrintLine(o.TextStyleRanges);}), "  Texts== " + ErrorTrapper(() => {return PrintLine(o.Texts);}), "  Words== " + ErrorTrapper(() => {return PrintLine(o.Words);})};
		}
	}

	/// <summary>
	/// Dumps a text style range. Its property list overlaps heavily with the Word overload below
	/// but is not identical, since Word adds drop-cap, indent and spacing properties. A change to
	/// one list therefore does not carry over to the other.
	/// </summary>
	private static List<string> Print(InDesign.TextStyleRange o)
	{
		if (o == null) {
			return new List<string> {"(null)"};
		} else {
			// Entries follow the alphabetical order of the initializer. Inserting a new property
			// at its alphabetical position keeps dumps of related objects comparable entry by
			// entry.
			return new List<string> {PrintLine(o), "  AlignToBaseline== " + ErrorTrapper(() => {return PrintLine(o.AlignToBaseline);}), "  AllPageItems== " + ErrorTrapper(() => {return PrintLine(o.AllPageItems);}), "  AppliedCharacterStyle== " + ErrorTrapper(() => {return PrintLine(o.AppliedCharacterStyle);}), "  AppliedConditions== " + ErrorTrapper(() => {return PrintLine(o.AppliedConditions);}), "  AppliedFont== " + ErrorTrapper(() => {return PrintLine(o.AppliedFont);}), "  AppliedLanguage== " + ErrorTrapper(() => {return PrintLine(o.AppliedLanguage);}), "  AppliedParagraphStyle== " + ErrorTrapper(() => {return PrintLine(o.AppliedParagraphStyle);}), "  Ascent== " + ErrorTrapper(() => {return PrintLine(o.Ascent);}), "  AutoLeading== " + ErrorTrapper(() => {return PrintLine(o.AutoLeading);}), "  Baseline== " + ErrorTrapper(() => {return PrintLine(o.Baseline);}), "  BaselineShift== " + ErrorTrapper(() => {return PrintLine(o.BaselineShift);}), "  Characters== " + ErrorTrapper(() => {return PrintLine(o.Characters);}), "  Composer== " + ErrorTrapper(() => {return PrintLine(o.Composer);}), "  Contents== " + ErrorTrapper(() => {return PrintLine(o.Contents);}), "  Descent== " + ErrorTrapper(() => {return PrintLine(o.Descent);}), "  DesiredGlyphScaling== " + ErrorTrapper(() => {return PrintLine(o.DesiredGlyphScaling);}), "  DesiredLetterSpacing== " + ErrorTrapper(() => {return PrintLine(o.DesiredLetterSpacing);}), "  DesiredWordSpacing== " + ErrorTrapper(() => {return PrintLine(o.DesiredWordSpacing);}), "  EndHorizontalOffset== " + ErrorTrapper(() => {return PrintLine(o.EndHorizontalOffset);}), "  FillColor== " + ErrorTrapper(() => {return PrintLine(o.FillColor);}), "  FontStyle== " + ErrorTrapper(() => {return PrintLine(o.FontStyle);}), "  HiddenTexts== " + ErrorTrapper(() => {return PrintLine(o.HiddenTexts);}), "  HorizontalOffset== " + ErrorTrapper(() => {return PrintLine(o.HorizontalOffset);}), "  HorizontalScale== " + ErrorTrapper(() => {return PrintLine(o.HorizontalScale);}), "  Hyphenation== " + ErrorTrapper(() => {return PrintLine(o.Hyphenation);}), "  IgnoreEdgeAlignment== " + ErrorTrapper(() => {return PrintLine(o.IgnoreEdgeAlignment);}), "  Index== " + ErrorTrapper(() => {return PrintLine(o.Index);}), "  InsertionPoints== " + ErrorTrapper(() => {return PrintLine(o.InsertionPoints);}), "  Justification== " + ErrorTrapper(() => {return PrintLine(o.Justification);}), "  Leading== " + ErrorTrapper(() => {return PrintLine(o.Leading);}), "  Length== " + ErrorTrapper(() => {return PrintLine(o.Length);}), "  Lines== " + ErrorTrapper(() => {return PrintLine(o.Lines);}), "  MaximumGlyphScaling== " + ErrorTrapper(() => {return PrintLine(o.MaximumGlyphScaling);}), "  MaximumLetterSpacing== " + ErrorTrapper(() => {return PrintLine(o.MaximumLetterSpacing);}), "  MaximumWordSpacing== " + ErrorTrapper(() => {return PrintLine(o.MaximumWordSpacing);}), "  MinimumGlyphScaling== " + ErrorTrapper(() => {return PrintLine(o.MinimumGlyphScaling);}), "  MinimumLetterSpacing== " + ErrorTrapper(() => {return PrintLine(o.MinimumLetterSpacing);}), "  MinimumWordSpacing== " + ErrorTrapper(() => {return PrintLine(o.MinimumWordSpacing);}), "  NoBreak== " + ErrorTrapper(() => {return PrintLine(o.NoBreak);}), "  PageItems== " + ErrorTrapper(() => {return PrintLine(o.PageItems);}), "  Paragraphs== " + ErrorTrapper(() => {return PrintLine(o.Paragraphs);}), "  Parent== " + ErrorTrapper(() => {return PrintLine(o.Parent);}), "  ParentTextFrames== " + ErrorTrapper(() => {return PrintLine(o.ParentTextFrames);}), "  PointSize== " + ErrorTrapper(() => {return PrintLine(o.PointSize);}), "  Position== " + ErrorTrapper(() => {return PrintLine(o.Position);}), "  Tables== " + ErrorTrapper(() => {return PrintLine(o.Tables);}), "  TextStyleRanges== " + ErrorTrapper(() => {return PrintLine(o.TextStyleRanges);}), "  Texts== " + ErrorTrapper(() => {return PrintLine(o.Texts);}), "  Tracking== " + ErrorTrapper(() => {return PrintLine(o.Tracking);}), "  VerticalScale== " + ErrorTrapper(() => {return PrintLine(o.VerticalScale);}), "  Words== " + ErrorTrapper(() => {return PrintLine(o.Words);})};
		}
	}

	/// <summary>
	/// Dumps a text variable as a header followed by eight labelled property entries.
	/// </summary>
	private static List<string> Print(InDesign.TextVariable o)
	{
		if (o == null) {
			return new List<string> {"(null)"};
		} else {
			// Preferences and VariableOptions each get a single PrintLine call, so their own
			// properties are not listed inside this dump.
			return new List<string> {PrintLine(o), "  EventListeners== " + ErrorTrapper(() => {return PrintLine(o.EventListeners);}), "  Events== " + ErrorTrapper(() => {return PrintLine(o.Events);}), "  Index== " + ErrorTrapper(() => {return PrintLine(o.Index);}), "  Name== " + ErrorTrapper(() => {return PrintLine(o.Name);}), "  Parent== " + ErrorTrapper(() => {return PrintLine(o.Parent);}), "  Preferences== " + ErrorTrapper(() => {return PrintLine(o.Preferences);}), "  VariableOptions== " + ErrorTrapper(() => {return PrintLine(o.VariableOptions);}), "  VariableType== " + ErrorTrapper(() => {return PrintLine(o.VariableType);})};
		}
	}

	/// <summary>
	/// Dumps text wrap settings as a header followed by nine labelled property entries.
	/// </summary>
	private static List<string> Print(InDesign.TextWrapPreference o)
	{
		if (o == null) {
			return new List<string> {"(null)"};
		} else {
			// Only the property reads are wrapped in ErrorTrapper. The header call PrintLine(o)
			// runs directly, so anything it throws leaves this method before the list is returned.
			return new List<string> {PrintLine(o), "  ApplyToMasterPageOnly== " + ErrorTrapper(() => {return PrintLine(o.ApplyToMasterPageOnly);}), "  ContourOptions== " + ErrorTrapper(() => {return PrintLine(o.ContourOptions);}), "  Inverse== " + ErrorTrapper(() => {return PrintLine(o.Inverse);}), "  Parent== " + ErrorTrapper(() => {return PrintLine(o.Parent);}), "  Paths== " + ErrorTrapper(() => {return PrintLine(o.Paths);}), "  Preferences== " + ErrorTrapper(() => {return PrintLine(o.Preferences);}), "  TextWrapMode== " + ErrorTrapper(() => {return PrintLine(o.TextWrapMode);}), "  TextWrapOffset== " + ErrorTrapper(() => {return PrintLine(o.TextWrapOffset);}), "  TextWrapSide== " + ErrorTrapper(() => {return PrintLine(o.TextWrapSide);})};
		}
	}

	/// <summary>
	/// Dumps view preferences, including the measurement-unit settings for each axis, as sixteen
	/// labelled entries after the header.
	/// </summary>
	private static List<string> Print(InDesign.ViewPreference o)
	{
		if (o == null) {
			return new List<string> {"(null)"};
		} else {
			// Horizontal and vertical settings are listed as separate properties, so each axis's
			// units and custom points appear in their own entries.
			return new List<string> {PrintLine(o), "  CursorKeyIncrement== " + ErrorTrapper(() => {return PrintLine(o.CursorKeyIncrement);}), "  GuideSnaptoZone== " + ErrorTrapper(() => {return PrintLine(o.GuideSnaptoZone);}), "  HorizontalCustomPoints== " + ErrorTrapper(() => {return PrintLine(o.HorizontalCustomPoints);}), "  HorizontalMeasurementUnits== " + ErrorTrapper(() => {return PrintLine(o.HorizontalMeasurementUnits);}), "  Parent== " + ErrorTrapper(() => {return PrintLine(o.Parent);}), "  PointsPerInch== " + ErrorTrapper(() => {return PrintLine(o.PointsPerInch);}), "  PrintDialogMeasurementUnits== " + ErrorTrapper(() => {return PrintLine(o.PrintDialogMeasurementUnits);}), "  RulerOrigin== " + ErrorTrapper(() => {return PrintLine(o.RulerOrigin);}), "  ShowFrameEdges== " + ErrorTrapper(() => {return PrintLine(o.ShowFrameEdges);}), "  ShowNotes== " + ErrorTrapper(() => {return PrintLine(o.ShowNotes);}), "  ShowRulers== " + ErrorTrapper(() => {return PrintLine(o.ShowRulers);}), "  StrokeMeasurementUnits== " + ErrorTrapper(() => {return PrintLine(o.StrokeMeasurementUnits);}), "  TextSizeMeasurementUnits== " + ErrorTrapper(() => {return PrintLine(o.TextSizeMeasurementUnits);}), "  TypographicMeasurementUnits== " + ErrorTrapper(() => {return PrintLine(o.TypographicMeasurementUnits);}), "  VerticalCustomPoints== " + ErrorTrapper(() => {return PrintLine(o.VerticalCustomPoints);}), "  VerticalMeasurementUnits== " + ErrorTrapper(() => {return PrintLine(o.VerticalMeasurementUnits);})};
		}
	}

	/// <summary>
	/// Dumps a word with the largest property set in this part of the class. It covers character
	/// formatting, paragraph-level values such as indents and space before and after, drop-cap
	/// settings, and child collections.
	/// </summary>
	private static List<string> Print(InDesign.Word o)
	{
		if (o == null) {
			return new List<string> {"(null)"};
		} else {
			// Child collections such as Characters, Paragraphs and Words are reduced to one
			// PrintLine each. The list therefore always holds the header plus exactly one entry
			// per listed property, however many words or characters the object contains.
			return new List<string> {PrintLine(o), "  AlignToBaseline== " + ErrorTrapper(() => {return PrintLine(o.AlignToBaseline);}), "  AllGraphics== " + ErrorTrapper(() => {return PrintLine(o.AllGraphics);}), "  AllPageItems== " + ErrorTrapper(() => {return PrintLine(o.AllPageItems);}), "  AppliedCharacterStyle== " + ErrorTrapper(() => {return PrintLine(o.AppliedCharacterStyle);}), "  AppliedConditions== " + ErrorTrapper(() => {return PrintLine(o.AppliedConditions);}), "  AppliedFont== " + ErrorTrapper(() => {return PrintLine(o.AppliedFont);}), "  AppliedLanguage== " + ErrorTrapper(() => {return PrintLine(o.AppliedLanguage);}), "  AppliedParagraphStyle== " + ErrorTrapper(() => {return PrintLine(o.AppliedParagraphStyle);}), "  Ascent== " + ErrorTrapper(() => {return PrintLine(o.Ascent);}), "  AutoLeading== " + ErrorTrapper(() => {return PrintLine(o.AutoLeading);}), "  Baseline== " + ErrorTrapper(() => {return PrintLine(o.Baseline);}), "  BaselineShift== " + ErrorTrapper(() => {return PrintLine(o.BaselineShift);}), "  Characters== " + ErrorTrapper(() => {return PrintLine(o.Characters);}), "  Composer== " + ErrorTrapper(() => {return PrintLine(o.Composer);}), "  Contents== " + ErrorTrapper(() => {return PrintLine(o.Contents);}), "  Descent== " + ErrorTrapper(() => {return PrintLine(o.Descent);}), "  DesiredGlyphScaling== " + ErrorTrapper(() => {return PrintLine(o.DesiredGlyphScaling);}), "  DesiredLetterSpacing== " + ErrorTrapper(() => {return PrintLine(o.DesiredLetterSpacing);}), "  DesiredWordSpacing== " + ErrorTrapper(() => {return PrintLine(o.DesiredWordSpacing);}), "  DropCapCharacters== " + ErrorTrapper(() => {return PrintLine(o.DropCapCharacters);}), "  DropCapLines== " + ErrorTrapper(() => {return PrintLine(o.DropCapLines);}), "  DropCapStyle== " + ErrorTrapper(() => {return PrintLine(o.DropCapStyle);}), "  EndHorizontalOffset== " + ErrorTrapper(() => {return PrintLine(o.EndHorizontalOffset);}), "  EventListeners== " + ErrorTrapper(() => {return PrintLine(o.EventListeners);}), "  Events== " + ErrorTrapper(() => {return PrintLine(o.Events);}), "  FillColor== " + ErrorTrapper(() => {return PrintLine(o.FillColor);}), "  FirstLineIndent== " + ErrorTrapper(() => {return PrintLine(o.FirstLineIndent);}), "  FontStyle== " + ErrorTrapper(() => {return PrintLine(o.FontStyle);}), "  Groups== " + ErrorTrapper(() => {return PrintLine(o.Groups);}), "  HiddenTexts== " + ErrorTrapper(() => {return PrintLine(o.HiddenTexts);}), "  HorizontalOffset== " + ErrorTrapper(() => {return PrintLine(o.HorizontalOffset);}), "  HorizontalScale== " + ErrorTrapper(() => {return PrintLine(o.HorizontalScale);}), "  Hyphenation== " + ErrorTrapper(() => {return PrintLine(o.Hyphenation);}), "  IgnoreEdgeAlignment== " + ErrorTrapper(() => {return PrintLine(o.IgnoreEdgeAlignment);}), "  Index== " + ErrorTrapper(() => {return PrintLine(o.Index);}), "  InsertionPoints== " + ErrorTrapper(() => {return PrintLine(o.InsertionPoints);}), "  Justification== " + ErrorTrapper(() => {return PrintLine(o.Justification);}), "  Leading== " + ErrorTrapper(() => {return PrintLine(o.Leading);}), "  LeftIndent== " + ErrorTrapper(() => {return PrintLine(o.LeftIndent);}), "  Length== " + ErrorTrapper(() => {return PrintLine(o.Length);}), "  Lines== " + ErrorTrapper(() => {return PrintLine(o.Lines);}), "  MaximumGlyphScaling== " + ErrorTrapper(() => {return PrintLine(o.MaximumGlyphScaling);}), "  MaximumLetterSpacing== " + ErrorTrapper(() => {return PrintLine(o.MaximumLetterSpacing);}), "  MaximumWordSpacing== " + ErrorTrapper(() => {return PrintLine(o.MaximumWordSpacing);}), "  MinimumGlyphScaling== " + ErrorTrapper(() => {return PrintLine(o.MinimumGlyphScaling);}), "  MinimumLetterSpacing== " + ErrorTrapper(() => {return PrintLine(o.MinimumLetterSpacing);}), "  MinimumWordSpacing== " + ErrorTrapper(() => {return PrintLine(o.MinimumWordSpacing);}), "  NoBreak== " + ErrorTrapper(() => {return PrintLine(o.NoBreak);}), "  PageItems== " + ErrorTrapper(() => {return PrintLine(o.PageItems);}), "  Paragraphs== " + ErrorTrapper(() => {return PrintLine(o.Paragraphs);}), "  Parent== " + ErrorTrapper(() => {return PrintLine(o.Parent);}), "  ParentStory== " + ErrorTrapper(() => {return PrintLine(o.ParentStory);}), "  ParentTextFrames== " + ErrorTrapper(() => {return PrintLine(o.ParentTextFrames);}), "  PointSize== " + ErrorTrapper(() => {return PrintLine(o.PointSize);}), "  Position== " + ErrorTrapper(() => {return PrintLine(o.Position);}), "  RightIndent== " + ErrorTrapper(() => {return PrintLine(o.RightIndent);}), "  SpaceAfter== " + ErrorTrapper(() => {return PrintLine(o.SpaceAfter);}), "  SpaceBefore== " + ErrorTrapper(() => {return PrintLine(o.SpaceBefore);}), "  Tables== " + ErrorTrapper(() => {return PrintLine(o.Tables);}), "  TextColumns== " + ErrorTrapper(() => {return PrintLine(o.TextColumns);}), "  TextFrames== " + ErrorTrapper(() => {return PrintLine(o.TextFrames);}), "  TextStyleRanges== " + ErrorTrapper(() => {return PrintLine(o.TextStyleRanges);}), "  Texts== " + ErrorTrapper(() => {return PrintLine(o.Texts);}), "  Tracking== " + ErrorTrapper(() => {return PrintLine(o.Tracking);}), "  VerticalScale== " + ErrorTrapper(() => {return PrintLine(o.VerticalScale);}), "  Words== " + ErrorTrapper(() => {return PrintLine(o.Words);})};
		}
	}

	/// <summary>
	/// A char can never be null, so there is no "(null)" branch, and the result is always a
	/// one-entry list.
	/// </summary>
	private static List<string> Print(char o)
	{
		return new List<string> {PrintLine(o)};
	}

	/// <summary>
	/// Dumps a Visual Basic Collection as a header entry followed by one PrintLine entry per item.
	/// </summary>
	private static List<string> Print(Microsoft.VisualBasic.Collection o)
	{
		if (o == null) {
			return new List<string> {"(null)"};
		} else {
			List<string> lstOut = new List<string>();
			lstOut.Add(PrintLine(o));
			// The checked block makes int arithmetic in the loop throw OverflowException instead
			// of wrapping around.
			checked {
				int end = o.Count;
				int step = 1;
				// Collection indexing is 1-based, so i runs from 1 up to Count inclusive. Because
				// step is fixed at 1, only the i <= end branch of the condition is ever taken. For
				// an empty collection end is 0, the body never runs, and the list holds only the
				// header. Example: a three-item collection yields four entries, the header and
				// then items 1, 2 and 3.
				for (int i = 1; ((step) > 0) ? ((i <= end)) : ((i >= end)); i += step) {
					// Because i is an int, o[i] looks items up by position, and any keys the items
					// were added with are not printed.
					lstOut.Add(PrintLine(o[i]));
				}
			}
			return lstOut;
		}
	}

	/// <summary>
	/// A double is a value type, so no null check is needed, and the single entry is whatever
	/// PrintLine produces for the number.
	/// </summary>
	private static List<string> Print(double o)
	{
		return new List<string> {PrintLine(o)};
	}

	/// <summary>
	/// Dumps a double array element by element. For a zero-based four-element array it then adds
	/// two derived summary lines.
	/// </summary>
	private static List<string> Print(double[] o)
	{
		if (o == null) {
			return new List<string> {"(null)"};
		} else {
			List<string> lstOut = new List<string>();
			lstOut.Add(PrintLine(o));
			checked {
				// For an empty array GetUpperBound(0) is -1, so the loop body never runs and the
				// list keeps only the header. The bounds check below also fails in that case.
				int k = o.GetLowerBound(0);
				int end = o.GetUpperBound(0);
				int step = 1;
				for (int i = k; ((step) > 0) ? ((i <= end)) : ((i >= end)); i += step) {
					lstOut.Add(PrintLine(o[i]));
				}
			}
			// The summary applies only when the array has exactly four elements (upper bound 3).
			// It reads the elements in the order top, left, bottom, right. Arrays of any other
			// length get only the per-element entries.
			if (o.GetLowerBound(0) == 0 && (checked(o.GetUpperBound(0) == 3))) {
				checked {
					// Height is bottom minus top. It is printed once with default double
					// formatting and once with "n6", which uses the current culture's separators
					// and six decimal places. Example: {10, 20, 110, 70} gives "Top=10;
					// Bottom=110; Height=100 (100.000000)" under an en-US culture.
					lstOut.Add("Top=" + o[0] + "; Bottom=" + o[2] + "; Height=" + (o[2] - o[0]) + " (" + (o[2] - o[0]).ToString("n6") + ")");
					// Width is o[3] minus o[1]. The same example {10, 20, 110, 70} gives
					// "Left/Inside=20; Right/Outside=70; Width=50 (50.000000)". A negative width
					// or height is printed as is, with no reordering of the bounds.
					lstOut.Add("Left/Inside=" + o[1] + "; Right/Outside=" + o[3] + "; Width=" + (o[3] - o[1]) + " (" + (o[3] - o[1]).ToString("n6") + ")");
				}
			}
			return lstOut;
		}
	}

	/// <summary>
	/// Dumps a non-generic dictionary as a header plus one "key :-- value" entry per pair, in
	/// whatever order the dictionary enumerates its entries.
	/// </summary>
	private static List<string> Print(IDictionary o)
	{
		if (o == null) {
			return new List<string> {"(null)"};
		} else {
			List<string> lstOut = new List<string> {PrintLine(o)};
			// Iterating as DictionaryEntry works because an IDictionary enumerator yields
			// DictionaryEntry items. An empty dictionary produces just the header.
			foreach (DictionaryEntry de in o) {
				// Key and value each go through PrintLine separately and are joined by " :-- "
				// into a single entry, so each pair adds exactly one entry to the list.
				lstOut.Add(PrintLine(de.Key) + " :-- " + PrintLine(de.Value));
			}
			return lstOut;
		}
	}

	/// <summary>
	/// Like the char and double overloads, this returns one entry and has no null case, because an
	/// int cannot be null.
	/// </summary>
	private static List<string> Print(int o)
	{
		return new List<string> {PrintLine(o)};
	}
}
}
