using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using Stopwatch = System.Diagnostics.Stopwatch;
using Trace = System.Diagnostics.Trace;
using InDesign;
using System.Diagnostics;

namespace PublishingAssistant
{
	/// <summary>
	/// A class to cache the results of invoking Get and other methods on InDesign COM objects.
	/// The general idea here is that a) it is much slower to invoke methods on the InDesign COM
	/// objects, and b) they appear not to change their property values during long scripts. Thus
	/// saving the results of these calls can save a substantial amount of time in scripts.
	/// 
	/// Many scripts seem to retrieve the same property of the same object several times. An attempt
	/// is made in this class to avoid caching the results of calls that modify the state of the
	/// program.
	/// 
	/// Currently a global dictionary keeps an association of object x method x parameters x result
	/// 
	/// </summary>
	public static class IDObjectCache
	{

#region Methods
		/// <summary>Try to add a result to our cache</summary>
		/// 
		/// <param name="idObject">The idObject whose method is being called.</param>
		/// <param name="methodName">The name of the method (e.g. get_Name).</param>
		/// <param name="args">The arguments provided to the method.</param>
		/// <param name="result">The value the method is returning.</param>
		/// 
		/// <returns>
		///   <value>true</value> if the cache now contains the associated result, or if we are under
		///                       a context that requests we do not cache.
		///   <value>false</value> if the cache is now empty because the method may change state.
		/// </returns>
		public static bool AddToCache(object idObject, string methodName, object[] args, object result)
		{
			// While caching is turned off, a call counts as handled and nothing is stored, but a
			// state-changing call still flushes the cache.
			if (IDObjectCacheContext.IgnoreCachePeek())
			{
				if (IsMethodDangerous(methodName))
					ClearCache();
				return true;
			}

			// The check runs before any storing, so a state-changing call never leaves stale
			// results behind.
			if (IsMethodDangerous(methodName))
			{
				// A method that may change state invalidates everything cached so far.
				ClearCache();
				return false;
			}

			var refKey = new IDCacheReference(methodName, args);
			Dictionary<IDCacheReference, object> dict;
			// Dictionary.Add throws if the same call on the same object is already cached, so
			// callers are expected to look up first.
			if(IDObjectCache.cache.TryGetValue(idObject, out dict))
				dict.Add(refKey, result);
			else
				IDObjectCache.cache.Add(idObject,
					new Dictionary<IDCacheReference, object>() {{refKey, result}});

			return true;
		}

		/// <summary>
		/// This attempts to fetch the result of calling methodName with the specified
		/// arguments on the given object.
		/// </summary>
		/// 
		/// <param name="idObject">The idObject whose method is being called.</param>
		/// <param name="methodName">The name of the method (e.g. get_Name).</param>
		/// <param name="args">The arguments, if any, passed to the method.</param>
		/// <param name="tp">[out] The cached result, if any.</param>
		/// 
		/// <returns>
		///   <value>true</value> if the result was found cached.
		///   <value>false</value> if the cache contains no entry for this call (or if we do not
		///                        permit caching because of our context).
		/// </returns>
		public static bool CacheLookup(object idObject, string methodName, object[] args,
			out object tp)
		{
			// Lookups outside a safe context are only traced once; the lookup still goes ahead.
			if (!IDObjectCacheContext.SafeContextPeek())
				PtxUtils.ErrorUtils.FirstTimeTraceFail("Unprotected cache access.");

			tp = null;
			if (IDObjectCacheContext.IgnoreCachePeek())
				return false;

			Dictionary<IDCacheReference, object> dict;
			// Keys compare by object identity in the weak table, so a different wrapper for the
			// same InDesign object misses the cache.
			if (cache.TryGetValue(idObject, out dict)
				&& dict.TryGetValue(new IDCacheReference(methodName, args), out tp))
				return true;

			return false;
		}

