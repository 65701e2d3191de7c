/*
 * Turns an arbitrary object, mostly an InDesign COM interop object, into a one-line debug
 * description. The public PrintLine(Object) gets a type-name string from
 * DebugUtilities.GetTypeName, casts the object to the type named in the matching case, and calls
 * the private overload for that type. Single items print one or a few key properties such as Name,
 * Label, Index or Contents, while collections print only their Count in brackets. Many overloads
 * cast a nested value (Contents, Baseline, preference settings) back to object, so it re-enters
 * PrintLine(Object) and is formatted by the same dispatch. Property reads that may fail are passed
 * as lambdas to ErrorTrapper, and the InsertionPoint overload also catches two COM error codes
 * itself.
 */
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using SIL.Scripture;
using Paratext.Data;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using InDesign;
using LibGit2Sharp;

namespace PublishingAssistant
{
	public static partial class PADebug
	{
		/// <summary>
		/// Picks the formatter by comparing the reported type name with literal strings, not by
		/// type tests. The cast in each case makes the compiler bind the typed overload instead of
		/// this one. A name with no case falls to the default branch, so supporting a new type
		/// takes both a case here and an overload for it.
		/// </summary>
		public static string PrintLine(Object o)
		{
			// A null never reaches GetTypeName or any typed overload on this path; it always
			// prints as "(null)".
			if (o == null)
				return "(null)";

			// Labels are bare type names with no namespace, so any object whose reported name
			// matches, such as "Text", is cast to the InDesign type of that name. If that cast
			// does not fit the object at run time, it throws InvalidCastException.
			switch (DebugUtilities.GetTypeName(o))
			{
				// Interop.InDesign types..........

				case "Application": // InDesignType.Application
					return PrintLine((InDesign.Application)o);

				case "Asset": // InDesignType.Asset
					return PrintLine((InDesign.Asset)o);

				case "Assets": // InDesignType.Assets
					return PrintLine((InDesign.Assets)o);

				case "BaselineFrameGridOption": // InDesignType.BaselineFrameGridOption
					return PrintLine((InDesign.BaselineFrameGridOption)o);

				case "Book": // InDesignType.Book
					return PrintLine((InDesign.Book)o);

				case "Books": // InDesignType.Books
					return PrintLine((InDesign.Books)o);

				case "BookContent": // InDesignType.BookContent
					return PrintLine((InDesign.BookContent)o);

				case "BookContents": // InDesignType.BookContents
					return PrintLine((InDesign.BookContents)o);

				case "Cell":
					return PrintLine((InDesign.Cell)o);

				case "Cells":
					return PrintLine((InDesign.Cells)o);

				case "CellStyle":
					return PrintLine((InDesign.CellStyle)o);

				case "Change":
					return PrintLine((InDesign.Change)o);

				case "Changes":
					return PrintLine((InDesign.Changes)o);

				case "Character":
					return PrintLine((InDesign.Character)o);

				case "Characters":
					return PrintLine((InDesign.Characters)o);

				case "CharacterStyle":
					return PrintLine((InDesign.CharacterStyle)o);

				case "CharacterStyles":
					return PrintLine((InDesign.CharacterStyles)o);

				case "Color":
					return PrintLine((InDesign.Color)o);

				case "Column":
					return PrintLine((InDesign.Column)o);

				case "Columns":
					return PrintLine((InDesign.Columns)o);

				case "Condition":
					return PrintLine((InDesign.Condition)o);

				case "Conditions":
					return PrintLine((InDesign.Conditions)o);

				case "Document":
					return PrintLine((InDesign.Document)o);

				case "Documents":
					return PrintLine((InDesign.Documents)o);

				case "DocumentPreference":
					return PrintLine((InDesign.DocumentPreference)o);

				case "DocumentPreset":
					return PrintLine((InDesign.DocumentPreset)o);

				case "EPS":
					return PrintLine((InDesign.EPS)o);

				case "Event":
					return PrintLine((InDesign.Event)o);

				case "Events":
					return PrintLine((InDesign.Events)o);

				case "EventListener":
					return PrintLine((InDesign.EventListener)o);

				case "EventListeners":
					return PrintLine((InDesign.EventListeners)o);

				case "FindChangeTextOption": // InDesignType.FindChangeTextOption
					return PrintLine((InDesign.FindChangeTextOption)o);

				case "Font":
					return PrintLine((InDesign.Font)o);

				case "Fonts":
					return PrintLine((InDesign.Fonts)o);

				case "Graphic":
					return PrintLine((InDesign.Graphic)o);

				case "Graphics":
					return PrintLine((InDesign.Graphics)o);

				case "GraphicLine": // InDesignType.GraphicLine
					return PrintLine((InDesign.GraphicLine)o);

				case "GridPreference":
					return PrintLine((InDesign.GridPreference)o);

				case "Group": // InDesignType.Group
					return PrintLine((InDesign.Group)o);

				case "Groups": // InDesignType.Groups
					return PrintLine((InDesign.Groups)o);

				case "HiddenText": // InDesignType.HiddenText
					return PrintLine((InDesign.HiddenText)o);

				case "HiddenTexts": // InDesignType.HiddenTexts
					return PrintLine((InDesign.HiddenTexts)o);

				case "Image": // InDesignType.Image
					return PrintLine((InDesign.Image)o);

				case "Images": // InDesignType.Images
					return PrintLine((InDesign.Images)o);

				case "ImportedPage": // InDesignType.ImportedPage
					return PrintLine((InDesign.ImportedPage)o);

				case "InsertionPoint": // InDesignType.InsertionPoint
					return PrintLine((InDesign.InsertionPoint)o);

				case "InsertionPoints":
					return PrintLine((InDesign.InsertionPoints)o);

				case "JPEGExportPreference":
					return PrintLine((InDesign.JPEGExportPreference)o);

				case "KinsokuTable": // InDesignType.KinsokuTable
					return PrintLine((InDesign.KinsokuTable)o);

				case "KinsokuTables":
					return PrintLine((InDesign.KinsokuTables)o);

				case "LanguageWithVendors":
					return PrintLine((InDesign.LanguageWithVendors)o);

				case "Layer":
					return PrintLine((InDesign.Layer)o);

				case "Layers":
					return PrintLine((InDesign.Layers)o);

				case "LayoutWindow":
					return PrintLine((InDesign.LayoutWindow)o);

				case "Library": // InDesignType.Library
					return PrintLine((InDesign.Library)o);

				case "Libraries": // InDesignType.Libraries
					return PrintLine((InDesign.Libraries)o);

				case "LibraryPanel":
					return PrintLine((InDesign.LibraryPanel)o);

				case "Line":
					return PrintLine((InDesign.Line)o);

				case "Lines":
					return PrintLine((InDesign.Lines)o);

				case "Link":
					return PrintLine((InDesign.Link)o);

				case "Links":
					return PrintLine((InDesign.Links)o);

				case "MarginPreference":
					return PrintLine((InDesign.MarginPreference)o);

				case "MasterSpread":
					return PrintLine((InDesign.MasterSpread)o);

				case "MasterSpreads":
					return PrintLine((InDesign.MasterSpreads)o);

				case "MatchCharacterStylePreference":
					return PrintLine((InDesign.MatchCharacterStylePreference)o);

				case "MatchParagraphStylePreference":
					return PrintLine((InDesign.MatchParagraphStylePreference)o);

				case "NestedGrepStyle":
					return PrintLine((InDesign.NestedGrepStyle)o);

				case "NestedGrepStyles":
					return PrintLine((InDesign.NestedGrepStyles)o);

				case "Note":
					return PrintLine((InDesign.Note)o);

				case "Objects":
					return PrintLine((InDesign.Objects)o);

				case "ObjectStyle":
					return PrintLine((InDesign.ObjectStyle)o);

				case "ObjectStyles":
					return PrintLine((InDesign.ObjectStyles)o);

				case "Page":
					return PrintLine((InDesign.Page)o);

				case "Pages":
					return PrintLine((InDesign.Pages)o);

				case "PageItems":
					return PrintLine((InDesign.PageItems)o);

				case "Panel":
					return PrintLine((InDesign.Panel)o);

				case "Panels":
					return PrintLine((InDesign.Panels)o);

				case "Paragraph":
					return PrintLine((InDesign.Paragraph)o);

				case "Paragraphs":
					return PrintLine((InDesign.Paragraphs)o);

				case "ParagraphStyle":
					return PrintLine((InDesign.ParagraphStyle)o);

				case "ParagraphStyles":
					return PrintLine((InDesign.ParagraphStyles)o);

				case "PDF":
					return PrintLine((InDesign.PDF)o);

				case "PDFPlacePreference":
					return PrintLine((InDesign.PDFPlacePreference)o);

				case "PDFExportPreference":
					return PrintLine((InDesign.PDFExportPreference)o);

				case "Polygon": // InDesignType.Polygon
					return PrintLine((InDesign.Polygon)o);

				case "Polygons": // InDesignType.Polygons
					return PrintLine((InDesign.Polygons)o);

				case "Preferences":
					return PrintLine((InDesign.Preferences)o);

				case "Rectangle": // InDesignType.Rectangle
					return PrintLine((InDesign.Rectangle)o);

				case "Rectangles": // InDesignType.Rectangles
					return PrintLine((InDesign.Rectangles)o);

				case "Row":
					return PrintLine((InDesign.Row)o);

				case "Rows":
					return PrintLine((InDesign.Rows)o);

				case "Spread":
					return PrintLine((InDesign.Spread)o);

				case "Story":
					return PrintLine((InDesign.Story)o);

				case "Stories":
					return PrintLine((InDesign.Stories)o);

				case "Swatch":
					return PrintLine((InDesign.Swatch)o);

				case "StrokeStyle": // InDesign.StrokeStyle
					return PrintLine((InDesign.StrokeStyle)o);

				case "StrokeStyles": // InDesign.StrokeStyles
					return PrintLine((InDesign.StrokeStyles)o);

				case "Swatches":
					return PrintLine((InDesign.Swatches)o);

				case "Table":
					return PrintLine((InDesign.Table)o);

				case "Tables":
					return PrintLine((InDesign.Tables)o);

				case "TabStop":
					return PrintLine((InDesign.TabStop)o);

				case "TabStops":
					return PrintLine((InDesign.TabStops)o);

				case "TableStyle":
					return PrintLine((InDesign.TableStyle)o);

				case "Text":
					return PrintLine((InDesign.Text)o);

				case "Texts":
					return PrintLine((InDesign.Texts)o);

				case "TextColumn":
					return PrintLine((InDesign.TextColumn)o);

				case "TextColumns":
					return PrintLine((InDesign.TextColumns)o);

				case "TextDefault":
					return PrintLine((InDesign.TextDefault)o);

				case "TextFrame": // InDesignType.TextFrame
					return PrintLine((InDesign.TextFrame)o);

				case "TextFrames": // InDesignType.TextFrames
					return PrintLine((InDesign.TextFrames)o);

				case "TextFramePreference": // InDesignType.TextFramePreference
					return PrintLine((InDesign.TextFramePreference)o);

				case "TextPath":
					return PrintLine((InDesign.TextPath)o);

				case "TextPaths":
					return PrintLine((InDesign.TextPaths)o);

				case "TextStyleRange":
					return PrintLine((InDesign.TextStyleRange)o);

				case "TextStyleRanges":
					return PrintLine((InDesign.TextStyleRanges)o);

				case "TextVariable":
					return PrintLine((InDesign.TextVariable)o);

				case "TextVariables":
					return PrintLine((InDesign.TextVariables)o);

				case "TextWrapPreference":
					return PrintLine((InDesign.TextWrapPreference)o);

				case "ViewPreference":
					return PrintLine((InDesign.ViewPreference)o);

				case "Tints":
					return PrintLine((InDesign.Tints)o);

				case "Windows":
					return PrintLine((InDesign.Windows)o);

				case "Word":
					return PrintLine((InDesign.Word)o);

				case "Words":
					return PrintLine((InDesign.Words)o);

				// Base types
				case "Char":
					return PrintLine((Char)o);

				case "Collection":
					return PrintLine((Collection)o);

				// "Dictionary`2" and "List`1" are the backtick-arity forms of generic names. Every
				// Dictionary or List, whatever its type arguments, therefore lands here and is
				// printed through the non-generic IDictionary or IList view, which both classes
				// implement.
				case "Dictionary`2":
					return PrintLine((IDictionary)o);

				case "Double":
					return PrintLine((Double)o);

				case "Double[]":
					return PrintLine((Double[])o);

				// Both spellings go to the Int32 formatter. The Character overload below tests for
				// the same pair before unboxing Contents.
				case "Integer":
				case "Int32":
					return PrintLine((Int32)o);

				case "List`1":
					return PrintLine((IList)o);

				case "NameValueCollection":
					return PrintLine((NameValueCollection)o);

				case "Object[]":
					return PrintLine((Object[])o);

				case "ScrText":
					return PrintLine((ScrText)o);

				case "String":
					return PrintLine((String)o);

				case "String[]":
					return PrintLine((String[])o);

				// A two-item tuple's type arguments are unknown here, so no single cast fits it.
				// The object is handed on unchanged to PrintLineTuple.
				case "Tuple`2":
					return PrintLineTuple(o);

				default:
					// Any array whose name matched none of the cases above, for example one of
					// another element type, is printed through the Array formatter. Any other
					// value prints as its reported name, a colon and its ToString() text.
					if (o.GetType().IsArray)
						return PrintLine((Array)o);
					return DebugUtilities.GetTypeName(o) + ": " + o?.ToString();
			}
		}

