// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
// Every host object keeps its properties in a property bag; collections and text are written by hand.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;

namespace InDesign
{
	/// <summary>
	/// Base of every host object. Derives from MarshalByRefObject so that the program's transparent
	/// proxy can stand for it, and is serializable so that a saved document is the object graph.
	/// </summary>
	[Serializable]
	public abstract partial class ModelObject : MarshalByRefObject
	{
		private static int nextId = 1;
		private readonly Dictionary<string, object> values = new Dictionary<string, object>();
		private readonly Dictionary<string, string> labels = new Dictionary<string, string>();

		protected ModelObject()
		{
			Id = nextId++;
		}

		/// <summary>The place of the object in the collection that holds it, from 0.</summary>
		public virtual int Index => Container?.IndexOf(this) ?? 0;

		/// <summary>The owner, of whatever type it is, as the host hands it.</summary>
		public object Parent => Owner;

		/// <summary>The owner. A link to the application is not saved with a document.</summary>
		internal object Owner
		{
			get => (object)application ?? parent;
			set
			{
				application = value as Application;
				parent = application == null ? value : null;
			}
		}

		[NonSerialized]
		private Application application;
		private object parent;

		public int Id { get; private set; }

		/// <summary>Every page item within this object, at any depth, and the graphics among them.</summary>
		public Objects AllPageItems => Objects.Of(PageItemTree.All(this).ToArray());
		public Objects AllGraphics => Objects.Of(PageItemTree.All(this).OfType<Graphic>().ToArray());
		public string Label { get => Get<string>(); set => Set(value); }

		public void InsertLabel(string Key, string Value)
		{
			labels[Key] = Value ?? "";
			Changed();
		}
		public string ExtractLabel(string Key) => labels.TryGetValue(Key, out var value) ? value : "";

		/// <summary>A host object stays valid until it is deleted from its collection.</summary>
		public bool IsValid => !Deleted;
		internal bool Deleted { get; set; }

		/// <summary>The list that holds this object, if any.</summary>
		internal System.Collections.IList Container { get; set; }

		/// <summary>Takes the object out of the collection that holds it.</summary>
		public virtual void Delete()
		{
			Container?.Remove(this);
			Container = null;
			Deleted = true;
			Changed();
		}

		/// <summary>A copy of the object's properties, put beside it in its collection.</summary>
		protected T Duplicated<T>() where T : ModelObject, new()
		{
			var copy = new T { Owner = Owner, Container = Container };
			foreach (var pair in values)
				copy.values[pair.Key] = pair.Value;
			foreach (var pair in labels)
				copy.labels[pair.Key] = pair.Value;
			Container?.Add(copy);
			return copy;
		}

		/// <summary>The application that owns this object, found through the parents.</summary>
		internal Application Application
		{
			get
			{
				object o = this;
				while (o is ModelObject m && !(o is Application))
					o = m.Owner;
				return o as Application;
			}
		}

		/// <summary>The document this object belongs to, found through the parents.</summary>
		internal Document OwnerDocument
		{
			get
			{
				object o = this;
				while (o is ModelObject m && !(o is Document))
					o = m.Owner;
				return o as Document;
			}
		}

		/// <summary>Objects made after a document is opened get ids that its objects do not have.</summary>
		[OnDeserialized]
		private void AfterLoad(StreamingContext context)
		{
			if (nextId <= Id)
				nextId = Id + 1;
		}

		internal bool TryGetValue(string name, out object value) => values.TryGetValue(name, out value);

		/// <summary>An object's name, if it has one.</summary>
		internal static string NameOf(object o) => o.GetType().GetProperty("Name")?.GetValue(o) as string;

		/// <summary>
		/// Reads a property. An unset string reads as empty; an unset collection or preferences
		/// object is created on first use, as the host always has one; anything else reads as its
		/// default.
		/// </summary>
		protected internal virtual T Get<T>([CallerMemberName] string name = null)
		{
			bool part = typeof(ModelObject).IsAssignableFrom(typeof(T)) && IsOwnedPart(typeof(T));
			if (values.TryGetValue(name, out var value) || !part && !OwnOnly.Contains(name) && TryInherited(name, out value))
				return Convert<T>(value);
			if (typeof(T) == typeof(string))
				return (T)(object)"";
			if (part)
			{
				var made = (ModelObject)Activator.CreateInstance(typeof(T));
				made.Owner = this;
				values[name] = made;
				return (T)(object)made;
			}
			return default(T);
		}

		/// <summary>What an object never takes from elsewhere.</summary>
		private static readonly HashSet<string> OwnOnly = new HashSet<string> { "Name", "Label", "BasedOn", "NextStyle", "Imported" };

		/// <summary>A value that the object takes from elsewhere (its style, the host's settings) when it sets none.</summary>
		protected internal virtual bool TryInherited(string name, out object value)
		{
			value = null;
			return false;
		}

		/// <summary>Sets a property; setting the value it has already (an array: the same items) is no change.</summary>
		protected internal virtual void Set(object value, [CallerMemberName] string name = null)
		{
			if (values.TryGetValue(name, out var old) && System.Collections.StructuralComparisons.StructuralEqualityComparer.Equals(old, value))
				return;
			values[name] = ByValue(value);
			Changed();
		}

		/// <summary>An array is handed over as a copy, as COM marshals it (the caller may change its own array after, or the stored one).</summary>
		internal static object ByValue(object value) => value is Array array ? array.Clone() : value;

		/// <summary>Counts the changes to the model, so that what is worked out from it (composition) is worked out again.</summary>
		internal static int ModelChanges;

		/// <summary>
		/// Every change to the model comes here: it is counted, and the document (or the book) it belongs to is
		/// modified until it is saved (what its window shows is no change to the document).
		/// </summary>
		internal void Changed()
		{
			ModelChanges++;
			if (!(this is LayoutWindow) && OwnerDocument is Document document)
				document.Modified = true;
			else if ((this as Book ?? Owner as Book) is Book book)
				book.Modified = true;
		}

		/// <summary>Forgets a property's value: it reads as unset again.</summary>
		protected internal void Clear(string name) => values.Remove(name);

		/// <summary>Collections and preference objects belong to their owner and always exist.</summary>
		private static bool IsOwnedPart(Type type)
		{
			var n = type.Name;
			return type.BaseType != null && type.BaseType.IsGenericType
				|| n.EndsWith("Preference") || n.EndsWith("Option") || n.EndsWith("Setting") || n.EndsWith("Default") || n.EndsWith("Information");
		}

		internal static T Convert<T>(object value)
		{
			// An array is read as a copy, as the host hands out its arrays (the program's proxy
			// wraps the items of what it is given in place).
			value = ByValue(value);
			if (value == null || value is T)
				return (T)value;
			var target = Nullable.GetUnderlyingType(typeof(T)) ?? typeof(T);
			if (target.IsEnum)
				return (T)Enum.ToObject(target, value);
			if (value is IConvertible && typeof(IConvertible).IsAssignableFrom(target))
				return (T)System.Convert.ChangeType(value, target, System.Globalization.CultureInfo.InvariantCulture);
			return (T)value;
		}

		/// <summary>A member whose work is the host's screen or engine: the call is recorded only.</summary>
		protected void Record(string member) => Application?.RecordCall(GetType().Name + "." + member);

		/// <summary>A member that answers from the host's engine: recorded, and answers the default.</summary>
		protected T Call<T>(string member)
		{
			Record(member);
			return default(T);
		}

		public override object InitializeLifetimeService() => null;
	}
}
