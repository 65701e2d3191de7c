using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;

namespace PtxUtils
{
	public static class DisposeHelper
	{
		/// <summary>Disposes the object when there is one and sets the reference to null.</summary>
		public static void Dispose<T>(ref T obj) where T : class, IDisposable
		{
			obj?.Dispose();
			obj = null;
		}
	}

	public static class LinkExtensions
	{
		/// <summary>Opens the link (web address or file) with the program the system has for it.</summary>
		public static void OpenLinkInSystemBrowser(this string url) => ProcessExtensions.OpenLinkInSystemBrowser(url);
	}

	public static class UriHelper
	{
		/// <summary>The absolute Uri of a path (a file path becomes a file: Uri).</summary>
		public static Uri CreateAbsoluteUri(string path)
		{
			if (Uri.TryCreate(path, UriKind.Absolute, out Uri uri))
				return uri;
			return new Uri(Path.GetFullPath(path));
		}

		/// <summary>The Uri of a path or address; null when there is none or it cannot be made.</summary>
		public static Uri CreateUri(string path)
		{
			if (string.IsNullOrEmpty(path))
				return null;
			try
			{
				return CreateAbsoluteUri(path);
			}
			catch (Exception e) when (e is UriFormatException || e is ArgumentException || e is NotSupportedException)
			{
				return null;
			}
		}
	}

	public static class DictionaryUtils
	{
		/// <summary>The value stored under the key; default (null for classes) when there is none.</summary>
		public static TValue Get<TKey, TValue>(this IDictionary<TKey, TValue> dictionary, TKey key) =>
			dictionary.TryGetValue(key, out TValue value) ? value : default(TValue);
	}

	public static class ListUtils
	{
		/// <summary>
		/// The numbers, sorted, as ranges: runs of consecutive numbers as "first-last", the
		/// others apart, joined by ", " (e.g. 5, 1, 2, 3 gives "1-3, 5"). Each number is written by convert.
		/// </summary>
		public static string CreateRangeString(IEnumerable<int> numbers, Func<int, string> convert)
		{
			var sorted = numbers.Distinct().OrderBy(n => n).ToList();
			var ranges = new List<string>();
			for (int i = 0; i < sorted.Count; i++)
			{
				int first = sorted[i];
				while (i + 1 < sorted.Count && sorted[i + 1] == sorted[i] + 1)
					i++;
				ranges.Add(first == sorted[i] ? convert(first) : convert(first) + "-" + convert(sorted[i]));
			}
			return string.Join(", ", ranges);
		}
	}

	public static class ArrayExtensions
	{
		/// <summary>A new array of the length elements that start at index.</summary>
		public static T[] SubArray<T>(this T[] array, int index, int length)
		{
			var result = new T[length];
			Array.Copy(array, index, result, 0, length);
			return result;
		}
	}

	public static class DateTimeUtils
	{
		/// <summary>The time of day and the offset from UTC, e.g. "14:05 +02:00".</summary>
		public static string GetHourMinAndOffset(DateTimeOffset dateTime) =>
			dateTime.ToString("HH:mm zzz", System.Globalization.CultureInfo.InvariantCulture);
	}

	public static class WeakReferenceExtensions
	{
		/// <summary>The object referred to, or null when it is gone (or there is no reference).</summary>
		public static T Target<T>(this WeakReference<T> reference) where T : class =>
			reference != null && reference.TryGetTarget(out T target) ? target : null;
	}

	public static class EnumUtils
	{
		public static IEnumerable<T> GetValues<T>() where T : struct => Enum.GetValues(typeof(T)).Cast<T>();

		/// <summary>The value named by the text (case ignored).</summary>
		public static T ParseString<T>(string text) where T : struct => (T)Enum.Parse(typeof(T), text, true);
	}

	/// <summary>Writes timing marks to the trace log: the time since the previous mark of this thread.</summary>
	public static class Profiling
	{
		[ThreadStatic] private static Stopwatch stopwatch;

		public static void Mark(string label = null)
		{
			if (stopwatch == null)
				stopwatch = Stopwatch.StartNew();
			else if (label != null)
				Trace.WriteLine("Profiling: " + label + " " + stopwatch.ElapsedMilliseconds + " ms");
			stopwatch.Restart();
		}
	}

