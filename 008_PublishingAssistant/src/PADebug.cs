/*
 * Turns arbitrary values, above all InDesign scripting objects, into lists of readable text lines
 * for debugging, and reports where two strings first differ. Print(object, int) is the entry
 * point. It reads a type-name string for the object and routes it to a typed overload or to
 * PrintCollection, then trims every resulting line. Typed overloads emit a header line for the
 * object, followed by one indented "Name== value" line per property; each value is formatted by
 * PrintLine and passed through ErrorTrapper. LogObject and PrintSlice build on Print: the first
 * writes the lines to the trace log, the second returns a sub-range of them.
 */
using Microsoft.VisualBasic;
using Paratext.Data;
using PtxUtils;
using PublishingAssistant.Utilities;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;
using InDesign;

namespace PublishingAssistant
{
	/// <summary>
	/// Controls debug and logging behavior of Publishing Assistant.
	/// </summary>
	public static partial class PADebug
	{
		#region Comparing strings
		/// <summary>
		/// Returns the list of lines comparing 2 strings
		/// </summary>
		public static List<string> Compare(string s1, string s2)
		{
			// String equality compares content and treats two nulls as equal, so two nulls also
			// return "Identical" before the null check below runs.
			if (s1 == s2)
				return new List<string> { "Identical" };
			// At most one string can be null here, because two nulls were already caught by the
			// equality test above.
			if (s1 == null || s2 == null)
				return new List<string> { "One of these strings is null." };
			// Output lines are collected in one string, separated by '\0', and split apart at the
			// end; the first line reports both lengths.
			string res = $"Lengths: {s1.Length} and {s2.Length}" + '\0';
			// Find the first position where they are different
			int dif = -1;
			// Only the shared prefix length is scanned. If no mismatch is found there, the strings
			// differ only in length, and dif falls back to that shorter length.
			int n = Math.Min(s1.Length, s2.Length);
			for (int i = 0; i < n; i++)
			{
				if (s1[i] != s2[i])
				{
					dif = i;
					break;
				}
			}
			// Example: "abc" against "abcde" scans 3 characters with no mismatch, so dif becomes
			// 3, the first index past the end of the shorter string.
			if (dif == -1)
				dif = n;
			res += "First difference: " + dif + '\0';
			// Display the common part that precedes the difference
			int ndisp = Math.Max(0, dif - 10);
			// The short context window runs from ten characters before dif to ten after, clipped
			// to each string, and "..." marks text cut at the front or back. Example: two
			// 26-letter strings differing at index 15 give ndisp 5, so characters 5..24 of each
			// are shown, with "..." on both sides because 25 is less than 26.
			res += (ndisp > 0 ? "..." : "");
			res += s1.Substring(ndisp, Math.Min(dif + 10, s1.Length) - ndisp) + (dif + 10 < s1.Length ? "..." : "") + '\0';
			res += (ndisp > 0 ? "..." : "");
			res += s2.Substring(ndisp, Math.Min(dif + 10, s2.Length) - ndisp) + (dif + 10 < s2.Length ? "..." : "") + '\0';
			// A wider fifty-character window is added only when the ten-character window was
			// clipped on some side, so short strings are shown only once.
			if (ndisp > 0 || dif + 10 < s1.Length || dif + 10 < s2.Length)
			{
				// ndisp is reused as the start of the wider window; the Substring length
				// min(dif+50, length)-ndisp keeps the slice inside each string.
				ndisp = Math.Max(0, dif - 50);
				res += (ndisp > 0 ? "..." : "");
				res += s1.Substring(ndisp, Math.Min(dif + 50, s1.Length) - ndisp) + (dif + 50 < s1.Length ? "..." : "") + '\0';
				res += (ndisp > 0 ? "..." : "");
				res += s2.Substring(ndisp, Math.Min(dif + 50, s2.Length) - ndisp) + (dif + 50 < s2.Length ? "..." : "") + '\0';
			}
			// Each string's code unit at dif is reported as four hex digits. "After end" is
			// reported instead when dif equals that string's length, which happens for the shorter
			// string when one string is a prefix of the other.
			if (dif < s1.Length)
				res += "Character:  x" + ((int)s1[dif]).ToString("X4") + '\0';
			else
				res += "After end" + '\0';
			// This last entry has no trailing '\0', so the Split below produces no empty final
			// line.
			if (dif < s2.Length)
				res += "Character:  x" + ((int)s2[dif]).ToString("X4");
			else
				res += "After end";
			// The result is the lengths line, the first-difference line, two or four context
			// lines, and the two character lines.
			return res.Split('\0').ToList();
		}
		#endregion