		/// <summary>
		/// Name and Version are read through the _Application interface and joined by one space
		/// after the label.
		/// </summary>
		private static String PrintLine(InDesign.Application o) => "Application (a9n): " + ((InDesign._Application)o).Name + " " + ((InDesign._Application)o).Version;

		private static String PrintLine(InDesign.Asset o) => "Asset (a3t): " + o.Name;

		/// <summary>
		/// Collection formatters read only Count and never enumerate items, so they cost one
		/// property read however large the collection is.
		/// </summary>
		private static String PrintLine(InDesign.Assets o) => "Assets (a4s) [" + o.Count + "]";

		private static String PrintLine(InDesign.BaselineFrameGridOption o) => "BaselineFrameGridOption (b21n): BaselineFrameGridIncrement=" + o.BaselineFrameGridIncrement;

		private static String PrintLine(InDesign.Book o) => "Book (b2k): " + o.Name;

		private static String PrintLine(InDesign.Books o) => $"Books (b3s) [{o.Count}]";

		private static String PrintLine(InDesign.BookContent o) => "BookContent (b8t): " + o.Name;

		private static String PrintLine(InDesign.Bullet o) => "Bullet (b4t): " + o.CharacterType + " " + o.CharacterValue;

		private static String PrintLine(InDesign.BookContents o) => $"BookContents (b9s) [{o.Count}]";

