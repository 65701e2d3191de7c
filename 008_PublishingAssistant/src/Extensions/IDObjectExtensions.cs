using InDesign;
using PublishingAssistant.Utilities;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Runtime.InteropServices;

namespace PublishingAssistant.Extensions
{
	/// <summary>
	/// Typed wrappers over the InDesign COM object model, whose properties come back as object and
	/// are cast here to the type the caller expects.
	/// </summary>
	public static class IDObjectExtensions
	{
		/// <summary>
		/// Enum value the COM layer returns in place of a number when a property holds "nothing";
		/// the callers below read it as 0.
		/// </summary>
		private const int ID_NOTHING = 1851876449;
		/// <summary>
		/// Enum value the COM layer returns in Leading when leading is automatic instead of a fixed
		/// point value.
		/// </summary>
		private const int ID_AUTO_LEADING = 1635019116;

		public static LayoutWindow IDActiveLayoutWindow(this Application o) => (LayoutWindow)o.ActiveWindow;
		/// <summary>
		/// Takes the first translation FindKeyStrings returns and strips a leading "$ID/" from it;
		/// an empty result array throws.
		/// </summary>
		public static string IDFindKeyString(this Application o, string s) => ((object[])o.FindKeyStrings(s))[0].ToString().EnsureNotStartsWith("$ID/");
		/// <summary>
		/// Opens with the second argument true and default open options; the cast throws if the
		/// path opens something other than a book.
		/// </summary>
		public static Book IDOpenBook(this Application o, string bookPath) => (Book)o.Open(bookPath, true, idOpenOptions.idDefaultValue);
		public static Document IDOpenDocument(this Application o, string documentPath) => (Document)o.Open(documentPath, true, idOpenOptions.idDefaultValue);
		public static Document IDOpenDocument(this Application o, BookContent bc) => (Document)o.Open(bc.FullName, true, idOpenOptions.idDefaultValue);
		public static Objects IDSelection(this Application o) => (Objects)o.Selection;

		/***/

		public static BookContent IDAddDocument(this Book b, Document d) => b.BookContents.Add(d.FullName, -1);
		public static BookContent IDAddDocument(this Book b, string fullName) => b.BookContents.Add(fullName, -1);

		/***/

		public static string IDContents(this Cell o) => o.Contents.ToString();

		/***/

		public static CharacterStyle IDAppliedCharacterStyle(this Character o) => (CharacterStyle)o.AppliedCharacterStyle;
		public static ParagraphStyle IDAppliedParagraphStyle(this Character o) => (ParagraphStyle)o.AppliedParagraphStyle;
		public static double IDAscent(this Character o) => (double)o.Ascent;
		public static double IDBaseline(this Character o) => (double)o.Baseline;
		public static double IDBaselineShift(this Character o) => (double)o.BaselineShift;
		public static string IDContents(this Character o) => IDUtilities.ContentsToString(o.Contents);
		public static double IDDescent(this Character o) => (double)o.Descent;
		public static double IDEndHorizontalOffset(this Character o) => (double)o.EndHorizontalOffset;
		public static double IDHorizontalOffset(this Character o) => (double)o.HorizontalOffset;
		public static List<IDTextFrame> IDParentTextFrames(this Character o) => IDTextFrame.IDTextFrames((Objects)o.ParentTextFrames);
		public static double IDPointSize(this Character o) => (double)o.PointSize;

		/***/

		[DebuggerNonUserCode()]
		public static CharacterStyle IDBasedOn(this CharacterStyle o)
		{
			// Read inside try because getting BasedOn on a root style can raise a COM error
			// instead of returning a value.
			try { return o.BasedOn as CharacterStyle; }
			catch (COMException ex)
			{
				// Only error code 516 means "no parent style" and maps to null; any other COM
				// error is rethrown.
				if (ex.ErrorCode == 516) return null;
				throw;
			}
		}
		/// <summary>
		/// Tracking may come back as the "nothing" enum instead of a number, so it is reported as
		/// 0.
		/// </summary>
		public static double IDTracking(this CharacterStyle o)
		{
			var result = Convert.ToDouble(o.Tracking);
			if (result == ID_NOTHING) return 0;
			return result;
		}

