using System;
using System.Collections;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;

using NetLoc;

using Paratext.Data;

using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;

using PtxUtils;

namespace PublishingAssistant
{
    /// <summary>
    /// Transparent proxy we can use to debug COM-oriented code.
    /// </summary>
	public sealed class TransparentProxy : RealProxy, IRemotingTypeInfo
	{
		/// <summary>
		/// The real object every intercepted call is forwarded to; callers only ever hold the
		/// proxy.
		/// </summary>
		private readonly object instance;
		private Type proxyType;
		private readonly string instanceTypeName;

		// Debugging storage of calls that TransparentProxy intercepts
		private const int CALL_MEMORY_SIZE = 20;
		/// <summary>
		/// These parallel arrays form a ring buffer of the last 20 calls, indexed by the same slot
		/// number.
		/// </summary>
		private static readonly DateTime[] callTimes = new DateTime[CALL_MEMORY_SIZE];
		private static readonly DateTime[] returnTimes = new DateTime[CALL_MEMORY_SIZE];
		private static readonly string[] callStacks = new string[CALL_MEMORY_SIZE];
		private static readonly object sequenceLock = new object();
		private static readonly string[] methodNames = new string[CALL_MEMORY_SIZE];
		private static readonly bool[] callResults = new bool[CALL_MEMORY_SIZE];
		private static readonly string[] callErrors = new string[CALL_MEMORY_SIZE];
		private static readonly string[] instanceTypeNames = new string[CALL_MEMORY_SIZE];
		private static readonly string[] returnTypeNames = new string[CALL_MEMORY_SIZE];
		private static int sequence;
		/// <summary>
		/// Makes only the first in-use error with code 30523 be logged and reported per process.
		/// </summary>
		private static bool collectErrorCodes = true;

		/// <summary>
		/// Interface that the target of encapsulation must support
		/// </summary>
		private interface ProxyInterface
		{
			/// <summary>
			/// Object that is being encapsulated in the transparent proxy
			/// </summary>
			object OriginalObject { get; }
		}

		/// <summary>
		/// Create a proxy of the given type around the given object
		/// </summary>
		private TransparentProxy(object mo, Type proxyType) : base(proxyType)
		{
			this.instance = mo;
			this.proxyType = proxyType;
			this.instanceTypeName = DebugUtilities.GetTypeName(mo);
		}

