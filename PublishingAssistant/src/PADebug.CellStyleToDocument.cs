/*
 * Builds readable debug dumps of InDesign scripting objects: each private Print overload takes one
 * object (cell style, change, character, character style, color, column, condition or document)
 * and returns a list of strings. The first entry is PrintLine(o) for the object itself, followed
 * by indented lines in the form "  Property== value", one for each property read. Each property
 * read is placed in a lambda and handed to ErrorTrapper, so the getter runs inside that call
 * rather than while the list is being built. A null argument short-circuits to a one-line "(null)"
 * list. The overloads keep no shared state and can be called in any order.
 */
using InDesign;
using PtxUtils;
using System;
using System.Collections.Generic;

namespace PublishingAssistant
{
	public static partial class PADebug
	{
		/// <summary>
		/// Dumps a table cell style: its insets, fill, baseline settings, rotation, justification
		/// and references such as BasedOn and Parent, in alphabetical order of property name after
		/// the header line.
		/// </summary>
		private static List<string> Print(CellStyle o)
		{
			// A null style returns a one-entry list rather than null or an empty list, so every
			// overload gives callers at least one line to print.
			if (o == null)
			    return new List<string>{ "(null)" };

			// Which PrintLine overload each line uses is fixed at compile time by the property's
			// declared type, so styles, colors, numbers and enums can each render differently. The
			// header line PrintLine(o) is not wrapped in ErrorTrapper, so a failure there escapes
			// this method. For example, a style with 22 listed properties yields 23 entries, and
			// its FillTint line reads "  FillTint== " followed by whatever ErrorTrapper returns.
			return new List<string>{
				PrintLine(o), 
				"  AppliedParagraphStyle== " + ErrorTrapper(() => PrintLine(o.AppliedParagraphStyle)),
				"  BasedOn== " + ErrorTrapper(() => PrintLine(o.BasedOn)),
				"  BottomInset== " + ErrorTrapper(() => PrintLine(o.BottomInset)),
				"  FillColor== " + ErrorTrapper(() => PrintLine(o.FillColor)),
				"  FillTint== " + ErrorTrapper(() => PrintLine(o.FillTint)),
				"  FirstBaselineOffset== " + ErrorTrapper(() => PrintLine(o.FirstBaselineOffset)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  LeftInset== " + ErrorTrapper(() => PrintLine(o.LeftInset)),
				"  MinimumFirstBaselineOffset== " + ErrorTrapper(() => PrintLine(o.MinimumFirstBaselineOffset)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  OverprintFill== " + ErrorTrapper(() => PrintLine(o.OverprintFill)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  ParagraphSpacingLimit== " + ErrorTrapper(() => PrintLine(o.ParagraphSpacingLimit)),
				"  RightInset== " + ErrorTrapper(() => PrintLine(o.RightInset)),
				"  RotationAngle== " + ErrorTrapper(() => PrintLine(o.RotationAngle)),
				"  TextBottomInset== " + ErrorTrapper(() => PrintLine(o.TextBottomInset)),
				"  TextLeftInset== " + ErrorTrapper(() => PrintLine(o.TextLeftInset)),
				"  TextRightInset== " + ErrorTrapper(() => PrintLine(o.TextRightInset)),
				"  TextTopInset== " + ErrorTrapper(() => PrintLine(o.TextTopInset)),
				"  VerticalJustification== " + ErrorTrapper(() => PrintLine(o.VerticalJustification)),
			};
		}

		/// <summary>
		/// Dumps a tracked text change: its change type, author UserName, StoryOffset and the text
		/// collections it spans. Collections such as Characters or Words are passed whole to
		/// PrintLine, so they are not expanded item by item here.
		/// </summary>
		private static List<string> Print(Change o)
		{
			// Null returns a single "(null)" line. That keeps the result shape the same as the
			// other overloads.
			if (o == null)
			    return new List<string>{ "(null)" };

			// Each lambda captures o, and the property is read only when ErrorTrapper invokes it.
			// A collection that cannot be produced for this change is therefore handled inside
			// that call and does not abort the rest of the list.
			return new List<string>{
				PrintLine(o), 
				"  ChangeType== " + ErrorTrapper(() => PrintLine(o.ChangeType)),
				"  Characters== " + ErrorTrapper(() => PrintLine(o.Characters)),
				"  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				"  Events== " + ErrorTrapper(() => PrintLine(o.Events)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  InsertionPoints== " + ErrorTrapper(() => PrintLine(o.InsertionPoints)),
				"  Lines== " + ErrorTrapper(() => PrintLine(o.Lines)),
				"  Paragraphs== " + ErrorTrapper(() => PrintLine(o.Paragraphs)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  StoryOffset== " + ErrorTrapper(() => PrintLine(o.StoryOffset)),
				"  TextColumns== " + ErrorTrapper(() => PrintLine(o.TextColumns)),
				"  TextStyleRanges== " + ErrorTrapper(() => PrintLine(o.TextStyleRanges)),
				"  TextVariableInstances== " + ErrorTrapper(() => PrintLine(o.TextVariableInstances)),
				"  Texts== " + ErrorTrapper(() => PrintLine(o.Texts)),
				"  UserName== " + ErrorTrapper(() => PrintLine(o.UserName)),
				"  Words== " + ErrorTrapper(() => PrintLine(o.Words)),
			};
		}

		/// <summary>
		/// Dumps one text character with the most properties of any overload here: font, style and
		/// paragraph formatting, spacing ranges, drop-cap settings, position metrics and its
		/// containing text collections. DropCapCharacters and DropCapLines are cast to int inside
		/// their lambdas, so the int PrintLine overload is chosen for them, and the cast runs
		/// inside ErrorTrapper along with the read.
		/// </summary>
		private static List<string> Print(Character o)
		{
			// Checking for null before any property access keeps PrintLine(o) and the lambdas from
			// dereferencing a null character.
			if (o == null)
			    return new List<string>{ "(null)" };

			// Properties are listed alphabetically, so a missing line is easy to spot when
			// comparing dumps. Every line still costs one scripting property read, which makes
			// this list the slowest of the overloads to build.
			return new List<string>{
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
				"  DropCapCharacters== " + ErrorTrapper(() => PrintLine((int)o.DropCapCharacters)),
				"  DropCapLines== " + ErrorTrapper(() => PrintLine((int)o.DropCapLines)),
				"  DropCapStyle== " + ErrorTrapper(() => PrintLine(o.DropCapStyle)),
				"  EndHorizontalOffset== " + ErrorTrapper(() => PrintLine(o.EndHorizontalOffset)),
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
				"  TextStyleRanges== " + ErrorTrapper(() => PrintLine(o.TextStyleRanges)),
				"  Texts== " + ErrorTrapper(() => PrintLine(o.Texts)),
				"  Tracking== " + ErrorTrapper(() => PrintLine(o.Tracking)),
				"  VerticalScale== " + ErrorTrapper(() => PrintLine(o.VerticalScale)),
				"  Words== " + ErrorTrapper(() => PrintLine(o.Words)),
			};
		}

		/// <summary>
		/// Dumps a character style: font, language, BasedOn chain, capitalization, direction,
		/// scaling, kerning, size and decoration flags. Index is read and printed twice, once
		/// between Id and Imported and again after Imported, so the dump contains two Index lines
		/// with the same label.
		/// </summary>
		private static List<string> Print(CharacterStyle o)
		{
			// Null returns one "(null)" line. Below this check, o is known to be non-null.
			if (o == null)
			    return new List<string>{ "(null)" };

			// The header comes first, then each "  Name== value" line in the order written.
			// Callers relying on line positions must account for the repeated Index entry.
			return new List<string>{
				PrintLine(o), 
				"  AppliedFont== " + ErrorTrapper(() => PrintLine(o.AppliedFont)),
				"  AppliedLanguage== " + ErrorTrapper(() => PrintLine(o.AppliedLanguage)),
				"  BasedOn== " + ErrorTrapper(() => PrintLine(o.BasedOn)),
				"  BaselineShift== " + ErrorTrapper(() => PrintLine(o.BaselineShift)),
				"  Capitalization== " + ErrorTrapper(() => PrintLine(o.Capitalization)),
				"  CharacterAlignment== " + ErrorTrapper(() => PrintLine(o.CharacterAlignment)),
				"  CharacterDirection== " + ErrorTrapper(() => PrintLine(o.CharacterDirection)),
				"  DigitsType== " + ErrorTrapper(() => PrintLine(o.DigitsType)),
				"  FillColor== " + ErrorTrapper(() => PrintLine(o.FillColor)),
				"  FontStyle== " + ErrorTrapper(() => PrintLine(o.FontStyle)),
				"  HorizontalScale== " + ErrorTrapper(() => PrintLine(o.HorizontalScale)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Imported== " + ErrorTrapper(() => PrintLine(o.Imported)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  KerningMethod== " + ErrorTrapper(() => PrintLine(o.KerningMethod)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Leading== " + ErrorTrapper(() => PrintLine(o.Leading)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  NoBreak== " + ErrorTrapper(() => PrintLine(o.NoBreak)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  PointSize== " + ErrorTrapper(() => PrintLine(o.PointSize)),
				"  Position== " + ErrorTrapper(() => PrintLine(o.Position)),
				"  StrikeThru== " + ErrorTrapper(() => PrintLine(o.StrikeThru)),
				"  Tracking== " + ErrorTrapper(() => PrintLine(o.Tracking)),
				"  Underline== " + ErrorTrapper(() => PrintLine(o.Underline)),
				"  VerticalScale== " + ErrorTrapper(() => PrintLine(o.VerticalScale)),
			};
		}

		/// <summary>
		/// Dumps a color swatch: ColorValue, Model and Space, plus identity fields and its parent
		/// color group. ColorValue goes to whichever PrintLine overload matches its declared type.
		/// </summary>
		private static List<string> Print(Color o)
		{
			// A null color gives the single "(null)" line.
			if (o == null)
			    return new List<string>{ "(null)" };

			// This is the shortest list of the overloads. It has the header plus nine property
			// lines.
			return new List<string>{
				PrintLine(o), 
				"  ColorValue== " + ErrorTrapper(() => PrintLine(o.ColorValue)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Model== " + ErrorTrapper(() => PrintLine(o.Model)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  ParentColorGroup== " + ErrorTrapper(() => PrintLine(o.ParentColorGroup)),
				"  Space== " + ErrorTrapper(() => PrintLine(o.Space)),
			};
		}

		/// <summary>
		/// Dumps a table column. It covers sizes (Width, Height and their limits), span counts,
		/// overflow and baseline settings, and its links to cells, rows and parent row or column.
		/// </summary>
		private static List<string> Print(Column o)
		{
			// Null returns "(null)" before any property is touched.
			if (o == null)
			    return new List<string>{ "(null)" };

			// Properties that may not apply to a column are still requested, and ErrorTrapper
			// decides what text stands in for any read it handles.
			return new List<string>{
				PrintLine(o), 
				"  AutoGrow== " + ErrorTrapper(() => PrintLine(o.AutoGrow)),
				"  Cells== " + ErrorTrapper(() => PrintLine(o.Cells)),
				"  ColumnSpan== " + ErrorTrapper(() => PrintLine(o.ColumnSpan)),
				"  Columns== " + ErrorTrapper(() => PrintLine(o.Columns)),
				"  Contents== " + ErrorTrapper(() => PrintLine(o.Contents)),
				"  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				"  Events== " + ErrorTrapper(() => PrintLine(o.Events)),
				"  FirstBaselineOffset== " + ErrorTrapper(() => PrintLine(o.FirstBaselineOffset)),
				"  Height== " + ErrorTrapper(() => PrintLine(o.Height)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  KeepWithNextRow== " + ErrorTrapper(() => PrintLine(o.KeepWithNextRow)),
				"  MaximumHeight== " + ErrorTrapper(() => PrintLine(o.MaximumHeight)),
				"  MinimumFirstBaselineOffset== " + ErrorTrapper(() => PrintLine(o.MinimumFirstBaselineOffset)),
				"  MinimumHeight== " + ErrorTrapper(() => PrintLine(o.MinimumHeight)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Overflows== " + ErrorTrapper(() => PrintLine(o.Overflows)),
				"  ParagraphSpacingLimit== " + ErrorTrapper(() => PrintLine(o.ParagraphSpacingLimit)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  ParentColumn== " + ErrorTrapper(() => PrintLine(o.ParentColumn)),
				"  ParentRow== " + ErrorTrapper(() => PrintLine(o.ParentRow)),
				"  RowSpan== " + ErrorTrapper(() => PrintLine(o.RowSpan)),
				"  Rows== " + ErrorTrapper(() => PrintLine(o.Rows)),
				"  StartRow== " + ErrorTrapper(() => PrintLine(o.StartRow)),
				"  Width== " + ErrorTrapper(() => PrintLine(o.Width)),
			};
		}

		/// <summary>
		/// Dumps a conditional-text condition: indicator color, method and underline appearance,
		/// visibility, identity fields and its event collections.
		/// </summary>
		private static List<string> Print(Condition o)
		{
			// The null guard matches the other overloads and returns one line.
			if (o == null)
			    return new List<string>{ "(null)" };

			// The list order follows the property names alphabetically, starting with the header.
			return new List<string>{
				PrintLine(o), 
				"  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				"  Events== " + ErrorTrapper(() => PrintLine(o.Events)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  IndicatorColor== " + ErrorTrapper(() => PrintLine(o.IndicatorColor)),
				"  IndicatorMethod== " + ErrorTrapper(() => PrintLine(o.IndicatorMethod)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  UnderlineIndicatorAppearance== " + ErrorTrapper(() => PrintLine(o.UnderlineIndicatorAppearance)),
				"  Visible== " + ErrorTrapper(() => PrintLine(o.Visible)),
			};
		}

		/// <summary>
		/// Dumps a whole document: its collections (pages, spreads, stories, styles, swatches,
		/// links and others), preferences, file identity and save or modified flags. It uses a list
		/// with Add calls instead of a collection initializer because the FullName line depends on
		/// a branch.
		/// </summary>
		private static List<string> Print(Document o)
		{
			// A null document returns "(null)". This matters because o.Saved is read below without
			// ErrorTrapper.
			if (o == null)
			    return new List<string>{ "(null)" };

			// The list is filled in display order. The branch below inserts exactly one FullName
			// line between Fonts and GridPreferences.
			var list = new List<string>();
			list.Add(PrintLine(o));
 			list.Add("  AllGraphics== " + ErrorTrapper(() => PrintLine(o.AllGraphics)));
 			list.Add("  AllPageItems== " + ErrorTrapper(() => PrintLine(o.AllPageItems)));
 			list.Add("  CharacterStyles== " + ErrorTrapper(() => PrintLine(o.CharacterStyles)));
 			list.Add("  Colors== " + ErrorTrapper(() => PrintLine(o.Colors)));
 			list.Add("  Converted== " + ErrorTrapper(() => PrintLine(o.Converted)));
 			list.Add("  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)));
 			list.Add("  Events== " + ErrorTrapper(() => PrintLine(o.Events)));
 			list.Add("  FilePath== " + ErrorTrapper(() => PrintLine(o.FilePath)));
 			list.Add("  Fonts== " + ErrorTrapper(() => PrintLine(o.Fonts)));
			// Saved is read directly, not through ErrorTrapper, so a failure reading it propagates
			// out of Print. When it is false, FullName is not requested. The unsaved line instead
			// joins FilePath and Name with a backslash, e.g. FilePath "Folder" and Name "Book"
			// give "Folder\Book", and it is labeled "FullName: (Unsaved)" so it is not mistaken
			// for the real FullName.
			if (o.Saved)
	 			list.Add("  FullName== " + ErrorTrapper(() => PrintLine(o.FullName)));
			else 
			    list.Add("  FullName: (Unsaved)== " + ErrorTrapper(() => PrintLine(o.FilePath+"\\"+o.Name)));

 			// After the FullName branch, the remaining properties continue alphabetically.
 			list.Add("  GridPreferences== " + ErrorTrapper(() => PrintLine(o.GridPreferences)));
 			list.Add("  Groups== " + ErrorTrapper(() => PrintLine(o.Groups)));
 			list.Add("  Index== " + ErrorTrapper(() => PrintLine(o.Index)));
 			list.Add("  Indexes== " + ErrorTrapper(() => PrintLine(o.Indexes)));
 			list.Add("  Label== " + ErrorTrapper(() => PrintLine(o.Label)));
 			list.Add("  Languages== " + ErrorTrapper(() => PrintLine(o.Languages)));
 			list.Add("  Layers== " + ErrorTrapper(() => PrintLine(o.Layers)));
 			list.Add("  Links== " + ErrorTrapper(() => PrintLine(o.Links)));
 			list.Add("  MarginPreferences== " + ErrorTrapper(() => PrintLine(o.MarginPreferences)));
 			list.Add("  MasterSpreads== " + ErrorTrapper(() => PrintLine(o.MasterSpreads)));
 			list.Add("  Modified== " + ErrorTrapper(() => PrintLine(o.Modified)));
 			list.Add("  Name== " + ErrorTrapper(() => PrintLine(o.Name)));
 			list.Add("  ObjectStyles== " + ErrorTrapper(() => PrintLine(o.ObjectStyles)));
 			list.Add("  PageItems== " + ErrorTrapper(() => PrintLine(o.PageItems)));
 			list.Add("  Pages== " + ErrorTrapper(() => PrintLine(o.Pages)));
 			list.Add("  ParagraphStyles== " + ErrorTrapper(() => PrintLine(o.ParagraphStyles)));
 			list.Add("  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)));
 			// Saved is printed here through ErrorTrapper even though it was already read above to
 			// pick the FullName line.
 			list.Add("  Saved== " + ErrorTrapper(() => PrintLine(o.Saved)));
 			list.Add("  Sections== " + ErrorTrapper(() => PrintLine(o.Sections)));
 			// Selection is passed to PrintLine as a whole, using whatever overload matches its
 			// declared type.
 			list.Add("  Selection== " + ErrorTrapper(() => PrintLine(o.Selection)));
 			list.Add("  Spreads== " + ErrorTrapper(() => PrintLine(o.Spreads)));
 			list.Add("  Stories== " + ErrorTrapper(() => PrintLine(o.Stories)));
 			list.Add("  StoryWindows== " + ErrorTrapper(() => PrintLine(o.StoryWindows)));
 			list.Add("  Swatches== " + ErrorTrapper(() => PrintLine(o.Swatches)));
 			list.Add("  TextFrames== " + ErrorTrapper(() => PrintLine(o.TextFrames)));
 			list.Add("  TextVariables== " + ErrorTrapper(() => PrintLine(o.TextVariables)));
 			// UndoHistory and UndoName show the document's undo state at the moment of the dump.
 			list.Add("  UndoHistory== " + ErrorTrapper(() => PrintLine(o.UndoHistory)));
 			list.Add("  UndoName== " + ErrorTrapper(() => PrintLine(o.UndoName)));
 			list.Add("  Visible== " + ErrorTrapper(() => PrintLine(o.Visible)));
 			list.Add("  Windows== " + ErrorTrapper(() => PrintLine(o.Windows)));
 			list.Add("  ZeroPoint== " + ErrorTrapper(() => PrintLine(o.ZeroPoint)));
			// The list always holds the header, one FullName variant and every property line added
			// above, in that order.
			return list;
		}
	}
}
