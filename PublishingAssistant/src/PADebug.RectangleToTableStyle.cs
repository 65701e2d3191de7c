/*
 * Builds multi-line text dumps of InDesign objects, one private Print overload for each of nine
 * object types, each returning a List<string>. Every overload puts PrintLine of the object itself
 * first, then adds one entry per listed property in source order. Each entry is a two-space
 * indent, the property label, "== ", and then the result of ErrorTrapper run over a lambda that
 * reads that property and passes it to PrintLine. Most overloads first check for null and return a
 * single "(null)" entry. No state is kept between calls: each call builds and returns a fresh
 * list.
 */
namespace PublishingAssistant
{
  public static partial class PADebug
  {
    /// <summary>
    /// Dumps a Rectangle as 51 strings: the PrintLine header for the object, then 50 labelled
    /// property entries, including geometry, scale, rotation, corners, fill, transparency, layout
    /// and child collections. The overloads are private, so only PADebug can call them, and the
    /// compiler picks the overload from the argument's declared type. A variable typed
    /// InDesign.Rectangle lands here, and one typed only as object matches none of these overloads.
    /// </summary>
    private static System.Collections.Generic.List<string> Print(InDesign.Rectangle o)
    {
      // A null Rectangle yields a one-element list ["(null)"] before any property is read. Without
      // this return, PrintLine would get null for the header, and every lambda's o.X would be
      // evaluated on a null reference inside ErrorTrapper.
      if (o == null)
        return new System.Collections.Generic.List<string> {"(null)"};
      // Each property is read inside a lambda, not as a direct argument, so the read and its
      // formatting happen during ErrorTrapper's call rather than before it. Whatever ErrorTrapper
      // does around its delegate therefore covers the property access itself. The label text is a
      // plain literal, not nameof, so renaming or swapping a property leaves the label unchanged
      // unless it is edited by hand. The collection initializer calls Add in source order, which
      // makes the property reads run one after another in the order written.
      return new System.Collections.Generic.List<string>
      {
        PrintLine(o),
        "  AbsoluteFlip== " + ErrorTrapper(() => { return PrintLine(o.AbsoluteFlip); }),
        "  AbsoluteHorizontalScale== " + ErrorTrapper(() => { return PrintLine(o.AbsoluteHorizontalScale); }),
        "  AbsoluteRotationAngle== " + ErrorTrapper(() => { return PrintLine(o.AbsoluteRotationAngle); }),
        "  AbsoluteVerticalScale== " + ErrorTrapper(() => { return PrintLine(o.AbsoluteVerticalScale); }),
        "  AllGraphics== " + ErrorTrapper(() => { return PrintLine(o.AllGraphics); }),
        "  AllPageItems== " + ErrorTrapper(() => { return PrintLine(o.AllPageItems); }),
        "  AllowOverrides== " + ErrorTrapper(() => { return PrintLine(o.AllowOverrides); }),
        "  AppliedObjectStyle== " + ErrorTrapper(() => { return PrintLine(o.AppliedObjectStyle); }),
        "  BottomLeftCornerOption== " + ErrorTrapper(() => { return PrintLine(o.BottomLeftCornerOption); }),
        "  BottomLeftCornerRadius== " + ErrorTrapper(() => { return PrintLine(o.BottomLeftCornerRadius); }),
        "  BottomRightCornerOption== " + ErrorTrapper(() => { return PrintLine(o.BottomRightCornerOption); }),
        "  BottomRightCornerRadius== " + ErrorTrapper(() => { return PrintLine(o.BottomRightCornerRadius); }),
        "  ContentType== " + ErrorTrapper(() => { return PrintLine(o.ContentType); }),
        "  EventListeners== " + ErrorTrapper(() => { return PrintLine(o.EventListeners); }),
        "  Events== " + ErrorTrapper(() => { return PrintLine(o.Events); }),
        "  FillColor== " + ErrorTrapper(() => { return PrintLine(o.FillColor); }),
        "  FillTint== " + ErrorTrapper(() => { return PrintLine(o.FillTint); }),
        "  FillTransparencySettings== " + ErrorTrapper(() => { return PrintLine(o.FillTransparencySettings); }),
        "  Flip== " + ErrorTrapper(() => { return PrintLine(o.Flip); }),
        "  GeometricBounds== " + ErrorTrapper(() => { return PrintLine(o.GeometricBounds); }),
        "  Groups== " + ErrorTrapper(() => { return PrintLine(o.Groups); }),
        "  HorizontalLayoutConstraints== " + ErrorTrapper(() => { return PrintLine(o.HorizontalLayoutConstraints); }),
        "  HorizontalScale== " + ErrorTrapper(() => { return PrintLine(o.HorizontalScale); }),
        "  Id== " + ErrorTrapper(() => { return PrintLine(o.Id); }),
        "  Images== " + ErrorTrapper(() => { return PrintLine(o.Images); }),
        "  Index== " + ErrorTrapper(() => { return PrintLine(o.Index); }),
        "  ItemLayer== " + ErrorTrapper(() => { return PrintLine(o.ItemLayer); }),
        "  Label== " + ErrorTrapper(() => { return PrintLine(o.Label); }),
        "  LocalDisplaySetting== " + ErrorTrapper(() => { return PrintLine(o.LocalDisplaySetting); }),
        "  Locked== " + ErrorTrapper(() => { return PrintLine(o.Locked); }),
        "  Name== " + ErrorTrapper(() => { return PrintLine(o.Name); }),
        "  Overridden== " + ErrorTrapper(() => { return PrintLine(o.Overridden); }),
        "  OverriddenMasterPageItem== " + ErrorTrapper(() => { return PrintLine(o.OverriddenMasterPageItem); }),
        "  PageItems== " + ErrorTrapper(() => { return PrintLine(o.PageItems); }),
        "  Parent== " + ErrorTrapper(() => { return PrintLine(o.Parent); }),
        "  ParentPage== " + ErrorTrapper(() => { return PrintLine(o.ParentPage); }),
        "  Rectangles== " + ErrorTrapper(() => { return PrintLine(o.Rectangles); }),
        "  RotationAngle== " + ErrorTrapper(() => { return PrintLine(o.RotationAngle); }),
        "  ShearAngle== " + ErrorTrapper(() => { return PrintLine(o.ShearAngle); }),
        "  TextFrames== " + ErrorTrapper(() => { return PrintLine(o.TextFrames); }),
        "  TextWrapPreferences== " + ErrorTrapper(() => { return PrintLine(o.TextWrapPreferences); }),
        "  TopLeftCornerOption== " + ErrorTrapper(() => { return PrintLine(o.TopLeftCornerOption); }),
        "  TopLeftCornerRadius== " + ErrorTrapper(() => { return PrintLine(o.TopLeftCornerRadius); }),
        "  TopRightCornerOption== " + ErrorTrapper(() => { return PrintLine(o.TopRightCornerOption); }),
        "  TopRightCornerRadius== " + ErrorTrapper(() => { return PrintLine(o.TopRightCornerRadius); }),
        "  TransparencySettings== " + ErrorTrapper(() => { return PrintLine(o.TransparencySettings); }),
        "  VerticalLayoutConstraints== " + ErrorTrapper(() => { return PrintLine(o.VerticalLayoutConstraints); }),
        "  VerticalScale== " + ErrorTrapper(() => { return PrintLine(o.VerticalScale); }),
        "  Visible== " + ErrorTrapper(() => { return PrintLine(o.Visible); }),
        "  VisibleBounds== " + ErrorTrapper(() => { return PrintLine(o.VisibleBounds); })
      };
    }