		/// <summary>
		/// Invoke operations on the object we are proxying
		/// </summary>
		/// <param name="msg"></param>
		/// <returns></returns>
		[DebuggerNonUserCode]
		public override IMessage Invoke(IMessage msg)
		{
			// Declared outside the try so the outer COMException handler can still build a reply,
			// though it stays null if the cast to IMethodCallMessage fails.
			MethodCallMessageWrapper methodCall = null;
			try
			{
				// Get request
				methodCall = new MethodCallMessageWrapper((IMethodCallMessage)msg);
				var methodInfo = methodCall.MethodBase as MethodInfo;

				// Unwrap reads OriginalObject through the proxy itself, so this call must be
				// answered here rather than forwarded to the wrapped object.
				if (methodInfo.DeclaringType == typeof(ProxyInterface) && methodInfo.Name == "get_OriginalObject")
				{
					// Return the encapsulated object
					return new ReturnMessage(instance, methodCall.Args, methodCall.Args.Length,
						methodCall.LogicalCallContext, methodCall);
				}

				if (methodInfo.Name == "GetType")
				{
					// Skip encapsulation for type information
					return new ReturnMessage(instance.GetType(), methodCall.Args, methodCall.Args.Length,
						methodCall.LogicalCallContext, methodCall);
				}

				// Unwrap the arguments
				var args = new object[methodCall.ArgCount];
				// Proxied arguments are replaced by their originals because the target object
				// cannot accept a proxy.
				for (int i = 0; i < methodCall.Args.Length; i++)
				{
					args[i] = Unwrap(methodCall.Args[i]);
				}

				// Marks the start of the first attempt; the 5-second threshold for showing the
				// wait form is measured from here across all retries.
				DateTime startTime = DateTime.Now;
				ProgressForm progressForm = null;

				// Watch for unexpected dialog to pop up.  This is a hack because sometimes InDesign
				// brings up dialogs even when we promised InDesign there won't be any.  They often
				// say that something might be outdated. When that happens, we want to be able to
				// handle those times as though the user typed Enter in the right place.  Also,
				// InDesign gets slow when it can't report errors, or doesn't experience them
				// because the user clicked the OK button on those dialogs.  (And InDesign
				// is unstable all over itself about these dialogs, as well.  It sometimes doesn't
				// bring up the dialogs, and then we end up waiting for the user to click a dialog
				// that isn't there.)
				while (true)
				{
					int mySequence = -1;
					try
					{
						object param = null;
						// Only the first argument is logged; RecordCall keeps it only for
						// InvokeMember and QueryInterface.
						if (args.Length > 0)
						{
							param = args[0];
						}
						mySequence = RecordCall(instanceTypeName, methodInfo.Name, param);

						if (TestingOptions.DoJavaScriptLogging)
						{
							JavaScriptTranslator.InterceptCall(instance, args, methodInfo.Name);
						}

						// Invoke method
						object result = methodInfo.Invoke(instance, args);

						if (TestingOptions.DoJavaScriptLogging)
						{
							JavaScriptTranslator.InterceptResponse(result);
						}

						// A successful retry means the blocking dialog was closed, so the wait
						// form goes away.
						if (progressForm != null)
						{
							progressForm.Close();
							progressForm = null;
						}

						// Wrap the out parameters
						for (int i = 0; i < methodCall.Args.Length; i++)
						{
							// Arguments are wrapped again so ref and out values that come back are
							// proxied for the caller as well.
							methodCall.Args[i] = Wrap(args[i]);
						}

						result = Wrap(result);

						RecordReturn(mySequence, true, "",
							(result == null ? "(null)" : DebugUtilities.GetTypeName(result)));

						// Return result
						return new ReturnMessage(result, methodCall.Args, methodCall.Args.Length,
							methodCall.LogicalCallContext, methodCall);
					}
					catch (TargetInvocationException fec)
					{
						if (TestingOptions.DoJavaScriptLogging)
						{
							JavaScriptTranslator.InterceptResponse(null);
						}

						// Errors are not about Unwrapping (which appears to be a ReflectionTypeLoadException).
						// Errors sometime appear to be this nested: InvocationException: Exception has been thrown
						//  by the target of an invocation; inner exception is MissingMethodException "Member not found";
						//  inner exception is TargetInvocationException "Exception has been thrown
						//  by the target of an invocation; inner exception is System.Runtime.InteropServices.COMException:
						//  The paragraph attribute touched is not a user attribute.  Use GetProperty or SetProperty calls
						//  to change the other paragraph properties.
						string errorMessage = fec.Message;
						var nested = fec.InnerException;
						// Walks the chain down to the first COMException and gathers the messages
						// along the way for the call log.
						while (nested != null && !(nested is COMException))
						{
							errorMessage += "; " + nested.Message;
							nested = nested.InnerException;
						}
						if (mySequence > -1)
						{
							RecordReturn(mySequence, false, errorMessage, "TargetInvocationException");
						}
						// These two codes are treated as "busy" and retried with no limit every
						// 100 ms until the call succeeds or fails another way.
						if (nested is COMException comEx)
						{
							// If it's the in-use exception, wait and try again.
							if (comEx.ErrorCode == 30523 ||
								comEx.ErrorCode == 30486)
							{
								if (collectErrorCodes && comEx.ErrorCode == 30523)
								{
									ErrorUtils.LogException(comEx);
									if (ErrorUtils.IsFirstTime())
									{
										Trace.Fail("Collecting Exception code: " + comEx.ErrorCode);
									}
									collectErrorCodes = false;
								}
								// Within the first 5 seconds it retries silently; after that a
								// wait form is shown and DoEvents keeps the UI responsive on each
								// retry.
								if (DateTime.Now - startTime > TimeSpan.FromSeconds(5))
								{
									if (progressForm == null)
									{
										progressForm = new ProgressForm();
										progressForm.Show();
										// Cancel is disabled because the loop gives no way to
										// abandon the pending call.
										progressForm.cmdCancel.Enabled = false;   // Don't seem to be able to get back
										progressForm.ProgressSetMax(-1,
											String.Format(Localizer.Str(
											"Publishing Assistant is waiting for you to close an InDesign dialog box.")));
										progressForm.pbar.EndColor = System.Drawing.Color.Orange;
									}
									System.Windows.Forms.Application.DoEvents();
								}
								System.Threading.Thread.Sleep(100);
								continue;   // Try again
							}
						}

						// On any other error, close the progress form.
						if (progressForm != null)
						{
							progressForm.Close();
						}

						// Respond with correct wrapping
						for (int i = 0; i < methodCall.Args.Length; i++)
						{
							methodCall.Args[i] = Wrap(args[i]);
						}

						// Raise original exception
						return new ReturnMessage(fec.InnerException, methodCall);
					}
				}
			}
			catch (COMException ce)
			{
				ErrorUtils.LogException(ce);
				return new ReturnMessage(ce, methodCall);
			}
		}
		/// <summary>
		/// Handle object wrapping for simple scalars
		/// </summary>
		/// <param name="obj">Object to consider</param>
		/// <returns>Wrapped or original object</returns>
		public static object Wrap(object obj)
		{
			// Strings, primitives, enums, DateTime and null pass through; arrays have their
			// elements wrapped in place, and every other object is proxied.
			if (!DotNetType(obj))
			{
				// Simple scalar or value type
				if (obj is Array)
				{
					Array ol = (Array)obj;
					for (int i = 0; i < ol.Length; i++)
					{
						if (ol.GetValue(i) is Array)
						{
							ol.SetValue(Wrap(ol.GetValue(i)), i);
						}
						else if (!DotNetType(ol.GetValue(i)))
						{
							// Elements are proxied as ProxyInterface, not their declared type;
							// later casts are answered by CanCastTo.
							ol.SetValue(CreateProxy(ol.GetValue(i), typeof(ProxyInterface)), i);
						}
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
		/// Handle object unwrapping for simple scalars (InDesign is sent POJO's by the caller)
		/// </summary>
		/// <param name="obj">Object to consider</param>
		/// <returns>Unwrapped or original object</returns>
		private static object Unwrap(object obj)
		{
			if (obj is ProxyInterface encapsulated)
			{
				// Object that has been encapsulated
				obj = encapsulated.OriginalObject;
			}
			else if (obj is Array)
			{
				// Array that may contain encapsulated objects
				Array ol = (Array)obj;
				// Multidimensional arrays are rejected because the element loop indexes with one
				// index only.
				if (ol.Rank > 1)
				{
					throw new NotSupportedException("Rank >1 Arrays not supported");
				}
				for (int i = 0; i < ol.Length; i++)
				{
					if (ol.GetValue(i) is Array)
					{
						ol.SetValue(Unwrap(ol.GetValue(i)), i);
					}
					else if (ol.GetValue(i) is ProxyInterface)
					{
						ol.SetValue(((ProxyInterface)ol.GetValue(i)).OriginalObject, i);
					}
				}
			}
			return obj;
		}
		/// <summary>
		/// Handle pass-through of simple scalars
		/// </summary>
		/// <param name="o">Object to consider</param>
		/// <returns>True if should pass-through object</returns>
		private static bool DotNetType(object o)
		{
			return (o == null ||
				o.GetType().IsPrimitive ||
				o is string ||
				o.GetType().IsEnum ||
				o is DateTime);
		}

		/// <summary>
		/// Factory to create the proxies around an object
		/// </summary>
		/// <typeparam name="T">The type to be proxied</typeparam>
		/// <param name="instance">The instance to be encapsulated</param>
		/// <returns>Encapsulated instance</returns>
		public static T CreateProxy<T>(object instance)
		{
			// Null is returned as default instead of being wrapped, so callers can still test for
			// null.
			return (instance == null ? default : (T)new TransparentProxy(instance, typeof(T)).GetTransparentProxy());
		}
		private static object CreateProxy(object instance, Type type)
		{
			return (instance == null ? null : new TransparentProxy(instance, type).GetTransparentProxy());
		}

		/// <summary>
		/// Helper method to find the underling interface supported by a COM object
		/// </summary>
		/// <param name="comObject">Object to check</param>
		/// <param name="interfaceType">Interface type to QueryInterface</param>
		/// <returns>True if interface IID obtained by QueryInterface</returns>
		private bool DoesComImplement(object comObject, Type interfaceType)
		{
			// Locate the value that should be passed into QueryInterface
			IntPtr punk = Marshal.GetIUnknownForObject(comObject);
			try
			{
				// Get the GUID defined for the interface
				Guid guy = interfaceType.GUID;

				// Classes and types without a GUID cannot be checked with QueryInterface, so they
				// report false.
				if (!interfaceType.IsInterface || guy == Guid.Empty)
				{
					return false;
				}

				int mySequence = RecordCall(instanceTypeName, "QueryInterface",
					instanceTypeName + " (" + punk.ToString() + ") assigning into " + interfaceType.FullName + " (" + guy + ")");

				IntPtr pdisp;
				int myFail = Marshal.QueryInterface(punk, ref guy, out pdisp);
				RecordReturn(mySequence, myFail == 0, (pdisp == IntPtr.Zero) ? "false" : "true", "Boolean");
				// The interface pointer from QueryInterface holds a reference that must be
				// released here, just as punk is released in finally.
				if (pdisp != IntPtr.Zero)
				{
					Marshal.Release(pdisp);
					return true;
				}

				// FAILED is not really a valid answer,
				// and probably means illegal private interface reference
				return false;
			}
			finally
			{
				Marshal.Release(punk);
			}
		}

		// Helper method to find all classes that support this interface.
		private string FindType(object comObject)
		{
			var typeList = new System.Collections.Generic.List<string>();
			foreach (var suspect in AppDomain.CurrentDomain.GetAssemblies())
			{
				// Assemblies with InDesign in their name are searched first; the rest are searched
				// only if that finds nothing, and their load errors are skipped.
				if (suspect.FullName.Contains("InDesign"))
				{
					foreach (var type in suspect.GetTypes().Where(type => DoesComImplement(comObject, type)))
					{
						typeList.Add(type.FullName);
					}
				}
			}

			if (!typeList.Any())
			{
				foreach (var suspect in AppDomain.CurrentDomain.GetAssemblies())
				{
					try
					{
						foreach (var type in suspect.GetTypes().Where(type => DoesComImplement(comObject, type)))
						{
							typeList.Add(type.FullName);
						}
					}
					catch (Exception)
					{
						Trace.TraceInformation("Can't load assembly information for " + suspect.FullName);
					}
				}
			}

			return String.Join("; ", typeList);
		}

		/// <summary>
		/// Record the behavior as a memory
		/// </summary>
		private static int RecordCall(string instanceTypeName, string methodName, object memberName)
		{
			int mySequence;
			lock (sequenceLock)
			{
				// The slot index wraps at 20, so the oldest entry is overwritten; only claiming
				// the slot is locked.
				sequence = (sequence + 1) % CALL_MEMORY_SIZE;
				mySequence = sequence;
			}

			callTimes[mySequence] = DateTime.Now;
			// MinValue marks a call that has not returned; IDCallHistory leaves out its return
			// block.
			returnTimes[mySequence] = DateTime.MinValue;
			callStacks[mySequence] = "";
			if (methodName == "InvokeMember" || methodName == "QueryInterface")
			{
				methodNames[mySequence] = methodName + ": " + memberName;
			}
			else
			{
				methodNames[mySequence] = methodName;
			}
			instanceTypeNames[mySequence] = instanceTypeName;
			callResults[mySequence] = false;
			returnTypeNames[mySequence] = "";
			callErrors[mySequence] = "";
			return mySequence;
		}
		private static void RecordReturn(int mySequence, bool success, string errors, string resultTypeName)
		{
			returnTimes[mySequence] = DateTime.Now;
			callResults[mySequence] = success;
			callErrors[mySequence] = errors;
			returnTypeNames[mySequence] = resultTypeName;
		}

		/// <summary>
		/// Return the supposed call history
		/// </summary>
		/// <returns></returns>
		public static string IDCallHistory()
		{
			lock (sequenceLock)
			{
				string result = "";
				for (int i = 0; i < CALL_MEMORY_SIZE; i++)
				{
					// Starts at the slot after the newest one, so entries print oldest first.
					int j = (sequence + 1 + i) % CALL_MEMORY_SIZE;
					result += "Method name: " + instanceTypeNames[j] + "." + methodNames[j] + " (" + j + ")\r\n";
					result += "Call time: " + callTimes[j].ToString("O") + "\r\n";
					result += "Call stack:\r\n" + callStacks[j];
					result += "\r\n\r\n";
					if (returnTimes[j] > DateTime.MinValue)
					{
						result += "Method name: " + instanceTypeNames[j] + "." + methodNames[j] + " (" + j + ")\r\n";
						result += "Return time: " + returnTimes[j].ToString("O") + "\r\n";
						result += "Return type: " + returnTypeNames[j] + "\r\n";
						result += "Successful: " + callResults[j].ToString() + "\r\n";
						if (callErrors[j] != "")
						{
							result += "Errors: " + callErrors[j] + "\r\n";
						}
						result += "\r\n\r\n\r\n";
					}
				}
				return result;
			}
		}

		public static void WriteIDCallHistory(string filename)
		{
			System.IO.File.WriteAllText(filename, IDCallHistory());
		}

		/// <summary>
		/// Handle requests for the type information of the proxy we have created
		/// </summary>
		/// <returns></returns>
		public string GetProxiedObjectType()
		{
			return instanceTypeName;
		}

		/// <summary>
		/// Handle requests to see if we can cast to the target type we have created
		/// </summary>
		/// <param name="fromType"></param>
		/// <param name="o"></param>
		/// <returns></returns>
		public bool CanCastTo(Type fromType, object o)
		{
			// We support a proxy way of dealing with ProxyInterface.
			if (fromType == typeof(ProxyInterface))
			{
				return true;
			}

			// COM objects are checked by QueryInterface because their runtime type does not reveal
			// which interfaces they support.
			if (instance.GetType().IsCOMObject)
			{
				// Defect 2646
				// It appears that if you're a COM object, cast to IEnumerable
				// remains just plain evil and needs overriding.
				if (fromType == typeof(IEnumerable))
				{
					return true;
				}

				// Casts to the generic COM object type are always allowed.
				if (fromType.Name == "__ComObject")
				{
					return true;
				}

				return (DoesComImplement(instance, fromType));
			}

			// o is dereferenced here, so a non-COM instance needs a non-null o.
			if (fromType.IsAssignableFrom(o.GetType()))
			{
				return true;
			}

			return false;
		}

		/// <summary>
		/// Handle requests to set the type information of the proxy we have created
		/// </summary>
		public string TypeName
		{
			get { return proxyType.Name; }
			set { proxyType = Type.GetType(value); }
		}

		/// <summary>
		/// Return the encapsulated instance
		/// </summary>
		public object GetProxiedObject()
		{
			return instance;
		}
	}
}