	/// <summary>A point (as of a mouse click).</summary>
	public struct Coordinates
	{
		public Coordinates(int x, int y)
		{
			X = x;
			Y = y;
		}

		public int X { get; }

		public int Y { get; }

		public override string ToString() => "(" + X + ", " + Y + ")";
	}

	/// <summary>
	/// A value of the enum T that can be handed around and compared with plain T values.
	/// </summary>
	public struct Enum<T> : IEquatable<Enum<T>> where T : struct
	{
		private readonly T value;

		public Enum(T value)
		{
			this.value = value;
		}

		public T Value => value;

		public static implicit operator Enum<T>(T value) => new Enum<T>(value);

		public static implicit operator T(Enum<T> value) => value.value;

		public static bool operator ==(Enum<T> a, Enum<T> b) => a.Equals(b);

		public static bool operator !=(Enum<T> a, Enum<T> b) => !a.Equals(b);

		public bool Equals(Enum<T> other) => EqualityComparer<T>.Default.Equals(value, other.value);

		public override bool Equals(object obj) => obj is Enum<T> other && Equals(other) || obj is T plain && Equals(new Enum<T>(plain));

		public override int GetHashCode() => value.GetHashCode();

		public override string ToString() => value.ToString();

		/// <summary>The value's name in the user interface language (key: the enum's full name and the value's name).</summary>
		public string LocalizedString() => NetLoc.Localizer.Str(NetLoc.Localizer.EnumToLok((System.Enum)(object)value));
	}

	/// <summary>
	/// A cache of values made on demand: Get gives the same value for a key until it is
	/// removed. The last size values used are held strongly; others only while something else
	/// still uses them.
	/// </summary>
	public class WeakMRUCache<TKey, TValue> where TValue : class
	{
		private readonly int size;
		private readonly Dictionary<TKey, WeakReference<TValue>> entries = new Dictionary<TKey, WeakReference<TValue>>();
		private readonly LinkedList<TValue> recent = new LinkedList<TValue>();

		public WeakMRUCache(int size)
		{
			this.size = size;
		}

		public TValue Get(TKey key, Func<TKey, TValue> create)
		{
			lock (entries)
			{
				if (!entries.TryGetValue(key, out WeakReference<TValue> weak) || !weak.TryGetTarget(out TValue value))
				{
					value = create(key);
					entries[key] = new WeakReference<TValue>(value);
				}
				if (size > 0)
				{
					recent.Remove(value);
					recent.AddFirst(value);
					while (recent.Count > size)
						recent.RemoveLast();
				}
				return value;
			}
		}

		public void RemoveKey(TKey key)
		{
			lock (entries)
			{
				if (entries.TryGetValue(key, out WeakReference<TValue> weak) && weak.TryGetTarget(out TValue value))
					recent.Remove(value);
				entries.Remove(key);
			}
		}
	}

	/// <summary>A file stream that is flushed through to the disk when it is closed.</summary>
	public class FlushingStream : FileStream
	{
		public FlushingStream(string path) : base(path, FileMode.Create, FileAccess.Write, FileShare.None)
		{
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
				Flush(true);
			base.Dispose(disposing);
		}
	}
}

namespace System.Diagnostics
{
	// The callers reach it through System.Diagnostics, also by its simple name
	// (using static System.Diagnostics.ProcessExtensions), so it is a plain static method;
	// PtxUtils.LinkExtensions holds the extension form.
	public static class ProcessExtensions
	{
		/// <summary>Opens the link (web address or file) with the program the system has for it.</summary>
		public static void OpenLinkInSystemBrowser(string url)
		{
			if (string.IsNullOrEmpty(url))
				return;
			try
			{
				if (PtxUtils.Platform.IsLinux)
					Process.Start("xdg-open", "\"" + url + "\"");
				else
					Process.Start(new ProcessStartInfo(url) { UseShellExecute = true });
			}
			catch (Exception e)
			{
				PtxUtils.ErrorUtils.LogException(e, "Cannot open " + url);
			}
		}
	}
}