		/***/

#if false // repeat: 011's per-type extension classes hold this member
		public static Objects IDSelection(this Document o) => (Objects)o.Selection;
#endif
#if false // repeat: 011's per-type extension classes hold this member
		/// <summary>
		/// UndoHistory arrives as an object array; every entry must be a string or the Cast throws.
		/// </summary>
		public static string[] IDUndoHistory(this Document o) => ((object[])o.UndoHistory).Cast<string>().ToArray();
#endif

		/***/

#if false // repeat: 011's per-type extension classes hold this member
		public static double IDPageWidth(this DocumentPreference o) => (double)o.PageWidth;
#endif

		/***/

		public static string IDContents(this EndnoteTextFrame o) => o.Contents.ToString();

		/***/

		public static string IDAppliedCharacterStyle(this FindTextPreference o) => (string)o.AppliedCharacterStyle;
		public static string IDAppliedParagraphStyle(this FindTextPreference o) => (string)o.AppliedParagraphStyle;

		/***/

		public static double[] IDGeometricBounds(this GraphicLine o) => IDClassUtilities.DoubleArray(o.GeometricBounds);
		public static double IDStrokeWeight(this GraphicLine o) => (double)o.StrokeWeight;

		/***/

#if false // repeat: 011's per-type extension classes hold this member
		public static double[] IDGeometricBounds(this Group o) => IDClassUtilities.DoubleArray(o.GeometricBounds);
#endif
#if false // repeat: 011's per-type extension classes hold this member
		/// <summary>
		/// Delegates to IDO.GroupAdd instead of calling Groups.Add directly.
		/// </summary>
		public static Group IDAdd(this Groups o, object[] items) => IDO.GroupAdd(o, items);
#endif

		/***/

		public static string IDAppliedConditionName(this HiddenText o) => o.Texts.IDFirst().IDFirstAppliedCondition().Name;
		public static string IDContents(this HiddenText o) => IDContents(o.Texts.IDFirst());

		/***/

		public static ParagraphStyle IDAppliedParagraphStyle(this InsertionPoint o) => (ParagraphStyle)o.AppliedParagraphStyle;
		public static double IDBaseline(this InsertionPoint o) => (double)o.Baseline;
		public static double IDBaselineShift(this InsertionPoint o) => (double)o.BaselineShift;
		public static string IDContents(this InsertionPoint o) => o.Contents.ToString();
		public static double IDHorizontalOffset(this InsertionPoint o) => (double)o.HorizontalOffset;
		public static List<IDTextFrame> IDParentTextFrames(this InsertionPoint o) => IDTextFrame.IDTextFrames((Objects)o.ParentTextFrames);

		/***/