    /// <summary>
    /// Dumps a table Row as 25 strings: the header line, then 24 entries covering sizing (Height,
    /// MinimumHeight, MaximumHeight, AutoGrow), baseline settings, spans, and the related cell,
    /// column and row collections. Cells, Columns and Rows are passed to PrintLine as whole
    /// collection objects. How each is rendered depends on the PrintLine overload chosen for that
    /// property's declared type, and nothing here walks the items one by one.
    /// </summary>
    private static System.Collections.Generic.List<string> Print(InDesign.Row o)
    {
      // With a null Row, the caller gets ["(null)"], so the result always has at least one entry
      // and [0] is safe to read.
      if (o == null)
        return new System.Collections.Generic.List<string> {"(null)"};
      // Entries follow the source order of the initializer. A new Row property goes in as one more
      // line of the same shape, placed where it should appear in the output.
      return new System.Collections.Generic.List<string>
      {
        PrintLine(o),
        "  AutoGrow== " + ErrorTrapper(() => { return PrintLine(o.AutoGrow); }),
        "  Cells== " + ErrorTrapper(() => { return PrintLine(o.Cells); }),
        "  ColumnSpan== " + ErrorTrapper(() => { return PrintLine(o.ColumnSpan); }),
        "  Columns== " + ErrorTrapper(() => { return PrintLine(o.Columns); }),
        "  Contents== " + ErrorTrapper(() => { return PrintLine(o.Contents); }),
        "  EventListeners== " + ErrorTrapper(() => { return PrintLine(o.EventListeners); }),
        "  Events== " + ErrorTrapper(() => { return PrintLine(o.Events); }),
        "  FirstBaselineOffset== " + ErrorTrapper(() => { return PrintLine(o.FirstBaselineOffset); }),
        "  Height== " + ErrorTrapper(() => { return PrintLine(o.Height); }),
        "  Index== " + ErrorTrapper(() => { return PrintLine(o.Index); }),
        "  KeepWithNextRow== " + ErrorTrapper(() => { return PrintLine(o.KeepWithNextRow); }),
        "  MaximumHeight== " + ErrorTrapper(() => { return PrintLine(o.MaximumHeight); }),
        "  MinimumFirstBaselineOffset== " + ErrorTrapper(() => { return PrintLine(o.MinimumFirstBaselineOffset); }),
        "  MinimumHeight== " + ErrorTrapper(() => { return PrintLine(o.MinimumHeight); }),
        "  Name== " + ErrorTrapper(() => { return PrintLine(o.Name); }),
        "  Overflows== " + ErrorTrapper(() => { return PrintLine(o.Overflows); }),
        "  ParagraphSpacingLimit== " + ErrorTrapper(() => { return PrintLine(o.ParagraphSpacingLimit); }),
        "  Parent== " + ErrorTrapper(() => { return PrintLine(o.Parent); }),
        "  ParentColumn== " + ErrorTrapper(() => { return PrintLine(o.ParentColumn); }),
        "  ParentRow== " + ErrorTrapper(() => { return PrintLine(o.ParentRow); }),
        "  RowSpan== " + ErrorTrapper(() => { return PrintLine(o.RowSpan); }),
        "  Rows== " + ErrorTrapper(() => { return PrintLine(o.Rows); }),
        "  StartRow== " + ErrorTrapper(() => { return PrintLine(o.StartRow); }),
        "  Width== " + ErrorTrapper(() => { return PrintLine(o.Width); })
      };
    }

