// Replacement of outside code (the general library's extension methods), written from their callers in this repo.
using System;
using System.Collections.Generic;

namespace SIL.Extensions
{
	public static class CollectionExtensions
	{
		/// <summary>Adds each item through the collection's own Add: a dictionary throws on a key it already holds, a set skips it.</summary>
		public static void AddRange<T>(this ICollection<T> collection, IEnumerable<T> items)
		{
			foreach (T item in items)
				collection.Add(item);
		}

		/// <summary>The place (from 0) of the first item that fits, -1 when none does.</summary>
		public static int IndexOf<T>(this IEnumerable<T> source, Func<T, bool> predicate)
		{
			int index = 0;
			foreach (T item in source)
			{
				if (predicate(item))
					return index;
				index++;
			}
			return -1;
		}

		/// <summary>The element with the greatest key (the first of equal ones); throws on an empty sequence.</summary>
		public static T MaxBy<T, TKey>(this IEnumerable<T> source, Func<T, TKey> keySelector)
		{
			Comparer<TKey> comparer = Comparer<TKey>.Default;
			using (IEnumerator<T> e = source.GetEnumerator())
			{
				if (!e.MoveNext())
					throw new InvalidOperationException("The sequence is empty.");
				T max = e.Current;
				TKey maxKey = keySelector(max);
				while (e.MoveNext())
				{
					TKey key = keySelector(e.Current);
					if (comparer.Compare(key, maxKey) > 0)
					{
						max = e.Current;
						maxKey = key;
					}
				}
				return max;
			}
		}
	}

	public static class StringExtensions
	{
		/// <summary>The last length characters of the text, or all of it when it is shorter.</summary>
		public static string Right(this string text, int length) =>
			text.Length <= length ? text : text.Substring(text.Length - length);
	}
}