		public static ParagraphStyle IDAppliedParagraphStyle(this Line o) => (ParagraphStyle)o.AppliedParagraphStyle;
		/// <summary>
		/// Returns the line's real leading in points, turning an auto leading percentage into
		/// points from the largest character size on the line.
		/// </summary>
		public static double IDAutoLeading(this Line o)
		{
			// Fixed leading is already in points and is returned as it stands.
			if (!o.IDIsAutoLeading()) return o.IDLeading();
			var mx = double.MinValue;
			foreach (Character x in o.Characters.IDToList())
			{
				var px = x.IDPointSize();
				if (px > mx) mx = px;
			}
			// A line with no characters leaves mx at its start value, so the line's own point size
			// is used instead.
			if (mx == double.MinValue) mx = o.IDPointSize();
			// AutoLeading is a percentage: 120 with a largest size of 10 pt gives 12 pt.
			return o.AutoLeading * mx / 100;
		}
		public static double IDBaseline(this Line o) => (double)o.Baseline;
		public static double IDBaselineShift(this Line o) => (double)o.BaselineShift;
		public static string IDContents(this Line o) => o.Contents.ToString();
		public static double IDDescent(this Line l) => (double)l.Descent;
		public static double IDEndHorizontalOffset(this Line o) => (double)o.EndHorizontalOffset;
		public static double IDHorizontalOffset(this Line o) => (double)o.HorizontalOffset;
		/// <summary>
		/// Leading is a double when fixed and an int enum when automatic, so the runtime type
		/// decides first.
		/// </summary>
		public static bool IDIsAutoLeading(this Line l)
		{
			// A double here always means fixed leading; only the int path can hold the auto enum.
			if (l.Leading is double) return false;
			return (int)l.Leading == ID_AUTO_LEADING;
		}
		/// <summary>
		/// Throws on auto leading, where Leading holds the int enum; callers check IDIsAutoLeading
		/// first.
		/// </summary>
		public static double IDLeading(this Line l) => (double)l.Leading;
		public static List<IDTextFrame> IDParentTextFrames(this Line o) => IDTextFrame.IDTextFrames((Objects)o.ParentTextFrames);
		public static double IDPointSize(this Line o) => (double)o.PointSize;

		/***/

		public static string IDFilePath(this Link o) => o.FilePath.ToString();

		/***/
		
		public static double IDBottom(this MarginPreference o) => (double)o.Bottom;
		public static double IDColumnGutter(this MarginPreference o) => (double)o.ColumnGutter;
		public static double[] IDColumnsPositions(this MarginPreference o) => IDClassUtilities.DoubleArray(o.ColumnsPositions);
		public static double IDLeft(this MarginPreference o) => (double)o.Left;
		public static double IDRight(this MarginPreference o) => (double)o.Right;
		public static double IDTop(this MarginPreference o) => (double)o.Top;

		/***/

		public static CharacterStyle IDAppliedCharacterStyle(this NestedGrepStyle o) => (CharacterStyle)o.AppliedCharacterStyle;

		/***/

#if false // repeat: 011's per-type extension classes hold this member
		public static ParagraphStyle IDAppliedParagraphStyle(this ObjectStyle o) => (ParagraphStyle)o.AppliedParagraphStyle;
#endif
#if false // repeat: 011's per-type extension classes hold this member
		/// <summary>
		/// Fill may be a Color or some other Swatch; the Color cast is tried first, and anything
		/// that is neither makes the Swatch cast throw.
		/// </summary>
		public static string IDFillColorName(this ObjectStyle o)
		{
			var r = o.FillColor as Color;
			return r == null ? ((Swatch)o.FillColor).Name : r.Name;
		}
#endif

		/***/

#if false // repeat: 011's per-type extension classes hold this member
		public static MasterSpread IDAppliedMaster(this Page pg) => (MasterSpread)pg.AppliedMaster;
#endif
#if false // repeat: 011's per-type extension classes hold this member
		public static double[] IDBounds(this Page o) => IDClassUtilities.DoubleArray(o.Bounds);
#endif
#if false // repeat: 011's per-type extension classes hold this member
		public static Objects IDMasterPageItems(this Page o) => (Objects)o.MasterPageItems;
#endif
#if false // repeat: 011's per-type extension classes hold this member
		public static Spread IDParent(this Page o) => (Spread)o.Parent;
#endif
#if false // repeat: 011's per-type extension classes hold this member
		/// <summary>
		/// A page's parent may be a document spread or a master spread; both ids are returned the
		/// same way, and any other parent throws.
		/// </summary>
		public static int IDParentID(this Page o)
		{
			var p = o.Parent;
			if (p is Spread) return ((Spread)p).Id;
			if (p is MasterSpread) return ((MasterSpread)p).Id;
			throw new NotSupportedException("Neither Spread nor MasterSpread.");
		}
#endif

		/***/

