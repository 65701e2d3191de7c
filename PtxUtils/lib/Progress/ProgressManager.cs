using System;
using System.Collections.Generic;
using System.Linq;

namespace PtxUtils.Progress
{
	/// <summary>What the user may do to stop a piece of work that shows progress.</summary>
	public enum CancelModes
	{
		/// <summary>The work cannot be cancelled.</summary>
		None = 0,
		NoCancel = None,
		/// <summary>A Cancel button is shown; pressing it sets Progress.Mgr.Cancelled.</summary>
		Cancelable = 1,
		ShowCancelButton = Cancelable,
		/// <summary>Cancel is shown as an OK button (the work may stop at any time).</summary>
		CancelIsOK = 2,
		/// <summary>The work is cancelled by itself when a newer one of its kind starts.</summary>
		AutoCancel = 3,
		/// <summary>Whoever shows the progress decides whether Cancel is offered.</summary>
		CancelVariesByHost = 4
	}

	/// <summary>A piece of work whose end cannot be foreseen: it has a text only.</summary>
	public interface IIndefiniteProgressSession : IDisposable
	{
		string Text { get; set; }

		/// <summary>Whether the user may abort the work (never while a session it is nested in forbids it).</summary>
		bool AllowAbort { get; set; }
	}

	/// <summary>A piece of work that goes from Min to Max in steps.</summary>
	public interface IProgressSession : IIndefiniteProgressSession
	{
		int Min { get; }

		int Max { get; }

		/// <summary>The current step, kept between Min and Max.</summary>
		int Value { get; set; }

		void Incr(int steps = 1);
	}

	/// <summary>Holds the progress manager of the process.</summary>
	public static class Progress
	{
		public static ProgressManager Mgr { get; } = new ProgressManager();
	}

	/// <summary>
	/// Keeps the stack of progress sessions of the running work. A session started inside
	/// another covers the one step of its parent that is current when it starts, so AbsValue (0
	/// to 1) tells how far the whole work is.
	/// </summary>
	public class ProgressManager
	{
		private readonly List<Session> sessions = new List<Session>();
		private readonly object sync = new object();

		/// <summary>Raised whenever a session starts, ends or changes.</summary>
		public event EventHandler Changed;

		/// <summary>Set when the user asked to cancel the running work; cleared when new top-level work starts.</summary>
		public bool Cancelled { get; private set; }

		/// <summary>Asks the running work to stop (it checks Cancelled).</summary>
		public void Cancel()
		{
			Cancelled = true;
			OnChanged();
		}

		/// <summary>Forgets all sessions and a cancel request.</summary>
		public void Reset()
		{
			lock (sync)
			{
				foreach (var session in sessions)
					session.Closed = true;
				sessions.Clear();
				Cancelled = false;
			}
			OnChanged();
		}

		/// <summary>How far the whole work is, from 0 to 1.</summary>
		public double AbsValue
		{
			get
			{
				lock (sync)
				{
					double start = 0, span = 1;
					foreach (var session in sessions.Where(s => s.Definite && s.Max > s.Min))
					{
						double steps = session.Max - session.Min;
						start += span * (session.CurrentValue - session.Min) / steps;
						span /= steps;
					}
					return start;
				}
			}
		}

		/// <summary>The text of the innermost session that has one.</summary>
		public string CurrentText
		{
			get
			{
				lock (sync)
					return sessions.Select(s => s.CurrentText).LastOrDefault(t => !string.IsNullOrEmpty(t));
			}
		}

		/// <summary>True when the innermost session allows the work to be aborted.</summary>
		public bool CurrentAllowAbort
		{
			get
			{
				lock (sync)
					return sessions.Count > 0 && sessions[sessions.Count - 1].AllowAbort;
			}
		}

		public bool HasDefiniteSession
		{
			get
			{
				lock (sync)
					return sessions.Any(s => s.Definite);
			}
		}

		public IProgressSession StartTask(int min, int max, string text = null)
		{
			return Start(new Session(this, true, min, Math.Max(min, max), text));
		}

		public IIndefiniteProgressSession StartIndefiniteTask(string text = null)
		{
			return Start(new Session(this, false, 0, 0, text));
		}

		/// <summary>Runs the action on each item inside a session of one step per item.</summary>
		public void ForEach<T>(IEnumerable<T> items, Action<T> action)
		{
			ForEach(items, (session, item) => action(item));
		}

		/// <summary>Runs the function on each item until it gives false.</summary>
		public void ForEach<T>(IEnumerable<T> items, Func<T, bool> function)
		{
			ForEach(items, (session, item) => function(item));
		}

		public void ForEach<T>(IEnumerable<T> items, Action<IProgressSession, T> action)
		{
			ForEach(items, (session, item) =>
			{
				action(session, item);
				return true;
			});
		}

		/// <summary>Runs the function on each item with the session, until it gives false or the work is cancelled.</summary>
		public void ForEach<T>(IEnumerable<T> items, Func<IProgressSession, T, bool> function)
		{
			var list = items.ToList();
			using (var session = StartTask(0, list.Count))
			{
				foreach (var item in list)
				{
					if (Cancelled || !function(session, item))
						break;
					session.Incr();
				}
			}
		}

		private Session Start(Session session)
		{
			lock (sync)
			{
				if (sessions.Count == 0)
					Cancelled = false;
				else
					session.Parent = sessions[sessions.Count - 1];
				sessions.Add(session);
			}
			OnChanged();
			return session;
		}

		private void End(Session session)
		{
			lock (sync)
			{
				int index = sessions.IndexOf(session);
				if (index >= 0)
				{
					for (int i = index; i < sessions.Count; i++)
						sessions[i].Closed = true;
					sessions.RemoveRange(index, sessions.Count - index);
				}
			}
			OnChanged();
		}

		private void OnChanged()
		{
			Changed?.Invoke(this, EventArgs.Empty);
		}

		private class Session : IProgressSession
		{
			private readonly ProgressManager manager;
			private string text;
			private int value;

			public Session(ProgressManager manager, bool definite, int min, int max, string text)
			{
				this.manager = manager;
				Definite = definite;
				Min = min;
				Max = max;
				value = min;
				this.text = text;
			}

			public bool Definite { get; }

			public bool Closed { get; set; }

			public int Min { get; }

			public int Max { get; }

			public int CurrentValue => value;

			public string CurrentText => text;

			public Session Parent { get; set; }

			private bool allowAbort = true;

			/// <summary>A session allows abort only when it and every session it is nested in do.</summary>
			public bool AllowAbort
			{
				get => allowAbort && (Parent == null || Parent.AllowAbort);
				set => allowAbort = value;
			}

			public int Value
			{
				get
				{
					CheckOpen();
					return value;
				}
				set
				{
					CheckOpen();
					this.value = Math.Max(Min, Math.Min(Max, value));
					manager.OnChanged();
				}
			}

			public string Text
			{
				get
				{
					CheckOpen();
					return text;
				}
				set
				{
					CheckOpen();
					text = value;
					manager.OnChanged();
				}
			}

			public void Incr(int steps = 1)
			{
				CheckOpen();
				Value = value + steps;
			}

			public void Dispose()
			{
				if (!Closed)
					manager.End(this);
				Closed = true;
			}

			private void CheckOpen()
			{
				if (Closed)
					throw new ObjectDisposedException(nameof(IProgressSession));
			}
		}
	}
}