		/// <summary>
		/// Contents is cast to object so that it re-enters the dispatcher, and whatever type it
		/// holds gets its own formatter. Column and Row below print "Index=contents" the same way.
		/// </summary>
		private static String PrintLine(InDesign.Cell o) => "Cell (c2l): " + o.Index + "=" + PrintLine((object)o.Contents);

		private static String PrintLine(InDesign.Cells o) => $"Cells (c3s) [{o.Count}]";

		private static String PrintLine(InDesign.CellStyle o) => "CellStyle (c7e): " + o.Name;

		/// <summary>
		/// The output reports how many characters the change covers, not their text.
		/// </summary>
		private static String PrintLine(InDesign.Change o) => $"Change (c4e): {o.ChangeType} {o.Characters.Count} Characters";

		private static String PrintLine(InDesign.Changes o) => $"Changes (c4es) [{o.Count}]";

		/// <summary>
		/// When Contents is an integer rather than text, the Int32 formatter's output is reused and
		/// its "Integer:" label is replaced with "Character (c7r):". If that output does not
		/// contain "Integer:", the text is returned unchanged. Any other Contents prints as-is,
		/// followed by the hex form of IDContents() in parentheses.
		/// </summary>
		private static String PrintLine(InDesign.Character o) => DebugUtilities.GetTypeName((object)o.Contents) == "Integer" || DebugUtilities.GetTypeName((object)o.Contents) == "Int32" ? PrintLine((int)o.Contents).Replace("Integer:", "Character (c7r):") : $"Character (c7r): {o.Contents} ({StringUtilities.ToHexString(o.IDContents())})";

