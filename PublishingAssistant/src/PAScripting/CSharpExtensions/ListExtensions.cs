/*
 * Adds Show extension methods that write each element of an object list, array or sequence to the
 * console, one element per line.
 */
using System.Collections.Generic;
using System;
using SIL.Linq;

namespace PublishingAssistant.PAScripting.CSharpExtensions
{
	public static class ListExtensions
	{
		public static void Show(this List<Object> objects)
		{
			objects.ForEach(Console.WriteLine);
		}
		public static void Show(this Object[] objects)
		{
			objects.ForEach(Console.WriteLine);
		}
		public static void Show(this IEnumerable<Object> objects)
		{
			objects.ForEach(Console.WriteLine);
		}
	}	
}
