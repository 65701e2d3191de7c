using System;
using System.Reflection;
using System.Threading;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Proxies;
using System.Runtime.Remoting.Activation;
using System.Runtime.Remoting.Messaging;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using PtxUtils;
using PublishingAssistant.Utilities;
using PublishingAssistant.PAForms;

namespace PublishingAssistant
{
	// Wraps COM objects with an AOP proxy so that Reflection calls made on them can be traced.
	public sealed class TransparentProxy : RealProxy, IRemotingTypeInfo
	{
		/// <summary>
		/// Every call is made on this object; proxies passed in as arguments are unwrapped back to
		/// it before the call.
		/// </summary>
		private readonly object instance;
		private Type proxyType;
		private interface ProxyInterface
		{
			object OriginalObject { get; }
		}

		/// <summary>
		/// Count of fresh COM objects returned from live calls before the cache is cleared and a
		/// collection forced.
		/// </summary>
		const int OBJECTS_BEFORE_GARBAGE_COLLECTION = 900;
		/// <summary>
		/// Not synchronised; it only paces collections, so a lost increment merely delays one.
		/// </summary>
		static int objectsSinceLastGC = 0;
		private static readonly ConditionalWeakTable<object, string> objectTypeCache = new ConditionalWeakTable<object, string>();

		private TransparentProxy(object mo, Type proxyType) : base(proxyType)
		{
			instance = mo;
			this.proxyType = proxyType;
		}

		const int CALL_MEMORY_SIZE = 20;
		/// <summary>
		/// The call records below form a ring of 20 slots indexed by the value RecordCall returns,
		/// so only the last 20 calls survive.
		/// </summary>
		static readonly DateTime[] callTimes = new DateTime[CALL_MEMORY_SIZE];
		static readonly DateTime[] returnTimes = new DateTime[CALL_MEMORY_SIZE];
		static readonly string[] callStacks = new string[CALL_MEMORY_SIZE];
		static readonly object sequenceLock = new object();
		static int sequence;
		static readonly string[] methodNames = new string[CALL_MEMORY_SIZE];
		static readonly bool[] callResults = new bool[CALL_MEMORY_SIZE];
		static readonly string[] callErrors = new string[CALL_MEMORY_SIZE];
		static readonly string[] instanceTypeNames = new string[CALL_MEMORY_SIZE];
		static readonly string[] returnTypeNames = new string[CALL_MEMORY_SIZE];
		static readonly bool[] foundInCache = new bool[CALL_MEMORY_SIZE];
		/// <summary>
		/// Empty means not yet looked up; GetProxiedObjectType fills it. Invoke records it as it
		/// stands, so history may show an empty type name.
		/// </summary>
		string instanceTypeName = "";

