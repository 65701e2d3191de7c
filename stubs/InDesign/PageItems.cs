// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace InDesign
{
	/// <summary>A collection that keeps page items (frames, rectangles, groups, lines, graphics).</summary>
	internal interface IItemStore
	{
		/// <summary>The items kept here, not gathered from elsewhere.</summary>
		IEnumerable<ModelObject> Own { get; }
	}

	/// <summary>
	/// The page items of one kind. A page, a spread, a group, a frame or a story keeps its own;
	/// a document's and a layer's are gathered from its pages and spreads, a spread's take in its
	/// pages' too, and a piece of text's are the items anchored in it.
	/// </summary>
	[Serializable]
	public abstract class PageItemCollection<T> : ObjectCollection<T>, IItemStore where T : class
	{
		IEnumerable<ModelObject> IItemStore.Own => base.Items.Cast<ModelObject>();

		internal override IList<T> Items =>
			Owner is Document || Owner is Layer || Owner is Spread || Owner is MasterSpread || Owner is TextRange && !(Owner is Story)
				? PageItemTree.Direct((ModelObject)Owner).OfType<T>().ToList()
				: base.Items;

		/// <summary>A new item goes in front: the host keeps page items front to back, newest first.</summary>
		internal override void Adopt(object item) => Insert(0, (T)item);

		/// <summary>
		/// Adds a new item on its layer (the document's first when none is given). An item added
		/// to a document or a layer goes on the document's first page; one added to a piece of
		/// text is anchored there, in its story.
		/// </summary>
		internal TItem Added<TItem>(TItem item, object layer) where TItem : PageItem, T
		{
			item.Set(new double[4], nameof(PageItem.GeometricBounds));
			if (Owner is TextRange text && !(text is Story))
			{
				item.Set(text.TextStart, PageItemTree.AnchorOffset);
				PageItemTree.StoreFor(text.OwnerStory, typeof(TItem)).Adopt(item);
				return item;
			}
			var document = Owner as Document ?? ((ModelObject)Owner).OwnerDocument;
			item.ItemLayer = layer as Layer ?? Owner as Layer ?? document?.Layers.Items.FirstOrDefault();
			if (Owner is Document || Owner is Layer)
				PageItemTree.StoreFor(document.Pages.Items.First(), typeof(TItem)).Adopt(item);
			else
				Adopt(item);
			return item;
		}
	}

	public abstract partial class ModelObject
	{
		/// <summary>A number after every id given so far: a place in front of all items (negated, behind them).</summary>
		internal static int NewPlace() => nextId++;

		/// <summary>The places of an opened document's items stay before the numbers given after it.</summary>
		internal static void PlaceLoaded(int place) => nextId = Math.Max(nextId, Math.Abs(place) + 1);
	}

	/// <summary>The page items of all kinds, front to back (newest first).</summary>
	public partial class PageItems
	{
		internal override IList<object> Items => PageItemTree.Direct((ModelObject)Owner).Cast<object>().ToList();
	}

	/// <summary>Where page items are: what a holder keeps directly, and all that lies within it.</summary>
	internal static class PageItemTree
	{
		/// <summary>The property that places an anchored item in its story's text.</summary>
		internal const string AnchorOffset = "AnchorOffset";

		/// <summary>The holder's own collection for items of that kind (a page's rectangles for a rectangle, ...).</summary>
		internal static ObjectCollection StoreFor(ModelObject holder, Type itemType) =>
			Stores(holder).Where(s => s.ItemType.IsAssignableFrom(itemType)).OrderByDescending(s => Depth(s.ItemType)).FirstOrDefault()
			?? throw new InvalidOperationException(holder.GetType().Name + " cannot hold a " + itemType.Name);

		private static int Depth(Type type) => type.BaseType == null ? 0 : 1 + Depth(type.BaseType);

		private static IEnumerable<ObjectCollection> Stores(ModelObject holder) =>
			holder.GetType().GetProperties()
				.Where(p => typeof(IItemStore).IsAssignableFrom(p.PropertyType) && p.GetIndexParameters().Length == 0)
				.Select(p => (ObjectCollection)p.GetValue(holder));

		private static IEnumerable<ModelObject> OwnItems(ModelObject holder) =>
			Stores(holder).Cast<IItemStore>().SelectMany(s => s.Own);

		/// <summary>The items directly in a holder (not those within them), front to back.</summary>
		internal static IEnumerable<ModelObject> Direct(ModelObject holder)
		{
			IEnumerable<ModelObject> items;
			switch (holder)
			{
				case Document document:
					items = document.Spreads.Items.Concat<ModelObject>(document.Pages.Items)
						.Concat(document.MasterSpreads.Items).Concat(document.MasterSpreads.Items.SelectMany(m => m.Pages.Items))
						.SelectMany(OwnItems);
					break;
				case Layer layer:
					items = Direct(layer.OwnerDocument).Where(i => i.TryGetValue(nameof(PageItem.ItemLayer), out var l) && l == layer);
					break;
				case Spread spread:
					items = OwnItems(spread).Concat(spread.Pages.Items.SelectMany(OwnItems));
					break;
				case MasterSpread master:
					items = OwnItems(master).Concat(master.Pages.Items.SelectMany(OwnItems));
					break;
				case Story story:
					items = OwnItems(story);
					break;
				case TextFrame frame:
					items = OwnItems(frame).Concat(frame.ParentStory == null ? new ModelObject[0] : OwnItems(frame.ParentStory).Where(i => FrameShowing(frame.ParentStory, i) == frame));
					break;
				case TextRange text:
					items = OwnItems(text.OwnerStory).Where(i => i.TryGetValue(AnchorOffset, out var at)
						&& (int)at >= text.TextStart && (int)at <= Math.Max(text.TextStart, text.TextEnd - 1));
					break;
				default:
					items = OwnItems(holder);
					break;
			}
			return items.Where(i => !i.Deleted).OrderByDescending(i => (i as PageItem)?.Stacking ?? i.Id);
		}

		/// <summary>The frame that shows the place in the story where an item is anchored (none for overset text).</summary>
		internal static TextFrame FrameShowing(Story story, ModelObject item)
		{
			if (!item.TryGetValue(AnchorOffset, out var at))
				return story.FirstFrame;
			var composition = story.Compose();
			return composition.Frames.FirstOrDefault(f => composition.Shown(f).Item1 <= (int)at && (int)at < composition.Shown(f).Item1 + composition.Shown(f).Item2);
		}

		/// <summary>Every item within a holder, at any depth: groups' items and frames' graphics too.</summary>
		internal static IEnumerable<ModelObject> All(ModelObject holder) =>
			Direct(holder).SelectMany(i => new[] { i }.Concat(All(i)));
	}

	/// <summary>The items of a frame that are graphics.</summary>
	public partial class Images
	{
		internal override IList<Image> Items => ((PageItem)Owner).Graphics.Items.OfType<Image>().ToList();
	}

	public partial class Graphic
	{
		/// <summary>A graphic for a file, by the file's kind, linked to it.</summary>
		internal static Graphic For(string fileName)
		{
			var extension = Path.GetExtension(fileName).ToLowerInvariant();
			Graphic graphic = extension == ".pdf" ? new PDF() : extension == ".eps" || extension == ".ai" ? new EPS()
				: extension == ".pct" || extension == ".pict" ? new PICT() : (Graphic)new Image();
			var link = new Link { Owner = graphic };
			link.Set(Path.GetFileName(fileName), nameof(Link.Name));
			link.Set(Path.GetFullPath(fileName), nameof(Link.FilePath));
			link.Set(File.Exists(fileName) ? idLinkStatus.idNormal : idLinkStatus.idLinkMissing, nameof(Link.Status));
			graphic.Set(link, nameof(ItemLink));
			graphic.Set(extension.TrimStart('.').ToUpperInvariant(), nameof(ImageTypeName));
			return graphic;
		}

		public Link ItemLink => Get<Link>();

		/// <summary>
		/// Where a placed graphic stands: an image that can be read at its own size (its pixels at
		/// its resolution) from the frame's top left; anything else fills the frame.
		/// </summary>
		internal double[] PlacedBounds(string fileName, double[] frame)
		{
			try
			{
				using (var stream = File.OpenRead(fileName))
				using (var image = System.Drawing.Image.FromStream(stream, false, false))
					return new[] { frame[0], frame[1], frame[0] + image.Height * 72 / Ppi(image.VerticalResolution), frame[1] + image.Width * 72 / Ppi(image.HorizontalResolution) };
			}
			catch (Exception ex) when (ex is IOException || ex is ArgumentException || ex is UnauthorizedAccessException)
			{
				return frame;
			}
		}

		/// <summary>An image that gives no resolution is taken at 72 pixels an inch.</summary>
		private static double Ppi(float resolution) => resolution > 0 ? resolution : 72;
	}

	/// <summary>An item's anchoring in text (the settings belong to the item).</summary>
	public partial class AnchoredObjectSetting
	{
		private PageItem Item => (PageItem)Owner;

		/// <summary>The item goes into the text at the insertion point, anchored there.</summary>
		public void InsertAnchoredObject(InsertionPoint InsertionPoint, object AnchoredPosition = null)
		{
			Item.Container?.Remove(Item);
			Item.Set(InsertionPoint.TextStart, PageItemTree.AnchorOffset);
			PageItemTree.StoreFor(InsertionPoint.OwnerStory, Item.GetType()).Adopt(Item);
		}

		/// <summary>The item leaves the text and stands on the page of the text's frame.</summary>
		public void ReleaseAnchoredObject()
		{
			var page = Item.ParentPage;
			Item.Container?.Remove(Item);
			Item.Clear(PageItemTree.AnchorOffset);
			if (page != null)
				PageItemTree.StoreFor(page, Item.GetType()).Adopt(Item);
		}
	}

	public partial class PageItem
	{
		public string Name { get => Get<string>(); set => Set(value); }
		public bool Visible { get => !TryGetValue(nameof(Visible), out var v) || (bool)v; set => Set(value); }
		public dynamic Locked { get => Get<object>(); set => Set((object)value); }
		public dynamic ItemLayer { get => Get<object>(); set => Set((object)value); }
		public ObjectStyle AppliedObjectStyle { get => Get<ObjectStyle>(); set => Set(value); }
		public object FillColor { get => Get<object>(); set => Set(value); }
		public double FillTint { get => Get<double>(); set => Set(value); }
		public object StrokeColor { get => Get<object>(); set => Set(value); }
		public dynamic StrokeWeight { get => Get<object>(); set => Set((object)value); }
		public double AbsoluteRotationAngle { get => Get<double>(); set => Set(value); }
		public Graphics Graphics => Get<Graphics>();
		public Images Images => Get<Images>();

		/// <summary>The page the item is on, through the groups, frames and text (the frame showing its anchor) that hold it.</summary>
		public Page ParentPage
		{
			get
			{
				object o = Owner;
				ModelObject item = this;
				while (o is ModelObject m && !(o is Page) && !(o is Document))
				{
					var next = o is Story story ? PageItemTree.FrameShowing(story, item) : m.Owner;
					item = m;
					o = next;
				}
				return o as Page;
			}
		}

		/// <summary>Top, left, bottom, right, as the host hands arrays (of objects); set as any list of four numbers.</summary>
		public object GeometricBounds { get => ItemBounds.Cast<object>().ToArray(); set => ItemBounds = ((Array)value).Cast<object>().Select(v => System.Convert.ToDouble(v)).ToArray(); }

		/// <summary>
		/// Top, left, bottom, right, read as a copy. A group's are those of the items in it, and
		/// setting them moves its items.
		/// </summary>
		internal double[] ItemBounds
		{
			get
			{
				var items = GroupItems;
				if (items.Count == 0)
					return (double[])(Get<double[]>(nameof(GeometricBounds)) ?? new double[4]).Clone();
				var all = items.Select(i => i.ItemBounds).ToList();
				return new[] { all.Min(b => b[0]), all.Min(b => b[1]), all.Max(b => b[2]), all.Max(b => b[3]) };
			}
			set
			{
				if (GroupItems.Count == 0)
				{
					Set(value, nameof(GeometricBounds));
					return;
				}
				var old = ItemBounds;
				Shift(value[1] - old[1], value[0] - old[0]);
			}
		}

		public object VisibleBounds => GeometricBounds;

		/// <summary>The page items a group holds; none for other items.</summary>
		private List<PageItem> GroupItems => this is Group ? PageItemTree.Direct(this).OfType<PageItem>().ToList() : new List<PageItem>();

		/// <summary>Moves the item and what it holds by (dx, dy).</summary>
		internal void Shift(double dx, double dy)
		{
			var items = GroupItems;
			if (items.Count == 0)
			{
				var b = Get<double[]>(nameof(GeometricBounds)) ?? new double[4];
				Set(new[] { b[0] + dy, b[1] + dx, b[2] + dy, b[3] + dx }, nameof(GeometricBounds));
			}
			foreach (var item in items.Concat(Graphics.Items.OfType<PageItem>()))
				item.Shift(dx, dy);
		}

		/// <summary>
		/// Moves the item to a page or spread (it keeps its place on the page), to a point [x, y]
		/// (its top left goes there), or by [dx, dy].
		/// </summary>
		public void Move(object To = null, object By = null)
		{
			if (To is Page || To is Spread)
			{
				Container?.Remove(this);
				PageItemTree.StoreFor((ModelObject)To, GetType()).Adopt(this);
			}
			else if (Point(To) is double[] point)
			{
				var b = ItemBounds;
				Shift(point[0] - b[1], point[1] - b[0]);
			}
			if (Point(By) is double[] by)
				Shift(by[0], by[1]);
		}

		private static double[] Point(object value) =>
			value is Array a && a.Length == 2 ? a.Cast<object>().Select(v => System.Convert.ToDouble(v)).ToArray() : null;

		/// <summary>
		/// Applies an object style; the item's own settings stay unless overrides are cleared. A style
		/// that turns its paragraph style on gives a text frame's text that paragraph style.
		/// </summary>
		public void ApplyObjectStyle(ObjectStyle Using, bool ClearingOverrides = true, bool ClearingOverridesThroughRootObjectStyle = false)
		{
			AppliedObjectStyle = Using;
			if (ClearingOverrides)
				ClearObjectStyleOverrides();
			if (this is TextFrame frame && Using.EnableParagraphStyle && Using.AppliedParagraphStyle is ParagraphStyle style)
				frame.ParentStory.ApplyParagraphStyle(style, false);
		}

		/// <summary>The item's settings that override its object style are dropped: its fill and stroke.</summary>
		public void ClearObjectStyleOverrides()
		{
			foreach (var name in new[] { nameof(FillColor), nameof(FillTint), nameof(StrokeColor), nameof(StrokeWeight) })
				Clear(name);
		}

		/// <summary>
		/// Fits the frame to what it holds: around its graphic, or (a text frame) down to the
		/// depth of its text's lines and the last line's descent (the last frame of a story takes in the overset text too),
		/// keeping its bottom where its text is bottom-justified.
		/// </summary>
		public void Fit(idFitOptions FitOptions)
		{
			var graphic = Graphics.Items.OfType<PageItem>().FirstOrDefault();
			var b = ItemBounds;
			if (graphic != null)
				ItemBounds = graphic.ItemBounds;
			else if (this is TextFrame frame && frame.ParentStory.TextLength > 0)
			{
				var story = frame.ParentStory;
				var shown = frame.Shown;
				var text = frame.Overflows ? TextRange.Make<Text>(story, shown.TextStart, story.TextLength - shown.TextStart) : shown;
				var inset = Composition.Insets(frame.TextFramePreferences.Get<object>(nameof(TextFramePreference.InsetSpacing)));
				ItemBounds = new[] { b[0], b[1], b[0] + inset[0] + text.Depth() + System.Convert.ToDouble((object)text.Lines.Items.Last().Descent) + inset[2], b[3] };
				if (frame.TextFramePreferences.VerticalJustification == idVerticalJustification.idBottomAlign)
					Shift(0, b[2] - ItemBounds[2]);
			}
		}

		/// <summary>A new scale (in percent) makes the item that much wider or higher than the scale it had, from its top left.</summary>
		private void Scale(object value, bool horizontal)
		{
			var name = horizontal ? nameof(HorizontalScale) : nameof(VerticalScale);
			double scale = System.Convert.ToDouble(value), factor = scale / System.Convert.ToDouble(Get<object>(name));
			var b = ItemBounds;
			if (horizontal)
				b[3] = b[1] + (b[3] - b[1]) * factor;
			else
				b[2] = b[0] + (b[2] - b[0]) * factor;
			ItemBounds = b;
			Set(scale, name);
		}

		/// <summary>Flips the item (its content is not drawn here, so only its flip is kept): flipping twice one way undoes it.</summary>
		public void FlipItem(idFlip Flip, object Around = null)
		{
			bool horizontal = Is(idFlip.idHorizontal) ^ (Flip == idFlip.idHorizontal || Flip == idFlip.idBoth);
			bool vertical = Is(idFlip.idVertical) ^ (Flip == idFlip.idVertical || Flip == idFlip.idBoth);
			var flip = horizontal && vertical ? idFlip.idBoth : horizontal ? idFlip.idHorizontal : vertical ? idFlip.idVertical : idFlip.idNone;
			Set(flip, nameof(this.Flip));
			Set(flip, nameof(AbsoluteFlip));
		}

		/// <summary>
		/// An item is not flipped until it is, and at 100 % of its size; a frame has the document's basic style for its kind, other items [None];
		/// its stroke and fill are its object style's, else (1 pt of) the None swatch. Colors are
		/// Variants, as the host gives them.
		/// </summary>
		protected internal override bool TryInherited(string name, out object value)
		{
			if (name == nameof(HorizontalScale) || name == nameof(VerticalScale))
			{
				value = 100.0;
				return true;
			}
			if (name == nameof(AppliedObjectStyle))
			{
				var basic = this is TextFrame ? "[Basic Text Frame]" : this is Rectangle || this is Polygon ? "[Basic Graphics Frame]" : "[None]";
				value = OwnerDocument?.ObjectStyles.Items.FirstOrDefault(s => s.Name == basic);
				return value != null;
			}
			if (name == nameof(StrokeWeight) || name == nameof(StrokeColor) || name == nameof(FillColor))
			{
				var style = AppliedObjectStyle;
				if (style == null || !style.TryGetValue(name, out value))
					value = name == nameof(StrokeWeight) ? 1.0 : (object)OwnerDocument?.Swatches.Items.FirstOrDefault(s => s.Name == "None");
				return value != null;
			}
			value = idFlip.idNone;
			return name == nameof(Flip) || name == nameof(AbsoluteFlip);
		}

		private bool Is(idFlip part) => TryGetValue(nameof(Flip), out var flip) && ((idFlip)flip == part || (idFlip)flip == idFlip.idBoth);

		public void Select(object ExistingSelection = null) => Selections.Select(OwnerDocument?.Selected, this, ExistingSelection);

		/// <summary>Where the item stands front to back: as made (its id, newest in front) until it is brought to the front or sent to the back.</summary>
		[System.Runtime.Serialization.OptionalField]
		private int? stacking;
		internal int Stacking => stacking ?? Id;

		/// <summary>The item goes in front of (or behind) all items, those moved there before it too.</summary>
		public void BringToFront(object Reference = null) => Restack(NewPlace());
		public void SendToBack(object Reference = null) => Restack(-NewPlace());

		private void Restack(int place)
		{
			stacking = place;
			Container?.Remove(this);
			Container?.Insert(place > 0 ? 0 : Container.Count, this);
			Changed();
		}

		[System.Runtime.Serialization.OnDeserialized]
		private void StackingLoaded(System.Runtime.Serialization.StreamingContext context) => PlaceLoaded(stacking ?? 0);

		/// <summary>
		/// Places a file in the frame: a graphic (an image, a PDF or an EPS, by the file's kind)
		/// that fills the frame, linked to the file. It answers the placed graphic, in a list as the host answers what it placed.
		/// </summary>
		public virtual object Place(string FileName, bool ShowingOptions = false, object WithProperties = null)
		{
			foreach (var old in Graphics.Items.OfType<ModelObject>().ToList())
				old.Delete();
			var graphic = Graphic.For(FileName);
			graphic.Set(graphic.PlacedBounds(FileName, ItemBounds), nameof(GeometricBounds));
			Graphics.Adopt(graphic);
			return Objects.Of(graphic);
		}
	}
}