		#region Printing objects and their properties

		// Prints such a number of items from a list of strings
		public static List<string> PrintSlice(object o, int start, int stop)
		{
			// Lines are trimmed to 100 characters before slicing.
			var lines = Print(o, 100);
			// Both bounds are inclusive indexes into the printed lines; a negative start becomes
			// 0.
			if (start < 0)
				start = 0;
			// When stop is below start, start is moved down to stop, so only the single line at
			// stop is requested.
			if (stop < start)
				start = stop;
			if (stop > lines.Count)
				stop = lines.Count - 1;
			// Take(stop - start + 1) counts the inclusive range: start 2 and stop 4 yield three
			// lines.
			return lines.Skip(start).Take(stop - start + 1).ToList();
		}

		// Prints out the object and its properties in the log.
		public static void LogObject(object o)
		{
			try
			{
				// StackTrace(1, true) skips LogObject's own frame, so frame 0 describes the
				// caller; true requests file and line details where they are available.
				Trace.TraceInformation("Log Object from line {0}:", new StackTrace(1, true).GetFrame(0).ToString().Trim());
				// Passing -1 turns trimming off, so the log receives full-length lines, each
				// prefixed with "--- " under the header.
				foreach (var line in Print(o, -1))
					Trace.WriteLine("--- " + line);
			}
			catch (Exception ex)
			{
				// Any exception from tracing or printing goes to ErrorUtils.LogException and is
				// not rethrown to the caller.
				ErrorUtils.LogException(ex);
			}
		}

