/*
 * Forwards string comparison and object printing to PADebug, and turns dynamic objects into typed
 * InDesign interfaces. Each typed method strips any transparent proxy through Unwrap, then lets
 * the dynamic result convert to its declared return type.
 */
using System.Collections.Generic;
using System.Dynamic;
using System.Linq.Expressions;

namespace PublishingAssistant
{
    public static partial class d
    {

        public static List<string> c(string s1, string s2)
        {
            return PADebug.Compare(s1, s2);

        }
        public static List<string> p(dynamic o, int start, int stop)
        {
            return PADebug.PrintSlice(o, start, stop);

        }
        public static List<string> p(dynamic o, int stringLength = 100)
        {
            return PADebug.Print(o, stringLength);

        }
        /// <summary>
        /// Only transparent proxies are unwrapped; the real proxy must be a TransparentProxy or the
        /// cast throws InvalidCastException, and any other object is returned unchanged.
        /// </summary>
        private static dynamic Unwrap(dynamic o)
        {
            if (System.Runtime.Remoting.RemotingServices.IsTransparentProxy(o))
            {
                return ((TransparentProxy)System.Runtime.Remoting.RemotingServices.GetRealProxy(o)).GetProxiedObject();
            }
            return o;
        }
        /// <summary>
        /// The conversion to the return type is checked only at runtime, so an object of the wrong
        /// kind fails here rather than at compile time.
        /// </summary>
        public static InDesign.Application a9n(dynamic o) { return Unwrap(o); }
        public static InDesign.Asset a3t(dynamic o) { return Unwrap(o); }
        public static InDesign.Assets a4s(dynamic o) { return Unwrap(o); }
        public static InDesign.BaselineFrameGridOption b21n(dynamic o) { return Unwrap(o); }
        public static InDesign.Book b2k(dynamic o) { return Unwrap(o); }
        public static InDesign.Books b3s(dynamic o) { return Unwrap(o); }
        public static InDesign.BookContent b8t(dynamic o) { return Unwrap(o); }
        public static InDesign.Bullet b4t(dynamic o) { return Unwrap(o); }
        public static InDesign.BookContents b9s(dynamic o) { return Unwrap(o); }
        public static InDesign.Cell c2l(dynamic o) { return Unwrap(o); }
        public static InDesign.Cells c3s(dynamic o) { return Unwrap(o); }

    }
}
