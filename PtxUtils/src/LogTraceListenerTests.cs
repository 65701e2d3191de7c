using System;
using System.Diagnostics;
using System.IO;
using NUnit.Framework;

namespace PtxUtils
{
	[TestFixture]
	public class LogTraceListenerTests
	{
		#region Test methods

		/// <summary>
		/// Make sure log file has expected data after trace listener has written data
		/// </summary>
		[Test]
		public void LogTraceListener_GeneralTest()
		{
			var tempfilename = Path.GetTempFileName();
			try
			{
				var traceListener = new LogTraceListener(tempfilename, Int32.MaxValue);
				traceListener.WriteLine("hello");
				traceListener.Write("world");
				Assert.AreEqual(tempfilename, traceListener.LogFilePath);
				// LogData holds the text in memory as written, so WriteLine adds a newline and
				// Write adds none.
				Assert.AreEqual("hello" + Environment.NewLine + "world", traceListener.LogData);
				traceListener.Flush();
				traceListener.Close();
			}
			finally
			{
				ErrorUtils.IgnoreErrors("File may have been deleted",
					() =>
					{
						File.Delete(tempfilename);
					});
			}
		}

		[Test]
		public void LogTraceListener_MaxLengthTest_LogDataDoesntExceedMaxLength()
		{
			var tempfilename = Path.GetTempFileName();
			try
			{
				// A cap of 6 keeps only the last six characters: "hello\r\nworld" trimmed so that
				// "lo", the newline and "world" remain when the newline is two characters long.
				var traceListener = new LogTraceListener(tempfilename, 6);
				traceListener.WriteLine("hello");
				traceListener.Write("world");
				Assert.That(traceListener.LogFilePath, Is.EqualTo(tempfilename));
				Assert.That(traceListener.LogData, Is.EqualTo("lo" + Environment.NewLine + "world"));
				traceListener.Flush();
				traceListener.Close();
			}
			finally
			{
				ErrorUtils.IgnoreErrors("File may have been deleted",
					() =>
					{
						File.Delete(tempfilename);
					});
			}
		}

		/// <summary>
		/// If the default listener is using an Log Trace listener, and the same process opens
		/// the same log file at the same time, then this second process tends to
		/// seize the same log file. So the second process needs to recognize that it happened
		/// and take a different path.
		/// </summary>
		[Test]
		public void LogTraceListener_LogFileAlreadyOpen()
		{
			var tempfilename = Path.GetTempFileName();
			LogTraceListener traceListener1 = null;
			LogTraceListener traceListener2 = null;
			try
			{
				traceListener1 = new LogTraceListener(tempfilename, Int32.MaxValue);
				// Opening the same path a second time while the first listener holds it makes the
				// second listener write to the path with "." and the process id appended.
				traceListener2 = new LogTraceListener(tempfilename, Int32.MaxValue);
				traceListener2.WriteLine("hello");
				traceListener2.Write("world");
				Assert.That(traceListener2.LogFilePath, Is.EqualTo(tempfilename + "." + Process.GetCurrentProcess().Id));
				Assert.That(traceListener2.LogData, Is.EqualTo("hello" + Environment.NewLine + "world"));
			}
			finally
			{
				// Both listeners are disposed before deleting, so the files are no longer held
				// open.
				if (traceListener1 != null)
					traceListener1.Dispose();
				if (traceListener2 != null)
					traceListener2.Dispose();
				ErrorUtils.IgnoreErrors("File may not exist",
					() => tempfilename + "." + Process.GetCurrentProcess().Id, true);
				ErrorUtils.IgnoreErrors("File may not exist",
					() =>
						{
							File.Delete(tempfilename);
						});
			}
		}

		#endregion
	}
}