		/// <summary>
		/// Prints out the object and its properties. Trims all lines to
		/// stringLength characters, unless stringLength is 0 or less.
		/// </summary>
		public static List<string> Print(object o, int stringLength = 100)
		{
			// Preserve this if statement as the first allocation in order to break on null.
			if (o == null)
				return new List<string>() { "(null)" };

			// res is assigned in every switch branch, default included, so it is definitely
			// assigned by the trim step.
			List<string> res;

			// Dispatch is by the string DebugUtilities.GetTypeName returns, so each case label
			// must match that string exactly, including arity suffixes such as "List`1". A name
			// that matches no label falls to default.
			switch (DebugUtilities.GetTypeName(o))
			{
				case "Application":
					// Each cast picks the typed Print overload at compile time; without the cast
					// the call would bind back to this object-taking method and recurse.
					res = Print((InDesign.Application)o);
					break;
				case "Asset":
					res = Print((InDesign.Asset)o);
					break;
				// All these collection type names share PrintCollection, which lists the
				// collection's items by position instead of reading named properties.
				case "Assets":
				case "Books":
				case "BookContents":
				case "Cells":
				case "Changes":
				case "Characters":
				case "CharacterStyles":
				case "Colors":
				case "Columns":
				case "Conditions":
				case "Documents":
				case "DocumentPresets":
				case "Events":
				case "EventListeners":
				case "Fonts":
				case "Graphics":
				case "Groups":
				case "HiddenTexts":
				case "Images":
				case "InsertionPoints":
				case "KinsokuTables":
				case "Layers":
				case "Libraries":
				case "Lines":
				case "Links":
				case "MasterSpreads":
				case "MatchParagraphStylePreferences":
				case "NestedGrepStyles":
				case "Objects":
				case "ObjectStyles":
				case "Pages":
				case "PageItems":
				case "Panels":
				case "Paragraphs":
				case "ParagraphStyles":
				case "Polygons":
				case "Preferences":
				case "Rectangles":
				case "Rows":
				case "Stories":
				case "StrokeStyles":
				case "Swatches":
				case "Tables":
				case "TabStops":
				case "Texts":
				case "TextColumns":
				case "TextFrames":
				case "TextPaths":
				case "TextStyleRanges":
				case "TextVariables":
				case "Windows":
				case "Words":
					res = PrintCollection(o);
					break;
				case "BaselineFrameGridOption":
					res = Print((InDesign.BaselineFrameGridOption)o);
					break;
				case "Book":
					res = Print((InDesign.Book)o);
					break;
				case "BookContent":
					res = Print((InDesign.BookContent)o);
					break;
				case "Bullet":
					res = Print((InDesign.Bullet)o);
					break;
				case "Cell":
					res = Print((InDesign.Cell)o);
					break;
				case "CellStyle":
					res = Print((InDesign.CellStyle)o);
					break;
				case "Change":
					res = Print((InDesign.Change)o);
					break;
				case "Character":
					res = Print((InDesign.Character)o);
					break;
				case "CharacterStyle":
					res = Print((InDesign.CharacterStyle)o);
					break;
				case "Color":
					res = Print((InDesign.Color)o);
					break;
				case "Column":
					res = Print((InDesign.Column)o);
					break;
				case "Condition":
					res = Print((InDesign.Condition)o);
					break;
				case "Document":
					res = Print((InDesign.Document)o);
					break;
				case "DocumentPreference":
					res = Print((InDesign.DocumentPreference)o);
					break;
				case "DocumentPreset":
					res = Print((InDesign.DocumentPreset)o);
					break;
				case "EndnoteTextFrame":
					res = Print((InDesign.EndnoteTextFrame)o);
					break;
				case "EPS":
					res = Print((InDesign.EPS)o);
					break;
				case "Event":
					res = Print((InDesign.Event)o);
					break;
				case "EventListener":
					res = Print((InDesign.EventListener)o);
					break;
				case "FindChangeTextOption":
					res = Print((InDesign.FindChangeTextOption)o);
					break;
				case "Font":
					res = Print((InDesign.Font)o);
					break;
				case "Graphic":
					res = Print((InDesign.Graphic)o);
					break;
				case "GraphicLine":
					res = Print((InDesign.GraphicLine)o);
					break;
				case "GridDataInformation":
					res = Print((InDesign.GridDataInformation)o);
					break;
				case "GridPreference":
					res = Print((InDesign.GridPreference)o);
					break;
				case "Group":
					res = Print((InDesign.Group)o);
					break;
				case "HiddenText":
					res = Print((InDesign.HiddenText)o);
					break;
				case "IDSwatch":
					res = Print((IDSwatch)o);
					break;
				case "IDTextFrame":
					res = Print((IDTextFrame)o);
					break;
				case "Image":
					res = Print((InDesign.Image)o);
					break;
				case "ImportedPage":
					res = Print((InDesign.ImportedPage)o);
					break;
				case "InsertionPoint":
					res = Print((InDesign.InsertionPoint)o);
					break;
				case "KinsokuTable":
					res = Print((InDesign.KinsokuTable)o);
					break;
				case "JPEGExportPreference":
					res = Print((InDesign.JPEGExportPreference)o);
					break;
				case "LanguageWithVendors":
					res = Print((InDesign.LanguageWithVendors)o);
					break;
				case "Layer":
					res = Print((InDesign.Layer)o);
					break;
				case "LayoutGridDataInformation":
					res = Print((InDesign.LayoutGridDataInformation)o);
					break;
				case "LayoutWindow":
					res = Print((InDesign.LayoutWindow)o);
					break;
				case "Library":
					res = Print((InDesign.Library)o);
					break;
				case "LibraryPanel":
					res = Print((InDesign.LibraryPanel)o);
					break;
				case "Line":
					res = Print((InDesign.Line)o);
					break;
				case "Link":
					res = Print((InDesign.Link)o);
					break;
				case "MarginPreference":
					res = Print((InDesign.MarginPreference)o);
					break;
				case "MasterSpread":
					res = Print((InDesign.MasterSpread)o);
					break;
				case "MatchCharacterStylePreference":
					res = Print((InDesign.MatchCharacterStylePreference)o);
					break;
				case "MojikumiTable":
					res = Print((InDesign.MojikumiTable)o);
					break;
				case "MojikumiUiPreference":
					res = Print((InDesign.MojikumiUiPreference)o);
					break;
				case "NamedGrid":
					res = Print((InDesign.NamedGrid)o);
					break;
				case "NestedGrepStyle":
					res = Print((InDesign.NestedGrepStyle)o);
					break;
				case "Note":
					res = Print((InDesign.Note)o);
					break;
				case "ObjectStyle":
					res = Print((InDesign.ObjectStyle)o);
					break;
				case "Page":
					res = Print((InDesign.Page)o);
					break;
				case "Panel":
					res = Print((InDesign.Panel)o);
					break;
				case "Paragraph":
					res = Print((InDesign.Paragraph)o);
					break;
				case "ParagraphStyle":
					res = Print((InDesign.ParagraphStyle)o);
					break;
				case "PDF":
					res = Print((InDesign.PDF)o);
					break;
				case "PDFPlacePreference":
					res = Print((InDesign.PDFPlacePreference)o);
					break;
				case "PDFExportPreference":
					res = Print((InDesign.PDFExportPreference)o);
					break;
				case "Polygon":
					res = Print((InDesign.Polygon)o);
					break;
				case "Rectangle":
					res = Print((InDesign.Rectangle)o);
					break;
				case "Row":
					res = Print((InDesign.Row)o);
					break;
				case "Spread":
					res = Print((InDesign.Spread)o);
					break;
				case "Story":
					res = Print((InDesign.Story)o);
					break;
				case "StrokeStyle":
					res = Print((InDesign.StrokeStyle)o);
					break;
				case "Swatch":
					res = Print((InDesign.Swatch)o);
					break;
				case "Table":
					res = Print((InDesign.Table)o);
					break;
				case "TabStop":
					res = Print((InDesign.TabStop)o);
					break;
				case "TableStyle":
					res = Print((InDesign.TableStyle)o);
					break;
				case "TaggedTextImportPreference":
					res = Print((InDesign.TaggedTextImportPreference)o);
					break;
				case "Text":
					res = Print((InDesign.Text)o);
					break;
				case "TextColumn":
					res = Print((InDesign.TextColumn)o);
					break;
				case "TextDefault":
					res = Print((InDesign.TextDefault)o);
					break;
				case "TextFrame":
					res = Print((InDesign.TextFrame)o);
					break;
				case "TextFramePreference":
					res = Print((InDesign.TextFramePreference)o);
					break;
				case "TextPath":
					res = Print((InDesign.TextPath)o);
					break;
				case "TextStyleRange":
					res = Print((InDesign.TextStyleRange)o);
					break;
				case "TextVariable":
					res = Print((InDesign.TextVariable)o);
					break;
				case "TextWrapPreference":
					res = Print((InDesign.TextWrapPreference)o);
					break;
				case "ViewPreference":
					res = Print((InDesign.ViewPreference)o);
					break;
				case "Word":
					res = Print((InDesign.Word)o);
					break;
				case "Char":
					// These casts unbox value types, so the label must match the boxed value's
					// actual type, or the cast throws InvalidCastException.
					res = Print((char)o);
					break;
				case "Collection":
					res = Print((Collection)o);
					break;
				// Any closed Dictionary<,> reaches the non-generic IDictionary overload and any
				// List<T> reaches the IList one, since both generic types implement those
				// interfaces.
				case "Dictionary`2":
					res = Print((IDictionary)o);
					break;
				case "Double":
					res = Print((double)o);
					break;
				case "Double[]":
					res = Print((double[])o);
					break;
				case "Integer":
					res = Print((int)o);
					break;
				case "List`1":
					res = Print((IList)o);
					break;
				case "NameValueCollection":
					res = Print((NameValueCollection)o);
					break;
				case "Object[]":
					res = Print((object[])o);
					break;
				case "ScrText":
					res = Print((ScrText)o);
					break;
				case "String":
					res = Print((string)o);
					break;
				case "String[]":
					res = Print((string[])o);
					break;
				// Two-item tuples go to PrintTuple still typed as object.
				case "Tuple`2":
					res = PrintTuple(o);
					break;
				default:
					// Arrays without their own label go to the Array overload; anything else
					// becomes one line holding its type name and its ToString() text.
					if (o.GetType().IsArray)
						res = Print((Array)o);
					else
						res = new List<string>() { $"{DebugUtilities.GetTypeName(o)}== {o}" };
					break;
			}

			// Omit long lines
			if (stringLength > 0)
			{
				// Trimming covers every line of the result, header and property lines alike, and
				// happens only when stringLength is positive.
				for (int i = 0; i < res.Count; i++)
				{
					// A long line is cut to stringLength - 4 characters plus " ...", so it ends
					// exactly stringLength long; with 100, 96 characters are kept.
					if (res[i].Length > stringLength)
						res[i] = res[i].Substring(0, stringLength - 4) + " ...";
				}
			}
			return res;
		}