    /// <summary>
    /// Dumps a Spread as 21 strings: the header, then 20 entries covering master, page shuffling,
    /// guides, preferences, pages and the page-item collections (graphics, lines, groups, polygons,
    /// rectangles, text frames). A caller with a spread gets one flat list. Nested objects such as
    /// Pages or AppliedMaster are shown only through the one string that PrintLine returns for
    /// them, and their own Print overloads are not called here.
    /// </summary>
    private static System.Collections.Generic.List<string> Print(InDesign.Spread o)
    {
      // The list is built directly from o, with the header first and each property wrapped in its
      // own ErrorTrapper lambda, so each property read is separate from the others. Here
      // Preferences is placed before Polygons, which shows that output order follows the lines as
      // written and is not sorted.
      return new System.Collections.Generic.List<string>
      {
        PrintLine(o),
        "  AllGraphics== " + ErrorTrapper(() => { return PrintLine(o.AllGraphics); }),
        "  AllPageItems== " + ErrorTrapper(() => { return PrintLine(o.AllPageItems); }),
        "  AllowPageShuffle== " + ErrorTrapper(() => { return PrintLine(o.AllowPageShuffle); }),
        "  AppliedMaster== " + ErrorTrapper(() => { return PrintLine(o.AppliedMaster); }),
        "  EventListeners== " + ErrorTrapper(() => { return PrintLine(o.EventListeners); }),
        "  Events== " + ErrorTrapper(() => { return PrintLine(o.Events); }),
        "  GraphicLines== " + ErrorTrapper(() => { return PrintLine(o.GraphicLines); }),
        "  Groups== " + ErrorTrapper(() => { return PrintLine(o.Groups); }),
        "  Guides== " + ErrorTrapper(() => { return PrintLine(o.Guides); }),
        "  Id== " + ErrorTrapper(() => { return PrintLine(o.Id); }),
        "  Index== " + ErrorTrapper(() => { return PrintLine(o.Index); }),
        "  Label== " + ErrorTrapper(() => { return PrintLine(o.Label); }),
        "  Name== " + ErrorTrapper(() => { return PrintLine(o.Name); }),
        "  PageItems== " + ErrorTrapper(() => { return PrintLine(o.PageItems); }),
        "  Pages== " + ErrorTrapper(() => { return PrintLine(o.Pages); }),
        "  Parent== " + ErrorTrapper(() => { return PrintLine(o.Parent); }),
        "  Preferences== " + ErrorTrapper(() => { return PrintLine(o.Preferences); }),
        "  Polygons== " + ErrorTrapper(() => { return PrintLine(o.Polygons); }),
        "  Rectangles== " + ErrorTrapper(() => { return PrintLine(o.Rectangles); }),
        "  TextFrames== " + ErrorTrapper(() => { return PrintLine(o.TextFrames); })
      };
    }

