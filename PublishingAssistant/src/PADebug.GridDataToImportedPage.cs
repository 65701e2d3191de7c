/*
 * Turns scripting objects of a desktop-publishing model into lists of text lines for debug output.
 * Each Print overload takes one object type and returns a list: first the object's own line from
 * PrintLine, then one indented line per property in the form "  Name== value". Each property read
 * is wrapped in a lambda and passed to ErrorTrapper, and its result is appended after the label.
 * The IDSwatch and IDTextFrame overloads print nothing themselves; they unwrap to a backing object
 * and pass it to a two-argument Print overload. No state is shared between calls.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace PublishingAssistant
{
	public static partial class PADebug
	{
		/// <summary>
		/// Lists the grid-data settings of one object: the header line plus 14 property lines, so
		/// 15 strings for any non-null argument. The overload is chosen by the argument's static
		/// type, so a caller holding the object as a less specific type will not reach this method.
		/// </summary>
		private static System.Collections.Generic.List<string> Print(InDesign.GridDataInformation o)
		{
			// A null argument gives a one-element list instead of an exception, and no property is
			// read. A caller can therefore always append the result without checking for null
			// first.
			if (o == null) return (new List<string>() { "(null)" });
			// The collection initializer evaluates its entries in source order, so properties are
			// read top to bottom and the output lines follow that order. nameof is resolved at
			// compile time, so each label always matches the property it reads. For PointSize the
			// line is "  PointSize== " followed by whatever ErrorTrapper returns for that lambda.
			List<string> lstrOut = new List<string>() {
				PrintLine(o),
				$"  {nameof(o.AppliedFont)}== " + ErrorTrapper(() => PrintLine(o.AppliedFont)),
				$"  {nameof(o.CharacterAki)}== " + ErrorTrapper(() => PrintLine(o.CharacterAki)),
				$"  {nameof(o.CharacterAlignment)}== " + ErrorTrapper(() => PrintLine(o.CharacterAlignment)),
				$"  {nameof(o.CharacterCountLocation)}== " + ErrorTrapper(() => PrintLine(o.CharacterCountLocation)),
				$"  {nameof(o.CharacterCountSize)}== " + ErrorTrapper(() => PrintLine(o.CharacterCountSize)),
				$"  {nameof(o.FontStyle)}== " + ErrorTrapper(() => PrintLine(o.FontStyle)),
				$"  {nameof(o.GridAlignment)}== " + ErrorTrapper(() => PrintLine(o.GridAlignment)),
				$"  {nameof(o.GridView)}== " + ErrorTrapper(() => PrintLine(o.GridView)),
				$"  {nameof(o.HorizontalScale)}== " + ErrorTrapper(() => PrintLine(o.HorizontalScale)),
				$"  {nameof(o.LineAki)}== " + ErrorTrapper(() => PrintLine(o.LineAki)),
				$"  {nameof(o.LineAlignment)}== " + ErrorTrapper(() => PrintLine(o.LineAlignment)),
				$"  {nameof(o.Parent)}== " + ErrorTrapper(() => PrintLine(o.Parent)),
				$"  {nameof(o.PointSize)}== " + ErrorTrapper(() => PrintLine(o.PointSize)),
				$"  {nameof(o.VerticalScale)}== " + ErrorTrapper(() => PrintLine(o.VerticalScale)),
			};
			// The list is built fresh on every call, so the caller owns it and may add to it or
			// reorder it.
			return lstrOut;
		}
		/// <summary>
		/// Lists the grid preferences of one object: the header line plus 15 property lines,
		/// baseline settings first, then document-grid settings, then Parent and the vertical
		/// divisions, giving 16 strings in all.
		/// </summary>
		private static System.Collections.Generic.List<string> Print(InDesign.GridPreference o)
		{
			// Same null rule as the other overloads: "(null)" is returned and no preference is
			// read.
			if (o == null) return (new List<string>() { "(null)" });
			// Each value goes to PrintLine, not to Print, so this method does not expand Parent or
			// the colours into their own property lists. Each stays a single entry after its
			// label.
			List<string> lstrOut = new List<string>() {
				PrintLine(o),
				$"  {nameof(o.BaselineColor)}== " + ErrorTrapper(() => PrintLine(o.BaselineColor)),
				$"  {nameof(o.BaselineDivision)}== " + ErrorTrapper(() => PrintLine(o.BaselineDivision)),
				$"  {nameof(o.BaselineGridRelativeOption)}== " + ErrorTrapper(() => PrintLine(o.BaselineGridRelativeOption)),
				$"  {nameof(o.BaselineGridShown)}== " + ErrorTrapper(() => PrintLine(o.BaselineGridShown)),
				$"  {nameof(o.BaselineStart)}== " + ErrorTrapper(() => PrintLine(o.BaselineStart)),
				$"  {nameof(o.BaselineViewThreshold)}== " + ErrorTrapper(() => PrintLine(o.BaselineViewThreshold)),
				$"  {nameof(o.DocumentGridShown)}== " + ErrorTrapper(() => PrintLine(o.DocumentGridShown)),
				$"  {nameof(o.DocumentGridSnapto)}== " + ErrorTrapper(() => PrintLine(o.DocumentGridSnapto)),
				$"  {nameof(o.GridColor)}== " + ErrorTrapper(() => PrintLine(o.GridColor)),
				$"  {nameof(o.GridsInBack)}== " + ErrorTrapper(() => PrintLine(o.GridsInBack)),
				$"  {nameof(o.HorizontalGridlineDivision)}== " + ErrorTrapper(() => PrintLine(o.HorizontalGridlineDivision)),
				$"  {nameof(o.HorizontalGridSubdivision)}== " + ErrorTrapper(() => PrintLine(o.HorizontalGridSubdivision)),
				$"  {nameof(o.Parent)}== " + ErrorTrapper(() => PrintLine(o.Parent)),
				$"  {nameof(o.VerticalGridlineDivision)}== " + ErrorTrapper(() => PrintLine(o.VerticalGridlineDivision)),
				$"  {nameof(o.VerticalGridSubdivision)}== " + ErrorTrapper(() => PrintLine(o.VerticalGridSubdivision)),
			};
			// For a non-null argument the count is fixed at 16 entries, whatever any individual
			// read produces.
			return lstrOut;
		}
		/// <summary>
		/// Lists a group page item: the header line plus 48 property lines, 49 strings in all.
		/// These cover transforms, corner options, bounds, layout constraints, child collections
		/// such as AllPageItems, Groups and TextFrames, and identity fields such as Id, Index, Name
		/// and Label.
		/// </summary>
		private static System.Collections.Generic.List<string> Print(InDesign.Group o)
		{
			// Checked before any property is touched, because every later entry would dereference
			// o.
			if (o == null) return (new List<string>() { "(null)" });
			// Collection properties such as AllGraphics, AllPageItems, PageItems, Groups and
			// TextFrames are handed to PrintLine as whole objects, so each one takes up just one
			// line here. The entries stay in alphabetical order by property name, which makes a
			// missing or added property easy to spot when comparing this list with the ones for
			// Image and ImportedPage.
			List<string> lstrOut = new List<string>() {
				PrintLine(o),
				$"  {nameof(o.AbsoluteFlip)}== " + ErrorTrapper(() => PrintLine(o.AbsoluteFlip)),
				$"  {nameof(o.AbsoluteHorizontalScale)}== " + ErrorTrapper(() => PrintLine(o.AbsoluteHorizontalScale)),
				$"  {nameof(o.AbsoluteRotationAngle)}== " + ErrorTrapper(() => PrintLine(o.AbsoluteRotationAngle)),
				$"  {nameof(o.AbsoluteVerticalScale)}== " + ErrorTrapper(() => PrintLine(o.AbsoluteVerticalScale)),
				$"  {nameof(o.AllGraphics)}== " + ErrorTrapper(() => PrintLine(o.AllGraphics)),
				$"  {nameof(o.AllPageItems)}== " + ErrorTrapper(() => PrintLine(o.AllPageItems)),
				$"  {nameof(o.AllowOverrides)}== " + ErrorTrapper(() => PrintLine(o.AllowOverrides)),
				$"  {nameof(o.AppliedObjectStyle)}== " + ErrorTrapper(() => PrintLine(o.AppliedObjectStyle)),
				$"  {nameof(o.ArticleChildren)}== " + ErrorTrapper(() => PrintLine(o.ArticleChildren)),
				$"  {nameof(o.BottomLeftCornerOption)}== " + ErrorTrapper(() => PrintLine(o.BottomLeftCornerOption)),
				$"  {nameof(o.BottomLeftCornerRadius)}== " + ErrorTrapper(() => PrintLine(o.BottomLeftCornerRadius)),
				$"  {nameof(o.BottomRightCornerOption)}== " + ErrorTrapper(() => PrintLine(o.BottomRightCornerOption)),
				$"  {nameof(o.BottomRightCornerRadius)}== " + ErrorTrapper(() => PrintLine(o.BottomRightCornerRadius)),
				$"  {nameof(o.EventListeners)}== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				$"  {nameof(o.Events)}== " + ErrorTrapper(() => PrintLine(o.Events)),
				$"  {nameof(o.FillColor)}== " + ErrorTrapper(() => PrintLine(o.FillColor)),
				$"  {nameof(o.FillTint)}== " + ErrorTrapper(() => PrintLine(o.FillTint)),
				$"  {nameof(o.FillTransparencySettings)}== " + ErrorTrapper(() => PrintLine(o.FillTransparencySettings)),
				$"  {nameof(o.Flip)}== " + ErrorTrapper(() => PrintLine(o.Flip)),
				$"  {nameof(o.GeometricBounds)}== " + ErrorTrapper(() => PrintLine(o.GeometricBounds)),
				$"  {nameof(o.Groups)}== " + ErrorTrapper(() => PrintLine(o.Groups)),
				$"  {nameof(o.HorizontalLayoutConstraints)}== " + ErrorTrapper(() => PrintLine(o.HorizontalLayoutConstraints)),
				$"  {nameof(o.HorizontalScale)}== " + ErrorTrapper(() => PrintLine(o.HorizontalScale)),
				$"  {nameof(o.Id)}== " + ErrorTrapper(() => PrintLine(o.Id)),
				$"  {nameof(o.Index)}== " + ErrorTrapper(() => PrintLine(o.Index)),
				$"  {nameof(o.ItemLayer)}== " + ErrorTrapper(() => PrintLine(o.ItemLayer)),
				$"  {nameof(o.Label)}== " + ErrorTrapper(() => PrintLine(o.Label)),
				$"  {nameof(o.LocalDisplaySetting)}== " + ErrorTrapper(() => PrintLine(o.LocalDisplaySetting)),
				$"  {nameof(o.Locked)}== " + ErrorTrapper(() => PrintLine(o.Locked)),
				$"  {nameof(o.Name)}== " + ErrorTrapper(() => PrintLine(o.Name)),
				$"  {nameof(o.Overridden)}== " + ErrorTrapper(() => PrintLine(o.Overridden)),
				$"  {nameof(o.OverriddenMasterPageItem)}== " + ErrorTrapper(() => PrintLine(o.OverriddenMasterPageItem)),
				$"  {nameof(o.PageItems)}== " + ErrorTrapper(() => PrintLine(o.PageItems)),
				$"  {nameof(o.Parent)}== " + ErrorTrapper(() => PrintLine(o.Parent)),
				$"  {nameof(o.ParentPage)}== " + ErrorTrapper(() => PrintLine(o.ParentPage)),
				$"  {nameof(o.RotationAngle)}== " + ErrorTrapper(() => PrintLine(o.RotationAngle)),
				$"  {nameof(o.ShearAngle)}== " + ErrorTrapper(() => PrintLine(o.ShearAngle)),
				$"  {nameof(o.TextFrames)}== " + ErrorTrapper(() => PrintLine(o.TextFrames)),
				$"  {nameof(o.TextWrapPreferences)}== " + ErrorTrapper(() => PrintLine(o.TextWrapPreferences)),
				$"  {nameof(o.TopLeftCornerOption)}== " + ErrorTrapper(() => PrintLine(o.TopLeftCornerOption)),
				$"  {nameof(o.TopLeftCornerRadius)}== " + ErrorTrapper(() => PrintLine(o.TopLeftCornerRadius)),
				$"  {nameof(o.TopRightCornerOption)}== " + ErrorTrapper(() => PrintLine(o.TopRightCornerOption)),
				$"  {nameof(o.TopRightCornerRadius)}== " + ErrorTrapper(() => PrintLine(o.TopRightCornerRadius)),
				$"  {nameof(o.TransparencySettings)}== " + ErrorTrapper(() => PrintLine(o.TransparencySettings)),
				$"  {nameof(o.VerticalLayoutConstraints)}== " + ErrorTrapper(() => PrintLine(o.VerticalLayoutConstraints)),
				$"  {nameof(o.VerticalScale)}== " + ErrorTrapper(() => PrintLine(o.VerticalScale)),
				$"  {nameof(o.Visible)}== " + ErrorTrapper(() => PrintLine(o.Visible)),
				$"  {nameof(o.VisibleBounds)}== " + ErrorTrapper(() => PrintLine(o.VisibleBounds)),
			};
			// The order of the returned lines matches the initializer above, so any code that
			// compares dumps line by line depends on that order.
			return lstrOut;
		}
		/// <summary>
		/// Lists a hidden-text range: the header line plus 16 property lines, 17 strings in all.
		/// These are mostly text collections (Characters, Words, Lines, Paragraphs, TextColumns,
		/// TextStyleRanges, Texts, InsertionPoints) along with StoryOffset and the identity fields.
		/// </summary>
		private static System.Collections.Generic.List<string> Print(InDesign.HiddenText o)
		{
			// Returns "(null)" without reading any text collection.
			if (o == null) return (new List<string>() { "(null)" });
			// Every text collection is passed whole to PrintLine inside its own lambda. The read
			// of o.Words, for example, happens only when ErrorTrapper calls the lambda, not while
			// the argument list is being built.
			List<string> lstrOut = new List<string>() {
				PrintLine(o),
				$"  {nameof(o.Characters)}== " + ErrorTrapper(() => PrintLine(o.Characters)),
				$"  {nameof(o.EventListeners)}== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				$"  {nameof(o.Events)}== " + ErrorTrapper(() => PrintLine(o.Events)),
				$"  {nameof(o.Id)}== " + ErrorTrapper(() => PrintLine(o.Id)),
				$"  {nameof(o.Index)}== " + ErrorTrapper(() => PrintLine(o.Index)),
				$"  {nameof(o.InsertionPoints)}== " + ErrorTrapper(() => PrintLine(o.InsertionPoints)),
				$"  {nameof(o.Label)}== " + ErrorTrapper(() => PrintLine(o.Label)),
				$"  {nameof(o.Lines)}== " + ErrorTrapper(() => PrintLine(o.Lines)),
				$"  {nameof(o.Name)}== " + ErrorTrapper(() => PrintLine(o.Name)),
				$"  {nameof(o.Paragraphs)}== " + ErrorTrapper(() => PrintLine(o.Paragraphs)),
				$"  {nameof(o.Parent)}== " + ErrorTrapper(() => PrintLine(o.Parent)),
				$"  {nameof(o.StoryOffset)}== " + ErrorTrapper(() => PrintLine(o.StoryOffset)),
				$"  {nameof(o.TextColumns)}== " + ErrorTrapper(() => PrintLine(o.TextColumns)),
				$"  {nameof(o.TextStyleRanges)}== " + ErrorTrapper(() => PrintLine(o.TextStyleRanges)),
				$"  {nameof(o.Texts)}== " + ErrorTrapper(() => PrintLine(o.Texts)),
				$"  {nameof(o.Words)}== " + ErrorTrapper(() => PrintLine(o.Words)),
			};
			// The result is 17 entries for any non-null range.
			return lstrOut;
		}
		/// <summary>
		/// For this wrapper type the dump is delegated, not built here, so the wrapper's own
		/// members do not appear in the output.
		/// </summary>
		private static System.Collections.Generic.List<string> Print(IDSwatch o)
		{
			// The null check has to come before GetBackingSwatch, which is an instance call on o
			// and would throw on null.
			if (o == null) return (new List<string>() { "(null)" });
			// Unwraps to the backing swatch and passes it, with 100 as the second argument, to the
			// two-argument Print overload. That overload builds the whole result.
			return Print(o.GetBackingSwatch(), 100);
		}
		/// <summary>
		/// Same pattern as the swatch wrapper: only the backing text frame is printed, through the
		/// two-argument overload.
		/// </summary>
		private static System.Collections.Generic.List<string> Print(IDTextFrame o)
		{
			// Guards the GetBackingTextFrame instance call on the next line.
			if (o == null) return (new List<string>() { "(null)" });
			// Passes 100 as the second argument, the same value the swatch overload uses, so both
			// wrappers are printed the same way.
			return Print(o.GetBackingTextFrame(), 100);
		}
		/// <summary>
		/// Lists a placed image: the header line plus 36 property lines, 37 strings in all. The set
		/// overlaps heavily with Group, adding ImageTypeName, ItemLink, Nonprinting, Profile and
		/// Space, and leaving out Group's corner options and child collections.
		/// </summary>
		private static System.Collections.Generic.List<string> Print(InDesign.Image o)
		{
			// Returns "(null)" before any image property, including ItemLink, is read.
			if (o == null) return (new List<string>() { "(null)" });
			// Each read goes through its own ErrorTrapper call, so whatever one property read
			// produces affects only its own line. Lines read earlier or later in the list are
			// built by separate calls.
			List<string> lstrOut = new List<string>() {
				PrintLine(o),
				$"  {nameof(o.AbsoluteFlip)}== " + ErrorTrapper(() => PrintLine(o.AbsoluteFlip)),
				$"  {nameof(o.AbsoluteHorizontalScale)}== " + ErrorTrapper(() => PrintLine(o.AbsoluteHorizontalScale)),
				$"  {nameof(o.AbsoluteRotationAngle)}== " + ErrorTrapper(() => PrintLine(o.AbsoluteRotationAngle)),
				$"  {nameof(o.AbsoluteVerticalScale)}== " + ErrorTrapper(() => PrintLine(o.AbsoluteVerticalScale)),
				$"  {nameof(o.AppliedObjectStyle)}== " + ErrorTrapper(() => PrintLine(o.AppliedObjectStyle)),
				$"  {nameof(o.FillColor)}== " + ErrorTrapper(() => PrintLine(o.FillColor)),
				$"  {nameof(o.FillTint)}== " + ErrorTrapper(() => PrintLine(o.FillTint)),
				$"  {nameof(o.FillTransparencySettings)}== " + ErrorTrapper(() => PrintLine(o.FillTransparencySettings)),
				$"  {nameof(o.Flip)}== " + ErrorTrapper(() => PrintLine(o.Flip)),
				$"  {nameof(o.GeometricBounds)}== " + ErrorTrapper(() => PrintLine(o.GeometricBounds)),
				$"  {nameof(o.HorizontalLayoutConstraints)}== " + ErrorTrapper(() => PrintLine(o.HorizontalLayoutConstraints)),
				$"  {nameof(o.HorizontalScale)}== " + ErrorTrapper(() => PrintLine(o.HorizontalScale)),
				$"  {nameof(o.Id)}== " + ErrorTrapper(() => PrintLine(o.Id)),
				$"  {nameof(o.ImageTypeName)}== " + ErrorTrapper(() => PrintLine(o.ImageTypeName)),
				$"  {nameof(o.Index)}== " + ErrorTrapper(() => PrintLine(o.Index)),
				$"  {nameof(o.ItemLayer)}== " + ErrorTrapper(() => PrintLine(o.ItemLayer)),
				$"  {nameof(o.ItemLink)}== " + ErrorTrapper(() => PrintLine(o.ItemLink)),
				$"  {nameof(o.Label)}== " + ErrorTrapper(() => PrintLine(o.Label)),
				$"  {nameof(o.LocalDisplaySetting)}== " + ErrorTrapper(() => PrintLine(o.LocalDisplaySetting)),
				$"  {nameof(o.Locked)}== " + ErrorTrapper(() => PrintLine(o.Locked)),
				$"  {nameof(o.Name)}== " + ErrorTrapper(() => PrintLine(o.Name)),
				$"  {nameof(o.Nonprinting)}== " + ErrorTrapper(() => PrintLine(o.Nonprinting)),
				$"  {nameof(o.Overridden)}== " + ErrorTrapper(() => PrintLine(o.Overridden)),
				$"  {nameof(o.OverriddenMasterPageItem)}== " + ErrorTrapper(() => PrintLine(o.OverriddenMasterPageItem)),
				$"  {nameof(o.Parent)}== " + ErrorTrapper(() => PrintLine(o.Parent)),
				$"  {nameof(o.ParentPage)}== " + ErrorTrapper(() => PrintLine(o.ParentPage)),
				$"  {nameof(o.Profile)}== " + ErrorTrapper(() => PrintLine(o.Profile)),
				$"  {nameof(o.RotationAngle)}== " + ErrorTrapper(() => PrintLine(o.RotationAngle)),
				$"  {nameof(o.ShearAngle)}== " + ErrorTrapper(() => PrintLine(o.ShearAngle)),
				$"  {nameof(o.Space)}== " + ErrorTrapper(() => PrintLine(o.Space)),
				$"  {nameof(o.TextWrapPreferences)}== " + ErrorTrapper(() => PrintLine(o.TextWrapPreferences)),
				$"  {nameof(o.TransparencySettings)}== " + ErrorTrapper(() => PrintLine(o.TransparencySettings)),
				$"  {nameof(o.VerticalLayoutConstraints)}== " + ErrorTrapper(() => PrintLine(o.VerticalLayoutConstraints)),
				$"  {nameof(o.VerticalScale)}== " + ErrorTrapper(() => PrintLine(o.VerticalScale)),
				$"  {nameof(o.Visible)}== " + ErrorTrapper(() => PrintLine(o.Visible)),
				$"  {nameof(o.VisibleBounds)}== " + ErrorTrapper(() => PrintLine(o.VisibleBounds)),
			};
			// The result is 37 entries for any non-null image.
			return lstrOut;
		}
		/// <summary>
		/// Lists an imported page item: the header line plus 36 property lines, 37 strings in all.
		/// It mirrors the Image overload but adds ImportedPageCrop and PageNumber and omits Profile
		/// and Space.
		/// </summary>
		private static System.Collections.Generic.List<string> Print(InDesign.ImportedPage o)
		{
			// Like the other overloads, a null argument returns the single "(null)" line.
			if (o == null) return (new List<string>() { "(null)" });
			// ImportedPageCrop comes right after ImageTypeName and PageNumber right after
			// OverriddenMasterPageItem, keeping the alphabetical order used in the Image list so
			// the two dumps line up side by side.
			List<string> lstrOut = new List<string>() {
				PrintLine(o),
				$"  {nameof(o.AbsoluteFlip)}== " + ErrorTrapper(() => PrintLine(o.AbsoluteFlip)),
				$"  {nameof(o.AbsoluteHorizontalScale)}== " + ErrorTrapper(() => PrintLine(o.AbsoluteHorizontalScale)),
				$"  {nameof(o.AbsoluteRotationAngle)}== " + ErrorTrapper(() => PrintLine(o.AbsoluteRotationAngle)),
				$"  {nameof(o.AbsoluteVerticalScale)}== " + ErrorTrapper(() => PrintLine(o.AbsoluteVerticalScale)),
				$"  {nameof(o.AppliedObjectStyle)}== " + ErrorTrapper(() => PrintLine(o.AppliedObjectStyle)),
				$"  {nameof(o.FillColor)}== " + ErrorTrapper(() => PrintLine(o.FillColor)),
				$"  {nameof(o.FillTint)}== " + ErrorTrapper(() => PrintLine(o.FillTint)),
				$"  {nameof(o.FillTransparencySettings)}== " + ErrorTrapper(() => PrintLine(o.FillTransparencySettings)),
				$"  {nameof(o.Flip)}== " + ErrorTrapper(() => PrintLine(o.Flip)),
				$"  {nameof(o.GeometricBounds)}== " + ErrorTrapper(() => PrintLine(o.GeometricBounds)),
				$"  {nameof(o.HorizontalLayoutConstraints)}== " + ErrorTrapper(() => PrintLine(o.HorizontalLayoutConstraints)),
				$"  {nameof(o.HorizontalScale)}== " + ErrorTrapper(() => PrintLine(o.HorizontalScale)),
				$"  {nameof(o.Id)}== " + ErrorTrapper(() => PrintLine(o.Id)),
				$"  {nameof(o.ImageTypeName)}== " + ErrorTrapper(() => PrintLine(o.ImageTypeName)),
				$"  {nameof(o.ImportedPageCrop)}== " + ErrorTrapper(() => PrintLine(o.ImportedPageCrop)),
				$"  {nameof(o.Index)}== " + ErrorTrapper(() => PrintLine(o.Index)),
				$"  {nameof(o.ItemLayer)}== " + ErrorTrapper(() => PrintLine(o.ItemLayer)),
				$"  {nameof(o.ItemLink)}== " + ErrorTrapper(() => PrintLine(o.ItemLink)),
				$"  {nameof(o.Label)}== " + ErrorTrapper(() => PrintLine(o.Label)),
				$"  {nameof(o.LocalDisplaySetting)}== " + ErrorTrapper(() => PrintLine(o.LocalDisplaySetting)),
				$"  {nameof(o.Locked)}== " + ErrorTrapper(() => PrintLine(o.Locked)),
				$"  {nameof(o.Name)}== " + ErrorTrapper(() => PrintLine(o.Name)),
				$"  {nameof(o.Nonprinting)}== " + ErrorTrapper(() => PrintLine(o.Nonprinting)),
				$"  {nameof(o.Overridden)}== " + ErrorTrapper(() => PrintLine(o.Overridden)),
				$"  {nameof(o.OverriddenMasterPageItem)}== " + ErrorTrapper(() => PrintLine(o.OverriddenMasterPageItem)),
				$"  {nameof(o.PageNumber)}== " + ErrorTrapper(() => PrintLine(o.PageNumber)),
				$"  {nameof(o.Parent)}== " + ErrorTrapper(() => PrintLine(o.Parent)),
				$"  {nameof(o.ParentPage)}== " + ErrorTrapper(() => PrintLine(o.ParentPage)),
				$"  {nameof(o.RotationAngle)}== " + ErrorTrapper(() => PrintLine(o.RotationAngle)),
				$"  {nameof(o.ShearAngle)}== " + ErrorTrapper(() => PrintLine(o.ShearAngle)),
				$"  {nameof(o.TextWrapPreferences)}== " + ErrorTrapper(() => PrintLine(o.TextWrapPreferences)),
				$"  {nameof(o.TransparencySettings)}== " + ErrorTrapper(() => PrintLine(o.TransparencySettings)),
				$"  {nameof(o.VerticalLayoutConstraints)}== " + ErrorTrapper(() => PrintLine(o.VerticalLayoutConstraints)),
				$"  {nameof(o.VerticalScale)}== " + ErrorTrapper(() => PrintLine(o.VerticalScale)),
				$"  {nameof(o.Visible)}== " + ErrorTrapper(() => PrintLine(o.Visible)),
				$"  {nameof(o.VisibleBounds)}== " + ErrorTrapper(() => PrintLine(o.VisibleBounds)),
			};
			// The result is 37 entries for any non-null imported page, the same count as for Image
			// because two properties are added and two dropped.
			return lstrOut;
		}
	}
}
