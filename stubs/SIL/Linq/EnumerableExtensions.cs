// Replacement of outside code (the general library's LINQ helpers), written from their callers in this repo.
using System;
using System.Collections.Generic;

namespace SIL.Linq
{
	public static class EnumerableExtensions
	{
		/// <summary>Runs the action on each item in turn.</summary>
		public static void ForEach<T>(this IEnumerable<T> source, Action<T> action)
		{
			foreach (T item in source)
				action(item);
		}
	}
}