    /// <summary>
    /// Dumps a Story as 66 strings, the largest list in this set: the header plus 65 entries. These
    /// cover applied styles and font, character spacing limits (desired, minimum and maximum glyph,
    /// letter and word spacing), drop caps, indents, leading, hyphenation, change tracking, and the
    /// text collections (Characters, Words, Lines, Paragraphs, InsertionPoints, Texts,
    /// TextStyleRanges). Contents is printed whole through PrintLine, so the size of that one entry
    /// grows with the story's text.
    /// </summary>
    private static System.Collections.Generic.List<string> Print(InDesign.Story o)
    {
      // A null Story returns ["(null)"] at once, so none of the 65 property lambdas run.
      if (o == null)
        return new System.Collections.Generic.List<string> {"(null)"};
      // Each of the 65 reads is wrapped separately, so a failing property affects only its own
      // entry's text: the list still has all 66 entries in their fixed positions. For example,
      // index 1 is always the AlignToBaseline entry and the last index, 65, is Words.
      return new System.Collections.Generic.List<string>
      {
        PrintLine(o),
        "  AlignToBaseline== " + ErrorTrapper(() => { return PrintLine(o.AlignToBaseline); }),
        "  AllGraphics== " + ErrorTrapper(() => { return PrintLine(o.AllGraphics); }),
        "  AllPageItems== " + ErrorTrapper(() => { return PrintLine(o.AllPageItems); }),
        "  AppliedCharacterStyle== " + ErrorTrapper(() => { return PrintLine(o.AppliedCharacterStyle); }),
        "  AppliedFont== " + ErrorTrapper(() => { return PrintLine(o.AppliedFont); }),
        "  AppliedLanguage== " + ErrorTrapper(() => { return PrintLine(o.AppliedLanguage); }),
        "  AppliedParagraphStyle== " + ErrorTrapper(() => { return PrintLine(o.AppliedParagraphStyle); }),
        "  AutoLeading== " + ErrorTrapper(() => { return PrintLine(o.AutoLeading); }),
        "  BaselineShift== " + ErrorTrapper(() => { return PrintLine(o.BaselineShift); }),
        "  Changes== " + ErrorTrapper(() => { return PrintLine(o.Changes); }),
        "  Characters== " + ErrorTrapper(() => { return PrintLine(o.Characters); }),
        "  Composer== " + ErrorTrapper(() => { return PrintLine(o.Composer); }),
        "  Contents== " + ErrorTrapper(() => { return PrintLine(o.Contents); }),
        "  DesiredGlyphScaling== " + ErrorTrapper(() => { return PrintLine(o.DesiredGlyphScaling); }),
        "  DesiredLetterSpacing== " + ErrorTrapper(() => { return PrintLine(o.DesiredLetterSpacing); }),
        "  DesiredWordSpacing== " + ErrorTrapper(() => { return PrintLine(o.DesiredWordSpacing); }),
        "  DropCapCharacters== " + ErrorTrapper(() => { return PrintLine(o.DropCapCharacters); }),
        "  DropCapLines== " + ErrorTrapper(() => { return PrintLine(o.DropCapLines); }),
        "  DropCapStyle== " + ErrorTrapper(() => { return PrintLine(o.DropCapStyle); }),
        "  EventListeners== " + ErrorTrapper(() => { return PrintLine(o.EventListeners); }),
        "  Events== " + ErrorTrapper(() => { return PrintLine(o.Events); }),
        "  FillColor== " + ErrorTrapper(() => { return PrintLine(o.FillColor); }),
        "  FirstLineIndent== " + ErrorTrapper(() => { return PrintLine(o.FirstLineIndent); }),
        "  FontStyle== " + ErrorTrapper(() => { return PrintLine(o.FontStyle); }),
        "  Groups== " + ErrorTrapper(() => { return PrintLine(o.Groups); }),
        "  HiddenTexts== " + ErrorTrapper(() => { return PrintLine(o.HiddenTexts); }),
        "  HorizontalScale== " + ErrorTrapper(() => { return PrintLine(o.HorizontalScale); }),
        "  Hyphenation== " + ErrorTrapper(() => { return PrintLine(o.Hyphenation); }),
        "  Id== " + ErrorTrapper(() => { return PrintLine(o.Id); }),
        "  IgnoreEdgeAlignment== " + ErrorTrapper(() => { return PrintLine(o.IgnoreEdgeAlignment); }),
        "  Index== " + ErrorTrapper(() => { return PrintLine(o.Index); }),
        "  InsertionPoints== " + ErrorTrapper(() => { return PrintLine(o.InsertionPoints); }),
        "  Justification== " + ErrorTrapper(() => { return PrintLine(o.Justification); }),
        "  Label== " + ErrorTrapper(() => { return PrintLine(o.Label); }),
        "  Leading== " + ErrorTrapper(() => { return PrintLine(o.Leading); }),
        "  LeftIndent== " + ErrorTrapper(() => { return PrintLine(o.LeftIndent); }),
        "  Length== " + ErrorTrapper(() => { return PrintLine(o.Length); }),
        "  Lines== " + ErrorTrapper(() => { return PrintLine(o.Lines); }),
        "  MaximumGlyphScaling== " + ErrorTrapper(() => { return PrintLine(o.MaximumGlyphScaling); }),
        "  MaximumLetterSpacing== " + ErrorTrapper(() => { return PrintLine(o.MaximumLetterSpacing); }),
        "  MaximumWordSpacing== " + ErrorTrapper(() => { return PrintLine(o.MaximumWordSpacing); }),
        "  MinimumGlyphScaling== " + ErrorTrapper(() => { return PrintLine(o.MinimumGlyphScaling); }),
        "  MinimumLetterSpacing== " + ErrorTrapper(() => { return PrintLine(o.MinimumLetterSpacing); }),
        "  MinimumWordSpacing== " + ErrorTrapper(() => { return PrintLine(o.MinimumWordSpacing); }),
        "  Name== " + ErrorTrapper(() => { return PrintLine(o.Name); }),
        "  NoBreak== " + ErrorTrapper(() => { return PrintLine(o.NoBreak); }),
        "  Overflows== " + ErrorTrapper(() => { return PrintLine(o.Overflows); }),
        "  PageItems== " + ErrorTrapper(() => { return PrintLine(o.PageItems); }),
        "  Paragraphs== " + ErrorTrapper(() => { return PrintLine(o.Paragraphs); }),
        "  Parent== " + ErrorTrapper(() => { return PrintLine(o.Parent); }),
        "  PointSize== " + ErrorTrapper(() => { return PrintLine(o.PointSize); }),
        "  Position== " + ErrorTrapper(() => { return PrintLine(o.Position); }),
        "  Rectangles== " + ErrorTrapper(() => { return PrintLine(o.Rectangles); }),
        "  RightIndent== " + ErrorTrapper(() => { return PrintLine(o.RightIndent); }),
        "  SpaceAfter== " + ErrorTrapper(() => { return PrintLine(o.SpaceAfter); }),
        "  SpaceBefore== " + ErrorTrapper(() => { return PrintLine(o.SpaceBefore); }),
        "  Tables== " + ErrorTrapper(() => { return PrintLine(o.Tables); }),
        "  TextColumns== " + ErrorTrapper(() => { return PrintLine(o.TextColumns); }),
        "  TextFrames== " + ErrorTrapper(() => { return PrintLine(o.TextFrames); }),
        "  TextStyleRanges== " + ErrorTrapper(() => { return PrintLine(o.TextStyleRanges); }),
        "  Texts== " + ErrorTrapper(() => { return PrintLine(o.Texts); }),
        "  TrackChanges== " + ErrorTrapper(() => { return PrintLine(o.TrackChanges); }),
        "  Tracking== " + ErrorTrapper(() => { return PrintLine(o.Tracking); }),
        "  VerticalScale== " + ErrorTrapper(() => { return PrintLine(o.VerticalScale); }),
        "  Words== " + ErrorTrapper(() => { return PrintLine(o.Words); })
      };
    }

