/*
 * Turns an arbitrary object into a one-line debug description. PrintLine(object) asks GetTypeName
 * for a name string and matches it against a fixed list of InDesign interop type names and common
 * .NET types. On a match it casts the object and hands it to the overload for that static type.
 * Anything unmatched becomes an array rendering or "name: ToString()". The InDesign overloads
 * print a type label and a short tag in parentheses, then either an identifying property or, for
 * collections, the count in brackets. Several overloads pass a child value such as Contents back
 * into PrintLine, so nested values go through the same dispatch.
 */
using static PublishingAssistant.Utilities.DebugUtilities;
using PublishingAssistant.Extensions;
using System.Collections.Generic;
using System.Collections;
using System.Collections.Specialized;
using System.Windows.Forms;
using Paratext.Data;
using Collection = Microsoft.VisualBasic.Collection;
using System.Runtime.InteropServices;

namespace PublishingAssistant
{
	public static partial class PADebug
	{
		/// <summary>
		/// Null returns "(null)" before GetTypeName is ever called. The switch is driven only by
		/// the exact string GetTypeName returns. A type whose name is not listed, or is spelled
		/// differently, falls to default even if a typed overload exists below. Each case casts so
		/// that overload resolution binds to the specific static-typed overload. If a case's target
		/// overload were removed, the cast call would bind back to this object overload and recurse
		/// without end.
		/// </summary>
		public static string PrintLine(object o)
		{
			if (o == null) return "(null)";
			string sType = GetTypeName(o);
			switch (sType)
			{
				case "Application": return PrintLine((InDesign.Application)o);
				case "Asset": return PrintLine((InDesign.Asset)o);
				case "Assets": return PrintLine((InDesign.Assets)o);
				case "BaselineFrameGridOption": return PrintLine((InDesign.BaselineFrameGridOption)o);
				case "Book": return PrintLine((InDesign.Book)o);
				case "Books": return PrintLine((InDesign.Books)o);
				case "BookContent": return PrintLine((InDesign.BookContent)o);
				case "BookContents": return PrintLine((InDesign.BookContents)o);
				case "Cell": return PrintLine((InDesign.Cell)o);
				case "Cells": return PrintLine((InDesign.Cells)o);
				case "CellStyle": return PrintLine((InDesign.CellStyle)o);
				case "Change": return PrintLine((InDesign.Change)o);
				case "Changes": return PrintLine((InDesign.Changes)o);
				case "Character": return PrintLine((InDesign.Character)o);
				case "Characters": return PrintLine((InDesign.Characters)o);
				case "CharacterStyle": return PrintLine((InDesign.CharacterStyle)o);
				case "CharacterStyles": return PrintLine((InDesign.CharacterStyles)o);
				case "Color": return PrintLine((InDesign.Color)o);
				case "Column": return PrintLine((InDesign.Column)o);
				case "Columns": return PrintLine((InDesign.Columns)o);
				case "Condition": return PrintLine((InDesign.Condition)o);
				case "Conditions": return PrintLine((InDesign.Conditions)o);
				case "Document": return PrintLine((InDesign.Document)o);
				case "Documents": return PrintLine((InDesign.Documents)o);
				case "DocumentPreference": return PrintLine((InDesign.DocumentPreference)o);
				case "DocumentPreset": return PrintLine((InDesign.DocumentPreset)o);
				case "EPS": return PrintLine((InDesign.EPS)o);
				case "Event": return PrintLine((InDesign.Event)o);
				case "Events": return PrintLine((InDesign.Events)o);
				case "EventListener": return PrintLine((InDesign.EventListener)o);
				case "EventListeners": return PrintLine((InDesign.EventListeners)o);
				case "FindChangeTextOption": return PrintLine((InDesign.FindChangeTextOption)o);
				case "Font": return PrintLine((InDesign.Font)o);
				case "Fonts": return PrintLine((InDesign.Fonts)o);
				case "Graphic": return PrintLine((InDesign.Graphic)o);
				case "Graphics": return PrintLine((InDesign.Graphics)o);
				case "GraphicLine": return PrintLine((InDesign.GraphicLine)o);
				case "GridPreference": return PrintLine((InDesign.GridPreference)o);
				case "Group": return PrintLine((InDesign.Group)o);
				case "Groups": return PrintLine((InDesign.Groups)o);
				case "HiddenText": return PrintLine((InDesign.HiddenText)o);
				case "HiddenTexts": return PrintLine((InDesign.HiddenTexts)o);
				case "Image": return PrintLine((InDesign.Image)o);
				case "Images": return PrintLine((InDesign.Images)o);
				case "ImportedPage": return PrintLine((InDesign.ImportedPage)o);
				case "InsertionPoint": return PrintLine((InDesign.InsertionPoint)o);
				case "InsertionPoints": return PrintLine((InDesign.InsertionPoints)o);
				case "JPEGExportPreference": return PrintLine((InDesign.JPEGExportPreference)o);
				case "KinsokuTable": return PrintLine((InDesign.KinsokuTable)o);
				case "KinsokuTables": return PrintLine((InDesign.KinsokuTables)o);
				case "LanguageWithVendors": return PrintLine((InDesign.LanguageWithVendors)o);
				case "Layer": return PrintLine((InDesign.Layer)o);
				case "Layers": return PrintLine((InDesign.Layers)o);
				case "LayoutWindow": return PrintLine((InDesign.LayoutWindow)o);
				case "Library": return PrintLine((InDesign.Library)o);
				case "Libraries": return PrintLine((InDesign.Libraries)o);
				case "LibraryPanel": return PrintLine((InDesign.LibraryPanel)o);
				case "Line": return PrintLine((InDesign.Line)o);
				case "Lines": return PrintLine((InDesign.Lines)o);
				case "Link": return PrintLine((InDesign.Link)o);
				case "Links": return PrintLine((InDesign.Links)o);
				case "MarginPreference": return PrintLine((InDesign.MarginPreference)o);
				case "MasterSpread": return PrintLine((InDesign.MasterSpread)o);
				case "MasterSpreads": return PrintLine((InDesign.MasterSpreads)o);
				case "MatchCharacterStylePreference": return PrintLine((InDesign.MatchCharacterStylePreference)o);
				case "MatchParagraphStylePreference": return PrintLine((InDesign.MatchParagraphStylePreference)o);
				case "NestedGrepStyle": return PrintLine((InDesign.NestedGrepStyle)o);
				case "NestedGrepStyles": return PrintLine((InDesign.NestedGrepStyles)o);
				case "Note": return PrintLine((InDesign.Note)o);
				case "Objects": return PrintLine((InDesign.Objects)o);
				case "ObjectStyle": return PrintLine((InDesign.ObjectStyle)o);
				case "ObjectStyles": return PrintLine((InDesign.ObjectStyles)o);
				case "Page": return PrintLine((InDesign.Page)o);
				case "Pages": return PrintLine((InDesign.Pages)o);
				case "PageItems": return PrintLine((InDesign.PageItems)o);
				case "Panel": return PrintLine((InDesign.Panel)o);
				case "Panels": return PrintLine((InDesign.Panels)o);
				case "Paragraph": return PrintLine((InDesign.Paragraph)o);
				case "Paragraphs": return PrintLine((InDesign.Paragraphs)o);
				case "ParagraphStyle": return PrintLine((InDesign.ParagraphStyle)o);
				case "ParagraphStyles": return PrintLine((InDesign.ParagraphStyles)o);
				case "PDF": return PrintLine((InDesign.PDF)o);
				case "PDFPlacePreference": return PrintLine((InDesign.PDFPlacePreference)o);
				case "PDFExportPreference": return PrintLine((InDesign.PDFExportPreference)o);
				case "Polygon": return PrintLine((InDesign.Polygon)o);
				case "Polygons": return PrintLine((InDesign.Polygons)o);
				case "Preferences": return PrintLine((InDesign.Preferences)o);
				case "Rectangle": return PrintLine((InDesign.Rectangle)o);
				case "Rectangles": return PrintLine((InDesign.Rectangles)o);
				case "Row": return PrintLine((InDesign.Row)o);
				case "Rows": return PrintLine((InDesign.Rows)o);
				case "Spread": return PrintLine((InDesign.Spread)o);
				case "Story": return PrintLine((InDesign.Story)o);
				case "Stories": return PrintLine((InDesign.Stories)o);
				case "Swatch": return PrintLine((InDesign.Swatch)o);
				case "StrokeStyle": return PrintLine((InDesign.StrokeStyle)o);
				case "StrokeStyles": return PrintLine((InDesign.StrokeStyles)o);
				case "Swatches": return PrintLine((InDesign.Swatches)o);
				case "Table": return PrintLine((InDesign.Table)o);
				case "Tables": return PrintLine((InDesign.Tables)o);
				case "TabStop": return PrintLine((InDesign.TabStop)o);
				case "TabStops": return PrintLine((InDesign.TabStops)o);
				case "TableStyle": return PrintLine((InDesign.TableStyle)o);
				case "Text": return PrintLine((InDesign.Text)o);
				case "Texts": return PrintLine((InDesign.Texts)o);
				case "TextColumn": return PrintLine((InDesign.TextColumn)o);
				case "TextColumns": return PrintLine((InDesign.TextColumns)o);
				case "TextDefault": return PrintLine((InDesign.TextDefault)o);
				case "TextFrame": return PrintLine((InDesign.TextFrame)o);
				case "TextFrames": return PrintLine((InDesign.TextFrames)o);
				case "TextFramePreference": return PrintLine((InDesign.TextFramePreference)o);
				case "TextPath": return PrintLine((InDesign.TextPath)o);
				case "TextPaths": return PrintLine((InDesign.TextPaths)o);
				case "TextStyleRange": return PrintLine((InDesign.TextStyleRange)o);
				case "TextStyleRanges": return PrintLine((InDesign.TextStyleRanges)o);
				case "TextVariable": return PrintLine((InDesign.TextVariable)o);
				case "TextVariables": return PrintLine((InDesign.TextVariables)o);
				case "TextWrapPreference": return PrintLine((InDesign.TextWrapPreference)o);
				case "ViewPreference": return PrintLine((InDesign.ViewPreference)o);
				case "Tints": return PrintLine((InDesign.Tints)o);
				case "Windows": return PrintLine((InDesign.Windows)o);
				case "Word": return PrintLine((InDesign.Word)o);
				case "Words": return PrintLine((InDesign.Words)o);

				// These casts unbox or reference-cast, so they only succeed when the runtime type
				// matches. Keying on the type name keeps a mismatched type from reaching them.
				case "Char": return PrintLine((char)o);
				case "Collection": return PrintLine((Microsoft.VisualBasic.Collection)o);
				// Generic collections are matched by their arity-suffixed names and printed
				// through non-generic interfaces. Any Dictionary of any key and value types goes
				// through the IDictionary overload, and any List through IList.
				case "Dictionary`2": return PrintLine((IDictionary)o);
				case "Double": return PrintLine((double)o);
				case "Double[]": return PrintLine((double[])o);
				// Both spellings map to the int overload, so either form returned by GetTypeName
				// is accepted.
				case "Integer": case "Int32": return PrintLine((int)o);
				case "List`1": return PrintLine((IList)o);
				case "NameValueCollection": return PrintLine((System.Collections.Specialized.NameValueCollection)o);
				case "Object[]": return PrintLine((object[])o);
				case "ScrText": return PrintLine((ScrText)o);
				case "String": return PrintLine((string)o);
				case "String[]": return PrintLine((string[])o);
				// Two-element tuples go to a separate helper because their element types vary and
				// no single cast covers them.
				case "Tuple`2": return PrintLineTuple(o);

				// Arrays whose name has no case, for example a two-dimensional array, are caught
				// by IsArray and printed through the System.Array overload. Anything else becomes
				// the type name plus ToString: with sType "Foo" and ToString "bar", the result is
				// "Foo: bar".
				default:
					if (o.GetType().IsArray)
						return PrintLine((System.Array)o);
					return $"{sType}: {o}";
			}
		}

