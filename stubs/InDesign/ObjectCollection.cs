// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;

namespace InDesign
{
	/// <summary>
	/// A host collection: indexed from 1 by number (negative numbers count from the end) or by
	/// name, as the host's collections are. Its public members are declared on this non-generic
	/// class: Mono cannot invoke a generic class's members through the program's proxy.
	/// </summary>
	[Serializable]
	public abstract class ObjectCollection : ModelObject, IEnumerable
	{
		/// <summary>The host's error code for an item that is not in the collection.</summary>
		internal const int NotFound = 30475;

		/// <summary>The items in order.</summary>
		internal abstract IList List { get; }

		/// <summary>The kind of item the collection holds.</summary>
		internal abstract Type ItemType { get; }

		/// <summary>Takes an item in at the end, as this collection's owner's.</summary>
		internal abstract void Adopt(object item);

		public int Count => List.Count;

		/// <summary>The locale-independent key names ("$ID/...") of the host's built-in items, by the names they show.</summary>
		private static readonly System.Collections.Generic.Dictionary<string, string> KeyNames = new System.Collections.Generic.Dictionary<string, string>
		{
			["$ID/NormalParagraphStyle"] = "[Basic Paragraph]", ["$ID/Solid"] = "Solid",
		};

		public object this[object index]
		{
			get
			{
				var list = List;
				if (index is string name)
				{
					var shown = KeyNames.TryGetValue(name, out var key) ? key : name;
					// A book's documents are also found by their full path, as the program asks for them.
					var found = list.Cast<object>().FirstOrDefault(x => NameOf(x) == shown || (x as BookContent)?.FullName == shown);
					if (found == null)
						throw new COMException("Object not found: " + name, NotFound);
					return found;
				}
				int i = System.Convert.ToInt32(index);
				int at = i < 0 ? list.Count + i : i - 1;
				if (at < 0 || at >= list.Count)
					throw new COMException("Index out of range: " + i, NotFound);
				return list[at];
			}
		}

		public object ItemByName(string name) => this[name];
		public object FirstItem() => this[1];
		public object LastItem() => this[-1];
		public object AnyItem() => this[1];
		public object NextItem(object obj) => this[Position(obj) + 2];
		public object PreviousItem(object obj) => this[Position(obj)];
		public object[] Everything() => List.Cast<object>().ToArray();

		/// <summary>The items from one item to another, both included; each end is an item, a number or a name.</summary>
		public Objects ItemByRange(object From, object To) => Objects.Of(Range(From, To).ToArray());

		internal virtual IEnumerable<object> Range(object from, object to)
		{
			int first = At(from), last = At(to);
			return List.Cast<object>().Skip(Math.Min(first, last)).Take(Math.Abs(last - first) + 1);
		}

		private int At(object item) => Position(item is string || item is IConvertible ? this[item] : item);

		public IEnumerator GetEnumerator() => List.Cast<object>().ToList().GetEnumerator();

		private int Position(object obj)
		{
			int at = List.IndexOf(obj);
			if (at < 0)
				throw new COMException("Object is not in the collection", NotFound);
			return at;
		}
	}

	/// <summary>A collection of items of one type. Items are kept here unless a derived collection gathers them from elsewhere.</summary>
	[Serializable]
	public abstract partial class ObjectCollection<T> : ObjectCollection where T : class
	{
		private readonly List<T> items = new List<T>();

		/// <summary>The items in order; a derived collection may gather them instead.</summary>
		internal virtual IList<T> Items => items;

		internal override IList List => (IList)Items;

		internal override Type ItemType => typeof(T);

		internal override void Adopt(object item) => Insert(items.Count, (T)item);

		/// <summary>Adds a new item owned by this collection's owner and returns it.</summary>
		internal TItem AddNew<TItem>(TItem item) where TItem : class, T
		{
			Insert(items.Count, item);
			return item;
		}

		internal void Insert(int at, T item)
		{
			if (item is ModelObject m)
			{
				m.Owner = Owner;
				m.Container = items;
			}
			items.Insert(at, item);
		}

		internal void MoveToEnd(T item)
		{
			if (items.Remove(item))
				items.Add(item);
		}

		internal void Remove(T item)
		{
			items.Remove(item);
			if (item is ModelObject m)
				m.Deleted = true;
		}
	}
}
