/*
 * Exercises ErrorUtils' error-suppression and retry helpers with NUnit tests that pass them
 * lambdas which throw, count their calls or watch the clock. Each test builds its own action or
 * function and keeps any counter as a captured local, so tests share no state. The IgnoreError
 * tests show typed filtering: the listed exception types are swallowed and any other type
 * propagates. The RetryFunction tests fix how retrying ends: a predicate or a non-null result
 * stops the calls, a run that never succeeds returns null, and a pause setting adds delay between
 * attempts.
 */
using System;
using System.Runtime.InteropServices;
using System.Threading;
using NUnit.Framework;

namespace PtxUtils
{
	[TestFixture]
	public class ErrorUtilsTests
	{
		/// <summary>
		/// Overrides StackTrace with a fixed value, so the exception reports a trace without ever
		/// being thrown and SaveStackTrace can be checked against a known string.
		/// </summary>
		public class MyException: Exception
		{
			public override string StackTrace => "myStackTrace";
		}

		[Test]
		public void IgnoreErrors_ActionThrowsException_ExceptionIsIgnored()
		{
			Action action = () => { throw new ApplicationException(); };

			ErrorUtils.IgnoreErrors("Testing ignore errors", action);
		}

		[Test]
		public void IgnoreErrors_FunctionThrowsException_ExceptionIsIgnoredAndDefaultValueIsReturned()
		{
			Func<int> func = () => { throw new ApplicationException(); };

			// The function never returns normally, so 0 is default(int); the test expects that
			// value back once the exception is swallowed.
			Assert.AreEqual(0, ErrorUtils.IgnoreErrors("Testing ignore errors", func, true));
		}

		[Test]
		public void IgnoreError_ActionThrowsIgnoredException_ExceptionIsIgnored()
		{
			Action action = () => { throw new ApplicationException(); };

			ErrorUtils.IgnoreError<ApplicationException>("Testing ignore errors", action);
		}

		[Test]
		public void IgnoreError_ActionExceptionOtherThanIgnoredException_ExceptionIsThrown()
		{
			Action action = () => { throw new NotImplementedException(); };

			// Only ApplicationException is filtered, so the NotImplementedException must escape
			// the helper.
			Assert.Throws<NotImplementedException>(() =>
			{
				ErrorUtils.IgnoreError<ApplicationException>(
					"Testing ignore errors", action);
			});
		}

		[Test]
		public void IgnoreError_TwoExceptionOverload_ExceptionIsIgnored()
		{
			Action action = () => { throw new ApplicationException(); };

			ErrorUtils.IgnoreError<NotImplementedException, ApplicationException>("Testing ignore errors", action);
		}

		[Test]
		public void IgnoreCOMException_AllCOMExceptions_ExceptionIsIgnored()
		{
			Action action = () => { throw new COMException(string.Empty, -2142044142); };

			Action action2 = () => { throw new COMException(string.Empty, -2142175214); };

			// Two different codes are both swallowed when 0 is passed, so the tests treat 0 as
			// matching any COM error code.
			ErrorUtils.IgnoreCOMException(action, 0);
			ErrorUtils.IgnoreCOMException(action2, 0);
		}

		[Test]
		public void IgnoreCOMException_AllCOMExceptions_DoesNotIgnoreNonCOMExceptions()
		{
			Action action = () => { throw new Exception(string.Empty); };

			Assert.Throws<Exception>(() => { ErrorUtils.IgnoreCOMException(action, 0); });
		}

		[Test]
		public void IgnoreCOMException_SpecificCOMException_OnlyIgnoresSpecificCOMException()
		{
			Action action = () => { throw new COMException(string.Empty, -2142044142); };

			ErrorUtils.IgnoreCOMException(action, -2142044142);

			// The same exception checked against a code one lower than the thrown one no longer
			// matches, so it propagates.
			Assert.Throws<COMException>(() => { ErrorUtils.IgnoreCOMException(action, -2142044141); });
		}

		[Test]
		public void IgnoreErrorsWithRetry_NoError_RunsOnce()
		{
			int count = 0;

			ErrorUtils.IgnoreErrorsWithRetry("", () => count++, 10, 1);

			Assert.AreEqual(1, count);
		}