		/// <summary>Check whether or not a method should flush the cache.</summary>
		/// 
		/// <param name="methodName">The name of the method (e.g. get_Name).</param>
		/// 
		/// <returns>
		///   <value>true</value> if we don't trust that this method is read-only.
		///   <value>false</value> if we are highly confident this is read-only.
		/// </returns>
		private static bool IsMethodDangerous(string methodName)
		{
			// Heuristics for methods that we want to let run without flipping the cache.
			if (methodName.StartsWith("get_", StringComparison.Ordinal)
				|| IDObjectCache.SAFE_METHOD_SET.Contains(methodName))
				return false;

			// Heuristics for our cache shouldn't be a negative result in good code, so
			// we just want to note if we are missing definitions.
			if (methodName.StartsWith("set_", StringComparison.Ordinal)
				|| methodName.StartsWith("Apply", StringComparison.Ordinal)
				|| IDObjectCache.DANGEROUS_METHOD_SET.Contains(methodName)) {
				return true;
			}
			// Unknown methods are treated as dangerous, so a missing entry costs speed, not
			// correctness.
			Trace.WriteLine("Unknown method: " + methodName);
			PtxUtils.ErrorUtils.FirstTimeTraceFail("Unknown method");
			return true;
		}

		/// <summary>
		/// Discards all cached results by swapping in an empty
		/// <see cref="ConditionalWeakTable{TKey,TValue}" />.
		/// 
		/// Our keys are weakly referenced, meaning they will not prevent the wrapper
		/// objects from being garbage collected.
		/// </summary>
		public static void ClearCache()
		{
			// Replacing the table instead of clearing it drops every entry at once and lets old
			// keys be collected.
			IDObjectCache.cache =
				new ConditionalWeakTable<object, Dictionary<IDCacheReference, object>>();
		}
#endregion

		#region Data
		/// <summary>
		/// This maps all the C# IDispatch objects and their methods associated with
		/// their arguments to a cached result.
		/// </summary>
		private static ConditionalWeakTable<object, Dictionary<IDCacheReference, object>>
			cache = new ConditionalWeakTable<object, Dictionary<IDCacheReference, object>>();

		// List of all functions known to change state of the book. Many other kinds of changes
		// (e.g. the functions starting with set_*, apply*), are assumed to normally be a 
		// mutating operation.
		private static HashSet<string> DANGEROUS_METHOD_SET = new HashSet<string>() {
			"ClearObjectStyleOverrides",
			"PublishTerminology",
			"Open",
			"Close",
			"SetProperty",
			"Add",
			"Save",
			"CreateContainerItem",
			"Place",
			"Delete",
			"InsertAnchoredObject",
			"Select",
			"SendToBack",
			"BringToFront",
			"Fit",
			"Remove",
			"Quit",
			"FlipItem",
			"ClearOverrides",
			"Accept",
			"Override",
			"Move",
			"UpdateAllNumbers",

			// Looks like it might not cause problems, but makes page
			// numbers undeterministic if it follows the column page number
			// retrieval.
			"Duplicate",

			// Equally looks probably fine, but some post-this
			// justification value changed, so play things safe.
			"Recompose",

			"Undo",
			"ImportStyles",
			"LoadMasters",
			"LoadSwatches",
			"Update",
			"Store",
			"InsertLabel",
			
			// Just setting callbacks.
			"AddEventListener",
			"RemoveEventListener",

			"PlaceAsset",

			// Observed floating point value updates after these calls
			"ClearFrameFittingOptions",

			// Adds a script to the script engine.
			"DoScript",
			
			"ReleaseAnchoredObject"
		};

		/// <summary>
		/// Methods here are treated as read-only, so calling them never flushes the cache.
		/// </summary>
		private static HashSet<string> SAFE_METHOD_SET = new HashSet<string>() {
			"GetProperty",
			"LastItem",
			"FirstItem",
			"NextItem",
			"PreviousItem",
			"Export",
			"Equals",
			"ItemByRange",
			"ExportFile",
			"FindText",
			"FindGrep",
			
			// Apparently just requests focus
			"Activate",
			"SaveACopy",
			"ExtractLabel",
			"FindKeyStrings",

			"ToString" 
		};
		#endregion
	}
}
