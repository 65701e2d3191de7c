using System;
using System.Collections.Generic;
using System.Linq;

namespace PublishingAssistant.Utilities
{
	public static class DictionaryUtilities
	{
		/// <summary>
		/// Returns the first matching pair in enumeration order, which a Dictionary does not
		/// define, so duplicate values give an unspecified key. Throws if no value matches; a null
		/// stored value throws NullReferenceException.
		/// </summary>
		public static T1 ReverseLookup<T1, T2>(Dictionary<T1, T2> dictionary, T2 value)
		{
			foreach (var p in dictionary)
			{
				if (p.Value.Equals(value))
				{
					return p.Key;
				}
			}
			throw new ArgumentException("Value is not in the dictionary. Cannot reverse lookup.");
		}

		/// <summary>
		/// Adds each element of the array value to the dictionary, using docName plus the note ID
		/// plus the note type as the key
		/// </summary>
		/// <param name="arr"></param>
		/// <param name="docName"></param>
		/// <param name="col"></param>
		/// <returns></returns>
		public static Dictionary<string, string> NoteArrayToDictionary(string[] arr, string docName, Dictionary<string, string> col = null)
		{
			Dictionary<string, string> ret = col ?? new Dictionary<string, string>();

			foreach (string t in arr)
			{
				string str = t;
				if (str.Length > 0)
				{
					string noteId = TaggedTextUtilities.GetNoteId(str);
					string noteType = TaggedTextUtilities.GetNoteType(str);
					// Key example: docName "Gen", type "f", id "12" gives "Gen_f12".
					if (!ret.ContainsKey((docName + "_" + noteType + noteId)))
					{
						ret.Add((docName + "_" + noteType + noteId), str);
					}

				}
			}
			return ret;
		}

		/// <summary>
		/// After eliminating duplicates from the double input dictionary, this returns a combined distionary.
		/// </summary>
		/// <param name="dict1"></param>
		/// <param name="dict2"></param>
		/// <returns></returns>
		public static Dictionary<T1, T2> UnionDictionary<T1, T2>(Dictionary<T1, T2> dict1, Dictionary<T1, T2> dict2)
		{
			Dictionary<T1, T2> ret = new Dictionary<T1, T2>();

			if (dict1 != null)
			{
				foreach (KeyValuePair<T1, T2> entry in dict1)
				{
					if (!ret.ContainsKey(entry.Key))
					{
						ret.Add(entry.Key, entry.Value);
					}
				}
			}

			if (dict2 != null)
			{
				foreach (KeyValuePair<T1, T2> entry in dict2)
				{
					if (!ret.ContainsKey(entry.Key))
					{
						ret.Add(entry.Key, entry.Value);
					}
				}
			}
			return ret;
		}

		/// <summary>
		/// Simple little helper for makeing a copy of a dictionary and not just a reference from the original dictionary
		/// </summary>
		/// <typeparam name="T1"></typeparam>
		/// <typeparam name="T2"></typeparam>
		/// <param name="dictionaryToCopy"></param>
		/// <returns></returns>
		public static Dictionary<T1, T2> CopyDictionary<T1, T2>(Dictionary<T1, T2> dictionaryToCopy)
		{
			return dictionaryToCopy.ToDictionary(keyValuePair => keyValuePair.Key, keyValuePair => keyValuePair.Value);
		}
	}
}