		[DebuggerNonUserCode]
		public override IMessage Invoke(IMessage msg)
		{
			MethodCallMessageWrapper msgWrapper = null;
			IMessage message;
			
			try
			{
				msgWrapper = new MethodCallMessageWrapper((IMethodCallMessage)msg);
				var mi = msgWrapper.MethodBase as MethodInfo;
				
				// The unwrapper interface is answered here, never forwarded to the COM object,
				// which does not implement it.
				if ((mi.DeclaringType == typeof(ProxyInterface)) && mi.Name == "get_OriginalObject")
				{
					// Special case for TransparentProxy unwrapper
					message = new ReturnMessage(instance, msgWrapper.Args, msgWrapper.Args.Length, msgWrapper.LogicalCallContext, msgWrapper);
				}
				else if (mi.Name == "GetType")
				{
					// Special case for instance.GetType which returns a *proxy* to typeof(object),
					// rather than the real type of the method, which is a COM type.
					message = new ReturnMessage(instance.GetType(), msgWrapper.Args, msgWrapper.Args.Length, msgWrapper.LogicalCallContext, msgWrapper);
				}
				else
				{
					// Unwrap args
					var MyArgs = new object[msgWrapper.ArgCount];

					// Args is copied into a new array so cache lookups and the real call see raw
					// COM objects, while the caller's array is rewrapped afterwards.
					for (int i = 0; i < msgWrapper.Args.Length; i++)
						MyArgs[i] = Unwrap(msgWrapper.Args[i]);

					// Start of the wait; the progress form appears only after 5 seconds of busy or
					// modal retries, so short hiccups stay invisible.
					DateTime startedWaitingForUserToRespondToDialog = DateTime.Now;
					ProgressForm activePAProgressForm = null;

					// Leaves only by break on success or a non-retryable failure; a busy or modal
					// application keeps it looping once a second with no upper limit.
					while (true)
					{
						int mySequence = -1;
						// Reset on every retry so a failed attempt is not reported as a cache hit.
						bool goneThroughIDObjectCache= false;
						try
						{
							// Invoke and wrap any returned types
							object firstArg = default;
							if (MyArgs.Length > 0)
								firstArg = MyArgs[0];
							// Recorded before the call so a hung call still shows in the history
							// with no return time.
							mySequence = RecordCall(instanceTypeName, mi.Name, firstArg);

							if (TestingOptions.DoJavaScriptLogging)
								JavaScriptTranslator.InterceptCall(instance, MyArgs, mi.Name);

							object result;
							if (IDObjectCache.CacheLookup(instance, mi.Name, MyArgs, out var cachedResult))
							{
								result=cachedResult;
								goneThroughIDObjectCache = true;
							}
							else
								result = mi.Invoke(instance, MyArgs);

							if (TestingOptions.DoJavaScriptLogging)
								JavaScriptTranslator.InterceptResponse(result);

							// Any waiting form from earlier retries is closed as soon as a call
							// gets through.
							activePAProgressForm?.Close();
							activePAProgressForm = null;

							bool refreshIDObjectCache = false;
							// Cached results were wrapped when first stored, so only live results
							// rewrap the arguments and go into the cache.
							if (!goneThroughIDObjectCache)
							{
								for (int i = 0; i < msgWrapper.Args.Length; i++)
									msgWrapper.Args[i] = Wrap(MyArgs[i]);
								// AddToCache returning false is taken as a hint the cache should
								// be refreshed; it gates the periodic clear below.
								refreshIDObjectCache = !IDObjectCache.AddToCache(instance, mi.Name, MyArgs, result);
							}

							RecordReturn(mySequence, true, "", result == null ? "(null)" : "(not null)", goneThroughIDObjectCache);
							result = Wrap(result);
							// InDesign leaves COM objects lying around. Publishing Assistant hangs around for ages.
							// Large PDFs lead to OutOfMemory errors, and having some extra RAM till reduces the time
							// that those messages crop up. We don't need to GC every time a Cell is referenced, but
							// we do need to regularly to make the UI more responsive.
							if (!goneThroughIDObjectCache && result != null && result.GetType().FullName == "System.__ComObject")
							{
								objectsSinceLastGC++;
								// Both conditions must hold, so the count may pass 900 and keep
								// growing until AddToCache reports false.
								if (objectsSinceLastGC > OBJECTS_BEFORE_GARBAGE_COLLECTION && refreshIDObjectCache)
								{
									// The cache is emptied first so its references do not keep the
									// COM objects alive through the collection.
									IDObjectCache.ClearCache();
									GC.Collect();
									objectsSinceLastGC = 0;
								}
							}

							message = new ReturnMessage(result, msgWrapper.Args, msgWrapper.Args.Length, msgWrapper.LogicalCallContext, msgWrapper);
							break;
						}
						catch (TargetInvocationException e2)
						{
							if (TestingOptions.DoJavaScriptLogging)
								JavaScriptTranslator.InterceptResponse(null);

							// InDesign COM errors get wrapped in a TargetInvocationException.
							// To improve performance only walk the tree once.
							string messageBuildUp = e2.Message;
							var innerExceptionsWalk = e2.InnerException;
							// Stops at the first COMException so its ErrorCode can be tested; the
							// messages above it are joined with "; ".
							while (innerExceptionsWalk != null && !(innerExceptionsWalk is COMException))
							{
								messageBuildUp += "; " + innerExceptionsWalk.Message;
								innerExceptionsWalk = innerExceptionsWalk.InnerException;
							}

							if (mySequence > -1)
							{
								if (innerExceptionsWalk != null)
									RecordReturn(mySequence, false, messageBuildUp, innerExceptionsWalk.GetTypeName(), goneThroughIDObjectCache);
								else
									RecordReturn(mySequence, false, messageBuildUp, "(null)", goneThroughIDObjectCache);
							}

							if (innerExceptionsWalk is COMException inDesignCOMException)
							{
								// Retryable codes fall through to continue without building a
								// return message; any other code ends the loop below.
								if (inDesignCOMException.ErrorCode == 30486) // Message filter indicated that application is busy, re-try call.
								{
									if (DateTime.Now - startedWaitingForUserToRespondToDialog > TimeSpan.FromSeconds(5))
									{
										if (activePAProgressForm == null)
										{
											activePAProgressForm = new ProgressForm();
											activePAProgressForm.Show();
											activePAProgressForm.cmdCancel.Enabled = false;
											activePAProgressForm.ProgressSetMax(-1, "Publishing Assistant is waiting for you to respond to an InDesign dialog box.",
												NetLoc.Localizer.Str("Publishing Assistant is waiting for you to respond to an InDesign dialog box."));
											activePAProgressForm.pbar.EndColor = Color.Orange;
										}
										Application.DoEvents();
									}
									Thread.Sleep(1000);
									// Try again. To do this, continue the while loop and don't convert to return message.
									continue;
								}
								else if (inDesignCOMException.ErrorCode == 25404) // If InDesign is on a modal state we can not response messages and therefore wait.
								{
									if (DateTime.Now - startedWaitingForUserToRespondToDialog > TimeSpan.FromSeconds(5))
									{
										if (activePAProgressForm == null)
										{
											activePAProgressForm = new ProgressForm();
											activePAProgressForm.Show();
											activePAProgressForm.cmdCancel.Enabled = false;
											activePAProgressForm.ProgressSetMax(-1, "Publishing Assistant is waiting for you to respond to an InDesign dialog box.",
												NetLoc.Localizer.Str("Publishing Assistant is waiting for you to respond to an InDesign dialog box."));
											activePAProgressForm.pbar.EndColor = Color.Orange;
										}
										Application.DoEvents();
									}
									Thread.Sleep(1000);

									// Try again. To do this, continue the while loop and don't convert to return message.
									continue;
								}
							}

							activePAProgressForm?.Close();
							for (int i = 0; i < msgWrapper.Args.Length; i++)
								msgWrapper.Args[i] = Wrap(MyArgs[i]);
							// The inner exception, not the TargetInvocationException wrapper, is
							// rethrown to the caller.
							message = new ReturnMessage(e2.InnerException, msgWrapper);
							break;
						}
					}
				}
			}
			catch (COMException comEx)
			{
				ErrorUtils.LogException(comEx);
				message = new ReturnMessage(comEx, msgWrapper);
			}
			return message;
		}

