// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;
using System.Collections.Generic;
using System.Linq;

namespace InDesign
{
	/// <summary>
	/// Copies of host objects with all they hold: a page item with the items and graphics in it,
	/// a frame with its text. What they refer to (styles, swatches, layers) stays shared within a
	/// document; copied into another document it is that document's object of the same name,
	/// brought along when there is none.
	/// </summary>
	public abstract partial class ModelObject
	{
		internal ModelObject CopyFor(object owner, Document target)
		{
			var copy = (ModelObject)Activator.CreateInstance(GetType());
			copy.Owner = owner;
			copy.TakeSettingsOf(this, target);
			CopyContents(copy, target);
			return copy;
		}

		/// <summary>
		/// Takes another object's properties and labels in place of its own, as they read in the target document; its
		/// preferences and collections become its own (a duplicate's may still be its original's).
		/// </summary>
		internal void TakeSettingsOf(ModelObject source, Document target)
		{
			values.Clear();
			labels.Clear();
			foreach (var pair in source.labels)
				labels[pair.Key] = pair.Value;
			foreach (var pair in source.values)
				values[pair.Key] = pair.Value is ModelObject part && (ReferenceEquals(part.Owner, source) || IsOwnedPart(part.GetType()))
					? part.CopyFor(this, target)
					: Translate(pair.Value, target);
		}

		/// <summary>What an object holds beside its properties (a collection's items, a frame's text).</summary>
		internal virtual void CopyContents(ModelObject copy, Document target)
		{
		}

		/// <summary>A reference as it reads in the target document (see the class summary).</summary>
		internal static object Translate(object value, Document target)
		{
			if (!(value is ModelObject m) || target == null || m is Document || m is Application || m is Page || m is Story)
				return value;
			var source = m.OwnerDocument;
			var collection = target.CollectionOf(m.GetType());
			if (source == null || source == target || collection == null)
				return value;
			var name = NameOf(m);
			var same = collection.List.Cast<object>().FirstOrDefault(x => NameOf(x) == name);
			if (same != null)
				return same;
			var brought = m.CopyFor(target, target);
			collection.Adopt(brought);
			return brought;
		}
	}

	public partial class Document
	{
		/// <summary>The document's collection of objects of that kind (its paragraph styles, its swatches, ...).</summary>
		internal ObjectCollection CollectionOf(Type itemType) =>
			GetType().GetProperties()
				.Where(p => p.Name == p.PropertyType.Name && typeof(ObjectCollection).IsAssignableFrom(p.PropertyType) && !typeof(IItemStore).IsAssignableFrom(p.PropertyType))
				.Select(p => (ObjectCollection)p.GetValue(this))
				.FirstOrDefault(c => c.ItemType == itemType);
	}

	public abstract partial class ObjectCollection<T>
	{
		/// <summary>The items the collection keeps are copied with it, as its copy's owner's.</summary>
		internal override void CopyContents(ModelObject copy, Document target)
		{
			var collection = (ObjectCollection<T>)copy;
			foreach (var item in items)
				collection.Adopt(item is ModelObject m && ReferenceEquals(m.Owner, Owner) ? m.CopyFor(collection.Owner, target) : item);
		}
	}

	public partial class TextFrame
	{
		/// <summary>A frame's copy has a story of its own, with the text the frame shows.</summary>
		internal override void CopyContents(ModelObject copy, Document target)
		{
			var frame = (TextFrame)copy;
			var story = new Story();
			(target ?? OwnerDocument)?.Stories.AddNew(story);
			story.Frames.Add(frame);
			frame.Set(story, nameof(ParentStory));
			var shown = Shown;
			story.InsertCopy(0, ParentStory, shown.TextStart, shown.TextLength, target);
		}
	}

	public partial class PageItem
	{
		/// <summary>A copy of the item (with what it holds) on a page, spread or group; it answers the copy.</summary>
		internal PageItem CopyTo(ModelObject holder)
		{
			var copy = (PageItem)CopyFor(holder, holder as Document ?? holder.OwnerDocument);
			PageItemTree.StoreFor(holder, GetType()).Adopt(copy);
			return copy;
		}
	}

	public partial class PageItem
	{
		/// <summary>A master page's item, copied onto a page to be changed there.</summary>
		public object Override(Page DestinationPage)
		{
			var copy = CopyTo(DestinationPage);
			copy.Set(this, nameof(OverriddenMasterPageItem));
			return copy;
		}
	}

	public partial class Story
	{
		/// <summary>The formats of text copied from another document name that document's styles.</summary>
		internal void InsertCopy(int at, Story source, int start, int count, Document target)
		{
			InsertCopy(at, source, start, count);
			if (target == null || target == source.OwnerDocument)
				return;
			for (int i = at; i < at + count; i++)
				formats[i] = formats[i].ToDictionary(kv => kv.Key, kv => Translate(kv.Value, target));
		}
	}
}
