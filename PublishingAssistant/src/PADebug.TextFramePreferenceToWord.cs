/*
 * Turns InDesign objects and plain values into lists of debug text lines. Each overload of Print
 * is chosen by the argument's static type. An InDesign object gives a header line from PrintLine,
 * then one indented "Name== value" line for each listed property. Every property read is wrapped
 * in a lambda handed to ErrorTrapper, so the read happens inside ErrorTrapper and its result is
 * what gets appended after the label. Arrays, collections and dictionaries give a header line and
 * then one line per element; every overload in this file returns at least one line.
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
		/// Dumps a text frame preference object: a header, then its auto-sizing, baseline, inset,
		/// column and vertical justification settings, one line each, in the order listed. Each
		/// property value goes through PrintLine, so it is flattened to one line and not expanded
		/// further.
		/// </summary>
		private static List<string> Print(InDesign.TextFramePreference o)
		{
			// A null reference becomes the single line "(null)", so callers still get a non-empty
			// list they can append or join without a null check.
			if (o == null) return new List<string> { "(null)" };
			// The header comes first, followed by the property lines. Each property line is built
			// from the fixed label plus whatever ErrorTrapper returns for that read, so one
			// property's result does not change how the others are built.
			return new List<string>
			{
				PrintLine(o),
				"  AutoSizingReferencePoint== " + ErrorTrapper(() => PrintLine(o.AutoSizingReferencePoint)),
				"  AutoSizingType== " + ErrorTrapper(() => PrintLine(o.AutoSizingType)),
				"  FirstBaselineOffset== " + ErrorTrapper(() => PrintLine(o.FirstBaselineOffset)),
				"  IgnoreWrap== " + ErrorTrapper(() => PrintLine(o.IgnoreWrap)),
				"  InsetSpacing== " + ErrorTrapper(() => PrintLine(o.InsetSpacing)),
				"  MinimumFirstBaselineOffset== " + ErrorTrapper(() => PrintLine(o.MinimumFirstBaselineOffset)),
				"  MinimumHeightForAutoSizing== " + ErrorTrapper(() => PrintLine(o.MinimumHeightForAutoSizing)),
				"  MinimumWidthForAutoSizing== " + ErrorTrapper(() => PrintLine(o.MinimumWidthForAutoSizing)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  TextColumnCount== " + ErrorTrapper(() => PrintLine(o.TextColumnCount)),
				"  TextColumnFixedWidth== " + ErrorTrapper(() => PrintLine(o.TextColumnFixedWidth)),
				"  TextColumnGutter== " + ErrorTrapper(() => PrintLine(o.TextColumnGutter)),
				"  TextColumnMaxWidth== " + ErrorTrapper(() => PrintLine(o.TextColumnMaxWidth)),
				"  UseFixedColumnWidth== " + ErrorTrapper(() => PrintLine(o.UseFixedColumnWidth)),
				"  UseFlexibleColumnWidth== " + ErrorTrapper(() => PrintLine(o.UseFlexibleColumnWidth)),
				"  UseMinimumHeightForAutoSizing== " + ErrorTrapper(() => PrintLine(o.UseMinimumHeightForAutoSizing)),
				"  UseMinimumWidthForAutoSizing== " + ErrorTrapper(() => PrintLine(o.UseMinimumWidthForAutoSizing)),
				"  UseNoLineBreaksForAutoSizing== " + ErrorTrapper(() => PrintLine(o.UseNoLineBreaksForAutoSizing)),
				"  VerticalBalanceColumns== " + ErrorTrapper(() => PrintLine(o.VerticalBalanceColumns)),
				"  VerticalJustification== " + ErrorTrapper(() => PrintLine(o.VerticalJustification)),
				"  VerticalThreshold== " + ErrorTrapper(() => PrintLine(o.VerticalThreshold)),
			};
		}

		/// <summary>
		/// Dumps a text-on-path object: its brackets, path effect and alignment settings, the
		/// frames before and after it in the thread, and its text collections. Collections such as
		/// Characters and Words come out as one PrintLine line each, not one line per element.
		/// </summary>
		private static List<string> Print(InDesign.TextPath o)
		{
			// A null path yields only "(null)", and no property is read.
			if (o == null) return new List<string> { "(null)" };
			// Each property is read inside its own lambda, so the reads happen in list order while
			// the list initializer runs, one ErrorTrapper call per line.
			return new List<string>
			{
				PrintLine(o),
				"  CenterBracket== " + ErrorTrapper(() => PrintLine(o.CenterBracket)),
				"  Characters== " + ErrorTrapper(() => PrintLine(o.Characters)),
				"  Contents== " + ErrorTrapper(() => PrintLine(o.Contents)),
				"  EndBracket== " + ErrorTrapper(() => PrintLine(o.EndBracket)),
				"  EndTextFrame== " + ErrorTrapper(() => PrintLine(o.EndTextFrame)),
				"  FlipPathEffect== " + ErrorTrapper(() => PrintLine(o.FlipPathEffect)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  InsertionPoints== " + ErrorTrapper(() => PrintLine(o.InsertionPoints)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Lines== " + ErrorTrapper(() => PrintLine(o.Lines)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  NextTextFrame== " + ErrorTrapper(() => PrintLine(o.NextTextFrame)),
				"  Overflows== " + ErrorTrapper(() => PrintLine(o.Overflows)),
				"  Paragraphs== " + ErrorTrapper(() => PrintLine(o.Paragraphs)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  ParentStory== " + ErrorTrapper(() => PrintLine(o.ParentStory)),
				"  PathAlignment== " + ErrorTrapper(() => PrintLine(o.PathAlignment)),
				"  PathEffect== " + ErrorTrapper(() => PrintLine(o.PathEffect)),
				"  PathSpacing== " + ErrorTrapper(() => PrintLine(o.PathSpacing)),
				"  PreviousTextFrame== " + ErrorTrapper(() => PrintLine(o.PreviousTextFrame)),
				"  StartBracket== " + ErrorTrapper(() => PrintLine(o.StartBracket)),
				"  StartTextFrame== " + ErrorTrapper(() => PrintLine(o.StartTextFrame)),
				"  TextAlignment== " + ErrorTrapper(() => PrintLine(o.TextAlignment)),
				"  TextColumns== " + ErrorTrapper(() => PrintLine(o.TextColumns)),
				"  TextFrameIndex== " + ErrorTrapper(() => PrintLine(o.TextFrameIndex)),
				"  TextStyleRanges== " + ErrorTrapper(() => PrintLine(o.TextStyleRanges)),
				"  Texts== " + ErrorTrapper(() => PrintLine(o.Texts)),
				"  Words== " + ErrorTrapper(() => PrintLine(o.Words)),
			};
		}

		/// <summary>
		/// Dumps a text style range: its applied styles and font, its spacing and scaling limits,
		/// its metrics and its text sub-collections. Adding a property only needs one more
		/// label-plus-ErrorTrapper line in the same form.
		/// </summary>
		private static List<string> Print(InDesign.TextStyleRange o)
		{
			// Null gives the single "(null)" line, the same as every reference-type overload here.
			if (o == null) return new List<string> { "(null)" };
			// The labels are literal strings, so renaming a property in a line's lambda does not
			// change its printed label; the two must be kept in step by hand.
			return new List<string>
			{
				PrintLine(o),
				"  AlignToBaseline== " + ErrorTrapper(() => PrintLine(o.AlignToBaseline)),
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
				"  EndHorizontalOffset== " + ErrorTrapper(() => PrintLine(o.EndHorizontalOffset)),
				"  FillColor== " + ErrorTrapper(() => PrintLine(o.FillColor)),
				"  FontStyle== " + ErrorTrapper(() => PrintLine(o.FontStyle)),
				"  HiddenTexts== " + ErrorTrapper(() => PrintLine(o.HiddenTexts)),
				"  HorizontalOffset== " + ErrorTrapper(() => PrintLine(o.HorizontalOffset)),
				"  HorizontalScale== " + ErrorTrapper(() => PrintLine(o.HorizontalScale)),
				"  Hyphenation== " + ErrorTrapper(() => PrintLine(o.Hyphenation)),
				"  IgnoreEdgeAlignment== " + ErrorTrapper(() => PrintLine(o.IgnoreEdgeAlignment)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  InsertionPoints== " + ErrorTrapper(() => PrintLine(o.InsertionPoints)),
				"  Justification== " + ErrorTrapper(() => PrintLine(o.Justification)),
				"  Leading== " + ErrorTrapper(() => PrintLine(o.Leading)),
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
				"  Paragraphs== " + ErrorTrapper(() => PrintLine(o.Paragraphs)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  ParentTextFrames== " + ErrorTrapper(() => PrintLine(o.ParentTextFrames)),
				"  PointSize== " + ErrorTrapper(() => PrintLine(o.PointSize)),
				"  Position== " + ErrorTrapper(() => PrintLine(o.Position)),
				"  Tables== " + ErrorTrapper(() => PrintLine(o.Tables)),
				"  TextStyleRanges== " + ErrorTrapper(() => PrintLine(o.TextStyleRanges)),
				"  Texts== " + ErrorTrapper(() => PrintLine(o.Texts)),
				"  Tracking== " + ErrorTrapper(() => PrintLine(o.Tracking)),
				"  VerticalScale== " + ErrorTrapper(() => PrintLine(o.VerticalScale)),
				"  Words== " + ErrorTrapper(() => PrintLine(o.Words)),
			};
		}

		/// <summary>
		/// Dumps a text variable: its event collections, name, parent, preferences, options and
		/// variable type, each on one line.
		/// </summary>
		private static List<string> Print(InDesign.TextVariable o)
		{
			// Returns "(null)" alone for a null variable, so none of the property lambdas below
			// run.
			if (o == null) return new List<string> { "(null)" };
			// Header first, then eight property lines, each read inside its own ErrorTrapper call.
			return new List<string>
			{
				PrintLine(o),
				"  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				"  Events== " + ErrorTrapper(() => PrintLine(o.Events)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  Preferences== " + ErrorTrapper(() => PrintLine(o.Preferences)),
				"  VariableOptions== " + ErrorTrapper(() => PrintLine(o.VariableOptions)),
				"  VariableType== " + ErrorTrapper(() => PrintLine(o.VariableType)),
			};
		}

		/// <summary>
		/// Dumps a text wrap preference: its master-page flag, contour options, inverse flag,
		/// paths, mode, offset and side.
		/// </summary>
		private static List<string> Print(InDesign.TextWrapPreference o)
		{
			// A null wrap preference gives just "(null)".
			if (o == null) return new List<string> { "(null)" };
			// TextWrapOffset is printed through the same PrintLine call as any other value.
			// Whether it is shown as a single number or an array is up to PrintLine's overload for
			// its type, and not to Print(double[]).
			return new List<string>
			{
				PrintLine(o),
				"  ApplyToMasterPageOnly== " + ErrorTrapper(() => PrintLine(o.ApplyToMasterPageOnly)),
				"  ContourOptions== " + ErrorTrapper(() => PrintLine(o.ContourOptions)),
				"  Inverse== " + ErrorTrapper(() => PrintLine(o.Inverse)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  Paths== " + ErrorTrapper(() => PrintLine(o.Paths)),
				"  Preferences== " + ErrorTrapper(() => PrintLine(o.Preferences)),
				"  TextWrapMode== " + ErrorTrapper(() => PrintLine(o.TextWrapMode)),
				"  TextWrapOffset== " + ErrorTrapper(() => PrintLine(o.TextWrapOffset)),
				"  TextWrapSide== " + ErrorTrapper(() => PrintLine(o.TextWrapSide)),
			};
		}

		/// <summary>
		/// Dumps a view preference: its measurement units for each axis and dialog, its custom
		/// points, points per inch, ruler origin and the flags for showing frame edges, notes and
		/// rulers.
		/// </summary>
		private static List<string> Print(InDesign.ViewPreference o)
		{
			// A null preference yields only "(null)".
			if (o == null) return new List<string> { "(null)" };
			// Header line, then one line per property. Reading a property happens only when
			// ErrorTrapper invokes the lambda.
			return new List<string>
			{
				PrintLine(o),
				"  CursorKeyIncrement== " + ErrorTrapper(() => PrintLine(o.CursorKeyIncrement)),
				"  GuideSnaptoZone== " + ErrorTrapper(() => PrintLine(o.GuideSnaptoZone)),
				"  HorizontalCustomPoints== " + ErrorTrapper(() => PrintLine(o.HorizontalCustomPoints)),
				"  HorizontalMeasurementUnits== " + ErrorTrapper(() => PrintLine(o.HorizontalMeasurementUnits)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  PointsPerInch== " + ErrorTrapper(() => PrintLine(o.PointsPerInch)),
				"  PrintDialogMeasurementUnits== " + ErrorTrapper(() => PrintLine(o.PrintDialogMeasurementUnits)),
				"  RulerOrigin== " + ErrorTrapper(() => PrintLine(o.RulerOrigin)),
				"  ShowFrameEdges== " + ErrorTrapper(() => PrintLine(o.ShowFrameEdges)),
				"  ShowNotes== " + ErrorTrapper(() => PrintLine(o.ShowNotes)),
				"  ShowRulers== " + ErrorTrapper(() => PrintLine(o.ShowRulers)),
				"  StrokeMeasurementUnits== " + ErrorTrapper(() => PrintLine(o.StrokeMeasurementUnits)),
				"  TextSizeMeasurementUnits== " + ErrorTrapper(() => PrintLine(o.TextSizeMeasurementUnits)),
				"  TypographicMeasurementUnits== " + ErrorTrapper(() => PrintLine(o.TypographicMeasurementUnits)),
				"  VerticalCustomPoints== " + ErrorTrapper(() => PrintLine(o.VerticalCustomPoints)),
				"  VerticalMeasurementUnits== " + ErrorTrapper(() => PrintLine(o.VerticalMeasurementUnits)),
			};
		}

		/// <summary>
		/// Dumps a word. It has the same character-level properties as the text style range dump,
		/// plus paragraph-level ones such as drop caps, indents and space before and after, and
		/// further collections such as groups, graphics, frames and columns. It is the longest dump
		/// in this file.
		/// </summary>
		private static List<string> Print(InDesign.Word o)
		{
			// Null yields a single "(null)" line.
			if (o == null) return new List<string> { "(null)" };
			// Properties appear in alphabetical order by label. Keeping that order when adding one
			// keeps the output easy to compare with the other text dumps.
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
				"  Paragraphs== " + ErrorTrapper(() => PrintLine(o.Paragraphs)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  ParentStory== " + ErrorTrapper(() => PrintLine(o.ParentStory)),
				"  ParentTextFrames== " + ErrorTrapper(() => PrintLine(o.ParentTextFrames)),
				"  PointSize== " + ErrorTrapper(() => PrintLine(o.PointSize)),
				"  Position== " + ErrorTrapper(() => PrintLine(o.Position)),
				"  RightIndent== " + ErrorTrapper(() => PrintLine(o.RightIndent)),
				"  SpaceAfter== " + ErrorTrapper(() => PrintLine(o.SpaceAfter)),
				"  SpaceBefore== " + ErrorTrapper(() => PrintLine(o.SpaceBefore)),
				"  Tables== " + ErrorTrapper(() => PrintLine(o.Tables)),
				"  TextColumns== " + ErrorTrapper(() => PrintLine(o.TextColumns)),
				"  TextFrames== " + ErrorTrapper(() => PrintLine(o.TextFrames)),
				"  TextStyleRanges== " + ErrorTrapper(() => PrintLine(o.TextStyleRanges)),
				"  Texts== " + ErrorTrapper(() => PrintLine(o.Texts)),
				"  Tracking== " + ErrorTrapper(() => PrintLine(o.Tracking)),
				"  VerticalScale== " + ErrorTrapper(() => PrintLine(o.VerticalScale)),
				"  Words== " + ErrorTrapper(() => PrintLine(o.Words)),
			};
		}

		/// <summary>
		/// A char is a value type, so there is no null case; the result is always exactly one line.
		/// </summary>
		private static List<string> Print(char o)
		{
			return new List<string> { PrintLine(o) };
		}

		/// <summary>
		/// Dumps a Visual Basic Collection: a header line for the collection itself, then one line
		/// per item.
		/// </summary>
		private static List<string> Print(Collection o)
		{
			// A null collection gives "(null)" and the loop is never reached.
			if (o == null) return new List<string> { "(null)" };
			List<string> strings = new List<string>();
			strings.Add(PrintLine(o));
			// Visual Basic Collection indexes are 1-based, so the loop runs from 1 to Count
			// inclusive. For Count 3 it reads items 1, 2 and 3 and returns 4 lines. For an empty
			// collection it returns only the header.
			for (int i = 1; i <= o.Count; i++)
			{
				// The indexer returns object, so each item is printed by whichever PrintLine
				// overload accepts object, not by a type-specific Print dump.
				strings.Add(PrintLine(o[i]));
			}
			return strings;
		}

		/// <summary>
		/// A double always produces exactly one line, and no bounds breakdown is added.
		/// </summary>
		private static List<string> Print(double o)
		{
			return new List<string> { PrintLine(o) };
		}

		/// <summary>
		/// Dumps a double array: a header, then one line per element. A four-element array also
		/// gets two summary lines that read it as edge coordinates.
		/// </summary>
		private static List<string> Print(double[] o)
		{
			// A null array yields only "(null)".
			if (o == null) return new List<string> { "(null)" };
			List<string> strings = new List<string>();
			strings.Add(PrintLine(o));
			// The loop walks from the array's lower bound to its upper bound inclusive. For an
			// empty array the upper bound is -1, so no element lines are added.
			for (int i = o.GetLowerBound(0); i <= o.GetUpperBound(0); i++)
			{
				strings.Add(PrintLine(o[i]));
			}
			// Any array with indices 0 to 3 gets the extra lines, whatever its values mean. Index
			// 0 is read as top, 1 as left, 2 as bottom and 3 as right. For example, {10, 20, 110,
			// 70} gives Height 100 and Width 50.
			if (o.GetLowerBound(0) == 0 && o.GetUpperBound(0) == 3)
			{
				// Height is bottom minus top, o[2] - o[0]. It is printed twice: with the default
				// formatting and with "n6", which gives six decimals and group separators in the
				// current culture. For example, 100 becomes 100.000000 in an English culture.
				strings.Add($"Top={o[0].ToString()}; Bottom={o[2].ToString()}; Height={(o[2] - o[0]).ToString()} ({(o[2] - o[0]).ToString("n6")})");
				// Width is o[3] - o[1]. The labels name both the left/right and the inside/outside
				// reading of those two edges.
				strings.Add($"Left/Inside={o[1].ToString()}; Right/Outside={o[3].ToString()}; Width={(o[3] - o[1]).ToString()} ({(o[3] - o[1]).ToString("n6")})");
			}
			return strings;
		}

		/// <summary>
		/// Dumps a non-generic dictionary: a header for the dictionary, then one "key :-- value"
		/// line per entry. Both the key and the value are formatted with PrintLine.
		/// </summary>
		private static List<string> Print(IDictionary o)
		{
			// A null dictionary gives "(null)".
			if (o == null) return new List<string> { "(null)" };
			List<string> strings = new List<string> { PrintLine(o) };
			// The entries come out in the dictionary's own enumeration order. A Hashtable, for
			// example, does not keep insertion order, so lines may appear in a different order
			// from the one the entries were added in.
			foreach (DictionaryEntry item in o)
			{
				// For an entry with key "a" and value 1, the line is PrintLine("a"), then " :-- ",
				// then PrintLine(1). An empty dictionary returns only the header line.
				strings.Add($"{PrintLine(item.Key)} :-- {PrintLine(item.Value)}");
			}
			return strings;
		}

		/// <summary>
		/// An int always gives exactly one line. The parameter is a value type, so it needs no null
		/// check.
		/// </summary>
		private static List<string> Print(int o)
		{
			return new List<string> { PrintLine(o) };
		}
	}
}