		private static String PrintLine(InDesign.Characters o)
		{
			// Caps the characters actually read at 50. For 120 characters, count becomes 50, items
			// 1 through 50 are concatenated, and "..." is appended. The result is "Characters
			// (c7rs) [120] " followed by the 50 characters and "...".
			int count = o.Count;
			if (count > 50)
				count = 50; // print first 50

			String result = "";
			// Reads items 1 through count inclusive. An item whose Contents is null adds nothing.
			// When Count is 0 the loop body never runs and only the label with "[0] " remains.
			for (int i = 1; i <= count; i++)
				result += o[i].Contents?.ToString();

			// This is true only when the cap above cut the count down, so "..." marks truncated
			// output.
			if (count < o.Count)
				result += "...";

			// The bracketed number is the full Count, not the capped count used by the loop.
			return "Characters (c7rs) [" + o.Count + "] " + result;
		}

		private static String PrintLine(InDesign.CharacterStyle o) => $"CharacterStyle (c12e): {o.Name}";

		private static String PrintLine(InDesign.CharacterStyles o) => $"CharacterStyles (c13s) [{o.Count}]";

		private static String PrintLine(InDesign.Color o) => $"Color (c3r): {o.Name}";

		private static String PrintLine(InDesign.Colors o) => $"Colors (c4s) [{o.Count}]";

		private static String PrintLine(InDesign.Column o) => $"Column (c4n): {o.Index}={PrintLine((object)o.Contents)}";

		private static String PrintLine(InDesign.Columns o) => $"Columns (c4ns) [{o.Count}]";

		private static String PrintLine(InDesign.Condition o) => $"Condition (c7n): Index={o.Index}, Name={o.Name}";

		private static String PrintLine(InDesign.Conditions o) => $"Conditions (c7ns) [{o.Count}]";

		private static String PrintLine(InDesign.Document o)
		{
			// Saved is checked first, so a saved document prints its FullName even if it is also
			// converted. Otherwise the path is assembled from FilePath, a backslash and Name
			// inside an ErrorTrapper lambda, and labelled "(Converted)" or "(Unsaved)".
			if (o.Saved)
				return "Document (d6t) : " + o.FullName;
			if (o.Converted)
				return "Document (d6t): (Converted) " + ErrorTrapper(() => o.FilePath + "\\" + o.Name);
			return "Document (d6t): (Unsaved) " + ErrorTrapper(() => o.FilePath + "\\" + o.Name);
		}

