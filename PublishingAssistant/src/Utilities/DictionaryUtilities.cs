/*
 * Extension and helper methods for Dictionary: reverse and defaulting lookups, insert-if-absent,
 * copying, merging, and keying note lines by document, note type and id.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace PublishingAssistant.Utilities
{
	public static class DictionaryUtilities
	{
		public static T1 ReverseLookup<T1, T2>(this Dictionary<T1, T2> dictionary, T2 value)
		{
			// Linear scan returning the first key, in enumeration order, whose value equals the
			// one given; a null stored value makes Equals throw.
			foreach(KeyValuePair<T1, T2> kvp in dictionary)
				if(kvp.Value.Equals(value)) return kvp.Key;
			throw new ArgumentException($"Value is not in the dictionary. Cannot reverse lookup.");
		}

		public static void AddIfNotExists<T1, T2>(this Dictionary<T1, T2> dictionary, T1 key, T2 value)
		{
			if (!dictionary.ContainsKey(key))
			{
				dictionary[key] = value;
			}
		}

		public static Dictionary<string, string> NoteArrayToDictionary(string[] arr, string docName)
		{
			Dictionary<string, string> dict = new Dictionary<string, string>();
			foreach (string line in arr)
			{
				if (line.Length > 0)
				{
					string id = TaggedTextUtilities.GetNoteId(line);
					string noteType = TaggedTextUtilities.GetNoteType(line);
					// Keys join document name, underscore, note type and id, so "Gen", "f" and "3"
					// give "Gen_f3"; the first line for a key wins and empty lines are skipped.
					if (!dict.ContainsKey(docName + "_" + noteType + id))
						dict.Add(docName + "_" + noteType + id, line);
				}
			}
			return dict;
		}

		public static Dictionary<T1, T2> UnionDictionary<T1, T2>(Dictionary<T1, T2> dict1, Dictionary<T1, T2> dict2)
		{
			// Entries of dict1 win on duplicate keys; a null argument counts as empty, and the
			// result uses the default key comparer.
			Dictionary<T1, T2> union = new Dictionary<T1, T2>();
			if (dict1 != null)
			{
				foreach (KeyValuePair<T1, T2> keyValuePair in dict1)
				{
					if (!union.ContainsKey(keyValuePair.Key))
						union.Add(keyValuePair.Key, keyValuePair.Value);
				}
			}
			if (dict2 != null)
			{
				foreach (KeyValuePair<T1, T2> keyValuePair in dict2)
				{
					if (!union.ContainsKey(keyValuePair.Key))
						union.Add(keyValuePair.Key, keyValuePair.Value);
				}
			}
			return union;
		}

		/// <summary>Copy dictionary into a new dictionary.</summary>
		/// <typeparam name="T1">Key.</typeparam>
		/// <typeparam name="T2">Value.</typeparam>
		/// <param name="dictionaryToCopy">Dictionary to be copied.</param>
		/// <returns>The copied dicionary.</returns>
		public static Dictionary<T1, T2> CopyDictionary<T1, T2>(Dictionary<T1, T2> dictionaryToCopy)
		{
			return dictionaryToCopy.ToDictionary(keyValuePair => keyValuePair.Key, keyValuePair => keyValuePair.Value);
		}

		public static T2 GetFromDictionaryOrNull<T1, T2>(this Dictionary<T1, T2> dictionary, T1 key)
		{
			if (!dictionary.ContainsKey(key))
				return default;

			return dictionary[key];
		}
	}
}
