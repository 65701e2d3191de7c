using System.Collections.Generic;
using System.Linq;
using PtxUtils;

namespace Paratext.Base.Users
{
	/// <summary>
	/// Contains a set of messages that can be remembered as being "dismissed", i.e. the user
	/// does not wish to see again. At the time this class was created, messages having to
	/// do with survey surfaces were the only ones that could be dismissed.
	/// </summary>
	public static class DismissedMessages
	{
		/// <summary>
		/// Kept in memory for the life of the process and written out again in full after every
		/// change.
		/// </summary>
		private static readonly HashSet<string> dismissedMessages;

		/// <summary>
		/// Initializes the <see cref="DismissedMessages"/> class.
		/// </summary>
		static DismissedMessages()
		{
			dismissedMessages = new HashSet<string>();
			// A missing saved list counts as empty, so no messages start out dismissed.
			List<string> memento = Memento.Get<List<string>>(typeof(DismissedMessages)) ?? new List<string>();
			dismissedMessages.UnionWith(memento);
		}

		/// <summary>
		/// Determines whether the message with the specified key has been dismissed.
		/// </summary>
		/// <param name="key">The key representing the message.</param>
		/// <returns>
		///   <c>true</c> if the message is dismissed
		/// </returns>
		public static bool IsMessageDismissed(string key)
		{
			return dismissedMessages.Contains(key);
		}

		/// <summary>
		/// Add a dismissed message key.
		/// </summary>
		/// <param name="key">The message key.</param>
		public static void AddDismissedMessage(string key)
		{
			// Adding a key that is already there changes nothing, but it is still saved.
			dismissedMessages.Add(key);
			Save();
		}

		/// <summary>
		///  Remove a previously added key.
		/// </summary>
		/// <param name="key">The message key..</param>
		public static void RemoveDismissedMessage(string key)
		{
			dismissedMessages.Remove(key);
			Save();
		}

		/// <summary>
		/// Clears the all dismissed messages.
		/// </summary>
		public static void ClearAllDismissedMessages()
		{
			dismissedMessages.Clear();
			Save();
		}

		/// <summary>
		/// Saves the memento.
		/// </summary>
		private static void Save()
		{
			// The whole set is stored as a list, so what is saved is always the full current
			// contents.
			Memento.Set(typeof(DismissedMessages), dismissedMessages.ToList());
		}
	}
}
