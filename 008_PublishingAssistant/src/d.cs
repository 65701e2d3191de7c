/*
 * Short static entry points for debugging: c and p pass their arguments to PADebug and return its
 * list of lines, and the other methods cast an object to one InDesign interop type. Each cast goes
 * through Unwrap first, so an object reached through a remoting transparent proxy is replaced by
 * the object behind it before the cast is tried.
 */
using System.Collections.Generic;
using System.Runtime.Remoting;
using System.Windows.Forms;
using InDesign;
using PublishingAssistant;

namespace PublishingAssistant
{
	#pragma warning disable 1591

	internal static partial class d // d is for 'debug'
	{
		[JetBrains.Annotations.UsedImplicitly]
		public static List<string> c(string s1, string s2) // c is for 'compare'
		{
			return PADebug.Compare(s1, s2);
		}
		
		[JetBrains.Annotations.UsedImplicitly]
		public static List<string> p(object o, int start, int stop) // p is for 'print'
		{
			return PADebug.PrintSlice(o, start, stop);
		}
		
		/// <summary>
		/// Overload without a range; when stringLength is left out, 100 is passed on to
		/// PADebug.Print.
		/// </summary>
		[JetBrains.Annotations.UsedImplicitly]
		public static List<string> p(object o, int stringLength=100) // p is for 'print'
		{
			return PADebug.Print(o, stringLength);
		}

		/// <summary>
		/// Shared by every typed cast below; objects that are not transparent proxies are returned
		/// unchanged.
		/// </summary>
		private static object Unwrap(object o)
		{
			return RemotingServices.IsTransparentProxy(o) ? RemotingServices.GetRealProxy(o).GetProxiedObject() : o;
		}
		
		[JetBrains.Annotations.UsedImplicitly]
		public static InDesign.Application a9n(object o) // inDesign.Application
		{
			// An explicit cast, so an unwrapped object of another type throws InvalidCastException
			// rather than returning null.
			return (InDesign.Application)Unwrap(o);
		}
		
		[JetBrains.Annotations.UsedImplicitly]
		public static InDesign.Asset a3t(object o) // inDesign.Asset
		{
			return (InDesign.Asset)Unwrap(o);
		}
		
		[JetBrains.Annotations.UsedImplicitly]
		public static InDesign.Assets a4s(object o) // inDesign.Assets
		{
			return (InDesign.Assets)Unwrap(o);
		}

		[JetBrains.Annotations.UsedImplicitly]
		public static InDesign.BaselineFrameGridOption b21n(object o) // inDesign.BaselineFrameGridOption
		{
			return (InDesign.BaselineFrameGridOption)Unwrap(o);
		}
		
		[JetBrains.Annotations.UsedImplicitly]
		public static InDesign.Book b2k(object o) // inDesign.Book
		{
			return (InDesign.Book)Unwrap(o);
		}
		
		[JetBrains.Annotations.UsedImplicitly]
		public static InDesign.Books b3s(object o) // inDesign.Books
		{
			return (InDesign.Books)Unwrap(o);
		}
		
		[JetBrains.Annotations.UsedImplicitly]
		public static InDesign.BookContent b8t(object o) // inDesign.BookContent
		{
			return (InDesign.BookContent)Unwrap(o);
		}
		
		[JetBrains.Annotations.UsedImplicitly]
		public static InDesign.Bullet b4t(object o) // inDesign.Bullet
		{
			return (InDesign.Bullet)Unwrap(o);
		}
		
		[JetBrains.Annotations.UsedImplicitly]
		public static InDesign.BookContents b9s(object o) // inDesign.BookContents
		{
			return (InDesign.BookContents)Unwrap(o);
		}

		[JetBrains.Annotations.UsedImplicitly]
		public static InDesign.Cell c2l(object o) // inDesign.Cell
		{
			return (InDesign.Cell)Unwrap(o);
		}
		
		[JetBrains.Annotations.UsedImplicitly]
		public static InDesign.Cells c3s(object o) // inDesign.Cells
		{
			// Same unwrap-then-cast pattern as the casts above, here for the Cells collection.
			return (InDesign.Cells)Unwrap(o);
		}
	}
}
