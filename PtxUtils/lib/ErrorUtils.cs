using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Threading;

namespace PtxUtils
{
	/// <summary>
	/// Logging of errors to the trace log, and running code whose errors may be ignored or retried.
	/// </summary>
	/// <summary>
	/// The extension forms of ErrorUtils' logging (e.LogException(), key.LogParameters()); ErrorUtils
	/// keeps the plain forms, which `using static PtxUtils.ErrorUtils` brings in by their simple names.
	/// </summary>
	public static class ErrorUtilsExtensions
	{
		public static void LogException(this Exception exception, string message = null) =>
			ErrorUtils.LogException(exception, message);

		public static void LogParameters(this object first, params object[] more) =>
			ErrorUtils.LogParameters(new[] { first }.Concat(more ?? new object[] { null }).ToArray());
	}

	public static class ErrorUtils
	{
		private static readonly HashSet<string> seenPlaces = new HashSet<string>();

		/// <summary>Writes the exception, with its inner exceptions and stack, to the trace log.</summary>
		public static void LogException(Exception exception, string message = null)
		{
			if (exception == null)
				return;
			Trace.TraceError((message == null ? "" : message + ": ") + exception);
		}

		/// <summary>Writes the values (name, value, name, value, ... or any values) to the trace log.</summary>
		public static void LogParameters(params object[] values)
		{
			Trace.WriteLine("Parameters: " + string.Join(", ", (values ?? new object[] { null }).Select(v => v == null ? "null" : v.ToString())));
		}

		public static void LogStackTrace(string comment)
		{
			Trace.WriteLine(comment + Environment.NewLine + new StackTrace(1, true));
		}

		/// <summary>Keeps the exception's stack trace in its Data, so it survives a rethrow.</summary>
		public static void SaveStackTrace(Exception exception)
		{
			if (exception.StackTrace != null)
				exception.Data["Stacktrace"] = exception.StackTrace;
		}

		/// <summary>True the first time the calling line asks, false after that.</summary>
		public static bool IsFirstTime([CallerFilePath] string file = "", [CallerLineNumber] int line = 0)
		{
			lock (seenPlaces)
				return seenPlaces.Add(file + ":" + line);
		}

		/// <summary>Reports a failure (Trace.Fail) only the first time the calling line reaches it; later ones are logged.</summary>
		public static void FirstTimeTraceFail(this string message, [CallerFilePath] string file = "", [CallerLineNumber] int line = 0)
		{
			if (IsFirstTime(file, line))
				Trace.Fail(message);
			else
				Trace.WriteLine("Failed again: " + message);
		}

		/// <summary>Runs the action; an exception is logged with the reason and otherwise ignored.</summary>
		public static void IgnoreErrors(string reason, Action action)
		{
			try
			{
				action();
			}
			catch (Exception e)
			{
				LogIgnored(reason, e);
			}
		}

		/// <summary>Runs the function; on an exception gives default(T), logging it unless silent.</summary>
		public static T IgnoreErrors<T>(string reason, Func<T> function, bool silent = false)
		{
			try
			{
				return function();
			}
			catch (Exception e)
			{
				if (!silent)
					LogIgnored(reason, e);
				return default(T);
			}
		}

		/// <summary>Runs the action, ignoring exceptions of type TException only.</summary>
		public static void IgnoreError<TException>(string reason, Action action) where TException : Exception
		{
			try
			{
				action();
			}
			catch (TException e)
			{
				LogIgnored(reason, e);
			}
		}

		public static void IgnoreError<TException1, TException2>(string reason, Action action)
			where TException1 : Exception where TException2 : Exception
		{
			try
			{
				action();
			}
			catch (Exception e) when (e is TException1 || e is TException2)
			{
				LogIgnored(reason, e);
			}
		}

		/// <summary>Runs the action, ignoring COM exceptions with the error code (any code when it is 0).</summary>
		public static void IgnoreCOMException(Action action, int errorCode)
		{
			try
			{
				action();
			}
			catch (COMException e) when (errorCode == 0 || e.ErrorCode == errorCode)
			{
				LogIgnored("COM error " + e.ErrorCode, e);
			}
		}

		/// <summary>Runs the action until it succeeds, at most tries times, pausing msPause ms between tries.</summary>
		public static void IgnoreErrorsWithRetry(string reason, Action action, int tries, int msPause)
		{
			for (int i = 1; ; i++)
			{
				try
				{
					action();
					return;
				}
				catch (Exception e)
				{
					if (i >= tries)
					{
						LogIgnored(reason, e);
						return;
					}
					Thread.Sleep(msPause);
				}
			}
		}

		/// <summary>
		/// Calls the function until its result passes the success test, at most tries times,
		/// pausing msPause ms after each failure; gives the last result.
		/// </summary>
		public static T RetryFunction<T>(string reason, Func<T> function, Func<T, bool> success, int tries, int msPause, bool ignoreErrors)
		{
			T result = default(T);
			for (int i = 1; i <= tries; i++)
			{
				result = CallForRetry(function, ignoreErrors);
				if (success(result))
					return result;
				if (i < tries)
					Thread.Sleep(msPause);
			}
			Trace.WriteLine("Retries ran out: " + reason);
			return result;
		}

		/// <summary>
		/// Calls the function until it gives a non-null (non-default) result or the seconds run
		/// out, pausing secondsPause seconds after each failure; gives default(T) on time-out.
		/// </summary>
		public static T RetryFunction<T>(string reason, Func<T> function, int seconds, int secondsPause, bool ignoreErrors)
		{
			var stopwatch = Stopwatch.StartNew();
			while (true)
			{
				T result = CallForRetry(function, ignoreErrors);
				if (!EqualityComparer<T>.Default.Equals(result, default(T)))
					return result;
				if (stopwatch.Elapsed.TotalSeconds >= seconds)
				{
					Trace.WriteLine("Time ran out: " + reason);
					return default(T);
				}
				// Mono's Sleep counts in whole milliseconds and may end up to one early
				Thread.Sleep(secondsPause * 1000 + 1);
			}
		}

		private static T CallForRetry<T>(Func<T> function, bool ignoreErrors)
		{
			try
			{
				return function();
			}
			catch (Exception e) when (ignoreErrors)
			{
				Trace.WriteLine("Retrying after error: " + e.Message);
				return default(T);
			}
		}

		private static void LogIgnored(string reason, Exception e)
		{
			Trace.WriteLine("Ignored error (" + reason + "): " + e.GetType().Name + ": " + e.Message);
		}
	}
}