		/// <summary>
		/// Primitives, strings, enums, DateTime and null pass through unchanged. Arrays are
		/// modified in place, recursing into nested arrays, so the caller's array holds proxies
		/// afterwards.
		/// </summary>
		public static object Wrap(object obj)
		{
			if (!DotNetType(obj))
			{
				if (obj is Array ar)
				{
					for (int i = 0; i < ar.Length; i++)
					{
						if (ar.GetValue(i) is Array)
							ar.SetValue(Wrap(ar.GetValue(i)), i);
						else if (!DotNetType(ar.GetValue(i)))
							ar.SetValue(CreateProxy(ar.GetValue(i), typeof(ProxyInterface)), i);
					}
				}
				else
				{
					obj = CreateProxy(obj, typeof(ProxyInterface));
				}
			}
			return obj;
		}

		/// <summary>
		/// Reverse of Wrap, also in place on arrays. Multi-dimensional arrays throw because
		/// GetValue(i) takes one index only.
		/// </summary>
		private static object Unwrap(object obj)
		{
			if (obj is ProxyInterface iProxy)
				obj = iProxy.OriginalObject;
			else if (obj is Array)
			{
				var ar = (Array)obj;
				if (ar.Rank > 1)
					throw new NotSupportedException("Rank >1 Arrays not supported");
				for (int i = 0; i < ar.Length; i++)
				{
					if (ar.GetValue(i) is Array)
						ar.SetValue(Unwrap(ar.GetValue(i)), i);
					else if (ar.GetValue(i) is ProxyInterface)
						ar.SetValue((ar.GetValue(i) as ProxyInterface).OriginalObject, i);
				}
			}
			return obj;
		}

