using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading;

namespace PublishingAssistant
{
    /// <summary>
    /// Helper methods which clear or suspend the InDesign IDObjectCache
    /// while an action is being processed.
    /// Can count on this being 'Safe' while a modal dialog is being executed 
    /// </summary>
    public static class IDObjectCacheContext
    {
        // This maintains a stack of requests to ignore the cache
        private static readonly ThreadLocal<Stack<bool>> ignoreCacheStack = new ThreadLocal<Stack<bool>>(() => new Stack<bool>());

        // This maintains a stack to track whether it's safe to allow 
        //   switching to the IDObjectCache.  This is absolutely necessary to prevent bug PUB-2143
        //   it is similar to but not the same as ignoring the cache. 
        private static readonly Stack<bool> safeContextStack = new Stack<bool>();

        /// <summary>
        /// thisSecond and secondCount are shared by all threads, unlike the per-thread ignore
        /// stack. They count calls that land in the same wall-clock second.
        /// </summary>
        private static int thisSecond;
        private static int secondCount;
        
        /// <summary>
        /// Pushes and pops both go through DebugIgnoreCache, so each one is traced and counted
        /// toward the per-second limit.
        /// </summary>
        public static void IgnoreCachePush(bool value)
        {
            ignoreCacheStack.Value.Push(value);
            DebugIgnoreCache();
        }

        /// <summary>
        /// Traces the stack from the top down as letters. For example, Push(false) then Push(true)
        /// traces "TF". A stack trace is logged once, when the 20th repeat call lands in the same
        /// second.
        /// </summary>
        private static void DebugIgnoreCache()
        {
            Trace.TraceInformation("IgnoreCachePush " + string.Join("", ignoreCacheStack.Value.Select(v => v ? 'T':'F')));
            if (DateTime.Now.Second != thisSecond)
            {
                thisSecond = DateTime.Now.Second;
                secondCount = 0;
            }
            else
            {
                secondCount++;
                if (secondCount == 20)
                    PtxUtils.ErrorUtils.LogStackTrace("It appears that ignoreCache is being pounded.");
            }
        }

        public static void IgnoreCachePop()
        {
            ignoreCacheStack.Value.Pop();
            DebugIgnoreCache();
        }

        /// <summary>
        /// Warning: don't use this wrapped in a using() 
        /// 
        /// if safeContextStack is empty or last is not safe, then clear the IDObjectCache
        /// </summary>
        /// <param name="value"></param>
        public static void SafeContextPush(bool value)
        {
            // Entering a safe context from none, or from an unsafe one, clears the cache so
            // objects from the unsafe period are not reused. Pushing false, or safe on top of
            // safe, leaves the cache alone.
            if (value)
            {
                if (safeContextStack.Count == 0 || !safeContextStack.Peek())
                    IDObjectCache.ClearCache();
            }

            safeContextStack.Push(value);
        }

        /// <summary>
        /// The opposite of SafeContextPush
        /// Warning: don't use this wrapped in a using() 
        /// If the item popped is not safe and the item left on top is safe
        /// then clear the cache
        /// </summary>
        public static void SafeContextPop()
        {
            // The popped value is tested before the new top is peeked. Only a return from unsafe
            // to safe clears the cache. Pop throws InvalidOperationException when the stack is
            // empty.
            if (!safeContextStack.Pop() && safeContextStack.Count > 0 && safeContextStack.Peek())
                IDObjectCache.ClearCache();
        }

        /// <summary>
        /// return whether or not it's safe to switch to the IDObjectCache context
        /// </summary>
        /// <returns></returns>
        public static bool SafeContextPeek()
        {
            // cache is always safe in test mode, we do not use UI if running a test
            if (UI.TestMode)
                return true;
            
            // The presumption is that ignoring the cache is always safe, but the cache won't be popped
            // for messages until after the current modal dialog closes, so we need to use the IDObjectCache
            // after all for these "ignore cache" scenarios
            if (IDObjectCacheContext.IgnoreCachePeek())
                return true;

            if (safeContextStack.Count == 0)
            {
                Trace.TraceInformation("SafeContextPeek called with no safe context pushed");
                return false;
            }

            return safeContextStack.Peek();
        }

        public static void ProcessInSafeIDCache(Action action)
        {
            // The push comes before the try, so the finally pops only a context that was actually
            // pushed.
            SafeContextPush(true);
            try
            {
                FontCatalog.JustIdling = false;
                action();
            }
            finally
            {
                SafeContextPop();
                // JustIdling is set to true after the pop whatever value it held before the call.
                FontCatalog.JustIdling = true;
            }
        }

        public static bool ProcessInSafeIDCache(Func<bool> action)
        {
            bool result = false;
            // If action throws, the exception propagates and result is never returned.
            ProcessInSafeIDCache(() => { result = action(); });
            return result;
        }

        public static T ProcessWithIgnoredIDCache<T>(Func<T> action)
        {
            // This matches IgnoreCachePush(true), but the pop in finally keeps the stack balanced
            // even when action throws.
            ignoreCacheStack.Value.Push(true);
            DebugIgnoreCache();
            try
            {
                return action();
            }
            finally
            {
                ignoreCacheStack.Value.Pop();
                DebugIgnoreCache();
            }
        }

        public static bool IgnoreCachePeek()
        {
            // An empty stack means the cache is not being ignored.
            return ignoreCacheStack.Value.Count > 0 && ignoreCacheStack.Value.Peek();
        }
    }
}
