using System;
using System.Collections.Generic;
using System.Linq;

namespace PublishingAssistant.Extensions
{
    /// <summary>
    /// Positions count from one and, where a predicate is given, among matching items only.
    /// Versions without OrDefault throw InvalidOperationException when too few items exist;
    /// OrDefault versions return default(T).
    /// </summary>
    public static class EnumerableExtensions
    {
        /// <summary>
        /// The second item in an enumerable
        /// </summary>
        public static T Second<T>(this IEnumerable<T> enumerable)
        {
            return enumerable.Skip(1).First();
        }
        /// <summary>
        /// The second item in an enumerable where a condition is met
        /// </summary>
        public static T Second<T>(this IEnumerable<T> enumerable, Func<T, bool> p)
        {
            // Filtering runs before skipping, so this is the second match, not the second item.
            return enumerable.Where(p).Skip(1).First();
        }
        /// <summary>
        /// The second item in an enumerable where a condition is met, or a default value
        /// </summary>
        public static T SecondOrDefault<T>(this IEnumerable<T> enumerable, Func<T, bool> p)
        {
            return enumerable.Where(p).Skip(1).FirstOrDefault();
        }
        /// <summary>
        /// The third item in an enumerable where a condition is met
        /// </summary>
        public static T Third<T>(this IEnumerable<T> enumerable, Func<T, bool> p)
        {
            return enumerable.Where(p).Skip(2).First();
        }
        /// <summary>
        /// The third item in an enumerable
        /// </summary>
        public static T Third<T>(this IEnumerable<T> enumerable)
        {
            return enumerable.Skip(2).First();
        }
        /// <summary>
        /// The third item in an enumerable where a condition is met, or a default value
        /// </summary>
        public static T ThirdOrDefault<T>(this IEnumerable<T> enumerable, Func<T, bool> p)
        {
            return enumerable.Where(p).Skip(2).FirstOrDefault();
        }

        /// <summary>
        /// The fourth item in an enumerable where a condition is met
        /// </summary>
        public static T Fourth<T>(this IEnumerable<T> enumerable, Func<T, bool> p)
        {
            return enumerable.Where(p).Skip(3).First();
        }
        /// <summary>
        /// The fourth item in an enumerable
        /// </summary>
        public static T Fourth<T>(this IEnumerable<T> enumerable)
        {
            return enumerable.Skip(3).First();
        }
        /// <summary>
        /// The fourth item in an enumerable where a condition is met, or a default value
        /// </summary>
        public static T FourthOrDefault<T>(this IEnumerable<T> enumerable, Func<T, bool> p)
        {
            return enumerable.Where(p).Skip(3).FirstOrDefault();
        }

        /// <summary>
        /// The nth item in an enumerable where a condition is met
        /// </summary>
        public static T Nth<T>(this IEnumerable<T> enumerable, int n, Func<T, bool> p)
        {
            // n is one-based: Nth(3, p) skips two matches. checked makes n = int.MinValue throw
            // OverflowException instead of wrapping; n of 0 or less skips nothing and returns the
            // first match.
            return enumerable.Where(p).Skip(checked(n - 1)).First();
        }
        /// <summary>
        /// The nth item in an enumerable
        /// </summary>
        public static T Nth<T>(this IEnumerable<T> enumerable, int n)
        {
            return enumerable.Skip(checked(n - 1)).First();
        }
        /// <summary>
        /// The nth item in an enumerable where a condition is met, or a default item
        /// </summary>
        public static T NthOrDefault<T>(this IEnumerable<T> enumerable, int n, Func<T, bool> p)
        {
            // Returns default(T), e.g. null for reference types, when fewer than n items match.
            return enumerable.Where(p).Skip(checked(n - 1)).FirstOrDefault();
        }
    }
}