		private static String PrintLine(InDesign.Documents o) => $"Documents (d7s) [{o.Count}]";

		/// <summary>
		/// Prints orientation, width and height, each converted with default string formatting.
		/// </summary>
		private static String PrintLine(InDesign.DocumentPreference o) => "DocumentPreference (d16e): Orientation=" + o.PageOrientation + "; Width=" + o.PageWidth + "; Height=" + o.PageHeight;

		private static String PrintLine(InDesign.DocumentPreset o) => "DocumentPreset (d12t) : " + o.Name;

		private static String PrintLine(InDesign.DocumentPresets o) => "DocumentPresets (d13s) [" + o.Count + "]";

		/// <summary>
		/// The link part is the name of the item's ItemLink. Image and ImportedPage below use the
		/// same Label-plus-link layout.
		/// </summary>
		private static String PrintLine(InDesign.EPS o) => "EPS (eps): Label=" + o.Label + "; Link=" + o.ItemLink.Name;

		private static String PrintLine(InDesign.Event o) => "Event (e3t): EventPhase=" + o.EventPhase + "; EventType=" + o.EventType;

		private static String PrintLine(InDesign.Events o) => $"Events (e4s) [{o.Count}]";

		private static String PrintLine(InDesign.EventListener o) => "EventListener (e11r): Name=" + o.Name + "; Label=" + o.Label + "; Type=" + o.EventType;

		private static String PrintLine(InDesign.EventListeners o) => $"EventListeners (e12s) [{o.Count}]";

		/// <summary>
		/// Shows three of the option's flags, separated by semicolons.
		/// </summary>
		private static String PrintLine(InDesign.FindChangeTextOption o) => $"FindChangeTextOption (f18n): CaseSensitive={o.CaseSensitive}; SearchBackwards={o.SearchBackwards}; WholeWord={o.WholeWord}";

		private static String PrintLine(InDesign.Font o) => "Font (f2t): " + o.Name;

		private static String PrintLine(InDesign.Fonts o) => $"Fonts (f3s) [{o.Count}]";

		private static String PrintLine(InDesign.Graphic o) => $"Graphic (g5c): {o.Label}";

		private static String PrintLine(InDesign.Graphics o) => $"Graphics (g6s) [{o.Count}]";

		private static String PrintLine(InDesign.GraphicLine o) => $"GraphicLine (g9e): {o.Label}";

		private static String PrintLine(InDesign.GridPreference o) => "GridPreference (g11e): BaselineDivision=" + o.BaselineDivision;

		private static String PrintLine(InDesign.Group o) => $"Group (g3p): {o.Name}";

		private static String PrintLine(InDesign.Groups o) => $"Groups (g4s) [{o.Count}]";

		/// <summary>
		/// The text comes from the IDContents() extension and is passed through PrintShortString
		/// before printing.
		/// </summary>
		private static String PrintLine(InDesign.HiddenText o) => "HiddenText (h8t): " + PrintShortString(o.IDContents());

		private static String PrintLine(InDesign.HiddenTexts o) => $"HiddenTexts (h9s) [{o.Count}]";

		private static String PrintLine(InDesign.Image o) => "Image (i3e): Label=" + o.Label + "; Link=" + o.ItemLink.Name;

		private static String PrintLine(InDesign.Images o) => $"Images (i4s) [{o.Count}]";

		private static String PrintLine(InDesign.ImportedPage o) => "ImportedPage (i10e): Label=" + o.Label + "; Link=" + o.ItemLink.Name;

		/// <summary>
		/// ErrorTrapper guards only the Baseline read. A COMException raised while reading Index or
		/// HorizontalOffset escapes the try and is sorted by its error code below.
		/// </summary>
		private static String PrintLine(InDesign.InsertionPoint o)
		{
			// Start with an easy print out.
			try
			{
				return "InsertionPoint (i12t): Index=" + o.Index + "; HorizontalOffset=" + o.HorizontalOffset + "; Baseline=" + ErrorTrapper(() => PrintLine((object)o.Baseline));
			}
			catch (System.Runtime.InteropServices.COMException e)
			{
				// Codes 30615 and 30614 both produce the same overset text, which reads Index
				// again. Any other COM error is rethrown with "throw;", which keeps the original
				// stack trace, and any non-COM exception is not caught here at all.
				if (e.ErrorCode == 30615)
				{
					// If it's overset, the DoVerticalAlignment membership function crashes.
					// We could check Characters[o.Index].Overset, but this occurrence is so rare
					//   (only in .idml files with manual line breaks?) that being consistent
					//   will be more efficient.
					return "InsertionPoint (i12t): Index=" + o.Index + "; Overset";
				}
				else if (e.ErrorCode == 30614)
				{
					// If it's overset, the DoVerticalAlignment() membership function crashes.
					// We could check Characters[o.Index].Overset, but this occurrence is so rare
					//   (only in .idml files with manual line breaks?) that being consistent
					//   will be more efficient.
					return "InsertionPoint (i12t): Index=" + o.Index + "; Overset";
				}
				else
					throw;
			}
		}

