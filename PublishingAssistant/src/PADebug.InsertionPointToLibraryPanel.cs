/*
 * Turns nine kinds of InDesign scripting objects into lists of debug text, with one Print overload
 * per type inside the partial PADebug class. Each overload returns a one-entry list reading
 * "(null)" for a null argument. Otherwise the first entry is PrintLine of the object itself, and
 * each later entry is a two-space indent, a property name, "== ", and the text ErrorTrapper
 * returns for a lambda that formats that property through PrintLine. Because every property read
 * sits inside a lambda, it happens only when ErrorTrapper invokes that lambda. Which overload runs
 * is chosen by overload resolution on the argument's type.
 */
using InDesign;
using System;
using System.Collections.Generic;

namespace PublishingAssistant
{
	public static partial class PADebug
	{
		/// <summary>
		/// Dumps an insertion point's character and paragraph formatting, its spacing and
		/// glyph-scaling limits, its drop-cap settings and the text and page-item collections
		/// reachable from it.
		/// </summary>
		static List<string> Print(InsertionPoint o)
		{
			// A null argument yields the single line "(null)" before any property is touched, so
			// the returned list is never empty.
			if (o == null)
				return new List<string> { "(null)" };
			// The collection initializer adds entries in the order written, so the header line
			// comes first and the property lines follow exactly as listed. Values cast to object
			// go through the PrintLine overload taking object, while uncast ones bind to whichever
			// overload matches their declared type. For example, if Index reads successfully, its
			// entry is "  Index== " followed by ErrorTrapper's text for PrintLine of that value.
			return new List<string> { PrintLine(o),
				"  AlignToBaseline== " + ErrorTrapper(() => PrintLine((object)o.AlignToBaseline)),
				"  AllGraphics== " + ErrorTrapper(() => PrintLine(o.AllGraphics)),
				"  AllPageItems== " + ErrorTrapper(() => PrintLine(o.AllPageItems)),
				"  AppliedCharacterStyle== " + ErrorTrapper(() => PrintLine((object)o.AppliedCharacterStyle)),
				"  AppliedConditions== " + ErrorTrapper(() => PrintLine(o.AppliedConditions)),
				"  AppliedFont== " + ErrorTrapper(() => PrintLine((object)o.AppliedFont)),
				"  AppliedLanguage== " + ErrorTrapper(() => PrintLine((object)o.AppliedLanguage)),
				"  AppliedNestedStyles== " + ErrorTrapper(() => PrintLine(o.AppliedNestedStyles)),
				"  AppliedParagraphStyle== " + ErrorTrapper(() => PrintLine((object)o.AppliedParagraphStyle)),
				"  Ascent== " + ErrorTrapper(() => PrintLine((object)o.Ascent)),
				"  AutoLeading== " + ErrorTrapper(() => PrintLine(o.AutoLeading)),
				"  Baseline== " + ErrorTrapper(() => PrintLine((object)o.Baseline)),
				"  BaselineShift== " + ErrorTrapper(() => PrintLine((object)o.BaselineShift)),
				"  Capitalization== " + ErrorTrapper(() => PrintLine((object)o.Capitalization)),
				"  CharacterAlignment== " + ErrorTrapper(() => PrintLine((object)o.CharacterAlignment)),
				"  CharacterDirection== " + ErrorTrapper(() => PrintLine((object)o.CharacterDirection)),
				"  CharacterRotation== " + ErrorTrapper(() => PrintLine(o.CharacterRotation)),
				"  Characters== " + ErrorTrapper(() => PrintLine(o.Characters)),
				"  Composer== " + ErrorTrapper(() => PrintLine(o.Composer)),
				"  Contents== " + ErrorTrapper(() => PrintLine((object)o.Contents)),
				"  Descent== " + ErrorTrapper(() => PrintLine((object)o.Descent)),
				"  DesiredGlyphScaling== " + ErrorTrapper(() => PrintLine(o.DesiredGlyphScaling)),
				"  DesiredLetterSpacing== " + ErrorTrapper(() => PrintLine(o.DesiredLetterSpacing)),
				"  DesiredWordSpacing== " + ErrorTrapper(() => PrintLine(o.DesiredWordSpacing)),
				"  DropCapCharacters== " + ErrorTrapper(() => PrintLine((int)o.DropCapCharacters)),
				"  DropCapLines== " + ErrorTrapper(() => PrintLine((int)o.DropCapLines)),
				"  DropCapStyle== " + ErrorTrapper(() => PrintLine((object)o.DropCapStyle)),
				"  EndHorizontalOffset== " + ErrorTrapper(() => PrintLine((object)o.EndHorizontalOffset)),
				"  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				"  Events== " + ErrorTrapper(() => PrintLine(o.Events)),
				"  FillColor== " + ErrorTrapper(() => PrintLine((object)o.FillColor)),
				"  FirstLineIndent== " + ErrorTrapper(() => PrintLine((object)o.FirstLineIndent)),
				"  FontStyle== " + ErrorTrapper(() => PrintLine(o.FontStyle)),
				"  Groups== " + ErrorTrapper(() => PrintLine(o.Groups)),
				"  HiddenTexts== " + ErrorTrapper(() => PrintLine(o.HiddenTexts)),
				"  HorizontalOffset== " + ErrorTrapper(() => PrintLine((object)o.HorizontalOffset)),
				"  HorizontalScale== " + ErrorTrapper(() => PrintLine(o.HorizontalScale)),
				"  Hyphenation== " + ErrorTrapper(() => PrintLine((object)o.Hyphenation)),
				"  IgnoreEdgeAlignment== " + ErrorTrapper(() => PrintLine((object)o.IgnoreEdgeAlignment)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  InsertionPoints== " + ErrorTrapper(() => PrintLine(o.InsertionPoints)),
				"  Justification== " + ErrorTrapper(() => PrintLine((object)o.Justification)),
				"  Leading== " + ErrorTrapper(() => PrintLine((object)o.Leading)),
				"  LeftIndent== " + ErrorTrapper(() => PrintLine((object)o.LeftIndent)),
				"  Length== " + ErrorTrapper(() => PrintLine(o.Length)),
				"  Lines== " + ErrorTrapper(() => PrintLine(o.Lines)),
				"  MaximumGlyphScaling== " + ErrorTrapper(() => PrintLine(o.MaximumGlyphScaling)),
				"  MaximumLetterSpacing== " + ErrorTrapper(() => PrintLine(o.MaximumLetterSpacing)),
				"  MaximumWordSpacing== " + ErrorTrapper(() => PrintLine(o.MaximumWordSpacing)),
				"  MinimumGlyphScaling== " + ErrorTrapper(() => PrintLine(o.MinimumGlyphScaling)),
				"  MinimumLetterSpacing== " + ErrorTrapper(() => PrintLine(o.MinimumLetterSpacing)),
				"  MinimumWordSpacing== " + ErrorTrapper(() => PrintLine(o.MinimumWordSpacing)),
				"  NoBreak== " + ErrorTrapper(() => PrintLine((object)o.NoBreak)),
				"  PageItems== " + ErrorTrapper(() => PrintLine(o.PageItems)),
				"  Paragraphs== " + ErrorTrapper(() => PrintLine(o.Paragraphs)),
				"  Parent== " + ErrorTrapper(() => PrintLine((object)o.Parent)),
				"  ParentStory== " + ErrorTrapper(() => PrintLine(o.ParentStory)),
				"  ParentTextFrames== " + ErrorTrapper(() => PrintLine((object)o.ParentTextFrames)),
				"  PointSize== " + ErrorTrapper(() => PrintLine((object)o.PointSize)),
				"  Position== " + ErrorTrapper(() => PrintLine((object)o.Position)),
				"  RightIndent== " + ErrorTrapper(() => PrintLine((object)o.RightIndent)),
				"  SpaceAfter== " + ErrorTrapper(() => PrintLine((object)o.SpaceAfter)),
				"  SpaceBefore== " + ErrorTrapper(() => PrintLine((object)o.SpaceBefore)),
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
		/// <summary>
		/// Lists the JPEG export settings, covering quality, colour space, export range, resolution
		/// and page string, plus the event collections and the parent.
		/// </summary>
		static List<string> Print(JPEGExportPreference o)
		{
			// Same null guard as the other overloads: one "(null)" line and no property reads.
			if (o == null)
				return new List<string> { "(null)" };
			// Parent is passed without an object cast here, unlike in the insertion-point dump, so
			// it binds to the PrintLine overload for its declared type. A non-null preference
			// yields fifteen entries: the header plus fourteen property lines.
			return new List<string> { PrintLine(o),
				"  AntiAlias== " + ErrorTrapper(() => PrintLine((object)o.AntiAlias)),
				"  EmbedColorProfile== " + ErrorTrapper(() => PrintLine((object)o.EmbedColorProfile)),
				"  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				"  Events== " + ErrorTrapper(() => PrintLine(o.Events)),
				"  ExportResolution== " + ErrorTrapper(() => PrintLine(o.ExportResolution)),
				"  ExportingSpread== " + ErrorTrapper(() => PrintLine((object)o.ExportingSpread)),
				"  JpegColorSpace== " + ErrorTrapper(() => PrintLine((object)o.JpegColorSpace)),
				"  JPEGExportRange== " + ErrorTrapper(() => PrintLine((object)o.JPEGExportRange)),
				"  JPEGQuality== " + ErrorTrapper(() => PrintLine((object)o.JPEGQuality)),
				"  JPEGRenderingStyle== " + ErrorTrapper(() => PrintLine((object)o.JPEGRenderingStyle)),
				"  PageString== " + ErrorTrapper(() => PrintLine(o.PageString)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  SimulateOverprint== " + ErrorTrapper(() => PrintLine((object)o.SimulateOverprint)),
				"  UseDocumentBleeds== " + ErrorTrapper(() => PrintLine((object)o.UseDocumentBleeds))
			};
		}
		/// <summary>
		/// Covers a kinsoku table's four character lists and its Id, Label, Name and Parent. Like
		/// the layout-grid and layout-window dumps, it prints no EventListeners or Events entries.
		/// </summary>
		static List<string> Print(KinsokuTable o)
		{
			// Returns "(null)" for a missing table instead of reading any of its character lists.
			if (o == null)
				return new List<string> { "(null)" };
			// For a non-null table the result has nine entries: the header and eight property
			// lines. Only Parent is forced through the object overload.
			return new List<string> { PrintLine(o),
				"  CantBeSeparatedChars== " + ErrorTrapper(() => PrintLine(o.CantBeSeparatedChars)),
				"  CantBeginLineChars== " + ErrorTrapper(() => PrintLine(o.CantBeginLineChars)),
				"  CantEndLineChars== " + ErrorTrapper(() => PrintLine(o.CantEndLineChars)),
				"  HangingPunctuationChars== " + ErrorTrapper(() => PrintLine(o.HangingPunctuationChars)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Parent== " + ErrorTrapper(() => PrintLine((object)o.Parent))
			};
		}
		/// <summary>
		/// Dumps a language's quote characters, ICU locale name, dictionary paths and its
		/// hyphenation, spelling and thesaurus vendors together with the vendor lists.
		/// </summary>
		static List<string> Print(LanguageWithVendors o)
		{
			// A null language produces one "(null)" line.
			if (o == null)
				return new List<string> { "(null)" };
			// DictionaryPaths and both vendor lists are cast to object, so they are formatted by
			// the object overload instead of any collection-specific one. The single vendor names
			// are passed uncast.
			return new List<string> { PrintLine(o),
				"  DictionaryPaths== " + ErrorTrapper(() => PrintLine((object)o.DictionaryPaths)),
				"  DoubleQuotes== " + ErrorTrapper(() => PrintLine(o.DoubleQuotes)),
				"  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				"  Events== " + ErrorTrapper(() => PrintLine(o.Events)),
				"  HyphenationVendor== " + ErrorTrapper(() => PrintLine(o.HyphenationVendor)),
				"  HyphenationVendorList== " + ErrorTrapper(() => PrintLine((object)o.HyphenationVendorList)),
				"  IcuLocaleName== " + ErrorTrapper(() => PrintLine(o.IcuLocaleName)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  SingleQuotes== " + ErrorTrapper(() => PrintLine(o.SingleQuotes)),
				"  SpellingVendor== " + ErrorTrapper(() => PrintLine(o.SpellingVendor)),
				"  SpellingVendorList== " + ErrorTrapper(() => PrintLine((object)o.SpellingVendorList)),
				"  ThesaurusVendor== " + ErrorTrapper(() => PrintLine(o.ThesaurusVendor))
			};
		}
		/// <summary>
		/// Describes a layer's lock, print, visibility and text-wrap flags, its identity fields and
		/// the page-item collections on it, broken down by item type.
		/// </summary>
		static List<string> Print(Layer o)
		{
			// A null layer short-circuits to "(null)" without touching any collection.
			if (o == null)
				return new List<string> { "(null)" };
			// The four boolean flags (IgnoreWrap, Locked, Printable, Visible) and GraphicLines and
			// SplineItems are cast to object. The remaining collections bind to PrintLine
			// overloads by their own types.
			return new List<string> { PrintLine(o),
				"  AllGraphics== " + ErrorTrapper(() => PrintLine(o.AllGraphics)),
				"  AllPageItems== " + ErrorTrapper(() => PrintLine(o.AllPageItems)),
				"  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				"  Events== " + ErrorTrapper(() => PrintLine(o.Events)),
				"  GraphicLines== " + ErrorTrapper(() => PrintLine((object)o.GraphicLines)),
				"  Groups== " + ErrorTrapper(() => PrintLine(o.Groups)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  IgnoreWrap== " + ErrorTrapper(() => PrintLine((object)o.IgnoreWrap)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Locked== " + ErrorTrapper(() => PrintLine((object)o.Locked)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  PageItems== " + ErrorTrapper(() => PrintLine(o.PageItems)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  Polygons== " + ErrorTrapper(() => PrintLine(o.Polygons)),
				"  Printable== " + ErrorTrapper(() => PrintLine((object)o.Printable)),
				"  Rectangles== " + ErrorTrapper(() => PrintLine(o.Rectangles)),
				"  SplineItems== " + ErrorTrapper(() => PrintLine((object)o.SplineItems)),
				"  TextFrames== " + ErrorTrapper(() => PrintLine(o.TextFrames)),
				"  Visible== " + ErrorTrapper(() => PrintLine((object)o.Visible))
			};
		}
		/// <summary>
		/// Prints layout-grid data: font, font style, point size, scales, and the character and
		/// line aki values.
		/// </summary>
		static List<string> Print(LayoutGridDataInformation o)
		{
			// Null input gives the one-line "(null)" result.
			if (o == null)
				return new List<string> { "(null)" };
			// This is the only overload whose header line casts o to object, so the header is
			// formatted by the object overload rather than one typed for this class.
			return new List<string> { PrintLine((object)o),
				"  AppliedFont== " + ErrorTrapper(() => PrintLine((object)o.AppliedFont)),
				"  CharacterAki== " + ErrorTrapper(() => PrintLine(o.CharacterAki)),
				"  FontStyle== " + ErrorTrapper(() => PrintLine(o.FontStyle)),
				"  HorizontalScale== " + ErrorTrapper(() => PrintLine(o.HorizontalScale)),
				"  LineAki== " + ErrorTrapper(() => PrintLine(o.LineAki)),
				"  Parent== " + ErrorTrapper(() => PrintLine((object)o.Parent)),
				"  PointSize== " + ErrorTrapper(() => PrintLine((object)o.PointSize)),
				"  VerticalScale== " + ErrorTrapper(() => PrintLine(o.VerticalScale))
			};
		}
		/// <summary>
		/// Dumps a layout window's active layer, page and spread, its bounds, its proofing and
		/// preview settings, the screen mode, the selection and the zoom percentage.
		/// </summary>
		static List<string> Print(LayoutWindow o)
		{
			// A null window returns "(null)" and reads none of its view state.
			if (o == null)
				return new List<string> { "(null)" };
			// Selection and SelectionKeyObject are both cast to object and go through the object
			// overload, while ActivePage and ZoomPercentage bind by declared type. A non-null
			// window yields twenty entries.
			return new List<string> { PrintLine(o),
				"  ActiveLayer== " + ErrorTrapper(() => PrintLine((object)o.ActiveLayer)),
				"  ActivePage== " + ErrorTrapper(() => PrintLine(o.ActivePage)),
				"  ActiveSpread== " + ErrorTrapper(() => PrintLine((object)o.ActiveSpread)),
				"  Bounds== " + ErrorTrapper(() => PrintLine((object)o.Bounds)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  OverprintPreview== " + ErrorTrapper(() => PrintLine((object)o.OverprintPreview)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  PreserveColorNumbers== " + ErrorTrapper(() => PrintLine((object)o.PreserveColorNumbers)),
				"  ProofingProfile== " + ErrorTrapper(() => PrintLine(o.ProofingProfile)),
				"  ProofingType== " + ErrorTrapper(() => PrintLine((object)o.ProofingType)),
				"  ScreenMode== " + ErrorTrapper(() => PrintLine((object)o.ScreenMode)),
				"  Selection== " + ErrorTrapper(() => PrintLine((object)o.Selection)),
				"  SelectionKeyObject== " + ErrorTrapper(() => PrintLine((object)o.SelectionKeyObject)),
				"  SimulateInkBlack== " + ErrorTrapper(() => PrintLine((object)o.SimulateInkBlack)),
				"  SimulatePaperWhite== " + ErrorTrapper(() => PrintLine((object)o.SimulatePaperWhite)),
				"  TransformReferencePoint== " + ErrorTrapper(() => PrintLine((object)o.TransformReferencePoint)),
				"  ViewDisplaySetting== " + ErrorTrapper(() => PrintLine((object)o.ViewDisplaySetting)),
				"  ZoomPercentage== " + ErrorTrapper(() => PrintLine(o.ZoomPercentage))
			};
		}
		/// <summary>
		/// Lists a library's assets, file path, full name, index, name and parent, along with its
		/// event collections.
		/// </summary>
		static List<string> Print(Library o)
		{
			// Guards against a null library with the single "(null)" line.
			if (o == null)
				return new List<string> { "(null)" };
			// Every property here is passed uncast, so each binds to the PrintLine overload for
			// its own type. A non-null library produces nine entries: the header plus eight
			// property lines.
			return new List<string> { PrintLine(o),
				"  Assets== " + ErrorTrapper(() => PrintLine(o.Assets)),
				"  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				"  Events== " + ErrorTrapper(() => PrintLine(o.Events)),
				"  FilePath== " + ErrorTrapper(() => PrintLine(o.FilePath)),
				"  FullName== " + ErrorTrapper(() => PrintLine(o.FullName)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent))
			};
		}
		/// <summary>
		/// Describes a library panel: its associated library, selection, sort order, view mode and
		/// visibility, plus its identity and event collections.
		/// </summary>
		static List<string> Print(LibraryPanel o)
		{
			// A null panel yields "(null)" and never reaches AssociatedLibrary.
			if (o == null)
				return new List<string> { "(null)" };
			// AssociatedLibrary goes to PrintLine as a value, not through the Library overload of
			// Print above, so its own properties are not expanded here. A non-null panel gives
			// eleven entries: the header plus ten property lines.
			return new List<string> { PrintLine(o),
				"  AssociatedLibrary== " + ErrorTrapper(() => PrintLine(o.AssociatedLibrary)),
				"  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				"  Events== " + ErrorTrapper(() => PrintLine(o.Events)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  Selection== " + ErrorTrapper(() => PrintLine((object)o.Selection)),
				"  SortOrder== " + ErrorTrapper(() => PrintLine((object)o.SortOrder)),
				"  View== " + ErrorTrapper(() => PrintLine((object)o.View)),
				"  Visible== " + ErrorTrapper(() => PrintLine((object)o.Visible))
			};
		}
	}
}
