using System.Diagnostics;
using System.Linq;

using InDesign;
using SIL.Linq;
using PtxUtils;
using PrintThis = System.Diagnostics.Trace;
using Paratext.Data;
using PublishingAssistant.PAForms;
using PublishingAssistant.Extensions;
using NetLoc;

namespace PublishingAssistant.Utilities
{
	/// <summary>
	/// A collection of methods operating upon particular indesign classes, application of 
	/// which may require some study, since an indesign class can't be subclassed. You can 
	/// create an extension class but then if you don't know what class you may get, trying 
	/// to create the original class as well as this new extension class is not possible.
	///
	/// Originally in SCScriptureServices IDUtilities, a place to eventually create extensions
	/// and remove.
	/// </summary>
	static class IDClassUtilities
	{
		/// <summary>
		/// This converts a COM variant array such as GeometricBounds. A null input gives null, and
		/// a non-array input throws InvalidCastException.
		/// </summary>
		public static double[] DoubleArray(object gb)
		{
			var ob = (object[])gb;
			if (ob == null) return null;
			// Cast unboxes each element, so every element has to be a boxed double.
			return ob.Cast<double>().ToArray();
		}

		public static string[] StringArray(object gb)
		{
			var ob = (object[])gb;
			if (ob == null) return null;
			return ob.Cast<string>().ToArray();
		}
	}
}