    /// <summary>
    /// Dumps a StrokeStyle as 6 strings: the header plus Id, Index, Name, Parent and
    /// StrokeStyleType. This is the shortest non-null result of the overloads here.
    /// </summary>
    private static System.Collections.Generic.List<string> Print(InDesign.StrokeStyle o)
    {
      // Null gives ["(null)"], a single entry, against the 6 entries of a real stroke style.
      if (o == null)
        return new System.Collections.Generic.List<string> {"(null)"};
      // Same shape as the larger overloads: PrintLine of the object first, then one
      // ErrorTrapper-wrapped, two-space-indented line per property.
      return new System.Collections.Generic.List<string>
      {
        PrintLine(o),
        "  Id== " + ErrorTrapper(() => { return PrintLine(o.Id); }),
        "  Index== " + ErrorTrapper(() => { return PrintLine(o.Index); }),
        "  Name== " + ErrorTrapper(() => { return PrintLine(o.Name); }),
        "  Parent== " + ErrorTrapper(() => { return PrintLine(o.Parent); }),
        "  StrokeStyleType== " + ErrorTrapper(() => { return PrintLine(o.StrokeStyleType); })
      };
    }

    /// <summary>
    /// Dumps a Swatch as 7 strings: the header plus Id, Index, Label, Name, Parent and
    /// ParentColorGroup. No colour values appear unless PrintLine of the swatch itself or of its
    /// parent group includes them.
    /// </summary>
    private static System.Collections.Generic.List<string> Print(InDesign.Swatch o)
    {
      // Null yields ["(null)"] before ParentColorGroup or any other property is touched.
      if (o == null)
        return new System.Collections.Generic.List<string> {"(null)"};
      // ParentColorGroup and Parent are printed as separate entries, so both the owning object and
      // the colour group appear in the dump, each rendered by PrintLine from its own declared
      // type.
      return new System.Collections.Generic.List<string>
      {
        PrintLine(o),
        "  Id== " + ErrorTrapper(() => { return PrintLine(o.Id); }),
        "  Index== " + ErrorTrapper(() => { return PrintLine(o.Index); }),
        "  Label== " + ErrorTrapper(() => { return PrintLine(o.Label); }),
        "  Name== " + ErrorTrapper(() => { return PrintLine(o.Name); }),
        "  Parent== " + ErrorTrapper(() => { return PrintLine(o.Parent); }),
        "  ParentColorGroup== " + ErrorTrapper(() => { return PrintLine(o.ParentColorGroup); })
      };
    }