		public static ParagraphStyle IDAppliedParagraphStyle(this Paragraph o) => (ParagraphStyle)o.AppliedParagraphStyle;
		public static double IDBaseline(this Paragraph o) => (double)o.Baseline;
		// The accessors of further host types the program reads the same way
		public static double[] IDGeometricBounds(this Image o) => IDClassUtilities.DoubleArray(o.GeometricBounds);
		public static ParagraphStyle IDAppliedParagraphStyle(this MatchParagraphStylePreference o) => (ParagraphStyle)o.AppliedParagraphStyle;
		public static CharacterStyle IDAppliedCharacterStyle(this MatchCharacterStylePreference o) => (CharacterStyle)o.AppliedCharacterStyle;
		public static ParagraphStyle IDAppliedParagraphStyle(this Story o) => (ParagraphStyle)o.AppliedParagraphStyle;
		public static List<IDTextFrame> IDParentTextFrames(this TextColumn o) => IDTextFrame.IDTextFrames((Objects)o.ParentTextFrames);
		public static string IDContents(this Paragraph o) => o.Contents.ToString();
		public static CharacterStyle IDDropCapStyle(this Paragraph o) => (CharacterStyle)o.DropCapStyle;
		public static List<IDTextFrame> IDParentTextFrames(this Paragraph o) => IDTextFrame.IDTextFrames((Objects)o.ParentTextFrames);
		public static double IDPointSize(this Paragraph o) => (double)o.PointSize;

		/***/