		private static String PrintLine(InDesign.InsertionPoints o) => $"InsertionPoints (i13s) [{o.Count}]";

		/// <summary>
		/// JPEGExportRange goes back through the dispatcher, so its printed form depends on the
		/// type name it reports.
		/// </summary>
		private static String PrintLine(InDesign.JPEGExportPreference o) => "JPEGExportPreference (j18e) : PageString=" + o.PageString + "; JPEGExportRange=" + PrintLine((object)o.JPEGExportRange);

		private static String PrintLine(InDesign.KinsokuTable o) => $"KinsokuTable (k10e): {o.Name}";

		private static String PrintLine(InDesign.KinsokuTables o) => $"KinsokuTables (k11s) [{o.Count}]";

		/// <summary>
		/// Shows the language name, with IcuLocaleName in parentheses.
		/// </summary>
		private static String PrintLine(InDesign.LanguageWithVendors o) => $"LanguageWithVendors (l17s): {o.Name} ({o.IcuLocaleName})";

		private static String PrintLine(InDesign.Layer o) => $"Layer (l3r): {o.Name}";

		private static String PrintLine(InDesign.Layers o) => $"Layers (l4s) [{o.Count}]";

		private static String PrintLine(InDesign.LayoutWindow o) => $"LayoutWindow (l10w): {o.Name}";

		private static String PrintLine(InDesign.Library o) => $"Library (l5y): {o.Name}";

		private static String PrintLine(InDesign.Libraries o) => $"Libraries (l7s) [{o.Count}]";

		private static String PrintLine(InDesign.LibraryPanel o) => $"LibraryPanel (l10l): {o.Name}";

		private static String PrintLine(InDesign.Line o) => $"Line (l2e): {PrintLine((object)o.Contents)}";

		private static String PrintLine(InDesign.Lines o) => $"Lines (l2es) [{o.Count}]";

		private static String PrintLine(InDesign.Link o)
		{
			// The dispatcher returns "(null)" before reaching any overload, so this guard serves
			// only callers that pass a typed null to this overload directly.
			if (o == null)
				return "Link (l2k): (null)";
			return $"Link (l2k): {o.Name}";
		}

		private static String PrintLine(InDesign.Links o) => $"Links (l2ks) [{o.Count}]";

		private static String PrintLine(InDesign.MarginPreference o) => "MarginPreference (m14e): Top=" + o.Top + "; Bottom=" + o.Bottom + "; Left/Inside=" + o.Left + "; Right/Outside=" + o.Right;

		private static String PrintLine(InDesign.MasterSpread o) => $"MasterSpread (m10d): {o.Name}";

		private static String PrintLine(InDesign.MasterSpreads o) => $"MasterSpreads (m11s) [{o.Count}]";

		/// <summary>
		/// The style name is read inside ErrorTrapper, so a failure reading AppliedCharacterStyle
		/// is handled by ErrorTrapper rather than thrown from this line.
		/// </summary>
		private static String PrintLine(InDesign.MatchCharacterStylePreference o) => $"MatchCharacterStylePreference (mc26e): {ErrorTrapper(() => o.AppliedCharacterStyle.Name)}";

		/// <summary>
		/// A null AppliedParagraphStyle prints as "(null)". Otherwise the style's Name is read, all
		/// within ErrorTrapper.
		/// </summary>
		private static String PrintLine(InDesign.MatchParagraphStylePreference o) => $"MatchParagraphStylePreference (mp26e): {ErrorTrapper(() => o.AppliedParagraphStyle == null ? "(null)" : o.AppliedParagraphStyle.Name)}";

		/// <summary>
		/// The format is "style name,expression;", including the trailing semicolon.
		/// </summary>
		private static String PrintLine(InDesign.NestedGrepStyle o) => "NestedGrepStyle (n13e): " + o.AppliedCharacterStyle.Name + "," + o.GrepExpression + ";";

		private static String PrintLine(InDesign.NestedGrepStyles o) => $"NestedGrepStyles (n14s) [{o.Count}]";

		private static String PrintLine(InDesign.Note o) => "Note (n2e): " + o.Name;