    /// <summary>
    /// Dumps a Table as 32 strings: the header and 31 entries. These include the row counts
    /// (HeaderRowCount, BodyRowCount, FooterRowCount), ColumnCount, header and footer skip flags,
    /// the applied table style, spacing, StoryOffset, dimensions, and the Cells, Rows, Columns and
    /// page-item collections. The counts and the collections are read separately, so they are not
    /// checked against each other here: each is reported exactly as its own read returns it.
    /// </summary>
    private static System.Collections.Generic.List<string> Print(InDesign.Table o)
    {
      // Null returns ["(null)"]. Without this return, each of the 31 lambdas would dereference
      // null inside ErrorTrapper.
      if (o == null)
        return new System.Collections.Generic.List<string> {"(null)"};
      // AppliedTableStyle is printed as one PrintLine string. For the style's own 16-line
      // breakdown, a caller inside PADebug would pass it to the TableStyle overload below.
      return new System.Collections.Generic.List<string>
      {
        PrintLine(o),
        "  AllGraphics== " + ErrorTrapper(() => { return PrintLine(o.AllGraphics); }),
        "  AllPageItems== " + ErrorTrapper(() => { return PrintLine(o.AllPageItems); }),
        "  AppliedTableStyle== " + ErrorTrapper(() => { return PrintLine(o.AppliedTableStyle); }),
        "  BodyRowCount== " + ErrorTrapper(() => { return PrintLine(o.BodyRowCount); }),
        "  Cells== " + ErrorTrapper(() => { return PrintLine(o.Cells); }),
        "  Changes== " + ErrorTrapper(() => { return PrintLine(o.Changes); }),
        "  ColumnCount== " + ErrorTrapper(() => { return PrintLine(o.ColumnCount); }),
        "  Columns== " + ErrorTrapper(() => { return PrintLine(o.Columns); }),
        "  Contents== " + ErrorTrapper(() => { return PrintLine(o.Contents); }),
        "  EventListeners== " + ErrorTrapper(() => { return PrintLine(o.EventListeners); }),
        "  Events== " + ErrorTrapper(() => { return PrintLine(o.Events); }),
        "  FooterRowCount== " + ErrorTrapper(() => { return PrintLine(o.FooterRowCount); }),
        "  Groups== " + ErrorTrapper(() => { return PrintLine(o.Groups); }),
        "  HeaderRowCount== " + ErrorTrapper(() => { return PrintLine(o.HeaderRowCount); }),
        "  Height== " + ErrorTrapper(() => { return PrintLine(o.Height); }),
        "  HiddenTexts== " + ErrorTrapper(() => { return PrintLine(o.HiddenTexts); }),
        "  Id== " + ErrorTrapper(() => { return PrintLine(o.Id); }),
        "  Index== " + ErrorTrapper(() => { return PrintLine(o.Index); }),
        "  Label== " + ErrorTrapper(() => { return PrintLine(o.Label); }),
        "  Name== " + ErrorTrapper(() => { return PrintLine(o.Name); }),
        "  PageItems== " + ErrorTrapper(() => { return PrintLine(o.PageItems); }),
        "  Parent== " + ErrorTrapper(() => { return PrintLine(o.Parent); }),
        "  Rectangles== " + ErrorTrapper(() => { return PrintLine(o.Rectangles); }),
        "  Rows== " + ErrorTrapper(() => { return PrintLine(o.Rows); }),
        "  SkipFirstHeader== " + ErrorTrapper(() => { return PrintLine(o.SkipFirstHeader); }),
        "  SkipLastFooter== " + ErrorTrapper(() => { return PrintLine(o.SkipLastFooter); }),
        "  SpaceAfter== " + ErrorTrapper(() => { return PrintLine(o.SpaceAfter); }),
        "  SpaceBefore== " + ErrorTrapper(() => { return PrintLine(o.SpaceBefore); }),
        "  StoryOffset== " + ErrorTrapper(() => { return PrintLine(o.StoryOffset); }),
        "  TextFrames== " + ErrorTrapper(() => { return PrintLine(o.TextFrames); }),
        "  Width== " + ErrorTrapper(() => { return PrintLine(o.Width); })
      };
    }