		public static LanguageWithVendors IDAppliedLanguage(this ParagraphStyle o) => (LanguageWithVendors)o.AppliedLanguage;
		public static Font IDAppliedFont(this ParagraphStyle o) => (Font)o.AppliedFont;
		public static ParagraphStyle IDBasedOn(this ParagraphStyle o) => o.BasedOn as ParagraphStyle;
		public static double IDBaselineShift(this ParagraphStyle o) => (double)o.BaselineShift;
		/// <summary>
		/// Auto leading is a percentage of the style's point size: 120 at 11 pt gives 13.2 pt;
		/// fixed leading is returned as it stands.
		/// </summary>
		public static double IDAutoLeading(this ParagraphStyle o)
		{
			if (o.IDIsAutoLeading()) return o.AutoLeading * o.IDPointSize() / 100;
			return o.IDLeading();
		}
		public static string IDFillColorName(this ParagraphStyle o)
		{
			var r = o.FillColor as Color;
			return r == null ? ((Swatch)o.FillColor).Name : r.Name;
		}
		public static double IDFirstLineIndent(this ParagraphStyle o) => (double)o.FirstLineIndent;
		/// <summary>
		/// Same type test as for Line: a double is fixed leading, an int may be the auto enum.
		/// </summary>
		public static bool IDIsAutoLeading(this ParagraphStyle o)
		{
			if (o.Leading is double) return false;
			return (int)o.Leading == ID_AUTO_LEADING;
		}
		public static double IDLastLineIndent(this ParagraphStyle o) => (double)o.LastLineIndent;
		public static double IDLeading(this ParagraphStyle o) => (double)o.Leading;
		public static double IDLeftIndent(this ParagraphStyle o) => (double)o.LeftIndent;
		public static CharacterStyle IDNumCharStyle(this ParagraphStyle o) => (CharacterStyle)o.NumberingCharacterStyle;
		public static double IDParagraphBorderBottomLeftCornerRadius(this ParagraphStyle o) => (double)o.ParagraphBorderBottomLeftCornerRadius;
		public static double IDParagraphBorderBottomLineWeight(this ParagraphStyle o) => (double)o.ParagraphBorderBottomLineWeight;
		public static double IDParagraphBorderBottomOffset(this ParagraphStyle o) => (double)o.ParagraphBorderBottomOffset;
		public static double IDParagraphBorderBottomRightCornerRadius(this ParagraphStyle o) => (double)o.ParagraphBorderBottomRightCornerRadius;
		public static string IDParagraphBorderColorName(this ParagraphStyle o)
		{
			var r = o.ParagraphBorderColor as Color;
			return r == null ? ((Swatch)o.ParagraphBorderColor).Name : r.Name;
		}
		public static string IDParagraphBorderGapColorName(this ParagraphStyle o)
		{
			var r = o.ParagraphBorderGapColor as Color;
			return r == null ? ((Swatch)o.ParagraphBorderGapColor).Name : r.Name;
		}
		public static double IDParagraphBorderLeftLineWeight(this ParagraphStyle o) => (double)o.ParagraphBorderLeftLineWeight;
		public static double IDParagraphBorderLeftOffset(this ParagraphStyle o) => (double)o.ParagraphBorderLeftOffset;
		public static double IDParagraphBorderRightLineWeight(this ParagraphStyle o) => (double)o.ParagraphBorderRightLineWeight;
		public static double IDParagraphBorderRightOffset(this ParagraphStyle o) => (double)o.ParagraphBorderRightOffset;
		public static double IDParagraphBorderTopLeftCornerRadius(this ParagraphStyle o) => (double)o.ParagraphBorderTopLeftCornerRadius;
		public static double IDParagraphBorderTopLineWeight(this ParagraphStyle o) => (double)o.ParagraphBorderTopLineWeight;
		public static double IDParagraphBorderTopOffset(this ParagraphStyle o) => (double)o.ParagraphBorderTopOffset;
		public static double IDParagraphBorderTopRightCornerRadius(this ParagraphStyle o) => (double)o.ParagraphBorderTopRightCornerRadius;
		public static double IDParagraphShadingBottomLeftCornerRadius(this ParagraphStyle o) => (double)o.ParagraphShadingBottomLeftCornerRadius;
		public static double IDParagraphShadingBottomOffset(this ParagraphStyle o) => (double)o.ParagraphShadingBottomOffset;
		public static double IDParagraphShadingBottomRightCornerRadius(this ParagraphStyle o) => (double)o.ParagraphShadingBottomRightCornerRadius;
		public static string IDParagraphShadingColorName(this ParagraphStyle o)
		{
			var r = o.ParagraphShadingColor as Color;
			return r == null ? ((Swatch)o.ParagraphShadingColor).Name : r.Name;
		}
		public static double IDParagraphShadingLeftOffset(this ParagraphStyle o) => (double)o.ParagraphShadingLeftOffset;
		public static double IDParagraphShadingRightOffset(this ParagraphStyle o) => (double)o.ParagraphShadingRightOffset;
		public static double IDParagraphShadingTopLeftCornerRadius(this ParagraphStyle o) => (double)o.ParagraphShadingTopLeftCornerRadius;
		public static double IDParagraphShadingTopOffset(this ParagraphStyle o) => (double)o.ParagraphShadingTopOffset;
		public static double IDParagraphShadingTopRightCornerRadius(this ParagraphStyle o) => (double)o.ParagraphShadingTopRightCornerRadius;
		public static double IDPointSize(this ParagraphStyle o) => (double)o.PointSize;
		public static double IDRightIndent(this ParagraphStyle o) => (double)o.RightIndent;
		/// <summary>
		/// Rule colour may come back as a plain name string, which is used when it is not empty;
		/// otherwise it is read as a Color or Swatch.
		/// </summary>
		public static string IDRuleAboveColorName(this ParagraphStyle o)
		{
			var r = o.RuleAboveColor as string;
			if (!string.IsNullOrEmpty(r)) return r;
			var c = o.RuleAboveColor as Color;
			return c == null ? ((Swatch)o.RuleAboveColor).Name : c.Name;
		}
		public static double IDRuleAboveLeftIndent(this ParagraphStyle o) => (double)o.RuleAboveLeftIndent;
		public static double IDRuleAboveLineWeight(this ParagraphStyle o) => (double)o.RuleAboveLineWeight;
		public static double IDRuleAboveOffset(this ParagraphStyle o) => (double)o.RuleAboveOffset;
		public static double IDRuleAboveRightIndent(this ParagraphStyle o) => (double)o.RuleAboveRightIndent;
		public static string IDRuleBelowColorName(this ParagraphStyle o)
		{
			var r = o.RuleBelowColor as string;
			if (!string.IsNullOrEmpty(r)) return r;
			var c = o.RuleBelowColor as Color;
			return c == null ? ((Swatch)o.RuleBelowColor).Name : c.Name;
		}
		public static double IDRuleBelowLeftIndent(this ParagraphStyle o) => (double)o.RuleBelowLeftIndent;
		public static double IDRuleBelowLineWeight(this ParagraphStyle o) => (double)o.RuleBelowLineWeight;
		public static double IDRuleBelowOffset(this ParagraphStyle o) => (double)o.RuleBelowOffset;
		public static double IDRuleBelowRightIndent(this ParagraphStyle o) => (double)o.RuleBelowRightIndent;
		public static double IDSpaceAfter(this ParagraphStyle o) => (double)o.SpaceAfter;
		public static double IDSpaceBefore(this ParagraphStyle o) => (double)o.SpaceBefore;
		public static string IDStrokeColorName(this ParagraphStyle o)
		{
			var r = o.StrokeColor as Color;
			return r == null ? ((Swatch)o.StrokeColor).Name : r.Name;
		}

