using System;
using System.Collections.Generic;
using Paratext.LexicalContracts;

namespace Paratext.InternalShared.Lingustics
{
	/// <summary>
	/// Holds lexicon plugin infos for use when populating user options.
	/// </summary>
	public class LexiconPluginInfo
	{
		private readonly string id;
		private readonly string displayName;

		/// <summary>
		/// Only this assembly creates infos, so plugin lists are built by the manager or its
		/// subclasses.
		/// </summary>
		internal LexiconPluginInfo(string id, string displayName)
		{
			this.id = id;
			this.displayName = displayName;
		}

		/// <summary>
		/// Gets the unique identifier of the plugin.
		/// </summary>
		public string ID { get { return id; } }

		/// <summary>
		/// Gets the display name of the plugin for use by end users.
		/// </summary>
		public string DisplayName { get { return displayName; } }

		/// <summary>
		/// Identity is the id alone, so two infos with the same id and different display names
		/// count as one entry in the HashSet.
		/// </summary>
		public override bool Equals(object obj)
		{
			var other = obj as LexiconPluginInfo;
			return other != null && this.id == other.id;
		}

		public override int GetHashCode()
		{
			// The hash uses id only, to stay consistent with Equals; a null id would throw here.
			return id.GetHashCode();
		}
	}

	public class LexiconPluginManager
	{
		protected readonly Dictionary<string, LexiconPlugin> lexiconPlugins = new Dictionary<string, LexiconPlugin>();
		/// <summary>
		/// A HashSet, so adding a second info with an existing id is ignored.
		/// </summary>
		protected readonly HashSet<LexiconPluginInfo> lexiconPluginInfos = new HashSet<LexiconPluginInfo>();

		/// <summary>
		/// A public, writable static field, so a derived manager can be installed as the shared
		/// default.
		/// </summary>
		public static LexiconPluginManager Default = new LexiconPluginManager();

		/// <summary>
		/// Gets the lexicon plugin for the specified ID. Throws an exception if the specified ID
		/// is not a valid lexicon plugin.
		/// </summary>
		public LexiconPlugin GetLexiconPlugin(string id)
		{
			// Repeated by TryGetLexiconPlugin; derived managers must therefore tolerate
			// InitializeWrapper being called more than once.
			InitializeWrapper();
			LexiconPlugin lexiconPlugin;
			if (TryGetLexiconPlugin(id, out lexiconPlugin))
				return lexiconPlugin;
			throw new ArgumentException("The specified lexicon plugin cannot be found.", "id");
		}

		public bool TryGetLexiconPlugin(string id, out LexiconPlugin lexiconPlugin)
		{
			InitializeWrapper();
			// Ids are looked up with the dictionary's default ordinal, case-sensitive comparison.
			return lexiconPlugins.TryGetValue(id, out lexiconPlugin);
		}

		/// <summary>
		/// Gets descriptions of each known lexicon plugin.
		/// </summary>
		public IEnumerable<LexiconPluginInfo> LexiconPluginInfos
		{
			get
			{
				InitializeWrapper();
				// The live set is returned, not a copy.
				return lexiconPluginInfos;
			}
		}

		/// <summary>
		/// Does nothing here; derived managers override this method to initialize themselves
		/// before the plugins are accessed.
		/// </summary>
		protected virtual void InitializeWrapper()
		{
		}
	}
}
