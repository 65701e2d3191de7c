using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace PublishingAssistant.Utilities
{
	public static class ListUtilities
	{
		/// <summary>
		/// Returns a combined list after eliminating duplicates from the double input list.
		/// </summary>
		/// <typeparam name="T"></typeparam>
		/// <param name="list1"></param>
		/// <param name="list2"></param>
		/// <returns></returns>
		public static List<T> UnionLists<T>(IList<T> list1, IList<T> list2)
		{
			List<T> ret = new List<T>();

			if (list1 != null)
			{
				foreach (T s in list1)
				{
					if (!ret.Contains(s))
					{
						ret.Add(s);
					}
				}
			}

			if (list2 != null)
			{
				foreach (T s in list2)
				{
					if (!ret.Contains(s))
					{
						ret.Add(s);
					}
				}
			}
			return ret;
		}

		/// <summary>
		/// Moves an item at the original index to a new index
		/// </summary>
		/// <typeparam name="T"></typeparam>
		/// <param name="listToRearrange"></param>
		/// <param name="startIndex"></param>
		/// <param name="endIndex"></param>
		public static void MoveItemToIndex<T>(IList<T> listToRearrange, int startIndex, int endIndex)
		{
			// Both indexes are checked against the count before removal, so endIndex can be the
			// last position.
			if (endIndex >= listToRearrange.Count || endIndex < 0 || startIndex >= listToRearrange.Count || startIndex < 0)
			{
				throw new IndexOutOfRangeException();
			}
			var safetyItem = listToRearrange[startIndex];
			listToRearrange.RemoveAt(startIndex);
			listToRearrange.Insert(endIndex, safetyItem);
		}


		/// <summary>
		/// Given an InDesign object that works like an array (one-based!), return an IEnumerable sequence of
		/// all the objects.
		/// </summary>
		/// <param name="idItem"></param>
		/// <returns></returns>
		public static IEnumerable<T> IDItemToEnumerable<T>(object idItem)
		{
			for (int collectionCount = IDO.Count(idItem), i = 1; i <= collectionCount; i++)
			{
				yield return (T)IDO.ItemFromCollection(idItem, i);
			}
		}

		/// <summary>
		/// Given an InDesign object that works like an array backwards, return an IEnumerable sequence of
		/// all the objects.
		/// </summary>
		/// <param name="idItem"></param>
		/// <returns></returns>
		public static IEnumerable<T> IDItemToEnumerableReversed<T>(object idItem)
		{
			int count = IDO.Count(idItem);
			for (int i = count; i >= 1; i--)
			{
				yield return (T)IDO.ItemFromCollection(idItem, i);
			}
		}

		/// <summary>
		/// Given an InDesign object that works like an array (one-based!), return a list of
		/// all the objects.
		/// </summary>
		/// <param name="idItem"></param>
		/// <returns></returns>
		public static List<T> IDItemToList<T>(object idItem)
		{
			var ret = new List<T>();

			for (int collectionCount = IDO.Count(idItem), i = 1; i <= collectionCount; i++)
			{
				ret.Add((T)IDO.ItemFromCollection(idItem, i));
			}
			return ret;
		}

		/// <summary>
		/// Yields lazily, so changes to the list during enumeration affect the result.
		/// </summary>
		public static IEnumerable<T> ListReverse<T>(this IList<T> items)
		{
			for (int i = items.Count - 1; i >= 0; i--)
			{
				yield return items[i];
			}
		}

		/// <summary>
		/// Tests if the items in two nested lists have the same values.
		/// the idea here is that if list1[i] and list2[i] are the same across all i's then
		/// its the same and we can return true.
		/// </summary>
		/// <param name="list1"></param>
		/// <param name="list2"></param>
		/// <returns></returns>
		public static bool NestedListEqual<T>(this List<List<T>> list1, List<List<T>> list2)
		{
			// if there isn't the same number of sub-lists then it cant be the same
			if (list1.Count != list2.Count)
			{
				return false;
			}

			for (var i = 0; i < list1.Count; i++)
			{
				if (!list1[i].SequenceEqual(list2[i]))
				{
					return false;
				}
			}
			return true;
		}
	}
}