		[Test]
		public void IgnoreErrorsWithRetry_First5CallsHaveError_Runs6Times()
		{
			int count = 0;

			// Calls 1 to 5 throw and call 6 returns normally; the helper must stop at that first
			// success rather than keep calling up to the 10 passed in.
			ErrorUtils.IgnoreErrorsWithRetry("", () =>
			{
				count++;
				if (count <= 5)
					throw new NotImplementedException();
			}, 10, 1);

			Assert.AreEqual(6, count);
		}

		[Test]
		public void RetryFunction_RetryFailingFunction5Times()
		{
			int count = 0;

			Func<object> function = () =>
			{
				count++;
				return null;
			};

			// The predicate never holds because the function always returns null, so all 5
			// attempts run and the failed result comes back as null.
			Assert.IsNull(ErrorUtils.RetryFunction(@"It's somtime useful to retry an operation after it failes due to timing issues.",
				function, ret => ret != null, 5, 1, true));
			Assert.AreEqual(5, count, "Function should have run 5 times");
		}

		[Test]
		public void RetryFunction_RetryFunctionupto10TimesAndFunctionPassesOnSeventhAttempt()
		{
			int count = 0;

			Func<object> function = () =>
			{
				count++;
				// Returns null for calls 1 to 6 and an object from call 7, so the limit of 10 is
				// never reached.
				return count >= 7 ? new object() : null;
			};

			Assert.NotNull(ErrorUtils.RetryFunction(@"It's somtime useful to retry an operation after it failes due to timing issues.",
				function, ret => ret != null, 10, 1, true));
			Assert.AreEqual(7, count, "Function should have run 7 times");
		}

		[Test]
		public void RetryFunction_WaitFor4Seconds_SuccessValueReturnsAfterAbout2Seconds()
		{
			DateTime started = DateTime.Now;
			Func<string> function = () =>
			{
				Thread.Sleep(50);
				// Each call takes about 50 ms, so roughly 40 calls return null before the 2-second
				// mark, and success must arrive inside the 4-second window.
				return (DateTime.Now - started).TotalSeconds > 2 ? "donkey" : null;
			};

			Assert.AreEqual("donkey", ErrorUtils.RetryFunction("Wait for upto 4 seconds for non blocking operation to succeed",
				function, 4, 0, true));
		}

		[Test]
		public void RetryFunction_WaitFor4SecondsWith2SecondPause_AfterFailurePausesForSpecifiedTime()
		{
			bool second = false;
			Func<string> function = () =>
			{
				try
				{
					// The finally block runs after the return value is chosen, so the first call
					// returns null and every later call returns "donkey".
					return second ? "donkey" : null;
				}
				finally
				{
					second = true;
				}
			};

			DateTime now = DateTime.Now;
			Assert.AreEqual("donkey", ErrorUtils.RetryFunction("Wait for upto 4 seconds for non blocking operation to succeed",
				function, 4, 2, true));
			// Only one failure happens, so an elapsed time above 2 seconds can only come from the
			// pause that follows it.
			Assert.That((DateTime.Now - now).TotalSeconds, Is.GreaterThan(2));
		}

		[Test]
		public void RetryFunction_WaitFor2Seconds_ReturnsNull()
		{
			// A function that always returns null uses up the 2-second window, so the result is
			// null.
			Assert.IsNull(ErrorUtils.RetryFunction<string>("Wait for upto 2 seconds for non blocking operation to succeed",
				() => null, 2, 0, true));
		}

		[Test]
		public void LogStackTrace_JustTestThatItDoesNotCrash()
		{
			ErrorUtils.LogStackTrace("testcomment");
		}

		[Test]
		public void SaveStackTrace()
		{
			MyException mex = new MyException();
			Assert.NotNull(mex.StackTrace);
			ErrorUtils.SaveStackTrace(mex);
			// SaveStackTrace is expected to copy the exception's StackTrace into its Data
			// dictionary under the "Stacktrace" key.
			Assert.AreEqual("myStackTrace", mex.Data["Stacktrace"]);
		}
	}
}