		#region InDesign classes
		/// <summary>
		/// Each InDesign overload returns its type label followed by a literal tag in parentheses,
		/// which makes the output easy to search in logs. Single objects show a name-like property,
		/// and plural collections show only their Count in brackets.
		/// </summary>
		static string PrintLine(InDesign.Application o) => $"Application (a9n): {o.Name} {o.Version}";
		static string PrintLine(InDesign.Asset o) => $"Asset (a3t): {o.Name}";
		static string PrintLine(InDesign.Assets o) => $"Assets (a4s) [{o.Count}]";
		static string PrintLine(InDesign.BaselineFrameGridOption o) => $"BaselineFrameGridOption (b21n): BaselineFrameGridIncrement={o.BaselineFrameGridIncrement}";
		static string PrintLine(InDesign.Book o) => $"Book (b2k): {o.Name}";
		static string PrintLine(InDesign.Books o) => $"Books (b3s) [{o.Count}]";
		static string PrintLine(InDesign.BookContent o) => $"BookContent (b8t): {o.Name}";
		/// <summary>
		/// Bullet has no case in the dispatcher, and neither do Colors, DocumentPresets or
		/// TaggedTextImportPreference. These overloads are reached only through an argument
		/// statically typed as that InDesign type.
		/// </summary>
		static string PrintLine(InDesign.Bullet o) => $"Bullet (b4t): {o.CharacterType} {o.CharacterValue}";
		static string PrintLine(InDesign.BookContents o) => $"BookContents (b9s) [{o.Count}]";
		/// <summary>
		/// Contents goes back through PrintLine, so the text after "=" depends on what dispatch
		/// does with the contents value. For example, cell index 4 holding text gives "Cell (c2l):
		/// 4=" followed by the string rendering.
		/// </summary>
		static string PrintLine(InDesign.Cell o) => $"Cell (c2l): {o.Index}={PrintLine(o.Contents)}";
		static string PrintLine(InDesign.Cells o) => $"Cells (c3s) [{o.Count}]";
		static string PrintLine(InDesign.CellStyle o) => $"CellStyle (c7e): {o.Name}";
		/// <summary>
		/// Reports the change type and how many Characters the change covers, not the changed text
		/// itself.
		/// </summary>
		static string PrintLine(InDesign.Change o) => $"Change (c4e): {o.ChangeType} {o.Characters.Count} Characters";
		static string PrintLine(InDesign.Changes o) => $"Changes (c4es) [{o.Count}]";
		/// <summary>
		/// Contents may be an integer rather than text. In that case the int overload's output is
		/// reused, with its "Integer:" label swapped for the Character label. The swap only has an
		/// effect while that overload's text contains "Integer:". Otherwise the text is followed by
		/// the hex form of IDContents() in parentheses.
		/// </summary>
		static string PrintLine(InDesign.Character o)
		{
			if (GetTypeName(o.Contents) == "Integer" || GetTypeName(o.Contents) == "Int32")
				return PrintLine((int)o.Contents).Replace("Integer:", "Character (c7r):");
			return $"Character (c7r): {o.Contents} ({Utilities.StringUtilities.ToHexString(o.IDContents())})";
		}
		/// <summary>
		/// Caps the preview at 50 characters, while the bracketed figure stays the full Count. With
		/// 120 characters, cnt becomes 50, the first 50 are joined and "..." is appended. With 30
		/// characters, all are shown with no ellipsis. With none, the line ends after "[0] ".
		/// </summary>
		static string PrintLine(InDesign.Characters o)
		{
			int cnt = o.Count;
			if (cnt > 50)
				cnt = 50;
			string s = "";
			// The loop runs from 1 to cnt inclusive, so the collection indexer is used as 1-based.
			for (int i = 1; i <= cnt; i++)
			{
				s += ((InDesign.Character)o[i]).Contents;
			}
			// The ellipsis is added only when the cap actually cut the text short.
			if (cnt < o.Count)
				s += "...";

			return $"Characters (c7rs) [{o.Count}] {s}";
		}
		static string PrintLine(InDesign.CharacterStyle o) => $"CharacterStyle (c12e): {o.Name}";
		static string PrintLine(InDesign.CharacterStyles o) => $"CharacterStyles (c13s) [{o.Count}]";
		static string PrintLine(InDesign.Color o) => $"Color (c3r): {o.Name}";
		static string PrintLine(InDesign.Colors o) => $"Colors (c4s) [{o.Count}]";
		static string PrintLine(InDesign.Column o) => $"Column (c4n): {o.Index}={PrintLine(o.Contents)}";
		static string PrintLine(InDesign.Columns o) => $"Columns (c4ns) [{o.Count}]";
		static string PrintLine(InDesign.Condition o) => $"Condition (c7n): Index={o.Index}, Name={o.Name}";
		static string PrintLine(InDesign.Conditions o) => $"Conditions (c7ns) [{o.Count}]";
		/// <summary>
		/// Saved is tested first, so a saved document always prints FullName even if it is also
		/// Converted. The saved form writes "(d6t) :" with a space before the colon, unlike the
		/// other two forms.
		/// </summary>
		static string PrintLine(InDesign.Document o)
		{
			if (o.Saved)
				return $"Document (d6t) : {o.FullName}";
			if (o.Converted)
				return $"Document (d6t): (Converted) {(ErrorTrapper(() => $"{o.FilePath}\\{o.Name}"))}";
			return $"Document (d6t): (Unsaved) {(ErrorTrapper(() => $"{o.FilePath}\\{o.Name}"))}";
		}
		static string PrintLine(InDesign.Documents o) => $"Documents (d7s) [{o.Count}]";
		static string PrintLine(InDesign.DocumentPreference o) => $"DocumentPreference (d16e): Orientation={o.PageOrientation}; Width={o.PageWidth}; Height={o.PageHeight}";
		static string PrintLine(InDesign.DocumentPreset o) => $"DocumentPreset (d12t) : {o.Name}";
		static string PrintLine(InDesign.DocumentPresets o) => $"DocumentPresets (d13s) [{o.Count}]";
		static string PrintLine(InDesign.EPS o) => $"EPS (eps): Label={o.Label}; Link={o.ItemLink.Name}";
		static string PrintLine(InDesign.Event o) => $"Event (e3t): EventPhase={o.EventPhase}; EventType={o.EventType}";
		static string PrintLine(InDesign.Events o) => $"Events (e4s) [{o.Count}]";
		static string PrintLine(InDesign.EventListener o) => $"EventListener (e11r): Name={o.Name}; Label={o.Label}; Type={o.EventType}";
		static string PrintLine(InDesign.EventListeners o) => $"EventListeners (e12s) [{o.Count}]";
		/// <summary>
		/// The three flags are rendered with ToString, giving their boolean text.
		/// </summary>
		static string PrintLine(InDesign.FindChangeTextOption o) => $"FindChangeTextOption (f18n): CaseSensitive={o.CaseSensitive.ToString()}; SearchBackwards={o.SearchBackwards.ToString()}; WholeWord={o.WholeWord.ToString()}";
		static string PrintLine(InDesign.Font o) => $"Font (f2t): {o.Name}";
		static string PrintLine(InDesign.Fonts o) => $"Fonts (f3s) [{o.Count}]";
		static string PrintLine(InDesign.Graphic o) => $"Graphic (g5c): {o.Label}";
		static string PrintLine(InDesign.Graphics o) => $"Graphics (g6s) [{o.Count}]";
		static string PrintLine(InDesign.GraphicLine o) => $"GraphicLine (g9e): {o.Label}";
		static string PrintLine(InDesign.GridPreference o) => $"GridPreference (g11e): BaselineDivision={o.BaselineDivision}";
		static string PrintLine(InDesign.Group o) => $"Group (g3p): {o.Name}";
		static string PrintLine(InDesign.Groups o) => $"Groups (g4s) [{o.Count}]";
		/// <summary>
		/// Prints IDContents() through PrintShortString instead of the raw Contents.
		/// </summary>
		static string PrintLine(InDesign.HiddenText o) => $"HiddenText (h8t): {PrintShortString(o.IDContents())}";
		static string PrintLine(InDesign.HiddenTexts o) => $"HiddenTexts (h9s) [{o.Count}]";
		static string PrintLine(InDesign.Image o) => $"Image (i3e): Label={o.Label}; Link={o.ItemLink.Name}";
		static string PrintLine(InDesign.Images o) => $"Images (i4s) [{o.Count}]";
		static string PrintLine(InDesign.ImportedPage o) => $"ImportedPage (i10e): Label={o.Label}; Link={o.ItemLink.Name}";
		/// <summary>
		/// Index and HorizontalOffset are read directly. Only Baseline is read inside a lambda
		/// passed to ErrorTrapper.
		/// </summary>
		static string PrintLine(InDesign.InsertionPoint o)
		{
			try
			{
				return $"InsertionPoint (i12t): Index={o.Index}; HorizontalOffset={o.HorizontalOffset}; Baseline={ErrorTrapper(() => PrintLine(o.Baseline))}";
			}
			catch (COMException comex)
			{
				// Either of these two COM error codes yields the same line with the Index and
				// "Overset". Index is read again inside the catch. Any other COMException is
				// rethrown with a bare throw, which keeps its original stack trace.
				if (comex.ErrorCode == 30615)
					return $"InsertionPoint (i12t): Index={o.Index}; Overset";
				if (comex.ErrorCode == 30614)
					return $"InsertionPoint (i12t): Index={o.Index}; Overset";
				throw;
			}
		}
		static string PrintLine(InDesign.InsertionPoints o) => $"InsertionPoints (i13s) [{o.Count}]";
		/// <summary>
		/// JPEGExportRange is passed back into PrintLine, so its text comes from whichever overload
		/// matches its type.
		/// </summary>
		static string PrintLine(InDesign.JPEGExportPreference o) => $"JPEGExportPreference (j18e) : PageString={o.PageString}; JPEGExportRange={PrintLine(o.JPEGExportRange)}";
		static string PrintLine(InDesign.KinsokuTable o) => $"KinsokuTable (k10e): {o.Name}";
		static string PrintLine(InDesign.KinsokuTables o) => $"KinsokuTables (k11s) [{o.Count}]";
		static string PrintLine(InDesign.LanguageWithVendors o) => $"LanguageWithVendors (l17s): {o.Name} ({o.IcuLocaleName})";
		static string PrintLine(InDesign.Layer o) => $"Layer (l3r): {o.Name}";
		static string PrintLine(InDesign.Layers o) => $"Layers (l4s) [{o.Count}]";
		static string PrintLine(InDesign.LayoutWindow o) => $"LayoutWindow (l10w): {o.Name}";
		static string PrintLine(InDesign.Library o) => $"Library (l5y): {o.Name}";
		static string PrintLine(InDesign.Libraries o) => $"Libraries (l7s) [{o.Count}]";
		static string PrintLine(InDesign.LibraryPanel o) => $"LibraryPanel (l10l): {o.Name}";
		static string PrintLine(InDesign.Line o) => $"Line (l2e): {PrintLine(o.Contents)}";
		static string PrintLine(InDesign.Lines o) => $"Lines (l2es) [{o.Count}]";
		/// <summary>
		/// A null Link keeps its label and prints "(null)" instead of throwing on Name.
		/// </summary>
		static string PrintLine(InDesign.Link o) { if (o == null) return "Link (l2k): (null)"; return $"Link (l2k): {o.Name}"; }
		static string PrintLine(InDesign.Links o) => $"Links (l2ks) [{o.Count}]";
		static string PrintLine(InDesign.MarginPreference o) => $"MarginPreference (m14e): Top={o.Top}; Bottom={o.Bottom}; Left/Inside={o.Left}; Right/Outside={o.Right}";
		static string PrintLine(InDesign.MasterSpread o) => $"MasterSpread (m10d): {o.Name}";
		static string PrintLine(InDesign.MasterSpreads o) => $"MasterSpreads (m11s) [{o.Count}]";
		/// <summary>
		/// The applied style is cast to CharacterStyle and its Name read inside a lambda given to
		/// ErrorTrapper, so both steps are deferred to that helper. The paragraph-style variant
		/// below follows the same pattern. NestedGrepStyle, in contrast, does the same cast
		/// directly with no wrapper.
		/// </summary>
		static string PrintLine(InDesign.MatchCharacterStylePreference o) => $"MatchCharacterStylePreference (mc26e): { ErrorTrapper(() => ((InDesign.CharacterStyle)o.AppliedCharacterStyle).Name) }";
		static string PrintLine(InDesign.MatchParagraphStylePreference o) => $"MatchParagraphStylePreference (mp26e): { ErrorTrapper(() => ((InDesign.ParagraphStyle)o.AppliedParagraphStyle).Name) }";
		static string PrintLine(InDesign.NestedGrepStyle o) => $"NestedGrepStyle (n13e): {((InDesign.CharacterStyle)o.AppliedCharacterStyle).Name},{o.GrepExpression};";
		static string PrintLine(InDesign.NestedGrepStyles o) => $"NestedGrepStyles (n14s) [{o.Count}]";
		static string PrintLine(InDesign.Note o) => $"Note (n2e): {o.Name}";
		/// <summary>
		/// For a one-element collection, the line also shows the element itself, fetched with
		/// FirstItem() and printed by PrintLine. Count 1 gives "Objects (o5s) [1]: " followed by
		/// that element's line. Counts of 0 or 3 give only the bracketed count.
		/// </summary>
		static string PrintLine(InDesign.Objects o)
		{
			string s = $"Objects (o5s) [{o.Count}]";
			if (o.Count == 1)
				s += ": " + PrintLine(o.FirstItem());
			return s;
		}
		/// <summary>
		/// The null guards differ by type. ObjectStyle keeps a label before "(null)", while Page
		/// returns a bare "(null)" just as the dispatcher does.
		/// </summary>
		static string PrintLine(InDesign.ObjectStyle o) { if (o == null) return "ObjectStyle: (null)"; return $"ObjectStyle (o9e): {o.Name}"; }
		static string PrintLine(InDesign.ObjectStyles o) => $"ObjectStyles (o10s) [{o.Count}]";
		static string PrintLine(InDesign.Page o) { if (o == null) return "(null)"; return $"Page (p2e): {o.Name}"; }
		static string PrintLine(InDesign.PageItems o) => $"PageItems (p7s) [{o.Count}]";
		static string PrintLine(InDesign.Pages o) => $"Pages (p3s) [{o.Count}]";
		static string PrintLine(InDesign.Panel o) => $"Panel (p3l): {o.Name}";
		static string PrintLine(InDesign.Panels o) => $"Panels (p4s) [{o.Count}]";
		static string PrintLine(InDesign.Paragraph o) => $"Paragraph (p7h): {PrintLine(o.Contents)}";
		static string PrintLine(InDesign.Paragraphs o) => $"Paragraphs (p8s) [{o.Count}]";
		static string PrintLine(InDesign.ParagraphStyle o) => $"ParagraphStyle (p12e): {o.Name}";
		static string PrintLine(InDesign.ParagraphStyles o) => $"ParagraphStyles (p13s) [{o.Count}]";
		static string PrintLine(InDesign.PDF o)
		{
			// When ItemLink is null, its name is replaced by "(null)" before formatting.
			string s = (o.ItemLink != null) ? o.ItemLink.Name : "(null)";
			return $"PDF (pdf): Label={o.Label}; Link={s}";
		}
		static string PrintLine(InDesign.PDFPlacePreference o) => $"PDFPlacePreference (p16e): PageNumber={o.PageNumber}; PDFCrop={o.PDFCrop}";
		static string PrintLine(InDesign.PDFExportPreference o) => $"PDFExportPreference (p17e) : PageRange={o.PageRange}; AcrobatCompatibility={o.AcrobatCompatibility}; StandardsCompliance={o.StandardsCompliance}";
		static string PrintLine(InDesign.Polygon o) => $"Polygon (p5n): {o.Name}";
		static string PrintLine(InDesign.Polygons o) => $"Polygons (p6n) [{o.Count}]";
		static string PrintLine(InDesign.Preferences o) => $"Preferences (p9s) [{o.Count}]";
		static string PrintLine(InDesign.Rectangle o) => $"Rectangle (r7e): {o.Name}";
		static string PrintLine(InDesign.Rectangles o) => $"Rectangles (r8s) [{o.Count}]";
		static string PrintLine(InDesign.Row o) => $"Row (row): {o.Index}={PrintLine(o.Contents)}";
		static string PrintLine(InDesign.Rows o) => $"Rows (r2s) [{o.Count}]";
		/// <summary>
		/// Spread is identified through the IDName() extension rather than a property of its own.
		/// </summary>
		static string PrintLine(InDesign.Spread o) => $"Spread (s4d): {o.IDName()}";
		static string PrintLine(InDesign.Story o) => $"Story (s3y): {PrintLine(o.Contents)}";
		static string PrintLine(InDesign.Stories o) => $"Stories (s5s) [{o.Count}]";
		static string PrintLine(InDesign.StrokeStyle o) => $"StrokeStyle (s93): {o.Name}";
		static string PrintLine(InDesign.StrokeStyles o) => $"StrokeStyles (s10s) [{o.Count}]";
		static string PrintLine(InDesign.Swatch o) => $"Swatch (s4h): {o.Name}";
		static string PrintLine(InDesign.Swatches o) => $"Swatches (s6s) [{o.Count}]";
		/// <summary>
		/// The header shows body rows by columns. For example, a table with 3 body rows and 2
		/// columns starts "Table (t3e) [3x2]: ".
		/// </summary>
		static string PrintLine(InDesign.Table o)
		{
			string s = $"Table (t3e) [{o.BodyRowCount}x{o.ColumnCount}]: ";
			// Name is preferred, then Label. Only when both are empty are the contents rendered
			// through PrintItem.
			if (o.Name.Length > 0)
				return s + o.Name;
			if (o.Label.Length > 0)
				return s + o.Label;
			return s + PrintItem(o.Contents);
		}
		static string PrintLine(InDesign.Tables o) => $"Tables (t4s) [{o.Count}]";
		static string PrintLine(InDesign.TabStop o) => $"TabStop (t5p): {o.Alignment} {o.Position}";
		static string PrintLine(InDesign.TabStops o) => $"TabStops (t6s) [{o.Count}]";
		static string PrintLine(InDesign.TableStyle o) => $"TableStyle (t8e): {o.Name}";
		static string PrintLine(InDesign.TaggedTextImportPreference o) => $"TaggedTextImportPreference (t25e): StyleConflict={o.StyleConflict}";
		static string PrintLine(InDesign.Text o) => $"Text (t2t): {PrintLine(o.Contents)}";
		static string PrintLine(InDesign.TextColumn o) => $"TextColumn (t8n): {PrintLine(o.Contents)}";
		static string PrintLine(InDesign.TextColumns o) => $"TextColumns (t9s) [{o.Count}]";
		/// <summary>
		/// Both applied styles go through PrintItem rather than PrintLine.
		/// </summary>
		static string PrintLine(InDesign.TextDefault o) => $"TextDefault (t9t) : AppliedParagraphStyle={PrintItem(o.AppliedParagraphStyle)}; AppliedCharacterStyle={PrintItem(o.AppliedCharacterStyle)}";
		static string PrintLine(InDesign.TextFrame o) => $"TextFrame (t7e): {o.Label}";
		/// <summary>
		/// InsetSpacing is passed back into PrintLine, so its rendering follows whichever overload
		/// matches its runtime or static type.
		/// </summary>
		static string PrintLine(InDesign.TextFramePreference o) => $"TextFramePreference (t17e): InsetSpacing={PrintLine(o.InsetSpacing)}; FirstBaselineOffset={o.FirstBaselineOffset}";
		static string PrintLine(InDesign.TextFrames o) => $"TextFrames (t8s) [{o.Count}]";
		static string PrintLine(InDesign.Texts o) => $"Texts (te2s) [{o.Count}]";
		static string PrintLine(InDesign.TextPath o) => $"TextPath (t6h): {PrintLine(o.Contents)}";
		static string PrintLine(InDesign.TextPaths o) => $"TextPaths (t7s) [{o.Count}]";
		static string PrintLine(InDesign.TextStyleRange o) => $"TextStyleRange (t12e): {PrintLine(o.Contents)}";
		static string PrintLine(InDesign.TextStyleRanges o) => $"TextStyleRanges (t13s) [{o.Count}]";
		/// <summary>
		/// The variable name is shortened through PrintShortString before being shown.
		/// </summary>
		static string PrintLine(InDesign.TextVariable o) => $"TextVariable (t10e): {PrintShortString(o.Name)}";
		static string PrintLine(InDesign.TextVariables o) => $"TextVariables (t11s) [{o.Count}]";
		/// <summary>
		/// Both values are passed back into PrintLine, so each is rendered by the overload or
		/// dispatch case that matches it.
		/// </summary>
		static string PrintLine(InDesign.TextWrapPreference o) => $"TextWrapPreference (t16e) : TextWrapMode={PrintLine(o.TextWrapMode)}; TextWrapOffset={PrintLine(o.TextWrapOffset)}";
		#endregion
	}
}