		/// <summary>
		/// Lists an Application as a PrintLine header followed by one two-space-indented line per
		/// property, in the fixed order below.
		/// </summary>
		static List<string> Print(InDesign.Application o)
		{
			// Print(object) already returns early for null, so this guard matters only when the
			// overload is called directly.
			if (o == null)
				return new List<string>() { "(null)" };
			// Each property is read inside a lambda, so the read happens during ErrorTrapper's
			// call rather than while the list initializer runs. The (object) casts bind those
			// calls to the object-typed PrintLine.
			return new List<string> {
				PrintLine(o),
				"  ActiveBook== " + ErrorTrapper(() => PrintLine(o.ActiveBook)),
				"  ActiveDocument== " + ErrorTrapper(() => PrintLine(o.ActiveDocument)),
				"  ActiveWindow== " + ErrorTrapper(() => PrintLine((object)o.ActiveWindow)),
				"  AllCharacterStyles== " + ErrorTrapper(() => PrintLine(o.AllCharacterStyles)),
				"  AllObjectStyles== " + ErrorTrapper(() => PrintLine(o.AllObjectStyles)),
				"  AllParagraphStyles== " + ErrorTrapper(() => PrintLine(o.AllParagraphStyles)),
				"  Books== " + ErrorTrapper(() => PrintLine(o.Books)),
				"  CharacterStyles== " + ErrorTrapper(() => PrintLine(o.CharacterStyles)),
				"  Colors== " + ErrorTrapper(() => PrintLine(o.Colors)),
				"  Documents== " + ErrorTrapper(() => PrintLine(o.Documents)),
				"  FeatureSet== " + ErrorTrapper(() => PrintLine((object)o.FeatureSet)),
				"  FilePath== " + ErrorTrapper(() => PrintLine(o.FilePath)),
				"  Fonts== " + ErrorTrapper(() => PrintLine(o.Fonts)),
				"  FullName== " + ErrorTrapper(() => PrintLine(o.FullName)),
				"  JPEGExportPreferences== " + ErrorTrapper(() => PrintLine(o.JPEGExportPreferences)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Libraries== " + ErrorTrapper(() => PrintLine(o.Libraries)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  ObjectStyles== " + ErrorTrapper(() => PrintLine(o.ObjectStyles)),
				"  Panels== " + ErrorTrapper(() => PrintLine(o.Panels)),
				"  ParagraphStyles== " + ErrorTrapper(() => PrintLine(o.ParagraphStyles)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  PDFExportPreferences== " + ErrorTrapper(() => PrintLine(o.PDFExportPreferences)),
				"  PDFPlacePreferences== " + ErrorTrapper(() => PrintLine(o.PDFPlacePreferences)),
				"  Selection== " + ErrorTrapper(() => PrintLine((object)o.Selection)),
				"  Swatches== " + ErrorTrapper(() => PrintLine(o.Swatches)),
				"  TextDefaults== " + ErrorTrapper(() => PrintLine(o.TextDefaults)),
				"  TextVariables== " + ErrorTrapper(() => PrintLine(o.TextVariables)),
				"  Tints== " + ErrorTrapper(() => PrintLine(o.Tints)),
				"  UserName== " + ErrorTrapper(() => PrintLine(o.UserName)),
				"  Version== " + ErrorTrapper(() => PrintLine(o.Version)),
			};
		}

		/// <summary>
		/// Uses the same layout for an Asset: a header, then a label plus ErrorTrapper's result for
		/// each property.
		/// </summary>
		static List<string> Print(InDesign.Asset o)
		{
			if (o == null)
				return new List<string>() { "(null)" };
			return new List<string> {
				PrintLine(o),
				"  AssetType== " + ErrorTrapper(() => PrintLine((object)o.AssetType)),
				"  Date== " + ErrorTrapper(() => PrintLine((object)o.Date)),
				"  Description== " + ErrorTrapper(() => PrintLine(o.Description)),
				"  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				"  Events== " + ErrorTrapper(() => PrintLine(o.Events)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
			};
		}

		/// <summary>
		/// Emits one header line for the collection, then one PrintLine line per item; items are
		/// not expanded into their properties.
		/// </summary>
		static List<string> PrintCollection(object o)
		{
			if (o == null)
				return new List<string>() { "(null)" };
			List<string> res = new List<string>();
			res.Add(PrintLine(o));
			// Positions run from 1 through IDO.Count(o) inclusive, matching the one-based index
			// given to IDO.ItemFromCollection; the count is read again on each loop test. Example:
			// a count of 3 prints items 1, 2 and 3.
			for (int i = 1; i <= IDO.Count(o); i++)
				res.Add(PrintLine(IDO.ItemFromCollection(o, i)));
			return res;
		}

		/// <summary>
		/// For a BaselineFrameGridOption, every property, Parent included, is cast to object, so
		/// each value goes through the same object-typed PrintLine.
		/// </summary>
		static List<string> Print(InDesign.BaselineFrameGridOption o)
		{
			if (o == null)
				return new List<string>() { "(null)" };
			return new List<string> {
				PrintLine(o),
				"  BaselineFrameGridColor== " + ErrorTrapper(() => PrintLine((object)o.BaselineFrameGridColor)),
				"  BaselineFrameGridIncrement== " + ErrorTrapper(() => PrintLine((object)o.BaselineFrameGridIncrement)),
				"  BaselineFrameGridRelativeOption== " + ErrorTrapper(() => PrintLine((object)o.BaselineFrameGridRelativeOption)),
				"  Parent== " + ErrorTrapper(() => PrintLine((object)o.Parent)),
				"  StartingOffsetForBaselineFrameGrid== " + ErrorTrapper(() => PrintLine((object)o.StartingOffsetForBaselineFrameGrid)),
				"  UseCustomBaselineFrameGrid== " + ErrorTrapper(() => PrintLine((object)o.UseCustomBaselineFrameGrid)),
			};
		}

		/// <summary>
		/// Book properties mix typed calls, such as BookContents, with object casts for Modified,
		/// Saved and StyleSourceDocument.
		/// </summary>
		static List<string> Print(InDesign.Book o)
		{
			if (o == null)
				return new List<string>() { "(null)" };
			return new List<string> {
				PrintLine(o),
				"  AutomaticPagination== " + ErrorTrapper(() => PrintLine((object)o.AutomaticPagination)),
				"  BookContents== " + ErrorTrapper(() => PrintLine(o.BookContents)),
				"  FilePath== " + ErrorTrapper(() => PrintLine(o.FilePath)),
				"  FullName== " + ErrorTrapper(() => PrintLine(o.FullName)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Modified== " + ErrorTrapper(() => PrintLine((object)o.Modified)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  Saved== " + ErrorTrapper(() => PrintLine((object)o.Saved)),
				"  StyleSourceDocument== " + ErrorTrapper(() => PrintLine((object)o.StyleSourceDocument)),
			};
		}

		/// <summary>
		/// BookContent keeps the same header-then-properties layout; Date is cast to object, while
		/// names, paths, Id, Index and Size pass their declared types.
		/// </summary>
		static List<string> Print(InDesign.BookContent o)
		{
			if (o == null)
				return new List<string>() { "(null)" };
			return new List<string> {
				PrintLine(o),
				"  Date== " + ErrorTrapper(() => PrintLine((object)o.Date)),
				"  DocumentPageRange== " + ErrorTrapper(() => PrintLine(o.DocumentPageRange)),
				"  FullName== " + ErrorTrapper(() => PrintLine(o.FullName)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Parent== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  Size== " + ErrorTrapper(() => PrintLine(o.Size)),
			};
		}

		/// <summary>
		/// CharacterValue is passed uncast, so its PrintLine overload follows its declared type,
		/// while the other Bullet properties bind to the object-typed one.
		/// </summary>
		static List<string> Print(InDesign.Bullet o)
		{
			if (o == null)
				return new List<string>() { "(null)" };
			return new List<string> {
				PrintLine(o),
				"  BulletsFont== " + ErrorTrapper(() => PrintLine((object)o.BulletsFont)),
				"  BulletsFontStyle== " + ErrorTrapper(() => PrintLine((object)o.BulletsFontStyle)),
				"  CharacterType== " + ErrorTrapper(() => PrintLine((object)o.CharacterType)),
				"  CharacterValue== " + ErrorTrapper(() => PrintLine(o.CharacterValue)),
				"  Parent== " + ErrorTrapper(() => PrintLine((object)o.Parent)),
			};
		}

		/// <summary>
		/// Each nested collection on a Cell, such as Characters or Rows, appears as the single line
		/// PrintLine makes for it and is not expanded item by item.
		/// </summary>
		static List<string> Print(InDesign.Cell o)
		{
			if (o == null)
				return new List<string>() { "(null)" };
			return new List<string> {
				PrintLine(o),
				"  AllGraphics== " + ErrorTrapper(() => PrintLine(o.AllGraphics)),
				"  AllPageItems== " + ErrorTrapper(() => PrintLine(o.AllPageItems)),
				"  AppliedCellStyle== " + ErrorTrapper(() => PrintLine((object)o.AppliedCellStyle)),
				"  AutoGrow== " + ErrorTrapper(() => PrintLine((object)o.AutoGrow)),
				"  Changes== " + ErrorTrapper(() => PrintLine(o.Changes)),
				"  Characters== " + ErrorTrapper(() => PrintLine(o.Characters)),
				"  Cells== " + ErrorTrapper(() => PrintLine(o.Cells)),
				"  ColumnSpan== " + ErrorTrapper(() => PrintLine(o.ColumnSpan)),
				"  Columns== " + ErrorTrapper(() => PrintLine(o.Columns)),
				"  Contents== " + ErrorTrapper(() => PrintLine((object)o.Contents)),
				"  EventListeners== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				"  Events== " + ErrorTrapper(() => PrintLine(o.Events)),
				"  FillColor== " + ErrorTrapper(() => PrintLine((object)o.FillColor)),
				"  FirstBaselineOffset== " + ErrorTrapper(() => PrintLine((object)o.FirstBaselineOffset)),
				"  Groups== " + ErrorTrapper(() => PrintLine(o.Groups)),
				"  Height== " + ErrorTrapper(() => PrintLine((object)o.Height)),
				"  HiddenTexts== " + ErrorTrapper(() => PrintLine(o.HiddenTexts)),
				"  Id== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Index== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  InsertionPoints== " + ErrorTrapper(() => PrintLine(o.InsertionPoints)),
				"  Label== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Lines== " + ErrorTrapper(() => PrintLine(o.Lines)),
				"  KeepWithNextRow== " + ErrorTrapper(() => PrintLine((object)o.KeepWithNextRow)),
				"  MaximumHeight== " + ErrorTrapper(() => PrintLine((object)o.MaximumHeight)),
				"  MinimumFirstBaselineOffset== " + ErrorTrapper(() => PrintLine((object)o.MinimumFirstBaselineOffset)),
				"  MinimumHeight== " + ErrorTrapper(() => PrintLine((object)o.MinimumHeight)),
				"  Name== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Overflows== " + ErrorTrapper(() => PrintLine((object)o.Overflows)),
				"  PageItems== " + ErrorTrapper(() => PrintLine(o.PageItems)),
				"  Paragraphs== " + ErrorTrapper(() => PrintLine(o.Paragraphs)),
				"  ParagraphSpacingLimit== " + ErrorTrapper(() => PrintLine((object)o.ParagraphSpacingLimit)),
				"  Parent== " + ErrorTrapper(() => PrintLine((object)o.Parent)),
				"  ParentColumn== " + ErrorTrapper(() => PrintLine(o.ParentColumn)),
				"  ParentRow== " + ErrorTrapper(() => PrintLine(o.ParentRow)),
				"  RowSpan== " + ErrorTrapper(() => PrintLine(o.RowSpan)),
				"  Rows== " + ErrorTrapper(() => PrintLine(o.Rows)),
				"  StartRow== " + ErrorTrapper(() => PrintLine((object)o.StartRow)),
				"  Tables== " + ErrorTrapper(() => PrintLine(o.Tables)),
				"  TextColumns== " + ErrorTrapper(() => PrintLine(o.TextColumns)),
				"  TextFrames== " + ErrorTrapper(() => PrintLine(o.TextFrames)),
				"  TextStyleRanges== " + ErrorTrapper(() => PrintLine(o.TextStyleRanges)),
				"  Texts== " + ErrorTrapper(() => PrintLine(o.Texts)),
				"  Width== " + ErrorTrapper(() => PrintLine((object)o.Width)),
				"  Words== " + ErrorTrapper(() => PrintLine(o.Words)),
			};
		}

		#endregion
	}
}
