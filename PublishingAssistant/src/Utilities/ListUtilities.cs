/*
 * Turns InDesign collections, read through IDO.Count and 1-based IDO.ItemFromCollection, into
 * lists or lazy sequences, with one variant that also drives a progress form. The rest are small
 * list helpers: union without duplicates, moving one item, reverse iteration and nested equality.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PublishingAssistant.Extensions;
using PublishingAssistant.PAForms;

namespace PublishingAssistant.Utilities
{
	public static class ListUtilities
	{
		/// <summary>
		/// Keeps first-seen order, drops duplicates within either list using default equality, and
		/// treats a null list as empty. Example: [1,2,2] and [2,3] give [1,2,3].
		/// </summary>
		public static List<T> UnionLists<T>(IList<T> list1, IList<T> list2)
		{
			var rr = new List<T>();
			if (list1 != null)
			{
				foreach (var itr in list1)
				{
					if (!rr.Contains(itr))
					{
						rr.Add(itr);
					}
				}
			}

			if (list2 != null)
			{
				foreach (var itr in list2)
				{
					if (!rr.Contains(itr))
					{
						rr.Add(itr);
					}
				}
			}

			return rr;
		}

		public static void MoveItemToIndex<T>(IList<T> listToRearrange, int startIndex, int endIndex)
		{
			// endIndex is applied after the removal, so moving index 0 to 2 in [a,b,c,d] gives
			// [b,c,a,d].
			if (endIndex >= listToRearrange.Count || endIndex < 0 || startIndex >= listToRearrange.Count || startIndex < 0)
			{
				//Then the program doesn't know where to move the item and would crash if we called the below code.
				throw new IndexOutOfRangeException();
			}

			var rearrangedItem = listToRearrange[startIndex];
			listToRearrange.RemoveAt(startIndex);
			listToRearrange.Insert(endIndex, rearrangedItem);
		}

		public static IEnumerable<T> IDItemToEnumerable<T>(object idItem)
		{
			// Lazy: the count is read when enumeration starts, and each item is fetched only as it
			// is yielded.
			var collectionCount = IDO.Count(idItem);
			for (var i = 1; i <= collectionCount; i++)
			{
				yield return (T)IDO.ItemFromCollection(idItem, i);
			}
		}

		public static IEnumerable<T> IDItemToEnumerableReversed<T>(object idItem)
		{
			var itemCount = IDO.Count(idItem);
			for (var i = itemCount; i >= 1; i--)
			{
				yield return (T)IDO.ItemFromCollection(idItem, i);
			}
		}

		public static List<T> IDItemToList<T>(object idItem)
		{
			var items = new List<T>();
			var collectionCount = IDO.Count(idItem);
			for (var i = 1; i <= collectionCount; i++)
			{
				items.Add((T)IDO.ItemFromCollection(idItem, i));
			}

			return items;
		}

		public static List<T> IDItemToList<T>(object idItem, ProgressForm progressForm, int lowProgress, int highProgress, bool hideCancelButton)
		{
			var items = new List<T>();
			var collectionCount = IDO.Count(idItem);
			// Example: low 20, high 60 and eight items give 5 per item, so item 3 sets the bar to
			// 35. An empty collection skips the loop.
			var unitIncrement = (double)(highProgress - lowProgress) / collectionCount;
			for (var i = 1; i <= collectionCount; i++)
			{
				items.Add((T)IDO.ItemFromCollection(idItem, i));
				progressForm.ProgressSetValue(lowProgress + (int)Math.Floor(unitIncrement * i), hideCancelButton);
			}

			return items;
		}

		public static IEnumerable<T> ListReverse<T>(this IList<T> items)
		{
			for (var i = items.Count - 1; i >= 0; i--)
			{
				yield return items[i];
			}
		}

		public static bool NestedListEqual<T>(this List<List<T>> list1, List<List<T>> list2)
		{
			if (list1.Count != list2.Count)
			{
				return false;
			}

			for (var i = 0; i < list1.Count; i++)
			{
				// Inner lists are compared pairwise by position and element order; the first
				// mismatch returns false.
				if (!list1[i].SequenceEqual(list2[i]))
				{
					return false;
				}
			}
			return true;
		}
	}
}
