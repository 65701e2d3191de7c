/*
 * Builds plain-text debug dumps of InDesign scripting objects, with one Print overload per object
 * type, each returning a fresh list of strings. A null argument yields the single line "(null)".
 * Otherwise the list opens with PrintLine of the object itself, followed by one line per property
 * of the form two spaces, the property name, "== ", and the rendered value, in the order the
 * initializer lists them. Every property is read inside a lambda handed to ErrorTrapper and
 * rendered by PrintLine, so all value formatting is left to those PADebug helpers. No state is
 * shared between calls.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using InDesign;


namespace PublishingAssistant
{
	/// <summary>
	/// Misc static debug printers
	/// </summary>
	public static partial class PADebug
	{
        /// <summary>
        /// Dumps a document preference as eleven lines for a non-null object: the header and ten
        /// properties. It has no access modifier, which in C# still makes it private like its
        /// siblings. Its return type is spelled out in full but is the same List&lt;string&gt; the
        /// other overloads return.
        /// </summary>
        static System.Collections.Generic.List<string> Print(InDesign.DocumentPreference o)
		{
			// A null argument still yields a one-element list rather than null or an empty list,
			// so callers can append or join the result without checking it first.
			if (o == null)
				return new List<string> { "(null)" };

			// Collection-initializer order is output order. PageHeight is the sixth entry: the
			// header, then ColumnDirection, FacingPages, Intent and PageBinding come first. Each
			// lambda defers its property read, so the read runs inside ErrorTrapper's call rather
			// than before ErrorTrapper is entered.
			return new List<string>
			{
                PrintLine(o),
                "  ColumnDirection== " + ErrorTrapper(() => PrintLine(o.ColumnDirection)),
				"  FacingPages== " + ErrorTrapper(() => PrintLine(o.FacingPages)),
				"  Intent== " + ErrorTrapper(() => PrintLine(o.Intent)),
				"  PageBinding== " + ErrorTrapper(() => PrintLine(o.PageBinding)),
				"  PageHeight== " + ErrorTrapper(() => PrintLine(o.PageHeight)),
				"  PageOrientation== " + ErrorTrapper(() => PrintLine(o.PageOrientation)),
				"  PageSize== " + ErrorTrapper(() => PrintLine(o.PageSize)),
				"  PageWidth== " + ErrorTrapper(() => PrintLine(o.PageWidth)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  StartPageNumber== " + ErrorTrapper(() => PrintLine(o.StartPageNumber)),
			};
		}

        /// <summary>
        /// Dumps a document preset as thirty-three lines: the header plus thirty-two properties
        /// covering margins, columns, bleed, slug, page size and identity. Like the other overloads
        /// it is private, so it is reachable only from PADebug, and C# picks it by the compile-time
        /// type of the argument.
        /// </summary>
        private static List<string> Print(InDesign.DocumentPreset o)
		{
			// This has the same null contract as every overload here: one "(null)" line, and no
			// property access is attempted.
			if (o == null)
				return new List<string> { "(null)" };

			// The lines are not sorted. DocumentBleedOutsideOrRightOffset comes before
			// DocumentBleedInsideOrLeftOffset, and PagesPerDocument sits between PageSize and
			// PageWidth, so a new property lands exactly where it is inserted in this list.
			// EventListeners and Events are collections, and they are passed to PrintLine whole
			// rather than expanded entry by entry.
			return new List<string>
			{
                PrintLine(o),
                "  Bottom== " + ErrorTrapper(() => PrintLine(o.Bottom)),
				"  ColumnCount== " + ErrorTrapper(() => PrintLine(o.ColumnCount)),
				"  ColumnGutter== " + ErrorTrapper(() => PrintLine(o.ColumnGutter)),
				"  CreatePrimaryTextFrame== " + ErrorTrapper(() => PrintLine(o.CreatePrimaryTextFrame)),
				"  DocumentBleedBottomOffset== " + ErrorTrapper(() => PrintLine(o.DocumentBleedBottomOffset)),
				"  DocumentBleedOutsideOrRightOffset== " + ErrorTrapper(() => PrintLine(o.DocumentBleedOutsideOrRightOffset)),
				"  DocumentBleedInsideOrLeftOffset== " + ErrorTrapper(() => PrintLine(o.DocumentBleedInsideOrLeftOffset)),
				"  DocumentBleedTopOffset== " + ErrorTrapper(() => PrintLine(o.DocumentBleedTopOffset)),
				"  DocumentBleedUniformSize== " + ErrorTrapper(() => PrintLine(o.DocumentBleedUniformSize)),
				"  DocumentSlugUniformSize== " + ErrorTrapper(() => PrintLine(o.DocumentSlugUniformSize)),
				"  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				"  Events== " + ErrorTrapper(() => PrintLine(o.Events)),
				"  FacingPages== " + ErrorTrapper(() => PrintLine(o.FacingPages)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Intent== " + ErrorTrapper(() => PrintLine(o.Intent)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Left== " + ErrorTrapper(() => PrintLine(o.Left)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  PageHeight== " + ErrorTrapper(() => PrintLine(o.PageHeight)),
				"  PageOrientation== " + ErrorTrapper(() => PrintLine(o.PageOrientation)),
				"  PageSize== " + ErrorTrapper(() => PrintLine(o.PageSize)),
				"  PagesPerDocument== " + ErrorTrapper(() => PrintLine(o.PagesPerDocument)),
				"  PageWidth== " + ErrorTrapper(() => PrintLine(o.PageWidth)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  Right== " + ErrorTrapper(() => PrintLine(o.Right)),
				"  SlugBottomOffset== " + ErrorTrapper(() => PrintLine(o.SlugBottomOffset)),
				"  SlugInsideOrLeftOffset== " + ErrorTrapper(() => PrintLine(o.SlugInsideOrLeftOffset)),
				"  SlugRightOrOutsideOffset== " + ErrorTrapper(() => PrintLine(o.SlugRightOrOutsideOffset)),
				"  SlugTopOffset== " + ErrorTrapper(() => PrintLine(o.SlugTopOffset)),
				"  StartPageNumber== " + ErrorTrapper(() => PrintLine(o.StartPageNumber)),
				"  Top== " + ErrorTrapper(() => PrintLine(o.Top)),
			};
		}

        /// <summary>
        /// Dumps an endnote text frame as thirty lines: the header plus twenty-nine properties
        /// mixing text collections, frame-chain links and layout values.
        /// </summary>
        private static List<string> Print(InDesign.EndnoteTextFrame o)
		{
			// For a null frame, this returns before any property is touched.
			if (o == null)
				return new List<string> { "(null)" };

			// NextTextFrame, PreviousTextFrame, StartTextFrame and ParentStory are handed to
			// PrintLine, not to these Print overloads, so this method itself does not walk the
			// frame chain or the story. Each of the text collections, such as Characters, Words,
			// Lines, Paragraphs and Texts, likewise yields one entry in this list.
			return new List<string>
			{
                PrintLine(o),
                "  AllPageItems== " + ErrorTrapper(() => PrintLine(o.AllPageItems)),
				"  AppliedObjectStyle== " + ErrorTrapper(() => PrintLine(o.AppliedObjectStyle)),
				"  Characters== " + ErrorTrapper(() => PrintLine(o.Characters)),
				"  Contents== " + ErrorTrapper(() => PrintLine(o.Contents)),
				"  FillColor== " + ErrorTrapper(() => PrintLine(o.FillColor)),
				"  GeometricBounds== " + ErrorTrapper(() => PrintLine(o.GeometricBounds)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  InsertionPoints== " + ErrorTrapper(() => PrintLine(o.InsertionPoints)),
				"  ItemLayer== " + ErrorTrapper(() => PrintLine(o.ItemLayer)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Lines== " + ErrorTrapper(() => PrintLine(o.Lines)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  NextTextFrame== " + ErrorTrapper(() => PrintLine(o.NextTextFrame)),
				"  Overflows== " + ErrorTrapper(() => PrintLine(o.Overflows)),
				"  Overridden== " + ErrorTrapper(() => PrintLine(o.Overridden)),
				"  PageItems== " + ErrorTrapper(() => PrintLine(o.PageItems)),
				"  Paragraphs== " + ErrorTrapper(() => PrintLine(o.Paragraphs)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  ParentPage== " + ErrorTrapper(() => PrintLine(o.ParentPage)),
				"  ParentStory== " + ErrorTrapper(() => PrintLine(o.ParentStory)),
				"  PreviousTextFrame== " + ErrorTrapper(() => PrintLine(o.PreviousTextFrame)),
				"  StartTextFrame== " + ErrorTrapper(() => PrintLine(o.StartTextFrame)),
				"  Tables== " + ErrorTrapper(() => PrintLine(o.Tables)),
				"  TextColumns== " + ErrorTrapper(() => PrintLine(o.TextColumns)),
				"  TextFrameIndex== " + ErrorTrapper(() => PrintLine(o.TextFrameIndex)),
				"  TextStyleRanges== " + ErrorTrapper(() => PrintLine(o.TextStyleRanges)),
				"  Texts== " + ErrorTrapper(() => PrintLine(o.Texts)),
				"  Words== " + ErrorTrapper(() => PrintLine(o.Words)),
			};
		}

        /// <summary>
        /// Dumps an EPS item as thirty-five lines: the header plus thirty-four properties. These
        /// are exactly the same properties, in the same order, as the Graphic overload prints, so
        /// output for the two types lines up entry for entry.
        /// </summary>
        private static List<string> Print(InDesign.EPS o)
		{
			// Because of this null guard, the property lambdas below never capture a null object.
			if (o == null)
				return new List<string> { "(null)" };

			// Each property is read once while the list is built. The returned strings are
			// therefore a snapshot taken at call time, and later changes to the EPS item do not
			// alter an already returned list. ItemLink and ImageTypeName are the entries that
			// describe the placed file.
			return new List<string>
			{
                PrintLine(o),
                "  AbsoluteFlip== " + ErrorTrapper(() => PrintLine(o.AbsoluteFlip)),
				"  AbsoluteHorizontalScale== " + ErrorTrapper(() => PrintLine(o.AbsoluteHorizontalScale)),
				"  AbsoluteRotationAngle== " + ErrorTrapper(() => PrintLine(o.AbsoluteRotationAngle)),
				"  AbsoluteVerticalScale== " + ErrorTrapper(() => PrintLine(o.AbsoluteVerticalScale)),
				"  AppliedObjectStyle== " + ErrorTrapper(() => PrintLine(o.AppliedObjectStyle)),
				"  FillColor== " + ErrorTrapper(() => PrintLine(o.FillColor)),
				"  FillTint== " + ErrorTrapper(() => PrintLine(o.FillTint)),
				"  FillTransparencySettings== " + ErrorTrapper(() => PrintLine(o.FillTransparencySettings)),
				"  Flip== " + ErrorTrapper(() => PrintLine(o.Flip)),
				"  GeometricBounds== " + ErrorTrapper(() => PrintLine(o.GeometricBounds)),
				"  HorizontalLayoutConstraints== " + ErrorTrapper(() => PrintLine(o.HorizontalLayoutConstraints)),
				"  HorizontalScale== " + ErrorTrapper(() => PrintLine(o.HorizontalScale)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  ImageTypeName== " + ErrorTrapper(() => PrintLine(o.ImageTypeName)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  ItemLayer== " + ErrorTrapper(() => PrintLine(o.ItemLayer)),
				"  ItemLink== " + ErrorTrapper(() => PrintLine(o.ItemLink)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  LocalDisplaySetting== " + ErrorTrapper(() => PrintLine(o.LocalDisplaySetting)),
				"  Locked== " + ErrorTrapper(() => PrintLine(o.Locked)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Nonprinting== " + ErrorTrapper(() => PrintLine(o.Nonprinting)),
				"  Overridden== " + ErrorTrapper(() => PrintLine(o.Overridden)),
				"  OverriddenMasterPageItem== " + ErrorTrapper(() => PrintLine(o.OverriddenMasterPageItem)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  ParentPage== " + ErrorTrapper(() => PrintLine(o.ParentPage)),
				"  RotationAngle== " + ErrorTrapper(() => PrintLine(o.RotationAngle)),
				"  ShearAngle== " + ErrorTrapper(() => PrintLine(o.ShearAngle)),
				"  TextWrapPreferences== " + ErrorTrapper(() => PrintLine(o.TextWrapPreferences)),
				"  TransparencySettings== " + ErrorTrapper(() => PrintLine(o.TransparencySettings)),
				"  VerticalLayoutConstraints== " + ErrorTrapper(() => PrintLine(o.VerticalLayoutConstraints)),
				"  VerticalScale== " + ErrorTrapper(() => PrintLine(o.VerticalScale)),
				"  Visible== " + ErrorTrapper(() => PrintLine(o.Visible)),
				"  VisibleBounds== " + ErrorTrapper(() => PrintLine(o.VisibleBounds)),
			};
		}

        /// <summary>
        /// Dumps an event as thirteen lines: the header plus twelve properties describing its type,
        /// phase, targets, propagation flags and time stamp.
        /// </summary>
        private static List<string> Print(InDesign.Event o)
		{
			// Returns the one-line "(null)" form when no event is given.
			if (o == null)
				return new List<string> { "(null)" };

			// CurrentTarget and Target are objects in their own right, and they are rendered
			// through PrintLine as single values. TimeStamp, like every other property, gets
			// whatever text PrintLine produces for its type.
			return new List<string>
			{
                PrintLine(o),
                "  Bubbles== " + ErrorTrapper(() => PrintLine(o.Bubbles)),
				"  Cancelable== " + ErrorTrapper(() => PrintLine(o.Cancelable)),
				"  CurrentTarget== " + ErrorTrapper(() => PrintLine(o.CurrentTarget)),
				"  DefaultPrevented== " + ErrorTrapper(() => PrintLine(o.DefaultPrevented)),
				"  EventPhase== " + ErrorTrapper(() => PrintLine(o.EventPhase)),
				"  EventType== " + ErrorTrapper(() => PrintLine(o.EventType)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  PropagationStopped== " + ErrorTrapper(() => PrintLine(o.PropagationStopped)),
				"  Target== " + ErrorTrapper(() => PrintLine(o.Target)),
				"  TimeStamp== " + ErrorTrapper(() => PrintLine(o.TimeStamp)),
			};
		}

        /// <summary>
        /// Dumps an event listener as eight lines: the header plus seven properties, including the
        /// event type it listens for and its Handler.
        /// </summary>
        private static List<string> Print(InDesign.EventListener o)
		{
			// Returns "(null)" for a missing listener, so a caller iterating a listener collection
			// still gets one entry per item.
			if (o == null)
				return new List<string> { "(null)" };

			// Handler is passed to PrintLine like any other property, so this method prints only
			// PrintLine's text for it and does not call or inspect the handler itself.
			return new List<string>
			{
                PrintLine(o),
                "  EventType== " + ErrorTrapper(() => PrintLine(o.EventType)),
				"  Handler== " + ErrorTrapper(() => PrintLine(o.Handler)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
			};
		}

        /// <summary>
        /// Dumps find/change text options as six lines: the header plus five properties. These are
        /// the case, diacritic, direction and whole-word switches and the Parent.
        /// </summary>
        private static List<string> Print(InDesign.FindChangeTextOption o)
		{
			// A null options object yields "(null)" instead of an exception.
			if (o == null)
				return new List<string> { "(null)" };

			// The properties are only read here, never assigned, so building the dump sets no
			// option values.
			return new List<string>
			{
                PrintLine(o),
                "  CaseSensitive== " + ErrorTrapper(() => PrintLine(o.CaseSensitive)),
				"  IgnoreDiacritics== " + ErrorTrapper(() => PrintLine(o.IgnoreDiacritics)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  SearchBackwards== " + ErrorTrapper(() => PrintLine(o.SearchBackwards)),
				"  WholeWord== " + ErrorTrapper(() => PrintLine(o.WholeWord)),
			};
		}

        /// <summary>
        /// Dumps a font as sixteen lines: the header plus fifteen properties. Unlike most overloads
        /// here it prints no Id line, so Index, Name, FullName and PostScriptName are the entries
        /// that identify the font.
        /// </summary>
        private static List<string> Print(InDesign.Font o)
		{
			// Returns "(null)" when no font is given.
			if (o == null)
				return new List<string> { "(null)" };

			// Each name appears in both its plain and Native form, such as FullName and
			// FullNameNative, and both are printed side by side. Status and the two printing flags
			// also each get their own line.
			return new List<string>
			{
                PrintLine(o),
                "  AllowPrinting== " + ErrorTrapper(() => PrintLine(o.AllowPrinting)),
				"  FontFamily== " + ErrorTrapper(() => PrintLine(o.FontFamily)),
				"  FontStyleName== " + ErrorTrapper(() => PrintLine(o.FontStyleName)),
				"  FontStyleNameNative== " + ErrorTrapper(() => PrintLine(o.FontStyleNameNative)),
				"  FontType== " + ErrorTrapper(() => PrintLine(o.FontType)),
				"  FullName== " + ErrorTrapper(() => PrintLine(o.FullName)),
				"  FullNameNative== " + ErrorTrapper(() => PrintLine(o.FullNameNative)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Location== " + ErrorTrapper(() => PrintLine(o.Location)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  PlatformName== " + ErrorTrapper(() => PrintLine(o.PlatformName)),
				"  PostScriptName== " + ErrorTrapper(() => PrintLine(o.PostScriptName)),
				"  RestrictedPrinting== " + ErrorTrapper(() => PrintLine(o.RestrictedPrinting)),
				"  Status== " + ErrorTrapper(() => PrintLine(o.Status)),
			};
		}

        /// <summary>
        /// Dumps a graphic as thirty-five lines: the header plus thirty-four properties covering
        /// transform, fill, layout constraints, link and visibility. Its property list matches the
        /// EPS overload's one for one.
        /// </summary>
        private static List<string> Print(InDesign.Graphic o)
		{
			// Short-circuits with the one-line "(null)" list for a null graphic.
			if (o == null)
				return new List<string> { "(null)" };

			// GeometricBounds and VisibleBounds are both printed, each rendered by PrintLine.
			return new List<string>
			{
                PrintLine(o),
                "  AbsoluteFlip== " + ErrorTrapper(() => PrintLine(o.AbsoluteFlip)),
				"  AbsoluteHorizontalScale== " + ErrorTrapper(() => PrintLine(o.AbsoluteHorizontalScale)),
				"  AbsoluteRotationAngle== " + ErrorTrapper(() => PrintLine(o.AbsoluteRotationAngle)),
				"  AbsoluteVerticalScale== " + ErrorTrapper(() => PrintLine(o.AbsoluteVerticalScale)),
				"  AppliedObjectStyle== " + ErrorTrapper(() => PrintLine(o.AppliedObjectStyle)),
				"  FillColor== " + ErrorTrapper(() => PrintLine(o.FillColor)),
				"  FillTint== " + ErrorTrapper(() => PrintLine(o.FillTint)),
				"  FillTransparencySettings== " + ErrorTrapper(() => PrintLine(o.FillTransparencySettings)),
				"  Flip== " + ErrorTrapper(() => PrintLine(o.Flip)),
				"  GeometricBounds== " + ErrorTrapper(() => PrintLine(o.GeometricBounds)),
				"  HorizontalLayoutConstraints== " + ErrorTrapper(() => PrintLine(o.HorizontalLayoutConstraints)),
				"  HorizontalScale== " + ErrorTrapper(() => PrintLine(o.HorizontalScale)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  ImageTypeName== " + ErrorTrapper(() => PrintLine(o.ImageTypeName)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  ItemLayer== " + ErrorTrapper(() => PrintLine(o.ItemLayer)),
				"  ItemLink== " + ErrorTrapper(() => PrintLine(o.ItemLink)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  LocalDisplaySetting== " + ErrorTrapper(() => PrintLine(o.LocalDisplaySetting)),
				"  Locked== " + ErrorTrapper(() => PrintLine(o.Locked)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Nonprinting== " + ErrorTrapper(() => PrintLine(o.Nonprinting)),
				"  Overridden== " + ErrorTrapper(() => PrintLine(o.Overridden)),
				"  OverriddenMasterPageItem== " + ErrorTrapper(() => PrintLine(o.OverriddenMasterPageItem)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  ParentPage== " + ErrorTrapper(() => PrintLine(o.ParentPage)),
				"  RotationAngle== " + ErrorTrapper(() => PrintLine(o.RotationAngle)),
				"  ShearAngle== " + ErrorTrapper(() => PrintLine(o.ShearAngle)),
				"  TextWrapPreferences== " + ErrorTrapper(() => PrintLine(o.TextWrapPreferences)),
				"  TransparencySettings== " + ErrorTrapper(() => PrintLine(o.TransparencySettings)),
				"  VerticalLayoutConstraints== " + ErrorTrapper(() => PrintLine(o.VerticalLayoutConstraints)),
				"  VerticalScale== " + ErrorTrapper(() => PrintLine(o.VerticalScale)),
				"  Visible== " + ErrorTrapper(() => PrintLine(o.Visible)),
				"  VisibleBounds== " + ErrorTrapper(() => PrintLine(o.VisibleBounds)),
			};
		}

        /// <summary>
        /// Dumps a graphic line as thirty-nine lines: the header plus thirty-eight properties.
        /// Compared with the Graphic overload, it drops ImageTypeName and ItemLink and adds the
        /// collections GraphicLines, Graphics, Groups, Images, PageItems and TextFrames.
        /// </summary>
        private static List<string> Print(InDesign.GraphicLine o)
		{
			// A null graphic line yields the single "(null)" entry, as in every other overload in
			// this class.
			if (o == null)
				return new List<string> { "(null)" };

			// Each added collection goes to PrintLine as one value and yields one entry, not a
			// nested dump per member, so this list always has thirty-nine entries for a non-null
			// line whatever the collections hold.
			return new List<string>
			{
                PrintLine(o),
                "  AbsoluteFlip== " + ErrorTrapper(() => PrintLine(o.AbsoluteFlip)),
				"  AbsoluteHorizontalScale== " + ErrorTrapper(() => PrintLine(o.AbsoluteHorizontalScale)),
				"  AbsoluteRotationAngle== " + ErrorTrapper(() => PrintLine(o.AbsoluteRotationAngle)),
				"  AbsoluteVerticalScale== " + ErrorTrapper(() => PrintLine(o.AbsoluteVerticalScale)),
				"  AppliedObjectStyle== " + ErrorTrapper(() => PrintLine(o.AppliedObjectStyle)),
				"  FillColor== " + ErrorTrapper(() => PrintLine(o.FillColor)),
				"  FillTint== " + ErrorTrapper(() => PrintLine(o.FillTint)),
				"  FillTransparencySettings== " + ErrorTrapper(() => PrintLine(o.FillTransparencySettings)),
				"  Flip== " + ErrorTrapper(() => PrintLine(o.Flip)),
				"  GeometricBounds== " + ErrorTrapper(() => PrintLine(o.GeometricBounds)),
				"  GraphicLines== " + ErrorTrapper(() => PrintLine(o.GraphicLines)),
				"  Graphics== " + ErrorTrapper(() => PrintLine(o.Graphics)),
				"  Groups== " + ErrorTrapper(() => PrintLine(o.Groups)),
				"  HorizontalLayoutConstraints== " + ErrorTrapper(() => PrintLine(o.HorizontalLayoutConstraints)),
				"  HorizontalScale== " + ErrorTrapper(() => PrintLine(o.HorizontalScale)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Images== " + ErrorTrapper(() => PrintLine(o.Images)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  ItemLayer== " + ErrorTrapper(() => PrintLine(o.ItemLayer)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  LocalDisplaySetting== " + ErrorTrapper(() => PrintLine(o.LocalDisplaySetting)),
				"  Locked== " + ErrorTrapper(() => PrintLine(o.Locked)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Nonprinting== " + ErrorTrapper(() => PrintLine(o.Nonprinting)),
				"  Overridden== " + ErrorTrapper(() => PrintLine(o.Overridden)),
				"  OverriddenMasterPageItem== " + ErrorTrapper(() => PrintLine(o.OverriddenMasterPageItem)),
				"  PageItems== " + ErrorTrapper(() => PrintLine(o.PageItems)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  ParentPage== " + ErrorTrapper(() => PrintLine(o.ParentPage)),
				"  RotationAngle== " + ErrorTrapper(() => PrintLine(o.RotationAngle)),
				"  ShearAngle== " + ErrorTrapper(() => PrintLine(o.ShearAngle)),
				"  TextFrames== " + ErrorTrapper(() => PrintLine(o.TextFrames)),
				"  TextWrapPreferences== " + ErrorTrapper(() => PrintLine(o.TextWrapPreferences)),
				"  TransparencySettings== " + ErrorTrapper(() => PrintLine(o.TransparencySettings)),
				"  VerticalLayoutConstraints== " + ErrorTrapper(() => PrintLine(o.VerticalLayoutConstraints)),
				"  VerticalScale== " + ErrorTrapper(() => PrintLine(o.VerticalScale)),
				"  Visible== " + ErrorTrapper(() => PrintLine(o.Visible)),
				"  VisibleBounds== " + ErrorTrapper(() => PrintLine(o.VisibleBounds)),
			};
		}

	}
}
