/*
 * Gives each InDesign scripting collection a set of typed extension methods, so callers get
 * elements of the concrete element type instead of the untyped object the COM collection returns.
 * For most collections, each method forwards to the collection's own FirstItem, indexer, LastItem,
 * NextItem or PreviousItem member and casts the result. The list and enumerable conversions hand
 * the collection to ListUtilities with the element type as the generic argument. Graphics and
 * Objects return object without a cast, and Texts and TextStyleRanges also copy an ItemByRange
 * result into a typed List. The TextFrames methods wrap each frame in an IDTextFrame and unwrap it
 * with GetBackingTextFrame before passing it back to the collection, and no method keeps state
 * between calls.
 */
using System;
using System.Collections.Generic;
using InDesign;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Extensions
{
	/// <summary>
	/// Extension helper methods for InDesignCollections
	/// </summary>
	public static class IDCollectionExtensions
	{
		/// <summary>
		/// Casts the collection's FirstItem result to Asset and adds no check of its own. Whatever
		/// FirstItem returns or throws reaches the caller, a null result stays null, and an element
		/// of another type makes the cast throw InvalidCastException. Because this is an extension
		/// method, it can also be called on a null collection reference, and then o.FirstItem()
		/// throws NullReferenceException.
		/// </summary>
		public static InDesign.Asset IDFirst(this InDesign.Assets o) { return (InDesign.Asset)o.FirstItem(); }
		/// <summary>
		/// The index is handed to the collection indexer unchanged as object, so the caller may
		/// pass any key kind that indexer accepts. An int such as 1 arrives boxed, and its meaning
		/// is whatever the indexer gives it.
		/// </summary>
		public static InDesign.Asset IDItem(this InDesign.Assets o, object i) { return (InDesign.Asset)o[i]; }
		/// <summary>
		/// Same cast pattern as IDFirst, but over LastItem. It is the natural starting point for a
		/// backward walk with IDPrevious.
		/// </summary>
		public static InDesign.Asset IDLast(this InDesign.Assets o) { return (InDesign.Asset)o.LastItem(); }
		/// <summary>
		/// i is the reference element given to NextItem, and only the neighbour that comes back is
		/// cast to Asset. The parameter type keeps callers from passing an element of another
		/// collection type at compile time.
		/// </summary>
		public static InDesign.Asset IDNext(this InDesign.Assets o, InDesign.Asset i) { return (InDesign.Asset)o.NextItem(i); }
		/// <summary>
		/// Mirrors IDNext through PreviousItem, with the same null and cast behaviour as IDFirst.
		/// </summary>
		public static InDesign.Asset IDPrevious(this InDesign.Assets o, InDesign.Asset i) { return (InDesign.Asset)o.PreviousItem(i); }
		/// <summary>
		/// Delegates to ListUtilities.IDItemToList with Asset as the type argument. The whole
		/// collection is passed, so the copying and the order of the list are decided there, not in
		/// this class.
		/// </summary>
		public static List<InDesign.Asset> IDToList(this InDesign.Assets o) { return ListUtilities.IDItemToList<InDesign.Asset>(o); }
		/// <summary>
		/// Most collections below repeat this six-method set with only the collection and element
		/// types changed; exceptions are noted where they occur. IDFirst for Books casts to Book
		/// and behaves like the Asset version.
		/// </summary>
		public static InDesign.Book IDFirst(this InDesign.Books o) { return (InDesign.Book)o.FirstItem(); }
		public static InDesign.Book IDItem(this InDesign.Books o, object i) { return (InDesign.Book)o[i]; }
		public static InDesign.Book IDLast(this InDesign.Books o) { return (InDesign.Book)o.LastItem(); }
		public static InDesign.Book IDNext(this InDesign.Books o, InDesign.Book i) { return (InDesign.Book)o.NextItem(i); }
		public static InDesign.Book IDPrevious(this InDesign.Books o, InDesign.Book i) { return (InDesign.Book)o.PreviousItem(i); }
		public static List<InDesign.Book> IDToList(this InDesign.Books o) { return ListUtilities.IDItemToList<InDesign.Book>(o); }
		/// <summary>
		/// The cast target is BookContent, which is distinct from the Book type used just above. A
		/// result from BookContents is therefore never returned typed as Book.
		/// </summary>
		public static InDesign.BookContent IDFirst(this InDesign.BookContents o) { return (InDesign.BookContent)o.FirstItem(); }
		public static InDesign.BookContent IDItem(this InDesign.BookContents o, object i) { return (InDesign.BookContent)o[i]; }
		public static InDesign.BookContent IDLast(this InDesign.BookContents o) { return (InDesign.BookContent)o.LastItem(); }
		public static InDesign.BookContent IDNext(this InDesign.BookContents o, InDesign.BookContent i) { return (InDesign.BookContent)o.NextItem(i); }
		public static InDesign.BookContent IDPrevious(this InDesign.BookContents o, InDesign.BookContent i) { return (InDesign.BookContent)o.PreviousItem(i); }
		public static List<InDesign.BookContent> IDToList(this InDesign.BookContents o) { return ListUtilities.IDItemToList<InDesign.BookContent>(o); }
		/// <summary>
		/// Cells follows the Assets pattern. The int or other key passed to IDItem reaches the
		/// Cells indexer unchanged, so its meaning comes from that indexer.
		/// </summary>
		public static InDesign.Cell IDFirst(this InDesign.Cells o) { return (InDesign.Cell)o.FirstItem(); }
		public static InDesign.Cell IDItem(this InDesign.Cells o, object i) { return (InDesign.Cell)o[i]; }
		public static InDesign.Cell IDLast(this InDesign.Cells o) { return (InDesign.Cell)o.LastItem(); }
		public static InDesign.Cell IDNext(this InDesign.Cells o, InDesign.Cell i) { return (InDesign.Cell)o.NextItem(i); }
		public static InDesign.Cell IDPrevious(this InDesign.Cells o, InDesign.Cell i) { return (InDesign.Cell)o.PreviousItem(i); }
		public static List<InDesign.Cell> IDToList(this InDesign.Cells o) { return ListUtilities.IDItemToList<InDesign.Cell>(o); }
		/// <summary>
		/// Changes is one of two collections here that also offer enumerable conversions next to
		/// the list conversion.
		/// </summary>
		public static InDesign.Change IDFirst(this InDesign.Changes o) { return (InDesign.Change)o.FirstItem(); }
		public static InDesign.Change IDItem(this InDesign.Changes o, object i) { return (InDesign.Change)o[i]; }
		public static InDesign.Change IDLast(this InDesign.Changes o) { return (InDesign.Change)o.LastItem(); }
		public static InDesign.Change IDNext(this InDesign.Changes o, InDesign.Change i) { return (InDesign.Change)o.NextItem(i); }
		public static InDesign.Change IDPrevious(this InDesign.Changes o, InDesign.Change i) { return (InDesign.Change)o.PreviousItem(i); }
		/// <summary>
		/// Returns what ListUtilities.IDItemToEnumerable yields for Change. Whether items are
		/// fetched lazily or all at once is decided in that helper, not here.
		/// </summary>
		public static IEnumerable<InDesign.Change> IDToEnumerable(this InDesign.Changes o) { return ListUtilities.IDItemToEnumerable<InDesign.Change>(o); }
		/// <summary>
		/// Only Changes gets a reversed enumerable in this class. It hands the same collection to
		/// IDItemToEnumerableReversed, which controls the order and timing of the reads.
		/// </summary>
		public static IEnumerable<InDesign.Change> IDToEnumerableReversed(this InDesign.Changes o) { return ListUtilities.IDItemToEnumerableReversed<InDesign.Change>(o); }
		/// <summary>
		/// The List form sits alongside both enumerable forms, so callers of Changes can choose a
		/// materialised list or an enumerable over the same collection.
		/// </summary>
		public static List<InDesign.Change> IDToList(this InDesign.Changes o) { return ListUtilities.IDItemToList<InDesign.Change>(o); }
		/// <summary>
		/// Characters uses the standard pattern. Each accessor casts to Character, so callers can
		/// use Character members without a further cast.
		/// </summary>
		public static InDesign.Character IDFirst(this InDesign.Characters o) { return (InDesign.Character)o.FirstItem(); }
		public static InDesign.Character IDItem(this InDesign.Characters o, object i) { return (InDesign.Character)o[i]; }
		public static InDesign.Character IDLast(this InDesign.Characters o) { return (InDesign.Character)o.LastItem(); }
		public static InDesign.Character IDNext(this InDesign.Characters o, InDesign.Character i) { return (InDesign.Character)o.NextItem(i); }
		public static InDesign.Character IDPrevious(this InDesign.Characters o, InDesign.Character i) { return (InDesign.Character)o.PreviousItem(i); }
		public static List<InDesign.Character> IDToList(this InDesign.Characters o) { return ListUtilities.IDItemToList<InDesign.Character>(o); }
		/// <summary>
		/// CharacterStyles casts to CharacterStyle. IDNext and IDPrevious take a CharacterStyle as
		/// the reference element for NextItem and PreviousItem.
		/// </summary>
		public static InDesign.CharacterStyle IDFirst(this InDesign.CharacterStyles o) { return (InDesign.CharacterStyle)o.FirstItem(); }
		public static InDesign.CharacterStyle IDItem(this InDesign.CharacterStyles o, object i) { return (InDesign.CharacterStyle)o[i]; }
		public static InDesign.CharacterStyle IDLast(this InDesign.CharacterStyles o) { return (InDesign.CharacterStyle)o.LastItem(); }
		public static InDesign.CharacterStyle IDNext(this InDesign.CharacterStyles o, InDesign.CharacterStyle i) { return (InDesign.CharacterStyle)o.NextItem(i); }
		public static InDesign.CharacterStyle IDPrevious(this InDesign.CharacterStyles o, InDesign.CharacterStyle i) { return (InDesign.CharacterStyle)o.PreviousItem(i); }
		public static List<InDesign.CharacterStyle> IDToList(this InDesign.CharacterStyles o) { return ListUtilities.IDItemToList<InDesign.CharacterStyle>(o); }
		/// <summary>
		/// Colors returns the Color element type. The list form goes through the shared
		/// ListUtilities helper like the other typed collections.
		/// </summary>
		public static InDesign.Color IDFirst(this InDesign.Colors o) { return (InDesign.Color)o.FirstItem(); }
		public static InDesign.Color IDItem(this InDesign.Colors o, object i) { return (InDesign.Color)o[i]; }
		public static InDesign.Color IDLast(this InDesign.Colors o) { return (InDesign.Color)o.LastItem(); }
		public static InDesign.Color IDNext(this InDesign.Colors o, InDesign.Color i) { return (InDesign.Color)o.NextItem(i); }
		public static InDesign.Color IDPrevious(this InDesign.Colors o, InDesign.Color i) { return (InDesign.Color)o.PreviousItem(i); }
		public static List<InDesign.Color> IDToList(this InDesign.Colors o) { return ListUtilities.IDItemToList<InDesign.Color>(o); }
		/// <summary>
		/// Conditions casts each result to Condition. Its IDItem passes the index through untouched
		/// like every other IDItem here.
		/// </summary>
		public static InDesign.Condition IDFirst(this InDesign.Conditions o) { return (InDesign.Condition)o.FirstItem(); }
		public static InDesign.Condition IDItem(this InDesign.Conditions o, object i) { return (InDesign.Condition)o[i]; }
		public static InDesign.Condition IDLast(this InDesign.Conditions o) { return (InDesign.Condition)o.LastItem(); }
		public static InDesign.Condition IDNext(this InDesign.Conditions o, InDesign.Condition i) { return (InDesign.Condition)o.NextItem(i); }
		public static InDesign.Condition IDPrevious(this InDesign.Conditions o, InDesign.Condition i) { return (InDesign.Condition)o.PreviousItem(i); }
		public static List<InDesign.Condition> IDToList(this InDesign.Conditions o) { return ListUtilities.IDItemToList<InDesign.Condition>(o); }
		/// <summary>
		/// Documents casts to Document. IDFirst, IDNext and IDLast together allow a forward walk
		/// over the collection without any untyped object in caller code.
		/// </summary>
		public static InDesign.Document IDFirst(this InDesign.Documents o) { return (InDesign.Document)o.FirstItem(); }
		public static InDesign.Document IDItem(this InDesign.Documents o, object i) { return (InDesign.Document)o[i]; }
		public static InDesign.Document IDLast(this InDesign.Documents o) { return (InDesign.Document)o.LastItem(); }
		public static InDesign.Document IDNext(this InDesign.Documents o, InDesign.Document i) { return (InDesign.Document)o.NextItem(i); }
		public static InDesign.Document IDPrevious(this InDesign.Documents o, InDesign.Document i) { return (InDesign.Document)o.PreviousItem(i); }
		public static List<InDesign.Document> IDToList(this InDesign.Documents o) { return ListUtilities.IDItemToList<InDesign.Document>(o); }
		/// <summary>
		/// Fonts casts to Font, with the standard six methods and no extras.
		/// </summary>
		public static InDesign.Font IDFirst(this InDesign.Fonts o) { return (InDesign.Font)o.FirstItem(); }
		public static InDesign.Font IDItem(this InDesign.Fonts o, object i) { return (InDesign.Font)o[i]; }
		public static InDesign.Font IDLast(this InDesign.Fonts o) { return (InDesign.Font)o.LastItem(); }
		public static InDesign.Font IDNext(this InDesign.Fonts o, InDesign.Font i) { return (InDesign.Font)o.NextItem(i); }
		public static InDesign.Font IDPrevious(this InDesign.Fonts o, InDesign.Font i) { return (InDesign.Font)o.PreviousItem(i); }
		public static List<InDesign.Font> IDToList(this InDesign.Fonts o) { return ListUtilities.IDItemToList<InDesign.Font>(o); }
		/// <summary>
		/// GraphicLines casts to GraphicLine. It is a different collection from Graphics below,
		/// which has no typed element.
		/// </summary>
		public static InDesign.GraphicLine IDFirst(this InDesign.GraphicLines o) { return (InDesign.GraphicLine)o.FirstItem(); }
		public static InDesign.GraphicLine IDItem(this InDesign.GraphicLines o, object i) { return (InDesign.GraphicLine)o[i]; }
		public static InDesign.GraphicLine IDLast(this InDesign.GraphicLines o) { return (InDesign.GraphicLine)o.LastItem(); }
		public static InDesign.GraphicLine IDNext(this InDesign.GraphicLines o, InDesign.GraphicLine i) { return (InDesign.GraphicLine)o.NextItem(i); }
		public static InDesign.GraphicLine IDPrevious(this InDesign.GraphicLines o, InDesign.GraphicLine i) { return (InDesign.GraphicLine)o.PreviousItem(i); }
		public static List<InDesign.GraphicLine> IDToList(this InDesign.GraphicLines o) { return ListUtilities.IDItemToList<InDesign.GraphicLine>(o); }
		/// <summary>
		/// Graphics is one of two collections whose accessors return object without a cast, so the
		/// caller has to test or cast the result itself.
		/// </summary>
		public static object IDFirst(this InDesign.Graphics o) { return o.FirstItem(); }
		public static object IDItem(this InDesign.Graphics o, object i) { return o[i]; }
		public static object IDLast(this InDesign.Graphics o) { return o.LastItem(); }
		/// <summary>
		/// The Graphic parameter is still typed and goes to NextItem as is. Only the neighbour that
		/// comes back is left untyped.
		/// </summary>
		public static object IDNext(this InDesign.Graphics o, InDesign.Graphic i) { return o.NextItem(i); }
		public static object IDPrevious(this InDesign.Graphics o, InDesign.Graphic i) { return o.PreviousItem(i); }
		/// <summary>
		/// IDItemToList is called with object as its type argument, matching the untyped accessors
		/// above, so the list holds whatever the collection yields.
		/// </summary>
		public static List<object> IDToList(this InDesign.Graphics o) { return ListUtilities.IDItemToList<object>(o); }
		/// <summary>
		/// Groups returns to the typed pattern and casts each result to Group.
		/// </summary>
		public static InDesign.Group IDFirst(this InDesign.Groups o) { return (InDesign.Group)o.FirstItem(); }
		public static InDesign.Group IDItem(this InDesign.Groups o, object i) { return (InDesign.Group)o[i]; }
		public static InDesign.Group IDLast(this InDesign.Groups o) { return (InDesign.Group)o.LastItem(); }
		public static InDesign.Group IDNext(this InDesign.Groups o, InDesign.Group i) { return (InDesign.Group)o.NextItem(i); }
		public static InDesign.Group IDPrevious(this InDesign.Groups o, InDesign.Group i) { return (InDesign.Group)o.PreviousItem(i); }
		public static List<InDesign.Group> IDToList(this InDesign.Groups o) { return ListUtilities.IDItemToList<InDesign.Group>(o); }
		/// <summary>
		/// HiddenTexts casts to HiddenText and has the standard set.
		/// </summary>
		public static InDesign.HiddenText IDFirst(this InDesign.HiddenTexts o) { return (InDesign.HiddenText)o.FirstItem(); }
		public static InDesign.HiddenText IDItem(this InDesign.HiddenTexts o, object i) { return (InDesign.HiddenText)o[i]; }
		public static InDesign.HiddenText IDLast(this InDesign.HiddenTexts o) { return (InDesign.HiddenText)o.LastItem(); }
		public static InDesign.HiddenText IDNext(this InDesign.HiddenTexts o, InDesign.HiddenText i) { return (InDesign.HiddenText)o.NextItem(i); }
		public static InDesign.HiddenText IDPrevious(this InDesign.HiddenTexts o, InDesign.HiddenText i) { return (InDesign.HiddenText)o.PreviousItem(i); }
		public static List<InDesign.HiddenText> IDToList(this InDesign.HiddenTexts o) { return ListUtilities.IDItemToList<InDesign.HiddenText>(o); }
		/// <summary>
		/// InsertionPoints casts to InsertionPoint. IDNext and IDPrevious take an InsertionPoint as
		/// the reference element.
		/// </summary>
		public static InDesign.InsertionPoint IDFirst(this InDesign.InsertionPoints o) { return (InDesign.InsertionPoint)o.FirstItem(); }
		public static InDesign.InsertionPoint IDItem(this InDesign.InsertionPoints o, object i) { return (InDesign.InsertionPoint)o[i]; }
		public static InDesign.InsertionPoint IDLast(this InDesign.InsertionPoints o) { return (InDesign.InsertionPoint)o.LastItem(); }
		public static InDesign.InsertionPoint IDNext(this InDesign.InsertionPoints o, InDesign.InsertionPoint i) { return (InDesign.InsertionPoint)o.NextItem(i); }
		public static InDesign.InsertionPoint IDPrevious(this InDesign.InsertionPoints o, InDesign.InsertionPoint i) { return (InDesign.InsertionPoint)o.PreviousItem(i); }
		public static List<InDesign.InsertionPoint> IDToList(this InDesign.InsertionPoints o) { return ListUtilities.IDItemToList<InDesign.InsertionPoint>(o); }
		/// <summary>
		/// KinsokuTables casts to KinsokuTable and follows the standard set unchanged.
		/// </summary>
		public static InDesign.KinsokuTable IDFirst(this InDesign.KinsokuTables o) { return (InDesign.KinsokuTable)o.FirstItem(); }
		public static InDesign.KinsokuTable IDItem(this InDesign.KinsokuTables o, object i) { return (InDesign.KinsokuTable)o[i]; }
		public static InDesign.KinsokuTable IDLast(this InDesign.KinsokuTables o) { return (InDesign.KinsokuTable)o.LastItem(); }
		public static InDesign.KinsokuTable IDNext(this InDesign.KinsokuTables o, InDesign.KinsokuTable i) { return (InDesign.KinsokuTable)o.NextItem(i); }
		public static InDesign.KinsokuTable IDPrevious(this InDesign.KinsokuTables o, InDesign.KinsokuTable i) { return (InDesign.KinsokuTable)o.PreviousItem(i); }
		public static List<InDesign.KinsokuTable> IDToList(this InDesign.KinsokuTables o) { return ListUtilities.IDItemToList<InDesign.KinsokuTable>(o); }
		/// <summary>
		/// LayoutWindows casts to LayoutWindow and follows the same pattern.
		/// </summary>
		public static InDesign.LayoutWindow IDFirst(this InDesign.LayoutWindows o) { return (InDesign.LayoutWindow)o.FirstItem(); }
		public static InDesign.LayoutWindow IDItem(this InDesign.LayoutWindows o, object i) { return (InDesign.LayoutWindow)o[i]; }
		public static InDesign.LayoutWindow IDLast(this InDesign.LayoutWindows o) { return (InDesign.LayoutWindow)o.LastItem(); }
		public static InDesign.LayoutWindow IDNext(this InDesign.LayoutWindows o, InDesign.LayoutWindow i) { return (InDesign.LayoutWindow)o.NextItem(i); }
		public static InDesign.LayoutWindow IDPrevious(this InDesign.LayoutWindows o, InDesign.LayoutWindow i) { return (InDesign.LayoutWindow)o.PreviousItem(i); }
		public static List<InDesign.LayoutWindow> IDToList(this InDesign.LayoutWindows o) { return ListUtilities.IDItemToList<InDesign.LayoutWindow>(o); }
		/// <summary>
		/// The element type is not always the collection name without its final s: Libraries casts
		/// to Library here, and Stories casts to Story further down.
		/// </summary>
		public static InDesign.Library IDFirst(this InDesign.Libraries o) { return (InDesign.Library)o.FirstItem(); }
		public static InDesign.Library IDItem(this InDesign.Libraries o, object i) { return (InDesign.Library)o[i]; }
		public static InDesign.Library IDLast(this InDesign.Libraries o) { return (InDesign.Library)o.LastItem(); }
		public static InDesign.Library IDNext(this InDesign.Libraries o, InDesign.Library i) { return (InDesign.Library)o.NextItem(i); }
		public static InDesign.Library IDPrevious(this InDesign.Libraries o, InDesign.Library i) { return (InDesign.Library)o.PreviousItem(i); }
		public static List<InDesign.Library> IDToList(this InDesign.Libraries o) { return ListUtilities.IDItemToList<InDesign.Library>(o); }
		/// <summary>
		/// Lines casts to Line and follows the standard pattern.
		/// </summary>
		public static InDesign.Line IDFirst(this InDesign.Lines o) { return (InDesign.Line)o.FirstItem(); }
		public static InDesign.Line IDItem(this InDesign.Lines o, object i) { return (InDesign.Line)o[i]; }
		public static InDesign.Line IDLast(this InDesign.Lines o) { return (InDesign.Line)o.LastItem(); }
		public static InDesign.Line IDNext(this InDesign.Lines o, InDesign.Line i) { return (InDesign.Line)o.NextItem(i); }
		public static InDesign.Line IDPrevious(this InDesign.Lines o, InDesign.Line i) { return (InDesign.Line)o.PreviousItem(i); }
		public static List<InDesign.Line> IDToList(this InDesign.Lines o) { return ListUtilities.IDItemToList<InDesign.Line>(o); }
		/// <summary>
		/// MasterSpreads casts to MasterSpread, a type separate from the Spread used by Spreads
		/// below.
		/// </summary>
		public static InDesign.MasterSpread IDFirst(this InDesign.MasterSpreads o) { return (InDesign.MasterSpread)o.FirstItem(); }
		public static InDesign.MasterSpread IDItem(this InDesign.MasterSpreads o, object i) { return (InDesign.MasterSpread)o[i]; }
		public static InDesign.MasterSpread IDLast(this InDesign.MasterSpreads o) { return (InDesign.MasterSpread)o.LastItem(); }
		public static InDesign.MasterSpread IDNext(this InDesign.MasterSpreads o, InDesign.MasterSpread i) { return (InDesign.MasterSpread)o.NextItem(i); }
		public static InDesign.MasterSpread IDPrevious(this InDesign.MasterSpreads o, InDesign.MasterSpread i) { return (InDesign.MasterSpread)o.PreviousItem(i); }
		public static List<InDesign.MasterSpread> IDToList(this InDesign.MasterSpreads o) { return ListUtilities.IDItemToList<InDesign.MasterSpread>(o); }
		/// <summary>
		/// MojikumiTables casts to MojikumiTable and follows the standard six methods.
		/// </summary>
		public static InDesign.MojikumiTable IDFirst(this InDesign.MojikumiTables o) { return (InDesign.MojikumiTable)o.FirstItem(); }
		public static InDesign.MojikumiTable IDItem(this InDesign.MojikumiTables o, object i) { return (InDesign.MojikumiTable)o[i]; }
		public static InDesign.MojikumiTable IDLast(this InDesign.MojikumiTables o) { return (InDesign.MojikumiTable)o.LastItem(); }
		public static InDesign.MojikumiTable IDNext(this InDesign.MojikumiTables o, InDesign.MojikumiTable i) { return (InDesign.MojikumiTable)o.NextItem(i); }
		public static InDesign.MojikumiTable IDPrevious(this InDesign.MojikumiTables o, InDesign.MojikumiTable i) { return (InDesign.MojikumiTable)o.PreviousItem(i); }
		public static List<InDesign.MojikumiTable> IDToList(this InDesign.MojikumiTables o) { return ListUtilities.IDItemToList<InDesign.MojikumiTable>(o); }
		/// <summary>
		/// NamedGrids casts to NamedGrid and follows the standard pattern.
		/// </summary>
		public static InDesign.NamedGrid IDFirst(this InDesign.NamedGrids o) { return (InDesign.NamedGrid)o.FirstItem(); }
		public static InDesign.NamedGrid IDItem(this InDesign.NamedGrids o, object i) { return (InDesign.NamedGrid)o[i]; }
		public static InDesign.NamedGrid IDLast(this InDesign.NamedGrids o) { return (InDesign.NamedGrid)o.LastItem(); }
		public static InDesign.NamedGrid IDNext(this InDesign.NamedGrids o, InDesign.NamedGrid i) { return (InDesign.NamedGrid)o.NextItem(i); }
		public static InDesign.NamedGrid IDPrevious(this InDesign.NamedGrids o, InDesign.NamedGrid i) { return (InDesign.NamedGrid)o.PreviousItem(i); }
		public static List<InDesign.NamedGrid> IDToList(this InDesign.NamedGrids o) { return ListUtilities.IDItemToList<InDesign.NamedGrid>(o); }
		/// <summary>
		/// NestedGrepStyles casts to NestedGrepStyle and follows the standard pattern.
		/// </summary>
		public static InDesign.NestedGrepStyle IDFirst(this InDesign.NestedGrepStyles o) { return (InDesign.NestedGrepStyle)o.FirstItem(); }
		public static InDesign.NestedGrepStyle IDItem(this InDesign.NestedGrepStyles o, object i) { return (InDesign.NestedGrepStyle)o[i]; }
		public static InDesign.NestedGrepStyle IDLast(this InDesign.NestedGrepStyles o) { return (InDesign.NestedGrepStyle)o.LastItem(); }
		public static InDesign.NestedGrepStyle IDNext(this InDesign.NestedGrepStyles o, InDesign.NestedGrepStyle i) { return (InDesign.NestedGrepStyle)o.NextItem(i); }
		public static InDesign.NestedGrepStyle IDPrevious(this InDesign.NestedGrepStyles o, InDesign.NestedGrepStyle i) { return (InDesign.NestedGrepStyle)o.PreviousItem(i); }
		public static List<InDesign.NestedGrepStyle> IDToList(this InDesign.NestedGrepStyles o) { return ListUtilities.IDItemToList<InDesign.NestedGrepStyle>(o); }
		/// <summary>
		/// Notes casts to Note and follows the standard pattern.
		/// </summary>
		public static InDesign.Note IDFirst(this InDesign.Notes o) { return (InDesign.Note)o.FirstItem(); }
		public static InDesign.Note IDItem(this InDesign.Notes o, object i) { return (InDesign.Note)o[i]; }
		public static InDesign.Note IDLast(this InDesign.Notes o) { return (InDesign.Note)o.LastItem(); }
		public static InDesign.Note IDNext(this InDesign.Notes o, InDesign.Note i) { return (InDesign.Note)o.NextItem(i); }
		public static InDesign.Note IDPrevious(this InDesign.Notes o, InDesign.Note i) { return (InDesign.Note)o.PreviousItem(i); }
		public static List<InDesign.Note> IDToList(this InDesign.Notes o) { return ListUtilities.IDItemToList<InDesign.Note>(o); }
		/// <summary>
		/// Objects is the fully untyped case. Both the results and the reference parameters of
		/// IDNext and IDPrevious are object, and nothing is cast anywhere in this group.
		/// </summary>
		public static object IDFirst(this InDesign.Objects o) { return o.FirstItem(); }
		public static object IDItem(this InDesign.Objects o, object i) { return o[i]; }
		public static object IDLast(this InDesign.Objects o) { return o.LastItem(); }
		/// <summary>
		/// Because i is object, any value can be passed at compile time; only NextItem decides
		/// whether it is an acceptable reference element.
		/// </summary>
		public static object IDNext(this InDesign.Objects o, object i) { return o.NextItem(i); }
		public static object IDPrevious(this InDesign.Objects o, object i) { return o.PreviousItem(i); }
		/// <summary>
		/// The list holds plain object elements, the same type ItemByRange in the range methods
		/// below returns as a collection.
		/// </summary>
		public static List<object> IDToList(this InDesign.Objects o) { return ListUtilities.IDItemToList<object>(o); }
		/// <summary>
		/// ObjectStyles goes back to the typed pattern and casts each result to ObjectStyle.
		/// </summary>
		public static InDesign.ObjectStyle IDFirst(this InDesign.ObjectStyles o) { return (InDesign.ObjectStyle)o.FirstItem(); }
		public static InDesign.ObjectStyle IDItem(this InDesign.ObjectStyles o, object i) { return (InDesign.ObjectStyle)o[i]; }
		public static InDesign.ObjectStyle IDLast(this InDesign.ObjectStyles o) { return (InDesign.ObjectStyle)o.LastItem(); }
		public static InDesign.ObjectStyle IDNext(this InDesign.ObjectStyles o, InDesign.ObjectStyle i) { return (InDesign.ObjectStyle)o.NextItem(i); }
		public static InDesign.ObjectStyle IDPrevious(this InDesign.ObjectStyles o, InDesign.ObjectStyle i) { return (InDesign.ObjectStyle)o.PreviousItem(i); }
		public static List<InDesign.ObjectStyle> IDToList(this InDesign.ObjectStyles o) { return ListUtilities.IDItemToList<InDesign.ObjectStyle>(o); }
		/// <summary>
		/// Pages casts to Page and follows the standard pattern.
		/// </summary>
		public static InDesign.Page IDFirst(this InDesign.Pages o) { return (InDesign.Page)o.FirstItem(); }
		public static InDesign.Page IDItem(this InDesign.Pages o, object i) { return (InDesign.Page)o[i]; }
		public static InDesign.Page IDLast(this InDesign.Pages o) { return (InDesign.Page)o.LastItem(); }
		public static InDesign.Page IDNext(this InDesign.Pages o, InDesign.Page i) { return (InDesign.Page)o.NextItem(i); }
		public static InDesign.Page IDPrevious(this InDesign.Pages o, InDesign.Page i) { return (InDesign.Page)o.PreviousItem(i); }
		public static List<InDesign.Page> IDToList(this InDesign.Pages o) { return ListUtilities.IDItemToList<InDesign.Page>(o); }
		/// <summary>
		/// Paragraphs casts to Paragraph. Its IDNext takes a Paragraph as the reference element for
		/// NextItem.
		/// </summary>
		public static InDesign.Paragraph IDFirst(this InDesign.Paragraphs o) { return (InDesign.Paragraph)o.FirstItem(); }
		public static InDesign.Paragraph IDItem(this InDesign.Paragraphs o, object i) { return (InDesign.Paragraph)o[i]; }
		public static InDesign.Paragraph IDLast(this InDesign.Paragraphs o) { return (InDesign.Paragraph)o.LastItem(); }
		public static InDesign.Paragraph IDNext(this InDesign.Paragraphs o, InDesign.Paragraph i) { return (InDesign.Paragraph)o.NextItem(i); }
		public static InDesign.Paragraph IDPrevious(this InDesign.Paragraphs o, InDesign.Paragraph i) { return (InDesign.Paragraph)o.PreviousItem(i); }
		public static List<InDesign.Paragraph> IDToList(this InDesign.Paragraphs o) { return ListUtilities.IDItemToList<InDesign.Paragraph>(o); }
		/// <summary>
		/// ParagraphStyles casts to ParagraphStyle and follows the standard set.
		/// </summary>
		public static InDesign.ParagraphStyle IDFirst(this InDesign.ParagraphStyles o) { return (InDesign.ParagraphStyle)o.FirstItem(); }
		public static InDesign.ParagraphStyle IDItem(this InDesign.ParagraphStyles o, object i) { return (InDesign.ParagraphStyle)o[i]; }
		public static InDesign.ParagraphStyle IDLast(this InDesign.ParagraphStyles o) { return (InDesign.ParagraphStyle)o.LastItem(); }
		public static InDesign.ParagraphStyle IDNext(this InDesign.ParagraphStyles o, InDesign.ParagraphStyle i) { return (InDesign.ParagraphStyle)o.NextItem(i); }
		public static InDesign.ParagraphStyle IDPrevious(this InDesign.ParagraphStyles o, InDesign.ParagraphStyle i) { return (InDesign.ParagraphStyle)o.PreviousItem(i); }
		public static List<InDesign.ParagraphStyle> IDToList(this InDesign.ParagraphStyles o) { return ListUtilities.IDItemToList<InDesign.ParagraphStyle>(o); }
		/// <summary>
		/// Rectangles casts to Rectangle and follows the standard set.
		/// </summary>
		public static InDesign.Rectangle IDFirst(this InDesign.Rectangles o) { return (InDesign.Rectangle)o.FirstItem(); }
		public static InDesign.Rectangle IDItem(this InDesign.Rectangles o, object i) { return (InDesign.Rectangle)o[i]; }
		public static InDesign.Rectangle IDLast(this InDesign.Rectangles o) { return (InDesign.Rectangle)o.LastItem(); }
		public static InDesign.Rectangle IDNext(this InDesign.Rectangles o, InDesign.Rectangle i) { return (InDesign.Rectangle)o.NextItem(i); }
		public static InDesign.Rectangle IDPrevious(this InDesign.Rectangles o, InDesign.Rectangle i) { return (InDesign.Rectangle)o.PreviousItem(i); }
		public static List<InDesign.Rectangle> IDToList(this InDesign.Rectangles o) { return ListUtilities.IDItemToList<InDesign.Rectangle>(o); }
		/// <summary>
		/// Rows casts to Row and follows the standard set.
		/// </summary>
		public static InDesign.Row IDFirst(this InDesign.Rows o) { return (InDesign.Row)o.FirstItem(); }
		public static InDesign.Row IDItem(this InDesign.Rows o, object i) { return (InDesign.Row)o[i]; }
		public static InDesign.Row IDLast(this InDesign.Rows o) { return (InDesign.Row)o.LastItem(); }
		public static InDesign.Row IDNext(this InDesign.Rows o, InDesign.Row i) { return (InDesign.Row)o.NextItem(i); }
		public static InDesign.Row IDPrevious(this InDesign.Rows o, InDesign.Row i) { return (InDesign.Row)o.PreviousItem(i); }
		public static List<InDesign.Row> IDToList(this InDesign.Rows o) { return ListUtilities.IDItemToList<InDesign.Row>(o); }
		/// <summary>
		/// Spreads casts to Spread, distinct from MasterSpread above.
		/// </summary>
		public static InDesign.Spread IDFirst(this InDesign.Spreads o) { return (InDesign.Spread)o.FirstItem(); }
		public static InDesign.Spread IDItem(this InDesign.Spreads o, object i) { return (InDesign.Spread)o[i]; }
		public static InDesign.Spread IDLast(this InDesign.Spreads o) { return (InDesign.Spread)o.LastItem(); }
		public static InDesign.Spread IDNext(this InDesign.Spreads o, InDesign.Spread i) { return (InDesign.Spread)o.NextItem(i); }
		public static InDesign.Spread IDPrevious(this InDesign.Spreads o, InDesign.Spread i) { return (InDesign.Spread)o.PreviousItem(i); }
		public static List<InDesign.Spread> IDToList(this InDesign.Spreads o) { return ListUtilities.IDItemToList<InDesign.Spread>(o); }
		/// <summary>
		/// Stories casts to Story and follows the standard set.
		/// </summary>
		public static InDesign.Story IDFirst(this InDesign.Stories o) { return (InDesign.Story)o.FirstItem(); }
		public static InDesign.Story IDItem(this InDesign.Stories o, object i) { return (InDesign.Story)o[i]; }
		public static InDesign.Story IDLast(this InDesign.Stories o) { return (InDesign.Story)o.LastItem(); }
		public static InDesign.Story IDNext(this InDesign.Stories o, InDesign.Story i) { return (InDesign.Story)o.NextItem(i); }
		public static InDesign.Story IDPrevious(this InDesign.Stories o, InDesign.Story i) { return (InDesign.Story)o.PreviousItem(i); }
		public static List<InDesign.Story> IDToList(this InDesign.Stories o) { return ListUtilities.IDItemToList<InDesign.Story>(o); }
		/// <summary>
		/// StrokeStyles casts to StrokeStyle and follows the standard set.
		/// </summary>
		public static InDesign.StrokeStyle IDFirst(this InDesign.StrokeStyles o) { return (InDesign.StrokeStyle)o.FirstItem(); }
		public static InDesign.StrokeStyle IDItem(this InDesign.StrokeStyles o, object i) { return (InDesign.StrokeStyle)o[i]; }
		public static InDesign.StrokeStyle IDLast(this InDesign.StrokeStyles o) { return (InDesign.StrokeStyle)o.LastItem(); }
		public static InDesign.StrokeStyle IDNext(this InDesign.StrokeStyles o, InDesign.StrokeStyle i) { return (InDesign.StrokeStyle)o.NextItem(i); }
		public static InDesign.StrokeStyle IDPrevious(this InDesign.StrokeStyles o, InDesign.StrokeStyle i) { return (InDesign.StrokeStyle)o.PreviousItem(i); }
		public static List<InDesign.StrokeStyle> IDToList(this InDesign.StrokeStyles o) { return ListUtilities.IDItemToList<InDesign.StrokeStyle>(o); }
		/// <summary>
		/// Tables casts to Table and follows the standard set.
		/// </summary>
		public static InDesign.Table IDFirst(this InDesign.Tables o) { return (InDesign.Table)o.FirstItem(); }
		public static InDesign.Table IDItem(this InDesign.Tables o, object i) { return (InDesign.Table)o[i]; }
		public static InDesign.Table IDLast(this InDesign.Tables o) { return (InDesign.Table)o.LastItem(); }
		public static InDesign.Table IDNext(this InDesign.Tables o, InDesign.Table i) { return (InDesign.Table)o.NextItem(i); }
		public static InDesign.Table IDPrevious(this InDesign.Tables o, InDesign.Table i) { return (InDesign.Table)o.PreviousItem(i); }
		public static List<InDesign.Table> IDToList(this InDesign.Tables o) { return ListUtilities.IDItemToList<InDesign.Table>(o); }
		/// <summary>
		/// TabStops casts to TabStop and follows the standard set.
		/// </summary>
		public static InDesign.TabStop IDFirst(this InDesign.TabStops o) { return (InDesign.TabStop)o.FirstItem(); }
		public static InDesign.TabStop IDItem(this InDesign.TabStops o, object i) { return (InDesign.TabStop)o[i]; }
		public static InDesign.TabStop IDLast(this InDesign.TabStops o) { return (InDesign.TabStop)o.LastItem(); }
		public static InDesign.TabStop IDNext(this InDesign.TabStops o, InDesign.TabStop i) { return (InDesign.TabStop)o.NextItem(i); }
		public static InDesign.TabStop IDPrevious(this InDesign.TabStops o, InDesign.TabStop i) { return (InDesign.TabStop)o.PreviousItem(i); }
		public static List<InDesign.TabStop> IDToList(this InDesign.TabStops o) { return ListUtilities.IDItemToList<InDesign.TabStop>(o); }
		/// <summary>
		/// Texts has a range method in addition to the usual six, declared between IDItem and
		/// IDLast.
		/// </summary>
		public static InDesign.Text IDFirst(this InDesign.Texts o) { return (InDesign.Text)o.FirstItem(); }
		public static InDesign.Text IDItem(this InDesign.Texts o, object i) { return (InDesign.Text)o[i]; }
		/// <summary>
		/// Retrieves a subset of the objects in this collection
		/// </summary>
		/// <param name="from">For objects, specify the first object in the range. For numeric values, specify the lower bound of the range.</param>
		/// <param name="to">For objects, specify the last object in the range. For numeric values, specify the upper bound of the range.</param>
		/// <returns></returns>
		public static List<InDesign.Text> IDItemByRange(this InDesign.Texts o, object from, object to)
		{
			// ItemByRange returns an untyped Objects collection even though it is called on Texts.
			// Each element therefore has to be cast back to Text one at a time, since the
			// collection cannot be handed over as a typed list.
			InDesign.Objects imItems = o.ItemByRange(from, to);
			// A new list is built on every call. Its membership is fixed at that moment and does
			// not follow later changes to the document's text.
			List<InDesign.Text> returnVal = new List<InDesign.Text>();
			// The loop treats the collection as indexed from 1 and runs up to and including Count.
			// For a range of three items the counter takes 1, 2 and 3; when Count is 0 the loop
			// body never runs and an empty list is returned.
			for (int imCounter = 1; imCounter <= imItems.Count; imCounter++)
			{
				// Every element in the range is cast and added, none is skipped, and an element
				// that is not a Text makes the cast throw InvalidCastException.
				returnVal.Add((InDesign.Text)imItems[imCounter]);
			}
			return returnVal;
		}
		/// <summary>
		/// The remaining Texts accessors return to the plain cast pattern.
		/// </summary>
		public static InDesign.Text IDLast(this InDesign.Texts o) { return (InDesign.Text)o.LastItem(); }
		public static InDesign.Text IDNext(this InDesign.Texts o, InDesign.Text i) { return (InDesign.Text)o.NextItem(i); }
		public static InDesign.Text IDPrevious(this InDesign.Texts o, InDesign.Text i) { return (InDesign.Text)o.PreviousItem(i); }
		/// <summary>
		/// The full-collection list still goes through ListUtilities, unlike IDItemByRange, which
		/// copies its range inline.
		/// </summary>
		public static List<InDesign.Text> IDToList(this InDesign.Texts o) { return ListUtilities.IDItemToList<InDesign.Text>(o); }
		/// <summary>
		/// TextColumns casts to TextColumn and follows the standard set.
		/// </summary>
		public static InDesign.TextColumn IDFirst(this InDesign.TextColumns o) { return (InDesign.TextColumn)o.FirstItem(); }
		public static InDesign.TextColumn IDItem(this InDesign.TextColumns o, object i) { return (InDesign.TextColumn)o[i]; }
		public static InDesign.TextColumn IDLast(this InDesign.TextColumns o) { return (InDesign.TextColumn)o.LastItem(); }
		public static InDesign.TextColumn IDNext(this InDesign.TextColumns o, InDesign.TextColumn i) { return (InDesign.TextColumn)o.NextItem(i); }
		public static InDesign.TextColumn IDPrevious(this InDesign.TextColumns o, InDesign.TextColumn i) { return (InDesign.TextColumn)o.PreviousItem(i); }
		public static List<InDesign.TextColumn> IDToList(this InDesign.TextColumns o) { return ListUtilities.IDItemToList<InDesign.TextColumn>(o); }
		/// <summary>
		/// Creates a text frame through the collection's Add method and returns it wrapped in an
		/// IDTextFrame rather than as the raw frame.
		/// </summary>
		public static IDTextFrame IDAdd(this InDesign.TextFrames o)
		{
			// Type.Missing marks the first and third arguments as omitted optional COM parameters,
			// so the application applies its own defaults for them. The second argument is given
			// explicitly as idLocationOptions.idUnknown.
			return new IDTextFrame(o.Add(Type.Missing, InDesign.idLocationOptions.idUnknown, Type.Missing));
		}
		/// <summary>
		/// Unlike the other collections, every TextFrames accessor returns a new IDTextFrame around
		/// the cast frame. Two calls for the same frame give two distinct wrapper objects, so
		/// ReferenceEquals between them is false.
		/// </summary>
		public static IDTextFrame IDFirst(this InDesign.TextFrames o) { return new IDTextFrame((InDesign.TextFrame)o.FirstItem()); }
		public static IDTextFrame IDItem(this InDesign.TextFrames o, object i) { return new IDTextFrame((InDesign.TextFrame)o[i]); }
		public static IDTextFrame IDLast(this InDesign.TextFrames o) { return new IDTextFrame((InDesign.TextFrame)o.LastItem()); }
		/// <summary>
		/// The wrapper is unwrapped with GetBackingTextFrame so that NextItem receives the frame
		/// itself rather than the IDTextFrame. The neighbour that comes back is then cast and
		/// wrapped again.
		/// </summary>
		public static IDTextFrame IDNext(this InDesign.TextFrames o, IDTextFrame i) { return new IDTextFrame((InDesign.TextFrame)o.NextItem(i.GetBackingTextFrame())); }
		/// <summary>
		/// Same unwrap, call and rewrap sequence as IDNext, using PreviousItem.
		/// </summary>
		public static IDTextFrame IDPrevious(this InDesign.TextFrames o, IDTextFrame i) { return new IDTextFrame((InDesign.TextFrame)o.PreviousItem(i.GetBackingTextFrame())); }
		/// <summary>
		/// Builds the list inline instead of through ListUtilities, because each element must be
		/// wrapped. Going through IDItem means each entry is wrapped exactly as a single lookup
		/// would be.
		/// </summary>
		public static List<IDTextFrame> IDToList(this InDesign.TextFrames o) {
			List<IDTextFrame> toReturn = new List<IDTextFrame>();
			// Indexes from 1 through Count inclusive, so a collection of two frames gives i values
			// 1 and 2. Count is a COM property read again on every check of the loop condition,
			// and with Count 0 the list comes back empty.
			for (int i = 1; i <= o.Count; i++)
			{
				// The int i is boxed to object for IDItem, which resolves to the TextFrames
				// overload above and so returns a freshly wrapped frame.
				toReturn.Add(o.IDItem(i));
			}
			return toReturn;
		}
		/// <summary>
		/// TextStyleRanges casts to TextStyleRange and, like Texts, also gets a range method.
		/// </summary>
		public static InDesign.TextStyleRange IDFirst(this InDesign.TextStyleRanges o) { return (InDesign.TextStyleRange)o.FirstItem(); }
		public static InDesign.TextStyleRange IDItem(this InDesign.TextStyleRanges o, object i) { return (InDesign.TextStyleRange)o[i]; }
		/// <summary>
		/// Retrieves a subset of the objects in this collection
		/// </summary>
		/// <param name="from">For objects, specify the first object in the range. For numeric values, specify the lower bound of the range.</param>
		/// <param name="to">For objects, specify the last object in the range. For numeric values, specify the upper bound of the range.</param>
		/// <returns></returns>
		public static List<InDesign.TextStyleRange> IDItemByRange(this InDesign.TextStyleRanges o, object from, object to)
		{
			// As in the Texts version, ItemByRange yields an untyped Objects collection whose
			// elements are cast back one at a time.
			InDesign.Objects imItems = o.ItemByRange(from, to);
			// The unqualified TextStyleRange here comes in through the using InDesign directive.
			// It must name the same type as InDesign.TextStyleRange for the returned list to match
			// the declared return type.
			List<InDesign.TextStyleRange> returnVal = new List<TextStyleRange>();
			// Same 1-based, Count-inclusive loop as the Texts version. An empty range returns an
			// empty list, and a range of n items adds indices 1 through n in that order.
			for (int imCounter = 1; imCounter <= imItems.Count; imCounter++)
			{
				// Each element is cast to TextStyleRange; one of another type makes the cast throw
				// InvalidCastException instead of being skipped.
				returnVal.Add((InDesign.TextStyleRange)imItems[imCounter]);
			}
			return returnVal;
		}
		public static InDesign.TextStyleRange IDLast(this InDesign.TextStyleRanges o) { return (InDesign.TextStyleRange)o.LastItem(); }
		public static InDesign.TextStyleRange IDNext(this InDesign.TextStyleRanges o, InDesign.TextStyleRange i) { return (InDesign.TextStyleRange)o.NextItem(i); }
		public static InDesign.TextStyleRange IDPrevious(this InDesign.TextStyleRanges o, InDesign.TextStyleRange i) { return (InDesign.TextStyleRange)o.PreviousItem(i); }
		/// <summary>
		/// TextStyleRanges gets a forward enumerable like Changes but, unlike Changes, no reversed
		/// one.
		/// </summary>
		public static IEnumerable<InDesign.TextStyleRange> IDToEnumerable(this InDesign.TextStyleRanges o) { return ListUtilities.IDItemToEnumerable<InDesign.TextStyleRange>(o); }
		/// <summary>
		/// The list form sits next to the enumerable, as it does for Changes.
		/// </summary>
		public static List<InDesign.TextStyleRange> IDToList(this InDesign.TextStyleRanges o) { return ListUtilities.IDItemToList<InDesign.TextStyleRange>(o); }
		/// <summary>
		/// Words is the last collection and follows the Assets pattern unchanged, casting to Word.
		/// </summary>
		public static InDesign.Word IDFirst(this InDesign.Words o) { return (InDesign.Word)o.FirstItem(); }
		public static InDesign.Word IDItem(this InDesign.Words o, object i) { return (InDesign.Word)o[i]; }
		public static InDesign.Word IDLast(this InDesign.Words o) { return (InDesign.Word)o.LastItem(); }
		public static InDesign.Word IDNext(this InDesign.Words o, InDesign.Word i) { return (InDesign.Word)o.NextItem(i); }
		public static InDesign.Word IDPrevious(this InDesign.Words o, InDesign.Word i) { return (InDesign.Word)o.PreviousItem(i); }
		/// <summary>
		/// Delegates to ListUtilities.IDItemToList with Word as the type argument, like the other
		/// typed list conversions.
		/// </summary>
		public static List<InDesign.Word> IDToList(this InDesign.Words o) { return ListUtilities.IDItemToList<InDesign.Word>(o); }
	}
}