		/***/

#if false // repeat: 011's per-type extension classes hold this member
		public static double[] IDGeometricBounds(this Rectangle o) => IDClassUtilities.DoubleArray(o.GeometricBounds);
#endif

		/***/

		public static string IDName(this Spread spread)
		{
			var result = spread.Name;
			// A spread with no name of its own is labelled by its first and last page names, such
			// as "2,3"; a one-page spread gives "5,5".
			if (string.IsNullOrEmpty(result) && spread.Pages.Count > 0) result = spread.Pages.IDFirst().Name + "," + spread.Pages.IDLast().Name;
			return result;
		}

		/***/

		public static string IDContents(this Story o) => o.Contents.ToString();
		public static Document IDParent(this Story o) => (Document)o.Parent;

		/***/

		public static double IDOpticalMarginSize(this StoryPreference o) => (double)o.OpticalMarginSize;

		/***/

		public static string IDContents(this Text o) => o.Contents.ToString();

		/***/

		/// <summary>A page item's bounds (a page's, a rectangle's and a group's have their own extensions, which win here).</summary>
		public static Geometry.Bounds GetBounds(this Object o) => PublishingAssistant.IDO.GetBounds(o);
		public static double IDBaseline(this TextColumn o) => (double)o.Baseline;
		public static string IDContents(this TextColumn o) => o.Contents.ToString();
		/// <summary>
		/// The column's text area: from the top of its first line (its baseline less its ascent) to
		/// the baseline of its last line, between the outer horizontal offsets of its characters
		/// (in the document's units; which side comes first does not matter, so right-to-left text
		/// gives the same bounds).
		/// </summary>
		public static Geometry.Bounds GetBounds(this TextColumn o, Document document, PADocPreferences docPreferences)
		{
			var first = o.Lines.IDFirst();
			var last = o.Lines.IDLast();
			var start = (double)o.InsertionPoints.IDFirst().HorizontalOffset;
			var end = (double)o.InsertionPoints.IDLast().HorizontalOffset;
			return Geometry.Bounds.FromCoords((double)first.Baseline - (double)first.Ascent, Math.Min(start, end), (double)last.Baseline, Math.Max(start, end));
		}

		/***/

		public static LanguageWithVendors IDAppliedLanguage(this TextDefault o) => (LanguageWithVendors)o.AppliedLanguage;

