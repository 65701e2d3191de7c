using System;
using System.Linq;

namespace PublishingAssistant
{
    /// <summary>
    /// Represents a reference to an InDesign interop method call that can be cached.
    /// </summary>
    public class IDCacheReference
    {
        /// <summary>
        /// The name of the method being called on the InDesign interop.
        /// </summary>
        private readonly string methodName;

        /// <summary>
        /// The arguments being passed to the method.
        /// </summary>
        private readonly object[] args;

        /// <summary>
        /// Cached hash code to avoid recomputation.
        /// </summary>
        private readonly int cachedHashCode;

        /// <summary>
        /// Determines if an object is a built-in type (primitive, string, enum, etc.)
        /// </summary>
        private static bool DotNetType(object o)
        {
            return (o is null) // Null is primitive.
                   || o.GetType().IsPrimitive
                   || o is string
                   || o.GetType().IsEnum
                   || o is DateTime;
        }

        /// <summary>
        /// Represents a cacheable reference to an InDesign interop method call.
        /// </summary>
        /// <param name="methodName">Name of the interop method being called.</param>
        /// <param name="args">Arguments passed to the method call.</param>
        public IDCacheReference(string methodName, object[] args)
        {
            this.methodName = methodName;
            // The array is kept, not copied, so callers must not change its elements after
            // construction or the hash computed next would no longer match Equals.
            this.args = args;
            // Both methodName and args must be non-null here, since hashing reads
            // methodName.GetHashCode() and args.Length.
            cachedHashCode = GetHashCodeForCaching();
        }

        private bool Equals(IDCacheReference other)
        {
            // SequenceEqual compares element by element with each element's Equals, so both arrays
            // need the same length and equal items in the same order.
            return this.methodName == other.methodName && Enumerable.SequenceEqual(this.args, other.args);
        }

        public override bool Equals(object obj)
        {
            if (obj is null) return false;
            if (ReferenceEquals(this, obj)) return true;
            // An exact type check means a derived reference never equals a base one, even with the
            // same call.
            if (obj.GetType() != GetType()) return false;
            return Equals((IDCacheReference)obj);
        }

        // Our own "hash" implementation, because we have special requirements:
        // Not only must we combine hash codes for the args, but hash them differently
        // depending on which argument slot they are in.
        // Also, we need all equal references to have the same hash.
        private int GetHashCodeForCaching()
        {
            unchecked
            {
                int methodHash = this.methodName.GetHashCode();
                int argsHash = 0;
                for (int i = 0; i < args.Length; i++)
                {
                    if (args[i] is null)
                    {
                        // An int's hash is the int itself, so a null in slot 2 adds 37 * 2 = 74.
                        argsHash += 37 * i.GetHashCode();
                    }
                    else
                    {
                        // Weighting by slot index tells apart the same values in different slots,
                        // e.g. hash 5 in slot 1 adds 5 but in slot 2 adds 10.
                        argsHash += args[i].GetHashCode() * i.GetHashCode();
                    }
                }
                methodHash = (methodHash * 397) ^ argsHash;
                return methodHash;
            }
        }

        public override int GetHashCode()
        {
            // Equal keys hash alike only if every argument's GetHashCode agrees with its Equals.
            return cachedHashCode;
        }

        public string MethodName => methodName;

        public override string ToString()
        {
            string ans = "IDCacheReference: " + methodName + "; " + args.Length + "; " + GetHashCode();
            int i = 0;
            foreach (var obj in args)
            {
                ans += "; arg[" + i + "]: " + obj;
                i++;
            }
            return ans;
        }
    }
}