		private static bool DotNetType(object o)
		{
			return o == null || o.GetType().IsPrimitive || o is string || o.GetType().IsEnum || o is DateTime;
		}

		public static T CreateProxy<T>(object instance)
		{
			if (instance != null)
				return (T)new TransparentProxy(instance, typeof(T)).GetTransparentProxy();

			return default(T);
		}

		/// <summary>
		/// A host object that can be proxied as its own type (a MarshalByRefObject, not a COM
		/// object) is, not as ProxyInterface: a late-bound call (VB) looks the member up on the
		/// proxy's type, which only a cast (CanCastTo) would widen, and a value typed Object (a
		/// FillColor) is never cast.
		/// </summary>
		private static object CreateProxy(object instance, Type type)
		{
			if (instance != null)
				return new TransparentProxy(instance, instance is MarshalByRefObject && !instance.GetType().IsCOMObject ? instance.GetType() : type).GetTransparentProxy();

			return null;
		}

		/// <summary>
		/// Asks the COM object for the interface by GUID. Non-interfaces and types with an empty
		/// GUID answer false. Both the IUnknown and any returned pointer are released so reference
		/// counts stay balanced.
		/// </summary>
		private static bool DoesComImplement(object comObject, Type interfaceType)
		{
			var iunk = Marshal.GetIUnknownForObject(comObject);
			try
			{
				var requestedType = interfaceType.GUID;
				if (!interfaceType.IsInterface || requestedType == Guid.Empty)
					return false;
				Marshal.QueryInterface(iunk, ref requestedType, out var ppv);
				if (ppv != IntPtr.Zero)
				{
					Marshal.Release(ppv);
					return true;
				}
				return false;
			}
			finally
			{
				Marshal.Release(iunk);
			}
		}

		static int RecordCall(string instanceTypeName, string methodName, object memberName)
		{
			int mySequence;
			lock (sequenceLock)
			{
				// Slot numbers wrap from 19 back to 0; only the slot choice is locked, so
				// concurrent writes to different slots do not clash.
				sequence = (sequence + 1) % CALL_MEMORY_SIZE;
				mySequence = sequence;
			}
			callTimes[mySequence] = DateTime.Now;
			returnTimes[mySequence] = DateTime.MinValue;
			callStacks[mySequence] = "";
			// For these late-bound calls the first argument names the real member, so it is kept
			// with the method name.
			if (methodName == "InvokeMember" || methodName == "QueryInterface")
				methodNames[mySequence] = methodName + ": " + memberName?.ToString();
			else
				methodNames[mySequence] = methodName;

			instanceTypeNames[mySequence] = instanceTypeName;

			callResults[mySequence] = false;
			returnTypeNames[mySequence] = "";
			callErrors[mySequence] = "";
			return mySequence;
		}

