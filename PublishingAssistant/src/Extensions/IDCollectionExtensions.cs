/*
 * Gives InDesign COM collections typed accessors, so callers get elements of the right type
 * instead of the plain object that each collection's FirstItem, LastItem, NextItem, PreviousItem
 * and indexer return. Most methods are one cast over one COM call, and most list and sequence
 * forms are handed to ListUtilities with the element type as the generic argument. The Swatches
 * and TextFrames forms wrap each element in IDSwatch or IDTextFrame and walk the collection
 * themselves, by 1-based index up to a Count read once. The IDItemOrNull lookups by string key go
 * through IDUtilities.ItemFromCollection_ErrorMasked, and the class keeps no state of its own, so
 * each call reads the live collection.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Runtime.InteropServices;
using InDesign;
using PublishingAssistant.Utilities;
namespace PublishingAssistant.Extensions
{
	// InDesign's Documents collection, not the namespace PublishingAssistant.Documents
	using Documents = InDesign.Documents;
	/// <summary>
	/// The element type of each collection fixes the cast. The collections whose members can be of
	/// several kinds (Graphics, Objects, PageItems) return object and leave the cast to the caller.
	/// Everywhere else a member that is not of the cast type makes the cast throw
	/// InvalidCastException at the call site.
	/// </summary>
	public static class IDCollectionExtensions
	{
		/// <summary>
		/// IDFirst, IDLast, IDNext and IDPrevious pass straight to the COM collection. Whatever the
		/// collection does on an empty collection or at either end is therefore what the caller
		/// gets; only the IDPreviousOrNull forms for InsertionPoints and Paragraphs add an end
		/// check of their own.
		/// </summary>
		public static Asset IDFirst(this Assets o)
		{
			return (Asset)o.FirstItem();
		}
		/// <summary>
		/// The key i reaches the COM indexer unchanged, so it accepts any key type that indexer
		/// accepts; the hand-written loops in this class pass int positions from 1 upward.
		/// </summary>
		public static Asset IDItem(this Assets o, object i) => (Asset)o[i];
		public static Asset IDLast(this Assets o)
		{
			return (Asset)o.LastItem();
		}
		/// <summary>
		/// NextItem and PreviousItem take object, so the typed element is upcast for the call and
		/// the returned neighbour is cast back to Asset.
		/// </summary>
		public static Asset IDNext(this Assets o, Asset i) => (Asset)o.NextItem((object)i);
		public static Asset IDPrevious(this Assets o, Asset i) => (Asset)o.PreviousItem((object)i);
		/// <summary>
		/// The forward and reversed sequences and the list all come from ListUtilities with Asset
		/// as the element type; the reversed form gives the same members starting from the end.
		/// </summary>
		public static IEnumerable<Asset> IDToEnumerable(this Assets o) => ListUtilities.IDItemToEnumerable<Asset>(o);
		public static IEnumerable<Asset> IDToEnumerableReversed(this Assets o) => ListUtilities.IDItemToEnumerableReversed<Asset>(o);
		public static List<Asset> IDToList(this Assets o) => ListUtilities.IDItemToList<Asset>(o);
		/// <summary>
		/// The list is built once and then keyed by IDExtensionsForSBAssets.KeyGet for each asset.
		/// Enumerable.ToDictionary throws ArgumentException if two assets give the same key and
		/// ArgumentNullException on a null key, so the whole call fails rather than silently
		/// dropping an asset.
		/// </summary>
		public static Dictionary<string, Asset> IDToDict(this Assets o) => IDToList(o).ToDictionary(asset=>IDExtensionsForSBAssets.KeyGet(asset), asset=>asset);
		/// <summary>
		/// Books adds a keyed lookup that may give null, next to the plain indexer, plus a forward
		/// sequence and a list.
		/// </summary>
		public static Book IDFirst(this Books o)
		{
			return (Book)o.FirstItem();
		}
		public static Book IDItem(this Books o, object i) => (Book)o[i];
		/// <summary>
		/// Unlike IDItem, the string key goes through IDUtilities.ItemFromCollection_ErrorMasked
		/// and the cast is applied to whatever that returns; a null result casts to null without
		/// error.
		/// </summary>
		public static Book IDItemOrNull(this Books col, string key) => (Book)IDUtilities.ItemFromCollection_ErrorMasked(col, key);
		public static Book IDLast(this Books o)
		{
			return (Book)o.LastItem();
		}
		public static Book IDNext(this Books o, Book i) => (Book)o.NextItem((object)i);
		public static Book IDPrevious(this Books o, Book i) => (Book)o.PreviousItem((object)i);
		public static IEnumerable<Book> IDToEnumerable(this Books o) => ListUtilities.IDItemToEnumerable<Book>(o);
		public static List<Book> IDToList(this Books o) => ListUtilities.IDItemToList<Book>(o);
		public static BookContent IDFirst(this BookContents o)
		{
			return (BookContent)o.FirstItem();
		}
		/// <summary>
		/// On any failure of the indexer the key is logged, then the bare throw rethrows the same
		/// exception with its original stack trace, so callers see exactly what the unwrapped
		/// indexer would have raised.
		/// </summary>
		public static BookContent IDItem(this BookContents o, object i)
		{
			try
			{
				return (BookContent)o[i];
			}
			catch
			{
				// The name "i" is paired with its value so the log shows which key the failed
				// lookup used.
				PtxUtils.ErrorUtils.LogParameters(new object[] { "i", i });
				throw;
			}
		}
		/// <summary>
		/// Same masked lookup as for Books; the plain IDItem above is the only BookContents
		/// accessor that logs.
		/// </summary>
		public static BookContent IDItemOrNull(this BookContents col, string key) => (BookContent)IDUtilities.ItemFromCollection_ErrorMasked(col, key);
		public static BookContent IDLast(this BookContents o)
		{
			return (BookContent)o.LastItem();
		}
		public static BookContent IDNext(this BookContents o, BookContent i) => (BookContent)o.NextItem((object)i);
		public static BookContent IDPrevious(this BookContents o, BookContent i) => (BookContent)o.PreviousItem((object)i);
		public static IEnumerable<BookContent> IDToEnumerable(this BookContents o) => ListUtilities.IDItemToEnumerable<BookContent>(o);
		public static List<BookContent> IDToList(this BookContents o) => ListUtilities.IDItemToList<BookContent>(o);
		/// <summary>
		/// Cells offers only the eager list form, with no lazy sequence.
		/// </summary>
		public static Cell IDFirst(this Cells o)
		{
			return (Cell)o.FirstItem();
		}
		public static Cell IDItem(this Cells o, object i) => (Cell)o[i];
		public static Cell IDLast(this Cells o)
		{
			return (Cell)o.LastItem();
		}
		public static Cell IDNext(this Cells o, Cell i) => (Cell)o.NextItem((object)i);
		public static Cell IDPrevious(this Cells o, Cell i) => (Cell)o.PreviousItem((object)i);
		public static List<Cell> IDToList(this Cells o) => ListUtilities.IDItemToList<Cell>(o);
		/// <summary>
		/// Changes is one of the collections with both a forward and a reversed lazy sequence,
		/// alongside the list.
		/// </summary>
		public static Change IDFirst(this Changes o)
		{
			return (Change)o.FirstItem();
		}
		public static Change IDItem(this Changes o, object i) => (Change)o[i];
		public static Change IDLast(this Changes o)
		{
			return (Change)o.LastItem();
		}
		public static Change IDNext(this Changes o, Change i) => (Change)o.NextItem((object)i);
		public static Change IDPrevious(this Changes o, Change i) => (Change)o.PreviousItem((object)i);
		public static IEnumerable<Change> IDToEnumerable(this Changes o) => ListUtilities.IDItemToEnumerable<Change>(o);
		public static IEnumerable<Change> IDToEnumerableReversed(this Changes o) => ListUtilities.IDItemToEnumerableReversed<Change>(o);
		public static List<Change> IDToList(this Changes o) => ListUtilities.IDItemToList<Change>(o);
		/// <summary>
		/// Characters offers the list and both sequence directions; the list form reads every
		/// member through COM before returning.
		/// </summary>
		public static Character IDFirst(this Characters o)
		{
			return (Character)o.FirstItem();
		}
		public static Character IDItem(this Characters o, object i) => (Character)o[i];
		public static Character IDLast(this Characters o)
		{
			return (Character)o.LastItem();
		}
		public static Character IDNext(this Characters o, Character i) => (Character)o.NextItem((object)i);
		public static Character IDPrevious(this Characters o, Character i) => (Character)o.PreviousItem((object)i);
		public static List<Character> IDToList(this Characters o) => ListUtilities.IDItemToList<Character>(o);
		public static IEnumerable<Character> IDToEnumerable(this Characters o) => ListUtilities.IDItemToEnumerable<Character>(o);
		public static IEnumerable<Character> IDToEnumerableReversed(this Characters o) => ListUtilities.IDItemToEnumerableReversed<Character>(o);
		/// <summary>
		/// CharacterStyles has the masked string lookup in addition to the plain indexer.
		/// </summary>
		public static CharacterStyle IDFirst(this CharacterStyles o)
		{
			return (CharacterStyle)o.FirstItem();
		}
		public static CharacterStyle IDItem(this CharacterStyles o, object i) => (CharacterStyle)o[i];
		public static CharacterStyle IDItemOrNull(this CharacterStyles col, string key) => (CharacterStyle)IDUtilities.ItemFromCollection_ErrorMasked(col, key);
		public static CharacterStyle IDLast(this CharacterStyles o)
		{
			return (CharacterStyle)o.LastItem();
		}
		public static CharacterStyle IDNext(this CharacterStyles o, CharacterStyle i) => (CharacterStyle)o.NextItem((object)i);
		public static CharacterStyle IDPrevious(this CharacterStyles o, CharacterStyle i) => (CharacterStyle)o.PreviousItem((object)i);
		public static List<CharacterStyle> IDToList(this CharacterStyles o) => ListUtilities.IDItemToList<CharacterStyle>(o);
		/// <summary>
		/// Colors has only the basic accessors and the list form.
		/// </summary>
		public static Color IDFirst(this Colors o)
		{
			return (Color)o.FirstItem();
		}
		public static Color IDItem(this Colors o, object i) => (Color)o[i];
		public static Color IDLast(this Colors o)
		{
			return (Color)o.LastItem();
		}
		public static Color IDNext(this Colors o, Color i) => (Color)o.NextItem((object)i);
		public static Color IDPrevious(this Colors o, Color i) => (Color)o.PreviousItem((object)i);
		public static List<Color> IDToList(this Colors o) => ListUtilities.IDItemToList<Color>(o);
		/// <summary>
		/// Conditions also has the masked string lookup.
		/// </summary>
		public static Condition IDFirst(this Conditions o)
		{
			return (Condition)o.FirstItem();
		}
		public static Condition IDItem(this Conditions o, object i) => (Condition)o[i];
		public static Condition IDItemOrNull(this Conditions col, string key) => (Condition)IDUtilities.ItemFromCollection_ErrorMasked(col, key);
		public static Condition IDLast(this Conditions o)
		{
			return (Condition)o.LastItem();
		}
		public static Condition IDNext(this Conditions o, Condition i) => (Condition)o.NextItem((object)i);
		public static Condition IDPrevious(this Conditions o, Condition i) => (Condition)o.PreviousItem((object)i);
		public static List<Condition> IDToList(this Conditions o) => ListUtilities.IDItemToList<Condition>(o);
		/// <summary>
		/// Documents, through the alias at the top of the namespace, gets the masked lookup, the
		/// list, and both sequence directions.
		/// </summary>
		public static Document IDFirst(this Documents o)
		{
			return (Document)o.FirstItem();
		}
		public static Document IDItem(this Documents o, object i) => (Document)o[i];
		public static Document IDItemOrNull(this Documents col, string key) => (Document)IDUtilities.ItemFromCollection_ErrorMasked(col, key);
		public static Document IDLast(this Documents o)
		{
			return (Document)o.LastItem();
		}
		public static Document IDNext(this Documents o, Document i) => (Document)o.NextItem((object)i);
		public static Document IDPrevious(this Documents o, Document i) => (Document)o.PreviousItem((object)i);
		public static List<Document> IDToList(this Documents o) => ListUtilities.IDItemToList<Document>(o);
		public static IEnumerable<Document> IDToEnumerable(this Documents o) => ListUtilities.IDItemToEnumerable<Document>(o);
		public static IEnumerable<Document> IDToEnumerableReversed(this Documents o) => ListUtilities.IDItemToEnumerableReversed<Document>(o);
		/// <summary>
		/// DocumentPresets offers the basic accessors and the list form only.
		/// </summary>
		public static DocumentPreset IDFirst(this DocumentPresets o)
		{
			return (DocumentPreset)o.FirstItem();
		}
		public static DocumentPreset IDItem(this DocumentPresets o, object i) => (DocumentPreset)o[i];
		public static DocumentPreset IDLast(this DocumentPresets o)
		{
			return (DocumentPreset)o.LastItem();
		}
		public static DocumentPreset IDNext(this DocumentPresets o, DocumentPreset i) => (DocumentPreset)o.NextItem((object)i);
		public static DocumentPreset IDPrevious(this DocumentPresets o, DocumentPreset i) => (DocumentPreset)o.PreviousItem((object)i);
		public static List<DocumentPreset> IDToList(this DocumentPresets o) => ListUtilities.IDItemToList<DocumentPreset>(o);
		/// <summary>
		/// EventListeners offers the basic accessors and the list form only.
		/// </summary>
		public static EventListener IDFirst(this EventListeners o)
		{
			return (EventListener)o.FirstItem();
		}
		public static EventListener IDItem(this EventListeners o, object i) => (EventListener)o[i];
		public static EventListener IDLast(this EventListeners o)
		{
			return (EventListener)o.LastItem();
		}
		public static EventListener IDNext(this EventListeners o, EventListener i) => (EventListener)o.NextItem((object)i);
		public static EventListener IDPrevious(this EventListeners o, EventListener i) => (EventListener)o.PreviousItem((object)i);
		public static List<EventListener> IDToList(this EventListeners o) => ListUtilities.IDItemToList<EventListener>(o);
		/// <summary>
		/// Fonts adds a lazy forward sequence to the list form.
		/// </summary>
		public static Font IDFirst(this Fonts o)
		{
			return (Font)o.FirstItem();
		}
		public static Font IDItem(this Fonts o, object i) => (Font)o[i];
		public static Font IDLast(this Fonts o)
		{
			return (Font)o.LastItem();
		}
		public static Font IDNext(this Fonts o, Font i) => (Font)o.NextItem((object)i);
		public static Font IDPrevious(this Fonts o, Font i) => (Font)o.PreviousItem((object)i);
		public static IEnumerable<Font> IDToEnumerable(this Fonts o) => ListUtilities.IDItemToEnumerable<Font>(o);
		public static List<Font> IDToList(this Fonts o) => ListUtilities.IDItemToList<Font>(o);
		/// <summary>
		/// GraphicLines has a list and a forward sequence.
		/// </summary>
		public static GraphicLine IDFirst(this GraphicLines o)
		{
			return (GraphicLine)o.FirstItem();
		}
		public static GraphicLine IDItem(this GraphicLines o, object i) => (GraphicLine)o[i];
		public static GraphicLine IDLast(this GraphicLines o)
		{
			return (GraphicLine)o.LastItem();
		}
		public static GraphicLine IDNext(this GraphicLines o, GraphicLine i) => (GraphicLine)o.NextItem((object)i);
		public static GraphicLine IDPrevious(this GraphicLines o, GraphicLine i) => (GraphicLine)o.PreviousItem((object)i);
		public static List<GraphicLine> IDToList(this GraphicLines o) => ListUtilities.IDItemToList<GraphicLine>(o);
		public static IEnumerable<GraphicLine> IDToEnumerable(this GraphicLines o) => ListUtilities.IDItemToEnumerable<GraphicLine>(o);
		/// <summary>
		/// Graphics members can be of several kinds, so every accessor here returns object and no
		/// cast is made. IDNext and IDPrevious still take a Graphic, upcast to object for the COM
		/// call, and IDToList gives List&lt;object&gt;.
		/// </summary>
		public static object IDFirst(this Graphics o)
		{
			return o.FirstItem();
		}
		/// <summary>
		/// The (object) cast on i has no effect, as i is already object; it only makes the indexer
		/// overload explicit.
		/// </summary>
		public static object IDItem(this Graphics o, object i) => o[(object)i];
		public static object IDLast(this Graphics o)
		{
			return o.LastItem();
		}
		public static object IDNext(this Graphics o, Graphic i) => o.NextItem((object)i);
		public static object IDPrevious(this Graphics o, Graphic i) => o.PreviousItem((object)i);
		public static List<object> IDToList(this Graphics o) => ListUtilities.IDItemToList<object>(o);
		/// <summary>
		/// Groups has the masked lookup, a forward sequence and a list.
		/// </summary>
		public static Group IDFirst(this Groups o)
		{
			return (Group)o.FirstItem();
		}
		public static Group IDItem(this Groups o, object i) => (Group)o[i];
		public static Group IDItemOrNull(this Groups col, string key) => (Group)IDUtilities.ItemFromCollection_ErrorMasked(col, key);
		public static IEnumerable<Group> IDToEnumerable(this Groups o) => ListUtilities.IDItemToEnumerable<Group>(o);
		public static Group IDLast(this Groups o)
		{
			return (Group)o.LastItem();
		}
		public static Group IDNext(this Groups o, Group i) => (Group)o.NextItem((object)i);
		public static Group IDPrevious(this Groups o, Group i) => (Group)o.PreviousItem((object)i);
		public static List<Group> IDToList(this Groups o) => ListUtilities.IDItemToList<Group>(o);
		/// <summary>
		/// HiddenTexts offers the basic accessors and the list form only.
		/// </summary>
		public static HiddenText IDFirst(this HiddenTexts o)
		{
			return (HiddenText)o.FirstItem();
		}
		public static HiddenText IDItem(this HiddenTexts o, object i) => (HiddenText)o[i];
		public static HiddenText IDLast(this HiddenTexts o)
		{
			return (HiddenText)o.LastItem();
		}
		public static HiddenText IDNext(this HiddenTexts o, HiddenText i) => (HiddenText)o.NextItem((object)i);
		public static HiddenText IDPrevious(this HiddenTexts o, HiddenText i) => (HiddenText)o.PreviousItem((object)i);
		public static List<HiddenText> IDToList(this HiddenTexts o) => ListUtilities.IDItemToList<HiddenText>(o);
		/// <summary>
		/// Images adds a forward sequence to the list form.
		/// </summary>
		public static Image IDFirst(this Images o)
		{
			return (Image)o.FirstItem();
		}
		public static Image IDItem(this Images o, object i) => (Image)o[i];
		public static Image IDLast(this Images o)
		{
			return (Image)o.LastItem();
		}
		public static Image IDNext(this Images o, Image i) => (Image)o.NextItem((object)i);
		public static Image IDPrevious(this Images o, Image i) => (Image)o.PreviousItem((object)i);
		public static IEnumerable<Image> IDToEnumerable(this Images o) => ListUtilities.IDItemToEnumerable<Image>(o);
		public static List<Image> IDToList(this Images o) => ListUtilities.IDItemToList<Image>(o);
		/// <summary>
		/// InsertionPoints adds IDPreviousOrNull, an end-checked step back, to the usual accessors.
		/// </summary>
		public static InsertionPoint IDFirst(this InsertionPoints o)
		{
			return (InsertionPoint)o.FirstItem();
		}
		public static InsertionPoint IDItem(this InsertionPoints o, object i) => (InsertionPoint)o[i];
		public static InsertionPoint IDLast(this InsertionPoints o)
		{
			return (InsertionPoint)o.LastItem();
		}
		public static InsertionPoint IDNext(this InsertionPoints o, InsertionPoint i) => (InsertionPoint)o.NextItem((object)i);
		public static InsertionPoint IDPrevious(this InsertionPoints o, InsertionPoint i) => (InsertionPoint)o.PreviousItem((object)i);
		/// <summary>
		/// Returns null when i has the same Index as the collection's first insertion point,
		/// otherwise defers to PreviousItem. The first point is read through IDFirst on every call,
		/// an extra COM call each time. Example: if the first point's Index is 10, an i with Index
		/// 10 gives null and one with Index 14 gives the item PreviousItem reports before it.
		/// </summary>
		public static InsertionPoint IDPreviousOrNull(this InsertionPoints o, InsertionPoint i)
		{
			// Index values are compared, not object references.
			if (o.IDFirst().Index == i.Index)
			{
				return null;
			}
			return (InsertionPoint)o.PreviousItem((object)i);
		}
		public static List<InsertionPoint> IDToList(this InsertionPoints o) => ListUtilities.IDItemToList<InsertionPoint>(o);
		/// <summary>
		/// KinsokuTables has the masked string lookup.
		/// </summary>
		public static KinsokuTable IDFirst(this KinsokuTables o)
		{
			return (KinsokuTable)o.FirstItem();
		}
		public static KinsokuTable IDItem(this KinsokuTables o, object i) => (KinsokuTable)o[i];
		public static KinsokuTable IDItemOrNull(this KinsokuTables col, string key) => (KinsokuTable)IDUtilities.ItemFromCollection_ErrorMasked(col, key);
		public static KinsokuTable IDLast(this KinsokuTables o)
		{
			return (KinsokuTable)o.LastItem();
		}
		public static KinsokuTable IDNext(this KinsokuTables o, KinsokuTable i) => (KinsokuTable)o.NextItem((object)i);
		public static KinsokuTable IDPrevious(this KinsokuTables o, KinsokuTable i) => (KinsokuTable)o.PreviousItem((object)i);
		public static List<KinsokuTable> IDToList(this KinsokuTables o) => ListUtilities.IDItemToList<KinsokuTable>(o);
		/// <summary>
		/// Layers has the masked lookup, declared after IDLast here.
		/// </summary>
		public static Layer IDFirst(this Layers o)
		{
			return (Layer)o.FirstItem();
		}
		public static Layer IDItem(this Layers o, object i) => (Layer)o[i];
		public static Layer IDLast(this Layers o)
		{
			return (Layer)o.LastItem();
		}
		public static Layer IDItemOrNull(this Layers col, string key) => (Layer)IDUtilities.ItemFromCollection_ErrorMasked(col, key);
		public static Layer IDNext(this Layers o, Layer i) => (Layer)o.NextItem((object)i);
		public static Layer IDPrevious(this Layers o, Layer i) => (Layer)o.PreviousItem((object)i);
		public static List<Layer> IDToList(this Layers o) => ListUtilities.IDItemToList<Layer>(o);
		/// <summary>
		/// LayoutWindows offers the basic accessors and the list form only.
		/// </summary>
		public static LayoutWindow IDFirst(this LayoutWindows o)
		{
			return (LayoutWindow)o.FirstItem();
		}
		public static LayoutWindow IDItem(this LayoutWindows o, object i) => (LayoutWindow)o[i];
		public static LayoutWindow IDLast(this LayoutWindows o)
		{
			return (LayoutWindow)o.LastItem();
		}
		public static LayoutWindow IDNext(this LayoutWindows o, LayoutWindow i) => (LayoutWindow)o.NextItem((object)i);
		public static LayoutWindow IDPrevious(this LayoutWindows o, LayoutWindow i) => (LayoutWindow)o.PreviousItem((object)i);
		public static List<LayoutWindow> IDToList(this LayoutWindows o) => ListUtilities.IDItemToList<LayoutWindow>(o);
		/// <summary>
		/// Libraries offers the basic accessors and the list form only.
		/// </summary>
		public static Library IDFirst(this Libraries o)
		{
			return (Library)o.FirstItem();
		}
		public static Library IDItem(this Libraries o, object i) => (Library)o[i];
		public static Library IDLast(this Libraries o)
		{
			return (Library)o.LastItem();
		}
		public static Library IDNext(this Libraries o, Library i) => (Library)o.NextItem((object)i);
		public static Library IDPrevious(this Libraries o, Library i) => (Library)o.PreviousItem((object)i);
		public static List<Library> IDToList(this Libraries o) => ListUtilities.IDItemToList<Library>(o);
		/// <summary>
		/// Lines offers the list and both sequence directions.
		/// </summary>
		public static Line IDFirst(this Lines o)
		{
			return (Line)o.FirstItem();
		}
		public static Line IDItem(this Lines o, object i) => (Line)o[i];
		public static Line IDLast(this Lines o)
		{
			return (Line)o.LastItem();
		}
		public static Line IDNext(this Lines o, Line i) => (Line)o.NextItem((object)i);
		public static Line IDPrevious(this Lines o, Line i) => (Line)o.PreviousItem((object)i);
		public static List<Line> IDToList(this Lines o) => ListUtilities.IDItemToList<Line>(o);
		public static IEnumerable<Line> IDToEnumerable(this Lines o) => ListUtilities.IDItemToEnumerable<Line>(o);
		public static IEnumerable<Line> IDToEnumerableReversed(this Lines o) => ListUtilities.IDItemToEnumerableReversed<Line>(o);
		/// <summary>
		/// MasterSpreads offers the basic accessors and the list form only.
		/// </summary>
		public static MasterSpread IDFirst(this MasterSpreads o)
		{
			return (MasterSpread)o.FirstItem();
		}
		public static MasterSpread IDItem(this MasterSpreads o, object i) => (MasterSpread)o[i];
		public static MasterSpread IDLast(this MasterSpreads o)
		{
			return (MasterSpread)o.LastItem();
		}
		public static MasterSpread IDNext(this MasterSpreads o, MasterSpread i) => (MasterSpread)o.NextItem((object)i);
		public static MasterSpread IDPrevious(this MasterSpreads o, MasterSpread i) => (MasterSpread)o.PreviousItem((object)i);
		public static List<MasterSpread> IDToList(this MasterSpreads o) => ListUtilities.IDItemToList<MasterSpread>(o);
		/// <summary>
		/// MojikumiTables offers the basic accessors and the list form only.
		/// </summary>
		public static MojikumiTable IDFirst(this MojikumiTables o)
		{
			return (MojikumiTable)o.FirstItem();
		}
		public static MojikumiTable IDItem(this MojikumiTables o, object i) => (MojikumiTable)o[i];
		public static MojikumiTable IDLast(this MojikumiTables o)
		{
			return (MojikumiTable)o.LastItem();
		}
		public static MojikumiTable IDNext(this MojikumiTables o, MojikumiTable i) => (MojikumiTable)o.NextItem((object)i);
		public static MojikumiTable IDPrevious(this MojikumiTables o, MojikumiTable i) => (MojikumiTable)o.PreviousItem((object)i);
		public static List<MojikumiTable> IDToList(this MojikumiTables o) => ListUtilities.IDItemToList<MojikumiTable>(o);
		/// <summary>
		/// NamedGrids offers the basic accessors and the list form only.
		/// </summary>
		public static NamedGrid IDFirst(this NamedGrids o)
		{
			return (NamedGrid)o.FirstItem();
		}
		public static NamedGrid IDItem(this NamedGrids o, object i) => (NamedGrid)o[i];
		public static NamedGrid IDLast(this NamedGrids o)
		{
			return (NamedGrid)o.LastItem();
		}
		public static NamedGrid IDNext(this NamedGrids o, NamedGrid i) => (NamedGrid)o.NextItem((object)i);
		public static NamedGrid IDPrevious(this NamedGrids o, NamedGrid i) => (NamedGrid)o.PreviousItem((object)i);
		public static List<NamedGrid> IDToList(this NamedGrids o) => ListUtilities.IDItemToList<NamedGrid>(o);
		/// <summary>
		/// NestedGrepStyles offers the basic accessors and the list form only.
		/// </summary>
		public static NestedGrepStyle IDFirst(this NestedGrepStyles o)
		{
			return (NestedGrepStyle)o.FirstItem();
		}
		public static NestedGrepStyle IDItem(this NestedGrepStyles o, object i) => (NestedGrepStyle)o[i];
		public static NestedGrepStyle IDLast(this NestedGrepStyles o)
		{
			return (NestedGrepStyle)o.LastItem();
		}
		public static NestedGrepStyle IDNext(this NestedGrepStyles o, NestedGrepStyle i) => (NestedGrepStyle)o.NextItem((object)i);
		public static NestedGrepStyle IDPrevious(this NestedGrepStyles o, NestedGrepStyle i) => (NestedGrepStyle)o.PreviousItem((object)i);
		public static List<NestedGrepStyle> IDToList(this NestedGrepStyles o) => ListUtilities.IDItemToList<NestedGrepStyle>(o);
		/// <summary>
		/// Notes offers the basic accessors and the list form only.
		/// </summary>
		public static Note IDFirst(this Notes o)
		{
			return (Note)o.FirstItem();
		}
		public static Note IDItem(this Notes o, object i) => (Note)o[i];
		public static Note IDLast(this Notes o)
		{
			return (Note)o.LastItem();
		}
		public static Note IDNext(this Notes o, Note i) => (Note)o.NextItem((object)i);
		public static Note IDPrevious(this Notes o, Note i) => (Note)o.PreviousItem((object)i);
		public static List<Note> IDToList(this Notes o) => ListUtilities.IDItemToList<Note>(o);
		/// <summary>
		/// Objects members are untyped, so all accessors return object; IDNext and IDPrevious take
		/// object too, so any item can be passed without an upcast.
		/// </summary>
		public static object IDFirst(this Objects o)
		{
			return o.FirstItem();
		}
		public static object IDItem(this Objects o, object i) => o[(object)i];
		public static object IDLast(this Objects o)
		{
			return o.LastItem();
		}
		public static object IDNext(this Objects o, object i) => o.NextItem(i);
		public static object IDPrevious(this Objects o, object i) => o.PreviousItem(i);
		public static IEnumerable<object> IDToEnumerable(this Objects o) => ListUtilities.IDItemToEnumerable<object>(o);
		public static IEnumerable<object> IDToEnumerableReversed(this Objects o) => ListUtilities.IDItemToEnumerableReversed<object>(o);
		public static List<object> IDToList(this Objects o) => ListUtilities.IDItemToList<object>(o);
		/// <summary>
		/// ObjectStyles has the masked lookup, a forward sequence and a list.
		/// </summary>
		public static ObjectStyle IDFirst(this ObjectStyles o)
		{
			return (ObjectStyle)o.FirstItem();
		}
		public static ObjectStyle IDItem(this ObjectStyles o, object i) => (ObjectStyle)o[i];
		public static ObjectStyle IDItemOrNull(this ObjectStyles col, string key) => (ObjectStyle)IDUtilities.ItemFromCollection_ErrorMasked(col, key);
		public static ObjectStyle IDLast(this ObjectStyles o)
		{
			return (ObjectStyle)o.LastItem();
		}
		public static ObjectStyle IDNext(this ObjectStyles o, ObjectStyle i) => (ObjectStyle)o.NextItem((object)i);
		public static ObjectStyle IDPrevious(this ObjectStyles o, ObjectStyle i) => (ObjectStyle)o.PreviousItem((object)i);
		public static IEnumerable<ObjectStyle> IDToEnumerable(this ObjectStyles o) => ListUtilities.IDItemToEnumerable<ObjectStyle>(o);
		public static List<ObjectStyle> IDToList(this ObjectStyles o) => ListUtilities.IDItemToList<ObjectStyle>(o);
		/// <summary>
		/// Pages offers the list and both sequence directions.
		/// </summary>
		public static Page IDFirst(this Pages o)
		{
			return (Page)o.FirstItem();
		}
		public static Page IDItem(this Pages o, object i) => (Page)o[i];
		public static Page IDLast(this Pages o)
		{
			return (Page)o.LastItem();
		}
		public static Page IDNext(this Pages o, Page i) => (Page)o.NextItem((object)i);
		public static Page IDPrevious(this Pages o, Page i) => (Page)o.PreviousItem((object)i);
		public static List<Page> IDToList(this Pages o) => ListUtilities.IDItemToList<Page>(o);
		public static IEnumerable<Page> IDToEnumerable(this Pages o) => ListUtilities.IDItemToEnumerable<Page>(o);
		public static IEnumerable<Page> IDToEnumerableReversed(this Pages o) => ListUtilities.IDItemToEnumerableReversed<Page>(o);
		/// <summary>
		/// PageItems returns object like Graphics, but its IDNext and IDPrevious take a PageItem
		/// and it also offers a forward sequence.
		/// </summary>
		public static object IDFirst(this PageItems o)
		{
			return o.FirstItem();
		}
		public static object IDItem(this PageItems o, object i) => o[(object)i];
		public static object IDLast(this PageItems o)
		{
			return o.LastItem();
		}
		public static object IDNext(this PageItems o, PageItem i) => o.NextItem((object)i);
		public static object IDPrevious(this PageItems o, PageItem i) => o.PreviousItem((object)i);
		public static IEnumerable<object> IDToEnumerable(this PageItems o) => ListUtilities.IDItemToEnumerable<object>(o);
		public static List<object> IDToList(this PageItems o) => ListUtilities.IDItemToList<object>(o);
		/// <summary>
		/// Paragraphs adds IDPreviousOrNull, which, unlike the InsertionPoints version, relies on
		/// the COM call failing instead of checking the first item first.
		/// </summary>
		public static Paragraph IDFirst(this Paragraphs o)
		{
			return (Paragraph)o.FirstItem();
		}
		public static Paragraph IDItem(this Paragraphs o, object i) => (Paragraph)o[i];
		public static Paragraph IDLast(this Paragraphs o)
		{
			return (Paragraph)o.LastItem();
		}
		public static Paragraph IDNext(this Paragraphs o, Paragraph i) => (Paragraph)o.NextItem((object)i);
		public static Paragraph IDPrevious(this Paragraphs o, Paragraph i) => (Paragraph)o.PreviousItem((object)i);
		/// <summary>
		/// DebuggerNonUserCode marks the method as non-user code, so with Just My Code on, the
		/// debugger does not stop on the COMException handled below.
		/// </summary>
		[DebuggerNonUserCode]
		public static Paragraph IDPreviousOrNull(this Paragraphs ps, Paragraph p)
		{
			try
			{
				return (Paragraph)ps.PreviousItem((object)p);
			}
			catch (COMException ex)
			{
				// Only ErrorCode 30477 gives null; any other COMException is rethrown by throw
				// with its stack trace kept, and exceptions of other types are not caught here at
				// all.
				if (ex.ErrorCode == 30477)
				{
					return null;
				}
				throw;
			}
		}
		public static IEnumerable<Paragraph> IDToEnumerable(this Paragraphs o) => ListUtilities.IDItemToEnumerable<Paragraph>(o);
		public static List<Paragraph> IDToList(this Paragraphs o) => ListUtilities.IDItemToList<Paragraph>(o);
		/// <summary>
		/// ParagraphStyles has the masked string lookup.
		/// </summary>
		public static ParagraphStyle IDFirst(this ParagraphStyles o)
		{
			return (ParagraphStyle)o.FirstItem();
		}
		public static ParagraphStyle IDItem(this ParagraphStyles o, object i) => (ParagraphStyle)o[i];
		public static ParagraphStyle IDItemOrNull(this ParagraphStyles col, string key) => (ParagraphStyle)IDUtilities.ItemFromCollection_ErrorMasked(col, key);
		public static ParagraphStyle IDLast(this ParagraphStyles o)
		{
			return (ParagraphStyle)o.LastItem();
		}
		public static ParagraphStyle IDNext(this ParagraphStyles o, ParagraphStyle i) => (ParagraphStyle)o.NextItem((object)i);
		public static ParagraphStyle IDPrevious(this ParagraphStyles o, ParagraphStyle i) => (ParagraphStyle)o.PreviousItem((object)i);
		public static List<ParagraphStyle> IDToList(this ParagraphStyles o) => ListUtilities.IDItemToList<ParagraphStyle>(o);
		/// <summary>
		/// Rectangles adds a forward sequence to the list form.
		/// </summary>
		public static Rectangle IDFirst(this Rectangles o)
		{
			return (Rectangle)o.FirstItem();
		}
		public static Rectangle IDItem(this Rectangles o, object i) => (Rectangle)o[i];
		public static Rectangle IDLast(this Rectangles o)
		{
			return (Rectangle)o.LastItem();
		}
		public static Rectangle IDNext(this Rectangles o, Rectangle i) => (Rectangle)o.NextItem((object)i);
		public static Rectangle IDPrevious(this Rectangles o, Rectangle i) => (Rectangle)o.PreviousItem((object)i);
		public static IEnumerable<Rectangle> IDToEnumerable(this Rectangles o) => ListUtilities.IDItemToEnumerable<Rectangle>(o);
		public static List<Rectangle> IDToList(this Rectangles o) => ListUtilities.IDItemToList<Rectangle>(o);
		/// <summary>
		/// Rows offers the basic accessors and the list form only.
		/// </summary>
		public static Row IDFirst(this Rows o)
		{
			return (Row)o.FirstItem();
		}
		public static Row IDItem(this Rows o, object i) => (Row)o[i];
		public static Row IDLast(this Rows o)
		{
			return (Row)o.LastItem();
		}
		public static Row IDNext(this Rows o, Row i) => (Row)o.NextItem((object)i);
		public static Row IDPrevious(this Rows o, Row i) => (Row)o.PreviousItem((object)i);
		public static List<Row> IDToList(this Rows o) => ListUtilities.IDItemToList<Row>(o);
		/// <summary>
		/// Spreads adds a forward sequence to the list form.
		/// </summary>
		public static Spread IDFirst(this Spreads o)
		{
			return (Spread)o.FirstItem();
		}
		public static Spread IDItem(this Spreads o, object i) => (Spread)o[i];
		public static Spread IDLast(this Spreads o)
		{
			return (Spread)o.LastItem();
		}
		public static Spread IDNext(this Spreads o, Spread i) => (Spread)o.NextItem((object)i);
		public static Spread IDPrevious(this Spreads o, Spread i) => (Spread)o.PreviousItem((object)i);
		public static IEnumerable<Spread> IDToEnumerable(this Spreads o) => ListUtilities.IDItemToEnumerable<Spread>(o);
		public static List<Spread> IDToList(this Spreads o) => ListUtilities.IDItemToList<Spread>(o);
		/// <summary>
		/// Stories offers a list and a forward sequence.
		/// </summary>
		public static Story IDFirst(this Stories o)
		{
			return (Story)o.FirstItem();
		}
		public static Story IDItem(this Stories o, object i) => (Story)o[i];
		public static Story IDLast(this Stories o)
		{
			return (Story)o.LastItem();
		}
		public static Story IDNext(this Stories o, Story i) => (Story)o.NextItem((object)i);
		public static Story IDPrevious(this Stories o, Story i) => (Story)o.PreviousItem((object)i);
		public static List<Story> IDToList(this Stories o) => ListUtilities.IDItemToList<Story>(o);
		public static IEnumerable<Story> IDToEnumerable(this Stories o) => ListUtilities.IDItemToEnumerable<Story>(o);
		/// <summary>
		/// StrokeStyles has the masked string lookup.
		/// </summary>
		public static StrokeStyle IDFirst(this StrokeStyles o)
		{
			return (StrokeStyle)o.FirstItem();
		}
		public static StrokeStyle IDItem(this StrokeStyles o, object i) => (StrokeStyle)o[i];
		public static StrokeStyle IDItemOrNull(this StrokeStyles col, string key) => (StrokeStyle)IDUtilities.ItemFromCollection_ErrorMasked(col, key);
		public static StrokeStyle IDLast(this StrokeStyles o)
		{
			return (StrokeStyle)o.LastItem();
		}
		public static StrokeStyle IDNext(this StrokeStyles o, StrokeStyle i) => (StrokeStyle)o.NextItem((object)i);
		public static StrokeStyle IDPrevious(this StrokeStyles o, StrokeStyle i) => (StrokeStyle)o.PreviousItem((object)i);
		public static List<StrokeStyle> IDToList(this StrokeStyles o) => ListUtilities.IDItemToList<StrokeStyle>(o);
		/// <summary>
		/// Swatches members are wrapped in a new IDSwatch with false as the second argument rather
		/// than cast, so each call, even two calls for the same swatch, gives a separate wrapper
		/// object.
		/// </summary>
		public static IDSwatch IDFirst(this Swatches o)
		{
			return new IDSwatch(o.FirstItem(), false);
		}
		public static IDSwatch IDItem(this Swatches o, object i) => new IDSwatch(o[i], false);
		public static IDSwatch IDLast(this Swatches o)
		{
			return new IDSwatch(o.LastItem(), false);
		}
		/// <summary>
		/// IDNext and IDPrevious take the raw Swatch, not an IDSwatch, and only the result is
		/// wrapped.
		/// </summary>
		public static IDSwatch IDNext(this Swatches o, Swatch i) => new IDSwatch(o.NextItem((object)i), false);
		public static IDSwatch IDPrevious(this Swatches o, Swatch i) => new IDSwatch(o.PreviousItem((object)i), false);
		/// <summary>
		/// An iterator, so nothing reaches InDesign until the first MoveNext, when Count is read
		/// once. Items are then fetched one per step through IDItem with positions 1 to that count,
		/// and swatches added or removed mid-walk do not change where the loop stops. Example:
		/// Count 3 yields IDItem(1), IDItem(2), IDItem(3); Count 0 yields nothing.
		/// </summary>
		public static IEnumerable<IDSwatch> IDToEnumerable(this Swatches o)
		{
			int collectionCount = o.Count;
			int j = 1;
			while (j <= collectionCount)
			{
				yield return o.IDItem(j);
				int i = j;
				// checked makes an overflow of j throw OverflowException instead of wrapping to a
				// negative position.
				j = checked(i + 1);
			}
		}
		/// <summary>
		/// Eager form of IDToEnumerable: the same walk from 1 to a Count read once, with every
		/// wrapper made before the list is returned.
		/// </summary>
		public static List<IDSwatch> IDToList(this Swatches o)
		{
			List<IDSwatch> list = new List<IDSwatch>();
			int count = o.Count;
			int j = 1;
			while (j <= count)
			{
				list.Add(o.IDItem(j));
				int i = j;
				checked
				{
					j = i + 1;
				}
			}
			return list;
		}
		/// <summary>
		/// Tables offers the basic accessors and the list form only.
		/// </summary>
		public static Table IDFirst(this Tables o)
		{
			return (Table)o.FirstItem();
		}
		public static Table IDItem(this Tables o, object i) => (Table)o[i];
		public static Table IDLast(this Tables o)
		{
			return (Table)o.LastItem();
		}
		public static Table IDNext(this Tables o, Table i) => (Table)o.NextItem((object)i);
		public static Table IDPrevious(this Tables o, Table i) => (Table)o.PreviousItem((object)i);
		public static List<Table> IDToList(this Tables o) => ListUtilities.IDItemToList<Table>(o);
		/// <summary>
		/// TabStops offers the basic accessors and the list form only.
		/// </summary>
		public static TabStop IDFirst(this TabStops o)
		{
			return (TabStop)o.FirstItem();
		}
		public static TabStop IDItem(this TabStops o, object i) => (TabStop)o[i];
		public static TabStop IDLast(this TabStops o)
		{
			return (TabStop)o.LastItem();
		}
		public static TabStop IDNext(this TabStops o, TabStop i) => (TabStop)o.NextItem((object)i);
		public static TabStop IDPrevious(this TabStops o, TabStop i) => (TabStop)o.PreviousItem((object)i);
		public static List<TabStop> IDToList(this TabStops o) => ListUtilities.IDItemToList<TabStop>(o);
		/// <summary>
		/// Texts adds IDItemByRange, which turns an untyped range result into a typed list.
		/// </summary>
		public static Text IDFirst(this Texts o)
		{
			return (Text)o.FirstItem();
		}
		public static Text IDItem(this Texts o, object i) => (Text)o[i];
		/// <summary>
		/// ItemByRange returns an untyped Objects collection for the span from..to; its members are
		/// copied into a List&lt;Text&gt; by position 1 to Count, each cast to Text. Which members
		/// the list holds is fixed when the call returns, and an empty range gives an empty list.
		/// </summary>
		public static List<Text> IDItemByRange(this Texts o, object from, object to)
		{
			Objects objects = o.ItemByRange(from, to);
			List<Text> list = new List<Text>();
			int count = objects.Count;
			int j = 1;
			while (j <= count)
			{
				list.Add((Text)objects[j]);
				int i = j;
				checked
				{
					j = i + 1;
				}
			}
			return list;
		}
		public static Text IDLast(this Texts o)
		{
			return (Text)o.LastItem();
		}
		public static Text IDNext(this Texts o, Text i) => (Text)o.NextItem((object)i);
		public static Text IDPrevious(this Texts o, Text i) => (Text)o.PreviousItem((object)i);
		public static List<Text> IDToList(this Texts o) => ListUtilities.IDItemToList<Text>(o);
		/// <summary>
		/// TextColumns adds a forward sequence to the list form.
		/// </summary>
		public static TextColumn IDFirst(this TextColumns o)
		{
			return (TextColumn)o.FirstItem();
		}
		public static TextColumn IDItem(this TextColumns o, object i) => (TextColumn)o[i];
		public static TextColumn IDLast(this TextColumns o)
		{
			return (TextColumn)o.LastItem();
		}
		public static TextColumn IDNext(this TextColumns o, TextColumn i) => (TextColumn)o.NextItem((object)i);
		public static TextColumn IDPrevious(this TextColumns o, TextColumn i) => (TextColumn)o.PreviousItem((object)i);
		public static IEnumerable<TextColumn> IDToEnumerable(this TextColumns o) => ListUtilities.IDItemToEnumerable<TextColumn>(o);
		public static List<TextColumn> IDToList(this TextColumns o) => ListUtilities.IDItemToList<TextColumn>(o);
		/// <summary>
		/// Adds a text frame, on layer l when one is given, otherwise with Type.Missing in that
		/// argument so the optional COM parameter is omitted. The location is idUnknown and the
		/// last argument is omitted. The wrapped frame is passed to
		/// IDUtilities.ApplyNoneObjectStyle before it is returned, so the caller never holds the
		/// frame before that step.
		/// </summary>
		public static IDTextFrame IDAdd(this TextFrames o, Layer l = null)
		{
			IDTextFrame iDTextFrame = new IDTextFrame((l != null) ? o.Add(l, idLocationOptions.idUnknown, Type.Missing) : o.Add(Type.Missing, idLocationOptions.idUnknown, Type.Missing));
			IDUtilities.ApplyNoneObjectStyle(iDTextFrame);
			return iDTextFrame;
		}
		public static IDTextFrame IDFirst(this TextFrames o)
		{
			// TextFrames members are wrapped in a new IDTextFrame after the cast, so callers work
			// with the wrapper, not the COM object.
			return new IDTextFrame((TextFrame)o.FirstItem());
		}
		public static IDTextFrame IDItem(this TextFrames o, object i) => new IDTextFrame((TextFrame)o[i]);
		/// <summary>
		/// The raw lookup result is tested for null before wrapping, so a failed lookup returns
		/// null instead of an IDTextFrame around null.
		/// </summary>
		public static IDTextFrame IDItemOrNull(this TextFrames col, string key)
		{
			TextFrame textFrame = (TextFrame)IDUtilities.ItemFromCollection_ErrorMasked(col, key);
			if (textFrame != null)
			{
				return new IDTextFrame(textFrame);
			}
			return null;
		}
		public static IDTextFrame IDLast(this TextFrames o)
		{
			return new IDTextFrame((TextFrame)o.LastItem());
		}
		/// <summary>
		/// The argument is an IDTextFrame, so GetBackingTextFrame unwraps it for the COM call and
		/// the neighbour that comes back is wrapped again.
		/// </summary>
		public static IDTextFrame IDNext(this TextFrames o, IDTextFrame i) => new IDTextFrame((TextFrame)o.NextItem((object)i.GetBackingTextFrame()));
		public static IDTextFrame IDPrevious(this TextFrames o, IDTextFrame i) => new IDTextFrame((TextFrame)o.PreviousItem((object)i.GetBackingTextFrame()));
		/// <summary>
		/// Same lazy walk as the Swatches sequence: Count is read on the first MoveNext and each
		/// position from 1 to that count is fetched and wrapped through IDItem.
		/// </summary>
		public static IEnumerable<IDTextFrame> IDToEnumerable(this TextFrames o)
		{
			int collectionCount = o.Count;
			int j = 1;
			while (j <= collectionCount)
			{
				yield return o.IDItem(j);
				int i = j;
				j = checked(i + 1);
			}
		}
		/// <summary>
		/// Walks from Count down to 1, with Count read on the first MoveNext. Example: Count 3
		/// gives IDItem(3), IDItem(2), IDItem(1); Count 0 skips the loop because j &gt; 0 fails at
		/// once.
		/// </summary>
		public static IEnumerable<IDTextFrame> IDToEnumerableReversed(this TextFrames o)
		{
			int collectionCount = o.Count;
			int j = collectionCount;
			while (j > 0)
			{
				yield return o.IDItem(j);
				int i = j;
				j = checked(i - 1);
			}
		}
		/// <summary>
		/// Eager forward walk, every frame fetched and wrapped before the list is returned.
		/// </summary>
		public static List<IDTextFrame> IDToList(this TextFrames o)
		{
			List<IDTextFrame> list = new List<IDTextFrame>();
			int count = o.Count;
			int j = 1;
			while (j <= count)
			{
				list.Add(o.IDItem(j));
				int i = j;
				checked
				{
					j = i + 1;
				}
			}
			return list;
		}
		public static TextStyleRange IDFirst(this TextStyleRanges o)
		{
			return (TextStyleRange)o.FirstItem();
		}
		public static TextStyleRange IDItem(this TextStyleRanges o, object i) => (TextStyleRange)o[i];
		/// <summary>
		/// Same copy from an untyped ItemByRange result as for Texts, each member cast to
		/// TextStyleRange.
		/// </summary>
		public static List<TextStyleRange> IDItemByRange(this TextStyleRanges o, object from, object to)
		{
			Objects objects = o.ItemByRange(from, to);
			List<TextStyleRange> list = new List<TextStyleRange>();
			int count = objects.Count;
			int j = 1;
			while (j <= count)
			{
				list.Add((TextStyleRange)objects[j]);
				int i = j;
				checked
				{
					j = i + 1;
				}
			}
			return list;
		}
		public static TextStyleRange IDLast(this TextStyleRanges o)
		{
			return (TextStyleRange)o.LastItem();
		}
		public static TextStyleRange IDNext(this TextStyleRanges o, TextStyleRange i) => (TextStyleRange)o.NextItem((object)i);
		public static TextStyleRange IDPrevious(this TextStyleRanges o, TextStyleRange i) => (TextStyleRange)o.PreviousItem((object)i);
		/// <summary>
		/// TextStyleRanges offers both sequence directions and two list forms.
		/// </summary>
		public static IEnumerable<TextStyleRange> IDToEnumerable(this TextStyleRanges o) => ListUtilities.IDItemToEnumerable<TextStyleRange>(o);
		public static IEnumerable<TextStyleRange> IDToEnumerableReversed(this TextStyleRanges o) => ListUtilities.IDItemToEnumerableReversed<TextStyleRange>(o);
		public static List<TextStyleRange> IDToList(this TextStyleRanges o) => ListUtilities.IDItemToList<TextStyleRange>(o);
		/// <summary>
		/// Forwards the progress form, the lowProgress to highProgress range and hideCancelButton
		/// unchanged to ListUtilities.IDItemToList; how the form is driven during the walk is
		/// decided there.
		/// </summary>
		public static List<TextStyleRange> IDToList(this TextStyleRanges o, PAForms.ProgressForm progressForm, int lowProgress, int highProgress, bool hideCancelButton) => ListUtilities.IDItemToList<TextStyleRange>(o, progressForm, lowProgress, highProgress, hideCancelButton);
		public static TextVariable IDFirst(this TextVariables o)
		{
			return (TextVariable)o.FirstItem();
		}
		public static TextVariable IDItem(this TextVariables o, object i) => (TextVariable)o[i];
		/// <summary>
		/// Third copy of the ItemByRange pattern, each member cast to TextVariable.
		/// </summary>
		public static List<TextVariable> IDItemByRange(this TextVariables o, object from, object to)
		{
			Objects objects = o.ItemByRange(from, to);
			List<TextVariable> list = new List<TextVariable>();
			int count = objects.Count;
			int j = 1;
			while (j <= count)
			{
				list.Add((TextVariable)objects[j]);
				int i = j;
				checked
				{
					j = i + 1;
				}
			}
			return list;
		}
		public static TextVariable IDLast(this TextVariables o)
		{
			return (TextVariable)o.LastItem();
		}
		public static TextVariable IDNext(this TextVariables o, TextVariable i) => (TextVariable)o.NextItem((object)i);
		public static TextVariable IDPrevious(this TextVariables o, TextVariable i) => (TextVariable)o.PreviousItem((object)i);
		public static List<TextVariable> IDToList(this TextVariables o) => ListUtilities.IDItemToList<TextVariable>(o);
		/// <summary>
		/// Words offers the basic accessors and the eager list only, with no lazy sequence.
		/// </summary>
		public static Word IDFirst(this Words o)
		{
			return (Word)o.FirstItem();
		}
		public static Word IDItem(this Words o, object i) => (Word)o[i];
		public static Word IDLast(this Words o)
		{
			return (Word)o.LastItem();
		}
		public static Word IDNext(this Words o, Word i) => (Word)o.NextItem((object)i);
		public static Word IDPrevious(this Words o, Word i) => (Word)o.PreviousItem((object)i);
		public static List<Word> IDToList(this Words o) => ListUtilities.IDItemToList<Word>(o);
	}
}