		private static String PrintLine(InDesign.Objects o)
		{
			// The count is always shown. For exactly one object, the item from the FirstItem()
			// extension is appended through the dispatcher, so one text frame prints as "Objects
			// (o5s) [1]: TextFrame (t7e): " followed by its label. For zero or several objects,
			// only the count appears.
			String result = "Objects (o5s) [" + o.Count + "]";
			if (o.Count == 1)
				result += ": " + PrintLine((object)o.FirstItem());
			return result;
		}

		private static String PrintLine(InDesign.ObjectStyle o)
		{
			// A null prints without the type tag, unlike the normal output.
			if (o == null)
				return "ObjectStyle: (null)";
			return $"ObjectStyle (o9e): {o.Name}";
		}

		private static String PrintLine(InDesign.ObjectStyles o) => $"ObjectStyles (o10s) [{o.Count}]";

		private static String PrintLine(InDesign.Page o)
		{
			// A null Page prints the same bare "(null)" that the dispatcher uses.
			if (o == null)
				return "(null)";
			return $"Page (p2e): {o.Name}";
		}

		private static String PrintLine(InDesign.PageItems o) => $"PageItems (p7s) [{o.Count}]";

		private static String PrintLine(InDesign.Pages o) => $"Pages (p3s) [{o.Count}]";

		private static String PrintLine(InDesign.Panel o) => $"Panel (p3l): {o.Name}";

		private static String PrintLine(InDesign.Panels o) => $"Panels (p4s) [{o.Count}]";

		/// <summary>
		/// Paragraph text goes through the dispatcher like the other text ranges in this class.
		/// </summary>
		private static String PrintLine(InDesign.Paragraph o) => $"Paragraph (p7h): {PrintLine((object)o.Contents)}";

		private static String PrintLine(InDesign.Paragraphs o) => $"Paragraphs (p8s) [{o.Count}]";

		private static String PrintLine(InDesign.ParagraphStyle o) => $"ParagraphStyle (p12e): {o.Name}";

		private static String PrintLine(InDesign.ParagraphStyles o) => $"ParagraphStyles (p13s) [{o.Count}]";

		private static String PrintLine(InDesign.PDF o)
		{
			// A placed PDF with no ItemLink still prints, with "(null)" in place of the link name.
			String linkName = o.ItemLink != null ? o.ItemLink.Name : "(null)";
			return "PDF (pdf): Label=" + o.Label + "; Link=" + linkName;
		}

		/// <summary>
		/// Shows which page of the placed PDF is used and how it is cropped.
		/// </summary>
		private static String PrintLine(InDesign.PDFPlacePreference o) => "PDFPlacePreference (p16e): PageNumber=" + o.PageNumber + "; PDFCrop=" + o.PDFCrop;

		private static String PrintLine(InDesign.PDFExportPreference o) => "PDFExportPreference (p17e) : PageRange=" + o.PageRange + "; AcrobatCompatibility=" + o.AcrobatCompatibility + "; StandardsCompliance=" + o.StandardsCompliance;

		private static String PrintLine(InDesign.Polygon o) => $"Polygon (p5n): {o.Name}";

		private static String PrintLine(InDesign.Polygons o) => $"Polygons (p6n) [{o.Count}]";

		private static String PrintLine(InDesign.Preferences o) => $"Preferences (p9s) [{o.Count}]";

		private static String PrintLine(InDesign.Rectangle o) => $"Rectangle (r7e): {o.Name}";

		private static String PrintLine(InDesign.Rectangles o) => $"Rectangles (r8s) [{o.Count}]";

		private static String PrintLine(InDesign.Row o) => $"Row (row): {o.Index}={PrintLine((object)o.Contents)}";

		private static String PrintLine(InDesign.Rows o) => $"Rows (r2s) [{o.Count}]";

		/// <summary>
		/// The label comes from the IDName() extension rather than from a property of the spread.
		/// </summary>
		private static String PrintLine(InDesign.Spread o) => "Spread (s4d): " + o.IDName();

		/// <summary>
		/// The whole story's Contents goes through the dispatcher, so its length in the output
		/// depends on that type's formatter.
		/// </summary>
		private static String PrintLine(InDesign.Story o) => $"Story (s3y): {PrintLine((object)o.Contents)}";

		private static String PrintLine(InDesign.Stories o) => $"Stories (s5s) [{o.Count}]";

		private static String PrintLine(InDesign.StrokeStyle o) => $"StrokeStyle (s93): {o.Name}";

		private static String PrintLine(InDesign.StrokeStyles o) => $"StrokeStyles (s10s) [{o.Count}]";

		private static String PrintLine(InDesign.Swatch o) => $"Swatch (s4h): {o.Name}";

		private static String PrintLine(InDesign.Swatches o) => $"Swatches (s6s) [{o.Count}]";