		static void RecordReturn(int mySequence, bool success, string errors, string resultTypeName, bool fromCache)
		{
			returnTimes[mySequence] = DateTime.Now;
			callResults[mySequence] = success;
			callErrors[mySequence] = errors;
			returnTypeNames[mySequence] = resultTypeName;
			foundInCache[mySequence] = fromCache;
		}

		public static string IDCallHistory()
		{
			lock (sequenceLock)
			{
				string answer = "";
				for (int q = 0; q < CALL_MEMORY_SIZE; q++)
				{
					// Starts one past the newest slot, listing oldest to newest. Example: with
					// sequence 7 the order is 8, 9 … 19, 0 … 7.
					int i = (sequence + 1 + q) % CALL_MEMORY_SIZE;

					answer += "Method name: " + instanceTypeNames[i] + "." + methodNames[i] + " (" + i.ToString() + ")\r\n";
					answer += "Call time: " + callTimes[i].ToString("O") + "\r\n";
					answer += "Call stack:" + "\r\n";
					answer += callStacks[i];
					answer += "\r\n";
					answer += "\r\n";

					// A MinValue return time means the call never returned, or the slot is unused,
					// so no return block is written.
					if (returnTimes[i] > DateTime.MinValue)
					{
						answer += "Method name: " + instanceTypeNames[i] + "." + methodNames[i] + " (" + i.ToString() + ")\r\n";
						answer += "Return time: " + returnTimes[i].ToString("O") + "\r\n";
						answer += "Return type: " + returnTypeNames[i] + "\r\n";
						answer += "Successful: " + callResults[i].ToString() + "\r\n";
						if (callErrors[i] != "")
							answer += "Errors: " + callErrors[i] + "\r\n";
						answer += "From Cache: " + foundInCache[i].ToString() + "\r\n";
						answer += "\r\n";
						answer += "\r\n";
						answer += "\r\n";
					}
				}
				return answer;
			}
		}

		public static void WriteIDCallHistory(string filename) => System.IO.File.WriteAllText(filename, IDCallHistory());

		public string GetProxiedObjectType()
		{
			// Fetching this is an expensive operation (DLL lookups) and gets called a lot (26 times writing a page)
			// so memoise it
			if (string.IsNullOrEmpty(instanceTypeName))
			{
				// The weak table shares names between proxies of the same COM object without
				// keeping it alive.
				if (objectTypeCache.TryGetValue(instance, out var str))
					instanceTypeName = str;
				else
				{
					instanceTypeName = instance.GetTypeName();
					// Flex layouts are refused here, the first time a type name is needed, before
					// any other work on them.
					if (instanceTypeName == "FlexObject")
						throw new InvalidPADataException("Publishing Assistant cannot work with documents with Flex Layouts. Create this document again and do not add any Flex Layouts.", NetLoc.Localizer.Str("Publishing Assistant cannot work with documents with Flex Layouts. Create this document again and do not add any Flex Layouts."));
					objectTypeCache.Add(instance, instanceTypeName);
				}
			}
			return instanceTypeName;
		}

		public bool CanCastTo(Type fromType, object o)
		{
			// Note: When this method is called on a throwOnError transparent proxy, if the check fails on a COM
			// type proxy, it throws an exception containing e.g. "Unable to cast object of type '__ComObject' to 'Microsoft.CSharp.RuntimeBinder.ICSharpBinder'."
			// and the stack trace mentions RealProxy.Unwrap.
			if (fromType == typeof(ProxyInterface))
				return true;

			// COM types are checked by QueryInterface, since reflection cannot see which
			// interfaces a __ComObject supports.
			if (instance.GetType().IsCOMObject)
			{
				if (fromType.Name == "__ComObject")
					return true;
				return DoesComImplement(instance, fromType);
			}
			ErrorUtils.FirstTimeTraceFail("TransparentProxy 439");
			return fromType.IsAssignableFrom(instance.GetType());
		}

		public string TypeName
		{
			get { return proxyType.Name; }
			set { proxyType = Type.GetType(value); }
		}

		public object GetProxiedObject()
		{
			return instance;
		}
	}
}
