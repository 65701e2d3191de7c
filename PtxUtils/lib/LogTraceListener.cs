using System;
using System.Diagnostics;
using System.IO;
using System.Text;

namespace PtxUtils
{
	/// <summary>
	/// A trace listener that writes the program's log file and keeps the latest part of the log
	/// in memory as LogData: once LogData has reached maxLength characters, the older half of
	/// maxLength is dropped before more is added. When the file is already held open
	/// (say, by another listener of this process), it writes "&lt;file&gt;.&lt;process id&gt;" instead.
	/// </summary>
	public class LogTraceListener : TraceListener
	{
		private readonly int maxLength;
		private readonly StringBuilder logData = new StringBuilder();
		private StreamWriter writer;

		public LogTraceListener(string logFilePath, int maxLength)
		{
			this.maxLength = maxLength;
			LogFilePath = logFilePath;
			try
			{
				writer = Open(logFilePath);
			}
			catch (IOException)
			{
				LogFilePath = logFilePath + "." + Process.GetCurrentProcess().Id;
				writer = Open(LogFilePath);
			}
		}

		public string LogFilePath { get; }

		/// <summary>The latest text written, at most maxLength characters.</summary>
		public string LogData
		{
			get
			{
				lock (logData)
					return logData.ToString();
			}
		}

		public override void Write(string message)
		{
			lock (logData)
			{
				while (logData.Length > 0 && logData.Length >= maxLength)
					logData.Remove(0, Math.Min(logData.Length, Math.Max(1, maxLength / 2)));
				logData.Append(message);
				writer?.Write(message);
			}
		}

		public override void WriteLine(string message)
		{
			Write(message + Environment.NewLine);
		}

		public override void Flush()
		{
			lock (logData)
				writer?.Flush();
		}

		public override void Close()
		{
			lock (logData)
			{
				writer?.Dispose();
				writer = null;
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
				Close();
			base.Dispose(disposing);
		}

		private static StreamWriter Open(string path)
		{
			var stream = new FileStream(path, FileMode.Create, FileAccess.Write, FileShare.Read);
			return new StreamWriter(stream, new UTF8Encoding(false)) { AutoFlush = true };
		}
	}
}
