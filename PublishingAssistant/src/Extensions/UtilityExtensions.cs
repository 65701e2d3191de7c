/*
 * Lets callers call the program's static utility methods with extension syntax. Each method takes
 * its receiver as the first argument and passes it, with the other arguments unchanged and in
 * order, to a static method of a utility class, most often one with the same name. It returns that
 * method's result unchanged. No state is kept here, and the behavior lives in the utility classes.
 * So the only choices made in this file are which overload the receiver's static type selects and
 * which default values an extension-style call gets. Apply, ColorName, ToPoints and ToRulerUnits
 * hold the few lines of their own.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using InDesign;
using Paratext.Data;
using PublishingAssistant.Interfaces;
using SIL.Scripture;
using PublishingAssistant.Geometry;
using PublishingAssistant.Illustrations;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>
	/// The utility methods that callers also call as extension methods (x.MyParentPage(),
	/// s.EnsureNotEndsWith(...)), handed on to the utility classes that hold them; the utility
	/// classes keep their plain static form for the callers that call them so.
	/// </summary>
	public static class UtilityExtensions
	{
		/// <summary>Hands the value to the function: x.Apply(f) is f(x), to work on a value inside an expression.</summary>
		public static TResult Apply<T, TResult>(this T value, Func<T, TResult> function) => function(value);

		// ListUtilities: the collection's items as a list of the given type
		public static List<T> IDToList<T>(this Object idCollection) => PublishingAssistant.Utilities.ListUtilities.IDItemToList<T>(idCollection);

		// IDUtilities members called on frames and text (IDUtilities.Missing.cs and others)
		public static void SetStoryDirection(this IDTextFrame frame, PADocPreferences docPrefs) => IDUtilities.SetStoryDirection(frame, docPrefs);
		/// <summary>
		/// Two overloads with the same parameters after the receiver, one for a text frame and one
		/// for a group. The receiver's static type decides which IDUtilities overload runs, and its
		/// bool comes back as is.
		/// </summary>
		public static bool SetFrameBottomToClosestBaselineGrid(this IDTextFrame frame, Page page, bool mustMoveDown, bool mustMoveUp, bool isImage, Interfaces.IDocPreferences docPrefs) => IDUtilities.SetFrameBottomToClosestBaselineGrid(frame, page, mustMoveDown, mustMoveUp, isImage, docPrefs);
		public static bool SetFrameBottomToClosestBaselineGrid(this Group frame, Page page, bool mustMoveDown, bool mustMoveUp, bool isImage, Interfaces.IDocPreferences docPrefs) => IDUtilities.SetFrameBottomToClosestBaselineGrid(frame, page, mustMoveDown, mustMoveUp, isImage, docPrefs);
		public static void FitFrameBottomToContent(this IDTextFrame frame, Page page, Interfaces.IDocPreferences docPrefs) => IDUtilities.FitFrameBottomToContent(frame, page, docPrefs);
		/// <summary>
		/// From here down to SetDefaultParaDirection, each member passes its receiver first and the
		/// rest in order, so its meaning is exactly that of the IDUtilities member it names.
		/// </summary>
		public static bool IsFrameThreaded(this IDTextFrame frame) => IDUtilities.IsFrameThreaded(frame);
		public static IEnumerable<Paragraph> GetParagraphsInFrameByStyleName(this IDTextFrame frame, string styleName) => IDUtilities.GetParagraphsInFrameByStyleName(frame, styleName);
		/// <summary>
		/// Unlike the object overload below, this passes frame.GetBackingTextFrame() rather than
		/// the wrapper. T appears only in the return type, so callers must write it, as in
		/// frame.IDParentUntilClassEncountered&lt;Page&gt;(). With a receiver typed as IDTextFrame,
		/// C# picks this more specific overload. The same frame held in an object variable goes to
		/// the next overload with the wrapper itself.
		/// </summary>
		public static T IDParentUntilClassEncountered<T>(this IDTextFrame frame) => IDUtilities.IDParentUntilClassEncountered<T>(frame.GetBackingTextFrame());
		public static T IDParentUntilClassEncountered<T>(this Object o) => IDUtilities.IDParentUntilClassEncountered<T>(o);
		public static void SetNoteFrameError(this IDTextFrame frame, Document idDoc) => IDUtilities.SetNoteFrameError(frame, idDoc);
		public static Page GetParentFromSpread(this IDTextFrame frame) => IDUtilities.GetParentFromSpread(frame);
		public static int SloppyPageIndex(this Page page) => IDUtilities.SloppyPageIndex(page);
		/// <summary>
		/// hidden defaults to false here and is always passed on explicitly. An extension-style
		/// call therefore gets this default, whatever default IDUtilities declares.
		/// </summary>
		public static Layer EnsureLayerExists(this Document idDoc, string name, bool hidden = false) => IDUtilities.EnsureLayerExists(idDoc, name, hidden);
		public static void RepeatedlySave(this Document idDoc) => IDUtilities.RepeatedlySave(idDoc);
		/// <summary>
		/// Takes the concrete PADocPreferences, while the frame-fitting forwards above take the
		/// Interfaces.IDocPreferences interface.
		/// </summary>
		public static void SetDefaultParaDirection(this Document idDoc, PADocPreferences docPrefs) => IDUtilities.SetDefaultParaDirection(idDoc, docPrefs);
		// PADebug
		public static string PrintLine(this Object o) => PublishingAssistant.PADebug.PrintLine(o);
		/// <summary>
		/// Returns nothing, unlike PrintLine, which hands back PADebug's string.
		/// </summary>
		public static void LogObject(this Object o) => PublishingAssistant.PADebug.LogObject(o);
		// GeometryUtilities, ListUtilities, ReferenceUtilities, IDTextUtilities
		public static double GbArea(this double[] gb) => GeometryUtilities.GbArea(gb);
		/// <summary>
		/// T is inferred from the list, so list.MoveItemToIndex(2, 0) needs no type argument. Both
		/// indices reach ListUtilities unchanged.
		/// </summary>
		public static void MoveItemToIndex<T>(this IList<T> list, int startIndex, int endIndex) => ListUtilities.MoveItemToIndex(list, startIndex, endIndex);
		/// <summary>
		/// LocalizeReference and UnlocalizeReference take the same preferences. A reference
		/// converted one way and back needs the same docPrefs for both calls.
		/// </summary>
		public static string LocalizeReference(this string reference, PADocPreferences docPrefs) => ReferenceUtilities.LocalizeReference(reference, docPrefs);
		public static string UnlocalizeReference(this string reference, PADocPreferences docPrefs) => ReferenceUtilities.UnlocalizeReference(reference, docPrefs);
		/// <summary>
		/// Reads only the label string; no document or frame is involved.
		/// </summary>
		public static string GetLabelPrefix(this string storyLabel) => IDTextUtilities.GetLabelPrefix(storyLabel);
		// UnitUtilities: a value in points / ruler units of the document
		public static MeasuringUnits IDUnitsToMeasuringUnits(this idMeasurementUnits units) => UnitUtilities.IDUnitsToMeasuringUnits(units);
		/// <summary>
		/// Declared on the host's idMeasurementUnits enum, so it is called on an enum value
		/// directly.
		/// </summary>
		public static string RulerUnitsToText(this idMeasurementUnits units) => UnitUtilities.RulerUnitsToText(units);
		/// <summary>The name of a fill or stroke: a color's, else the swatch's.</summary>
		public static string ColorName(this object color) => color is InDesign.Color c ? c.Name : ((Swatch)color).Name;
		/// <summary>
		/// Fixes the pair to ruler units then points and passes 2 as the rulerOrientation argument.
		/// So 3.0.ToPoints(idDoc) is the same call as 3.0.ConvertUnits(MeasuringUnits.MuRulerUnits,
		/// MeasuringUnits.MuPoints, 2, idDoc).
		/// </summary>
		public static double ToPoints(this double rulerUnits, Document idDoc) => UnitUtilities.ConvertUnits(rulerUnits, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, 2, idDoc);
		/// <summary>
		/// ToPoints with from and to swapped, the same 2 and the same document. A round trip
		/// through both therefore uses one orientation argument throughout.
		/// </summary>
		public static double ToRulerUnits(this double points, Document idDoc) => UnitUtilities.ConvertUnits(points, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, idDoc);

		// IDO
		public static void ApplyObjectStyle(this Object o, InDesign.ObjectStyle os, bool clearOverrides, bool clearOverridesThruRootStyle) => PublishingAssistant.IDO.ApplyObjectStyle(o, os, clearOverrides, clearOverridesThruRootStyle);
		/// <summary>
		/// Returns IDO's string. It is a separate member from IDTextExtensions.IDContents on
		/// Paragraph.
		/// </summary>
		public static string Contents(this Object o) => PublishingAssistant.IDO.Contents(o);
		public static object FirstItem(this Object o) => PublishingAssistant.IDO.FirstItem(o);
		/// <summary>
		/// The double[] returned here has the form SetGeometricBounds below accepts. Bounds read
		/// with one can be edited and handed to the other.
		/// </summary>
		public static double[] GeometricBounds(this Object o) => PublishingAssistant.IDO.GeometricBounds(o);
		public static int Id(this Object o) => PublishingAssistant.IDO.Id(o);
		public static InDesign.Link ItemLink(this Object o) => PublishingAssistant.IDO.ItemLink(o);
		public static string Label(this Object o) => PublishingAssistant.IDO.Label(o);
		public static InDesign.Paragraphs ParagraphsOrNull(this Object o) => PublishingAssistant.IDO.ParagraphsOrNull(o);
		public static List<IDTextFrame> ParentTextFramesOrNull(this Object o) => PublishingAssistant.IDO.ParentTextFramesOrNull(o);
		public static InDesign.InsertionPoints InsertionPointsOrNull(this Object o) => PublishingAssistant.IDO.InsertionPointsOrNull(o);
		/// <summary>
		/// Goes to IDO. MySetGeometricBounds further down, declared on IDTextFrame, goes to
		/// IDUtilities instead.
		/// </summary>
		public static void SetGeometricBounds(this Object o, double[] value) => PublishingAssistant.IDO.SetGeometricBounds(o, value);
		public static bool IsIDNothing(this Object o) => PublishingAssistant.IDO.IsIDNothing(o);
		// d
		public static InDesign.TextStyleRange t12e(this object o) => PublishingAssistant.d.t12e(o);
		// DebugUtilities
		public static void DebugSave(this Document idDoc) => PublishingAssistant.Utilities.DebugUtilities.DebugSave(idDoc);
		/// <summary>
		/// Shares its name with the Document overload above. The receiver's static type decides: a
		/// Document goes to that one, a file path string to this one.
		/// </summary>
		public static void DebugSave(this string filePath) => PublishingAssistant.Utilities.DebugUtilities.DebugSave(filePath);
		/// <summary>
		/// Declared on object, so any value can call it, with value types boxed on the way in.
		/// </summary>
		public static string GetTypeName(this object o) => PublishingAssistant.Utilities.DebugUtilities.GetTypeName(o);
		// DictionaryUtilities
		public static Dictionary<string, string> NoteArrayToDictionary(this string[] arr, string docName) => PublishingAssistant.Utilities.DictionaryUtilities.NoteArrayToDictionary(arr, docName);
		// FormUtilities
		public static double DpiScalingFactor(this Control f) => PublishingAssistant.Utilities.FormUtilities.DpiScalingFactor(f);
		// GeometryUtilities
		public static double[] GbIntersection(this double[] gb1, double[] gb2) => PublishingAssistant.Utilities.GeometryUtilities.GbIntersection(gb1, gb2);
		// IDClassUtilities
		public static double[] DoubleArray(this object gb) => PublishingAssistant.Utilities.IDClassUtilities.DoubleArray(gb);
		// IDTextUtilities
		public static string GetStoryLabel(this object obj) => PublishingAssistant.Utilities.IDTextUtilities.GetStoryLabel(obj);
		// IDUtilities
		public static List<string> MyInDesignSearchForStrings(this object o, string text, string charStyleName, string paraStyleName, InDesign.Document idDoc, bool resetSearch = false, bool wholeWord = false, bool caseSensitive = false) => PublishingAssistant.Utilities.IDUtilities.MyInDesignSearchForStrings(o, text, charStyleName, paraStyleName, idDoc, resetSearch, wholeWord, caseSensitive);
		/// <summary>
		/// UsableFrameHeight through InsetSpacingTop each take only the frame and return
		/// IDUtilities' double. No other argument affects their result here.
		/// </summary>
		public static double UsableFrameHeight(this IDTextFrame tf) => PublishingAssistant.Utilities.IDUtilities.UsableFrameHeight(tf);
		public static double FrameStrokeWeight(this IDTextFrame tf) => PublishingAssistant.Utilities.IDUtilities.FrameStrokeWeight(tf);
		public static double InsetSpacingBottom(this IDTextFrame tf) => PublishingAssistant.Utilities.IDUtilities.InsetSpacingBottom(tf);
		public static double InsetSpacingLeft(this IDTextFrame tf) => PublishingAssistant.Utilities.IDUtilities.InsetSpacingLeft(tf);
		public static double InsetSpacingRight(this IDTextFrame tf) => PublishingAssistant.Utilities.IDUtilities.InsetSpacingRight(tf);
		public static double InsetSpacingTop(this IDTextFrame tf) => PublishingAssistant.Utilities.IDUtilities.InsetSpacingTop(tf);
		public static void MySetActivePage(this InDesign.Page pg) => PublishingAssistant.Utilities.IDUtilities.MySetActivePage(pg);
		public static bool TextFrameIsEmpty(this IDTextFrame tf) => PublishingAssistant.Utilities.IDUtilities.TextFrameIsEmpty(tf);
		/// <summary>
		/// The line is the receiver and the frame the argument. GetLastLineInTf below returns a
		/// Line that can be passed here or to SnugFrameBottom.
		/// </summary>
		public static bool LineIsInFrame(this InDesign.Line l, IDTextFrame frame) => PublishingAssistant.Utilities.IDUtilities.LineIsInFrame(l, frame);
		/// <summary>
		/// convertHiddenNotes defaults to false here. The bool result is whatever IDUtilities
		/// reports.
		/// </summary>
		public static bool ExportStoryToFile(this InDesign.Story story, string filename, bool convertHiddenNotes = false) => PublishingAssistant.Utilities.IDUtilities.ExportStoryToFile(story, filename, convertHiddenNotes);
		public static void SetFrameHeightToMinimumAllowedSize(this IDTextFrame tf) => PublishingAssistant.Utilities.IDUtilities.SetFrameHeightToMinimumAllowedSize(tf);
		public static void MySetGeometricBounds(this IDTextFrame tf, double[] gb) => PublishingAssistant.Utilities.IDUtilities.MySetGeometricBounds(tf, gb);
		public static InDesign.Paragraph GetFirstParagraphInStoryThatIsNotInAFrame(this IDTextFrame tfintro) => PublishingAssistant.Utilities.IDUtilities.GetFirstParagraphInStoryThatIsNotInAFrame(tfintro);
		/// <summary>
		/// Needs the preferences and the host document besides the frame; all three pass through in
		/// that order.
		/// </summary>
		public static void SetupOMA(this IDTextFrame tf, PADocPreferences docPrefs, InDesign.Document iddoc) => PublishingAssistant.Utilities.IDUtilities.SetupOMA(tf, docPrefs, iddoc);
		public static double GetVisualBaseline(this object o) => PublishingAssistant.Utilities.IDUtilities.GetVisualBaseline(o);
		/// <summary>
		/// Calls the one-argument IDUtilities form rather than supplying a bool here. What it uses
		/// for includeBottomOffsetIfPic is decided there.
		/// </summary>
		public static double GetAnchorBaseline(this object o) => PublishingAssistant.Utilities.IDUtilities.GetAnchorBaseline(o);
		public static double GetAnchorBaseline(this object o, bool includeBottomOffsetIfPic) => PublishingAssistant.Utilities.IDUtilities.GetAnchorBaseline(o, includeBottomOffsetIfPic);
		/// <summary>
		/// Three forms: anchor baseline and new last line, new last line only, or the frame alone.
		/// Each calls the matching IDUtilities overload, so values for the left-out arguments are
		/// chosen there.
		/// </summary>
		public static double SnugFrameBottom(this IDTextFrame idTextFrame, double anchorBaseline, InDesign.Line newLastLine) => PublishingAssistant.Utilities.IDUtilities.SnugFrameBottom(idTextFrame, anchorBaseline, newLastLine);
		public static double SnugFrameBottom(this IDTextFrame idTextFrame, InDesign.Line newLastLine) => PublishingAssistant.Utilities.IDUtilities.SnugFrameBottom(idTextFrame, newLastLine);
		public static double SnugFrameBottom(this IDTextFrame idTextFrame) => PublishingAssistant.Utilities.IDUtilities.SnugFrameBottom(idTextFrame);
		public static double[] MyTextWrapOffset(this object textWrapOffset) => PublishingAssistant.Utilities.IDUtilities.MyTextWrapOffset(textWrapOffset);
		public static IDTextFrame MyParentTextFrame(this object obj) => PublishingAssistant.Utilities.IDUtilities.MyParentTextFrame(obj);
		/// <summary>
		/// Five overloads keyed on the receiver's static type: Character, HiddenText,
		/// InsertionPoint, Line and TextStyleRange. A value typed only as object binds to none of
		/// them and must be cast first.
		/// </summary>
		public static bool InOverflow(this InDesign.Character c) => PublishingAssistant.Utilities.IDUtilities.InOverflow(c);
		public static bool InOverflow(this InDesign.HiddenText ht) => PublishingAssistant.Utilities.IDUtilities.InOverflow(ht);
		public static bool InOverflow(this InDesign.InsertionPoint ip) => PublishingAssistant.Utilities.IDUtilities.InOverflow(ip);
		public static bool InOverflow(this InDesign.Line l) => PublishingAssistant.Utilities.IDUtilities.InOverflow(l);
		public static bool InOverflow(this InDesign.TextStyleRange tsr) => PublishingAssistant.Utilities.IDUtilities.InOverflow(tsr);
		/// <summary>
		/// Each TextStyleRange in the returned list can be passed to the TextStyleRange overload of
		/// InOverflow above.
		/// </summary>
		public static List<InDesign.TextStyleRange> MyInDesignSearchForTextStyleRanges(this object o, string charStyleName, InDesign.Document iddoc) => PublishingAssistant.Utilities.IDUtilities.MyInDesignSearchForTextStyleRanges(o, charStyleName, iddoc);
		/// <summary>
		/// location defaults to null here and is passed on as null when the caller omits it.
		/// </summary>
		public static void SaveDocument(this Document idDoc, string location = null) => PublishingAssistant.Utilities.IDUtilities.SaveDocument(idDoc, location);
		/// <summary>
		/// Returns List&lt;IDTextFrame&gt;, the receiver type of TableCellOverflows below, so
		/// pg.GetBodyFrames().TableCellOverflows() chains directly.
		/// </summary>
		public static List<IDTextFrame> GetBodyFrames(this Page pg) => PublishingAssistant.Utilities.IDUtilities.GetBodyFrames(pg);
		/// <summary>
		/// The modification kind is an enum nested in IDUtilities, so callers write
		/// IDUtilities.ParaModificationTypes.
		/// </summary>
		public static bool ParaMayBeModified(this Paragraph p, IDUtilities.ParaModificationTypes typeOfMod) => PublishingAssistant.Utilities.IDUtilities.ParaMayBeModified(p, typeOfMod);
		/// <summary>
		/// Forwards to IDUtilities.ParaLeading. It is a different member from IDActualLeading in
		/// IDTextExtensions, which computes leading in its own code.
		/// </summary>
		public static double ParaLeading(this Paragraph p) => PublishingAssistant.Utilities.IDUtilities.ParaLeading(p);
		public static double ParaLeading(this ParagraphStyle p) => PublishingAssistant.Utilities.IDUtilities.ParaLeading(p);
		public static Page MyParentPage(this object o) => PublishingAssistant.Utilities.IDUtilities.MyParentPage(o);
		public static bool OverflowTextIsImportant(this IDTextFrame tf) => PublishingAssistant.Utilities.IDUtilities.OverflowTextIsImportant(tf);
		/// <summary>
		/// partialMatchOK defaults to false and is passed on explicitly.
		/// </summary>
		public static object GetMasterPageItem(this Page pg, string label, bool partialMatchOK = false) => PublishingAssistant.Utilities.IDUtilities.GetMasterPageItem(pg, label, partialMatchOK);
		public static Story MyTextFramePlace(this IDTextFrame tf, string fileName) => PublishingAssistant.Utilities.IDUtilities.MyTextFramePlace(tf, fileName);
		public static void WaitForFrameToSettle(this IDTextFrame tf) => PublishingAssistant.Utilities.IDUtilities.WaitForFrameToSettle(tf);
		/// <summary>
		/// clearingOverrides defaults to true here, so p.MyApplyParagraphStyle(style) passes true
		/// unless the caller writes false.
		/// </summary>
		public static void MyApplyParagraphStyle(this Paragraph p, ParagraphStyle style, bool clearingOverrides = true) => PublishingAssistant.Utilities.IDUtilities.MyApplyParagraphStyle(p, style, clearingOverrides);
		public static void MyApplyCharacterStyle(this object o, CharacterStyle style) => PublishingAssistant.Utilities.IDUtilities.MyApplyCharacterStyle(o, style);
		/// <summary>
		/// Two overloads keyed on the style argument: a style name returns a bool, an ObjectStyle
		/// returns nothing. All three flags default to false in both, so the bool is reachable only
		/// through the name form.
		/// </summary>
		public static bool ApplyObjectStyleToObject(this Document idDoc, object obj, string styleName, bool clearOverrides = false, bool clearOverridesThruRootStyle = false, bool forceApply = false) => PublishingAssistant.Utilities.IDUtilities.ApplyObjectStyleToObject(idDoc, obj, styleName, clearOverrides, clearOverridesThruRootStyle, forceApply);
		public static void ApplyObjectStyleToObject(this Document idDoc, object obj, ObjectStyle objStyle, bool clearOverrides = false, bool clearOverridesThruRootStyle = false, bool forceApply = false) => PublishingAssistant.Utilities.IDUtilities.ApplyObjectStyleToObject(idDoc, obj, objStyle, clearOverrides, clearOverridesThruRootStyle, forceApply);
		public static idTextWrapModes MyGetTextWrapType(this object o) => PublishingAssistant.Utilities.IDUtilities.MyGetTextWrapType(o);
		/// <summary>
		/// Takes the mode as a string or as idTextWrapModes. MyGetTextWrapType above returns the
		/// enum form, so a value read there can be handed back to the enum overload.
		/// </summary>
		public static void MySetTextWrapType(this object o, string twtype) => PublishingAssistant.Utilities.IDUtilities.MySetTextWrapType(o, twtype);
		public static void MySetTextWrapType(this object o, idTextWrapModes tw) => PublishingAssistant.Utilities.IDUtilities.MySetTextWrapType(o, tw);
		/// <summary>
		/// The two overloads differ only in the out parameter's type, string or LocalizedString.
		/// The declared type of the caller's variable picks one. A call written with out var fits
		/// both and does not compile.
		/// </summary>
		public static bool CheckMappedHeaderFooter(this Page page, IDTextFrame tf, Job job, string contents, bool isHeader, out string details) => PublishingAssistant.Utilities.IDUtilities.CheckMappedHeaderFooter(page, tf, job, contents, isHeader, out details);
		public static bool CheckMappedHeaderFooter(this Page page, IDTextFrame tf, Job job, string contents, bool isHeader, out LocalizedString details) => PublishingAssistant.Utilities.IDUtilities.CheckMappedHeaderFooter(page, tf, job, contents, isHeader, out details);
		public static double FrameDefaultLeadingInPoints(this IDTextFrame tf) => PublishingAssistant.Utilities.IDUtilities.FrameDefaultLeadingInPoints(tf);
		public static Line GetLastLineInTf(this IDTextFrame tf) => PublishingAssistant.Utilities.IDUtilities.GetLastLineInTf(tf);
		/// <summary>
		/// A separate member from FitFrameBottomToContent above; each forwards frame, page and
		/// preferences to its own IDUtilities method.
		/// </summary>
		public static void FitFrameBottomToText(this IDTextFrame tf, Page pg, IDocPreferences docPreferences) => PublishingAssistant.Utilities.IDUtilities.FitFrameBottomToText(tf, pg, docPreferences);
		/// <summary>
		/// Declared on a list of frames, not on a single frame.
		/// </summary>
		public static bool TableCellOverflows(this List<IDTextFrame> bodyFrames) => PublishingAssistant.Utilities.IDUtilities.TableCellOverflows(bodyFrames);
		// IllustrationUtilities
		public static bool IsKnownImageType(this object o) => PublishingAssistant.Utilities.IllustrationUtilities.IsKnownImageType(o);
		// LibraryUtilities
		public static Asset RemoveToLibrary(this IllustrationGroup group, Library sourceLibrary, Library destinationLibrary) => PublishingAssistant.Utilities.LibraryUtilities.RemoveToLibrary(group, sourceLibrary, destinationLibrary);
		/// <summary>
		/// Takes the SBDocument, while RemoveToLibrary above needs both the source and destination
		/// libraries.
		/// </summary>
		public static Asset ReplaceExistingLibraryAsset(this IllustrationGroup group, SBDocument sbDoc) => PublishingAssistant.Utilities.LibraryUtilities.ReplaceExistingLibraryAsset(group, sbDoc);
		/// <summary>
		/// The status enum is nested in Extensions.IDExtensionsForSBAssets, so callers name it
		/// through that class.
		/// </summary>
		public static void SetTfAssetsInNoteFrameThreadingStatus(this IDTextFrame tf, Extensions.IDExtensionsForSBAssets.InNoteFrameThreadingStatusType status, SBPage parentSBPage) => PublishingAssistant.Utilities.LibraryUtilities.SetTfAssetsInNoteFrameThreadingStatus(tf, status, parentSBPage);
		// MathUtilities
		public static bool DoubleEquals(this double a, double b, double variance) => PublishingAssistant.Utilities.MathUtilities.DoubleEquals(a, b, variance);
		/// <summary>
		/// PrettyDarnClose comes in three receiver types, double, Point and Bounds, each with and
		/// without a tolerance. The forms without one pass none, so their tolerance is set in
		/// MathUtilities. DoubleEquals above always takes its variance from the caller.
		/// </summary>
		public static bool PrettyDarnClose(this double a, double b) => PublishingAssistant.Utilities.MathUtilities.PrettyDarnClose(a, b);
		public static bool PrettyDarnClose(this double a, double b, double tolerance) => PublishingAssistant.Utilities.MathUtilities.PrettyDarnClose(a, b, tolerance);
		public static bool PrettyDarnClose(this Point a, Point b) => PublishingAssistant.Utilities.MathUtilities.PrettyDarnClose(a, b);
		public static bool PrettyDarnClose(this Point a, Point b, double tolerance) => PublishingAssistant.Utilities.MathUtilities.PrettyDarnClose(a, b, tolerance);
		public static bool PrettyDarnClose(this Bounds a, Bounds b) => PublishingAssistant.Utilities.MathUtilities.PrettyDarnClose(a, b);
		public static bool PrettyDarnClose(this Bounds a, Bounds b, double tolerance) => PublishingAssistant.Utilities.MathUtilities.PrettyDarnClose(a, b, tolerance);
		public static double PrettyDarnCloseFloor(this double a) => PublishingAssistant.Utilities.MathUtilities.PrettyDarnCloseFloor(a);
		/// <summary>
		/// tolerance defaults to 0.0000000001 here, that is 1e-10. All four values pass through in
		/// order.
		/// </summary>
		public static double ModulusFit(this double start, double max, double step, double tolerance = 0.0000000001) => PublishingAssistant.Utilities.MathUtilities.ModulusFit(start, max, step, tolerance);
		// PAUtilities
		public static bool ObjectDisconnectedOrNoRPCServer(this COMException e) => PublishingAssistant.Utilities.PAUtilities.ObjectDisconnectedOrNoRPCServer(e);
		public static void UseVariable(this object o) => PublishingAssistant.Utilities.PAUtilities.UseVariable(o);
		// ParseUtilities
		public static double ParseDoublePercent(this string s) => PublishingAssistant.Utilities.ParseUtilities.ParseDoublePercent(s);
		/// <summary>
		/// SafeParseDouble and ParseDoublePercent each take the string alone; any handling of text
		/// that does not parse happens in ParseUtilities.
		/// </summary>
		public static double SafeParseDouble(this string s) => PublishingAssistant.Utilities.ParseUtilities.SafeParseDouble(s);
		/// <summary>
		/// ParseFirstVerse and ParseLastVerse read the same kind of verse string, so one string can
		/// be passed to both for a range's ends.
		/// </summary>
		public static int ParseFirstVerse(this string verseString) => PublishingAssistant.Utilities.ParseUtilities.ParseFirstVerse(verseString);
		public static int ParseLastVerse(this string verseString) => PublishingAssistant.Utilities.ParseUtilities.ParseLastVerse(verseString);
		public static int ParseInteger(this string value) => PublishingAssistant.Utilities.ParseUtilities.ParseInteger(value);
		public static string AddDefaultUnitIfNecessary(this string value, MeasuringUnits defaultUnit) => PublishingAssistant.Utilities.ParseUtilities.AddDefaultUnitIfNecessary(value, defaultUnit);
		/// <summary>
		/// Lives in ParseUtilities, although its receiver is a Page.
		/// </summary>
		public static int PageValue(this InDesign.Page page) => PublishingAssistant.Utilities.ParseUtilities.PageValue(page);
		// ReferenceUtilities
		public static VerseRef HiddenChapterToVerseRef(this string hiddenChapter, ScrVers versification) => PublishingAssistant.Utilities.ReferenceUtilities.HiddenChapterToVerseRef(hiddenChapter, versification);
		// StringUtilities
		public static string EnsureNotStartsWith(this string baseString, string prefix, StringComparison stringComparison = StringComparison.Ordinal) => PublishingAssistant.Utilities.StringUtilities.EnsureNotStartsWith(baseString, prefix, stringComparison);
		/// <summary>
		/// stringComparison defaults to Ordinal here and in EnsureNotStartsWith. EnsureEndsWith
		/// below declares no default, so every call to it must name a StringComparison.
		/// </summary>
		public static string EnsureNotEndsWith(this string baseString, string suffix, StringComparison stringComparison = StringComparison.Ordinal) => PublishingAssistant.Utilities.StringUtilities.EnsureNotEndsWith(baseString, suffix, stringComparison);
		public static string EnsureEndsWith(this string baseString, string suffix, StringComparison stringComparison) => PublishingAssistant.Utilities.StringUtilities.EnsureEndsWith(baseString, suffix, stringComparison);
		// TaggedTextUtilities
		public static string UnescapeIdStrings(this string text) => PublishingAssistant.Utilities.TaggedTextUtilities.UnescapeIdStrings(text);
		/// <summary>
		/// Left through MakeNameBITSSafe forward to StringUtilities.
		/// </summary>
		public static string Left(this string s, int length) => PublishingAssistant.Utilities.StringUtilities.Left(s, length);
		public static string TruncateString(this string s, int maxLength) => PublishingAssistant.Utilities.StringUtilities.TruncateString(s, maxLength);
		/// <summary>
		/// ToHexString, IsHexString and FromHexString each pass the string alone.
		/// </summary>
		public static string ToHexString(this string s) => PublishingAssistant.Utilities.StringUtilities.ToHexString(s);
		public static bool IsHexString(this string s) => PublishingAssistant.Utilities.StringUtilities.IsHexString(s);
		public static string FromHexString(this string s) => PublishingAssistant.Utilities.StringUtilities.FromHexString(s);
		/// <summary>
		/// maxLength defaults to 60 and is passed on explicitly.
		/// </summary>
		public static string SplitStringIntoMultipleLines(this string value, int maxLength = 60) => PublishingAssistant.Utilities.StringUtilities.SplitStringIntoMultipleLines(value, maxLength);
		public static string MakeNameBITSSafe(this string value) => PublishingAssistant.Utilities.StringUtilities.MakeNameBITSSafe(value);
		// TaggedTextUtilities
		public static string GetNoteType(this string noteText) => PublishingAssistant.Utilities.TaggedTextUtilities.GetNoteType(noteText);
		/// <summary>
		/// ignoreDoubleQuotes defaults to true here.
		/// </summary>
		public static string RemoveEscapeChars(this string s, bool ignoreDoubleQuotes = true) => PublishingAssistant.Utilities.TaggedTextUtilities.RemoveEscapeChars(s, ignoreDoubleQuotes);
		// UnitUtilities
		public static double ConvertStringValueToUnits(this string input, MeasuringUnits defaultUnits, MeasuringUnits targetUnits, int rulerOrientation, InDesign.Document idDoc) => PublishingAssistant.Utilities.UnitUtilities.ConvertStringValueToUnits(input, defaultUnits, targetUnits, rulerOrientation, idDoc);
		/// <summary>
		/// Overloads are chosen by argument types. (mu, mu) goes to the three-argument form, and
		/// (mu, mu, 5.0) goes here with 5.0 as defaultValue. (mu, 5.0) reaches only the last form,
		/// with targetUnits then maxRulerUnitsValue and the millimeter default unit, because an
		/// enum does not convert to double.
		/// </summary>
		public static double ConvertStringValueToUnits(this string input, MeasuringUnits defaultUnits, MeasuringUnits targetUnits, double defaultValue) => PublishingAssistant.Utilities.UnitUtilities.ConvertStringValueToUnits(input, defaultUnits, targetUnits, defaultValue);
		public static double ConvertStringValueToUnits(this string input, MeasuringUnits defaultUnits, MeasuringUnits targetUnits) => PublishingAssistant.Utilities.UnitUtilities.ConvertStringValueToUnits(input, defaultUnits, targetUnits);
		public static string EnsureMuSuffix(this string input, MeasuringUnits units) => PublishingAssistant.Utilities.UnitUtilities.EnsureMuSuffix(input, units);
		public static double ConvertStringValueToUnits(this string value, MeasuringUnits targetUnits, double maxRulerUnitsValue, MeasuringUnits defaultUnit = MeasuringUnits.MuMillimeters) => PublishingAssistant.Utilities.UnitUtilities.ConvertStringValueToUnits(value, targetUnits, maxRulerUnitsValue, defaultUnit);
		public static double PercentToEm(this double percent) => PublishingAssistant.Utilities.UnitUtilities.PercentToEm(percent);
		/// <summary>
		/// ConvertUnits has three forms: with an orientation and document, with the unit pair only,
		/// or with a baseline value and unit for each side.
		/// </summary>
		public static double ConvertUnits(this double value, MeasuringUnits from, MeasuringUnits to, int rulerOrientation, InDesign.Document idDoc) => PublishingAssistant.Utilities.UnitUtilities.ConvertUnits(value, from, to, rulerOrientation, idDoc);
		public static double ConvertUnits(this double value, MeasuringUnits from, MeasuringUnits to) => PublishingAssistant.Utilities.UnitUtilities.ConvertUnits(value, from, to);
		public static double ConvertUnits(this double value, MeasuringUnits from, MeasuringUnits to, double fromBaseline, MeasuringUnits fromBaselineUnits, double toBaseline, MeasuringUnits toBaselineUnits) => PublishingAssistant.Utilities.UnitUtilities.ConvertUnits(value, from, to, fromBaseline, fromBaselineUnits, toBaseline, toBaselineUnits);
		/// <summary>
		/// Needs the document to produce a MeasuringUnits value from the Dimension.
		/// </summary>
		public static MeasuringUnits DimensionToDocumentUnits(this Dimension dimension, InDesign.Document document) => PublishingAssistant.Utilities.UnitUtilities.DimensionToDocumentUnits(dimension, document);
		// UsageUtilities
		public static void TrackProjectUsage(this string jobType, ScrText project1, ScrText project2, string action, string bookID) => PublishingAssistant.Utilities.UsageUtilities.TrackProjectUsage(jobType, project1, project2, action, bookID);
		/// <summary>
		/// Either a job-type string receiver with two projects, an action and a book id, or the
		/// preferences with just the action.
		/// </summary>
		public static void TrackProjectUsage(this PADocPreferences preferences, string action) => PublishingAssistant.Utilities.UsageUtilities.TrackProjectUsage(preferences, action);
		// WindowUtilities
		public static void SetControlsToRTL(this Control parentCtl) => PublishingAssistant.Utilities.WindowUtilities.SetControlsToRTL(parentCtl);
	}
}