		/***/

#if false // repeat: 011's per-type extension classes hold this member
		public static string IDContents(this TextFrame o) => o.Contents.ToString();
#endif
#if false // repeat: 011's per-type extension classes hold this member
		public static string IDFillColorName(this TextFrame o)
		{
			var r = o.FillColor as Color;
			return r == null ? ((Swatch)o.FillColor).Name : r.Name;
		}
#endif
#if false // repeat: 011's per-type extension classes hold this member
		public static double[] IDGeometricBounds(this TextFrame o) => IDClassUtilities.DoubleArray(o.GeometricBounds);
#endif
#if false // repeat: 011's per-type extension classes hold this member
		/// <summary>
		/// The safe flag goes to IDTextFrame unchanged, for frames that may not have a next frame.
		/// </summary>
		public static IDTextFrame IDNextTextFrame(this TextFrame o, bool safe = false) => new IDTextFrame(o.NextTextFrame, safe);
#endif
#if false // repeat: 011's per-type extension classes hold this member
		public static TextFrame IDOverride(this TextFrame o, Page page) => (TextFrame)o.Override(page);
#endif
#if false // repeat: 011's per-type extension classes hold this member
		public static IDTextFrame IDPreviousTextFrame(this TextFrame o, bool safe = false) => new IDTextFrame(o.PreviousTextFrame, safe);
#endif
#if false // repeat: 011's per-type extension classes hold this member
		public static double IDStrokeWeight(this TextFrame o) => (double)o.StrokeWeight;
#endif

		/***/

		public static double[] IDInsetSpacing(this TextFramePreference o)
		{
			// InsetSpacing is a single double when all four sides match; it is widened to four
			// equal values so callers always get an array of four.
			if (o.InsetSpacing is double)
			{
				var x = (double)o.InsetSpacing;
				return new double[] { x, x, x, x };
			}
			return IDClassUtilities.DoubleArray(o.InsetSpacing);
		}
		public static double IDMinimumFirstBaselineOffset(this TextFramePreference o) => (double)o.MinimumFirstBaselineOffset;
		public static double IDTextColumnFixedWidth(this TextFramePreference o) => (double)o.TextColumnFixedWidth;
		public static double IDTextColumnGutter(this TextFramePreference o) => (double)o.TextColumnGutter;

		/***/

		public static List<Condition> IDAppliedConditions(this Text o) => ((System.Collections.IEnumerable)o.AppliedConditions).OfType<Condition>().ToList();

		public static Condition IDFirstAppliedCondition(this Text o) => (Condition)o.AppliedConditions.FirstItem();

		/***/

		public static CharacterStyle IDAppliedCharacterStyle(this TextStyleRange o) => (CharacterStyle)o.AppliedCharacterStyle;
		public static Font IDAppliedFont(this TextStyleRange o) => (Font)o.AppliedFont;
		public static ParagraphStyle IDAppliedParagraphStyle(this TextStyleRange o) => (ParagraphStyle)o.AppliedParagraphStyle;
		public static double IDBaseline(this TextStyleRange o) => (double)o.Baseline;
		public static double IDBaselineShift(this TextStyleRange o) => (double)o.BaselineShift;

		public static string IDContents(this TextStyleRange o) => o.Contents.ToString();
		public static string IDFillColorName(this TextStyleRange o)
		{
			var r = o.FillColor as Color;
			return r == null ? ((Swatch)o.FillColor).Name : r.Name;
		}
		public static double IDPointSize(this TextStyleRange o) => (double)o.PointSize;

		/***/

		public static double[] IDTextWrapOffset(this TextWrapPreference o)
		{
			// TextWrapOffset may be one double for all sides, the "nothing" enum, or a per-side
			// array; every case yields four values.
			if (o.TextWrapOffset is double)
			{
				var x = (double)o.TextWrapOffset;
				return new double[] { x, x, x, x };
			}
			if (o.TextWrapOffset is int)
			{
				// The "nothing" enum means no wrap offset and becomes four zeros; any other int
				// throws NotSupportedException.
				if ((int)o.TextWrapOffset == ID_NOTHING) return new double[] { 0, 0, 0, 0 };
				throw new NotSupportedException();
			}
			return IDClassUtilities.DoubleArray(o.TextWrapOffset);
		}

		/***/

		public static CharacterStyle IDAppliedCharacterStyle(this Word o) => (CharacterStyle)o.AppliedCharacterStyle;
		public static string IDContents(this Word o) => o.Contents.ToString();
	}
}