    /// <summary>
    /// Dumps a TabStop as 9 strings: the header plus Alignment, AlignmentCharacter, EventListeners,
    /// Events, Index, Leader, Parent and Position.
    /// </summary>
    private static System.Collections.Generic.List<string> Print(InDesign.TabStop o)
    {
      // Null gives ["(null)"] with no property access.
      if (o == null)
        return new System.Collections.Generic.List<string> {"(null)"};
      // AlignmentCharacter and Leader are passed to PrintLine as returned, so any padding or blank
      // characters in them show up in the entry exactly as PrintLine renders them.
      return new System.Collections.Generic.List<string>
      {
        PrintLine(o),
        "  Alignment== " + ErrorTrapper(() => { return PrintLine(o.Alignment); }),
        "  AlignmentCharacter== " + ErrorTrapper(() => { return PrintLine(o.AlignmentCharacter); }),
        "  EventListeners== " + ErrorTrapper(() => { return PrintLine(o.EventListeners); }),
        "  Events== " + ErrorTrapper(() => { return PrintLine(o.Events); }),
        "  Index== " + ErrorTrapper(() => { return PrintLine(o.Index); }),
        "  Leader== " + ErrorTrapper(() => { return PrintLine(o.Leader); }),
        "  Parent== " + ErrorTrapper(() => { return PrintLine(o.Parent); }),
        "  Position== " + ErrorTrapper(() => { return PrintLine(o.Position); })
      };
    }