		private static String PrintLine(InDesign.Table o)
		{
			// The size is body rows by columns: 4 body rows and 3 columns give "Table (t3e) [4x3]:
			// ". A non-empty Name wins, then a non-empty Label; only when both are empty is
			// Contents printed through PrintItem.
			String result = $"Table (t3e) [{o.BodyRowCount}x{o.ColumnCount}]: ";
			if (o.Name.Length > 0)
				return result + o.Name;
			if (o.Label.Length > 0)
				return result + o.Label;
			return result + PrintItem((object)o.Contents);
		}

		private static String PrintLine(InDesign.Tables o) => $"Tables (t4s) [{o.Count}]";

		/// <summary>
		/// Alignment and position are separated by a single space.
		/// </summary>
		private static String PrintLine(InDesign.TabStop o) => "TabStop (t5p): " + o.Alignment + " " + o.Position;

		private static String PrintLine(InDesign.TabStops o) => $"TabStops (t6s) [{o.Count}]";

		private static String PrintLine(InDesign.TableStyle o) => $"TableStyle (t8e): {o.Name}";

		private static String PrintLine(InDesign.TaggedTextImportPreference o) => "TaggedTextImportPreference (t25e): StyleConflict=" + o.StyleConflict;

		private static String PrintLine(InDesign.Text o) => $"Text (t2t): {PrintLine((object)o.Contents)}";

		private static String PrintLine(InDesign.TextColumn o) => $"TextColumn (t8n): {PrintLine((object)o.Contents)}";

		private static String PrintLine(InDesign.TextColumns o) => $"TextColumns (t9s) [{o.Count}]";

		/// <summary>
		/// Both applied styles are formatted through PrintItem rather than PrintLine.
		/// </summary>
		private static String PrintLine(InDesign.TextDefault o) => "TextDefault (t9t) : AppliedParagraphStyle=" + PrintItem((object)o.AppliedParagraphStyle) + "; AppliedCharacterStyle=" + PrintItem((object)o.AppliedCharacterStyle);

		private static String PrintLine(InDesign.TextFrame o) => $"TextFrame (t7e): {o.Label}";

		/// <summary>
		/// InsetSpacing goes through the dispatcher, so whichever case matches its reported type
		/// name formats it. FirstBaselineOffset is appended as plain text.
		/// </summary>
		private static String PrintLine(InDesign.TextFramePreference o) => "TextFramePreference (t17e): InsetSpacing=" + PrintLine((object)o.InsetSpacing) + "; FirstBaselineOffset=" + o.FirstBaselineOffset;

		private static String PrintLine(InDesign.TextFrames o) => $"TextFrames (t8s) [{o.Count}]";

		private static String PrintLine(InDesign.Texts o) => $"Texts (te2s) [{o.Count}]";

		private static String PrintLine(InDesign.TextPath o) => $"TextPath (t6h): {PrintLine((object)o.Contents)}";

		private static String PrintLine(InDesign.TextPaths o) => $"TextPaths (t7s) [{o.Count}]";

		private static String PrintLine(InDesign.TextStyleRange o) => $"TextStyleRange (t12e): {PrintLine((object)o.Contents)}";

		private static String PrintLine(InDesign.TextStyleRanges o) => $"TextStyleRanges (t13s) [{o.Count}]";

		/// <summary>
		/// The variable's name is passed through PrintShortString before printing.
		/// </summary>
		private static String PrintLine(InDesign.TextVariable o) => $"TextVariable (t10e): {PrintShortString(o.Name)}";

		private static String PrintLine(InDesign.TextVariables o) => $"TextVariables (t11s) [{o.Count}]";

		/// <summary>
		/// Mode and offset both re-enter the dispatcher, so each prints with its own type label.
		/// </summary>
		private static String PrintLine(InDesign.TextWrapPreference o) => "TextWrapPreference (t16e) : TextWrapMode=" + PrintLine((object)o.TextWrapMode) + "; TextWrapOffset=" + PrintLine((object)o.TextWrapOffset);

		/// <summary>
		/// Both measurement-unit settings re-enter the dispatcher and carry their own type labels
		/// in the output.
		/// </summary>
		private static String PrintLine(InDesign.ViewPreference o) => "ViewPreference (v12e) : HorizontalMeasurementUnits=" + PrintLine((object)o.HorizontalMeasurementUnits) + "; VerticalMeasurementUnits=" + PrintLine((object)o.VerticalMeasurementUnits);

		private static String PrintLine(InDesign.Tints o) => $"Tints (ti2s) [{o.Count}]";

		private static String PrintLine(InDesign.Windows o) => $"Windows (w5s) [{o.Count}]";

		/// <summary>
		/// The word's Contents re-enters the dispatcher, as for the other text ranges.
		/// </summary>
		private static String PrintLine(InDesign.Word o) => $"Word (w2d): {PrintLine((object)o.Contents)}";
	}
}