    /// <summary>
    /// Dumps a TableStyle as 16 strings: the header and 15 entries covering BasedOn, region flags,
    /// column fill priority, spacing and the four text insets. BasedOn is shown as one PrintLine
    /// string, so the chain of parent styles is not followed.
    /// </summary>
    private static System.Collections.Generic.List<string> Print(InDesign.TableStyle o)
    {
      // A null TableStyle, for example a table with no applied style passed along by a caller,
      // yields ["(null)"].
      if (o == null)
        return new System.Collections.Generic.List<string> {"(null)"};
      // The four insets are listed bottom, left, right, top, which is the order they appear in the
      // output, followed by nothing else. To add a style property, append a line in the same form
      // before the closing brace.
      return new System.Collections.Generic.List<string>
      {
        PrintLine(o),
        "  BasedOn== " + ErrorTrapper(() => { return PrintLine(o.BasedOn); }),
        "  ColumnFillsPriority== " + ErrorTrapper(() => { return PrintLine(o.ColumnFillsPriority); }),
        "  FooterRegionSameAsBodyRegion== " + ErrorTrapper(() => { return PrintLine(o.FooterRegionSameAsBodyRegion); }),
        "  HeaderRegionSameAsBodyRegion== " + ErrorTrapper(() => { return PrintLine(o.HeaderRegionSameAsBodyRegion); }),
        "  Id== " + ErrorTrapper(() => { return PrintLine(o.Id); }),
        "  Index== " + ErrorTrapper(() => { return PrintLine(o.Index); }),
        "  Label== " + ErrorTrapper(() => { return PrintLine(o.Label); }),
        "  Name== " + ErrorTrapper(() => { return PrintLine(o.Name); }),
        "  Parent== " + ErrorTrapper(() => { return PrintLine(o.Parent); }),
        "  SpaceAfter== " + ErrorTrapper(() => { return PrintLine(o.SpaceAfter); }),
        "  SpaceBefore== " + ErrorTrapper(() => { return PrintLine(o.SpaceBefore); }),
        "  TextBottomInset== " + ErrorTrapper(() => { return PrintLine(o.TextBottomInset); }),
        "  TextLeftInset== " + ErrorTrapper(() => { return PrintLine(o.TextLeftInset); }),
        "  TextRightInset== " + ErrorTrapper(() => { return PrintLine(o.TextRightInset); }),
        "  TextTopInset== " + ErrorTrapper(() => { return PrintLine(o.TextTopInset); })
      };
    }
  }
}
