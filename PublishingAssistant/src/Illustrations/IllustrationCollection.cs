using System.Collections;
using System.Collections.Generic;
using System.Linq;
using SIL.Extensions;
using NetLoc;
using PublishingAssistant.PAStories;
using static PublishingAssistant.PALibraries.ManualInsertionItem;
using PublishingAssistant.DocumentNotes;
using PublishingAssistant.PALibraries;
using PublishingAssistant.Illustrations;
using Paratext.Data.ProjectSettingsAccess;

namespace PublishingAssistant.Illustrations
{
	/// <summary>
	/// Keyed by FullLinkID. AddIllustration and Extend build new collections and leave this one as
	/// it is.
	/// </summary>
	public class IllustrationCollection : IEnumerable<(string key, IllustrationInfo info)>
	{
		public Dictionary<string, IllustrationInfo> IllustrationsDictionary { get; }
		public string[] Keys => IllustrationsDictionary.Keys.ToArray();
		public string[] FullLinkIDs => Keys;
		public IllustrationInfo[] Illustrations => IllustrationsDictionary.Values.ToArray();
		public int Count => IllustrationsDictionary.Count;

		public IllustrationCollection(Dictionary<string, IllustrationInfo> illustrations)
		{
			IllustrationsDictionary = illustrations;
		}

		/// <summary>
		/// Returns null when the ID is missing instead of throwing.
		/// </summary>
		public IllustrationInfo FindByFullLinkID(string fullLinkID)
		{
			IllustrationInfo result;
			IllustrationsDictionary.TryGetValue(fullLinkID, out result);
			return result;
		}
		
		public static IllustrationCollection Empty()
		{
			return new IllustrationCollection(new Dictionary<string, IllustrationInfo>());
		}

		/// <summary>Creates an <code>IllustrationCollection</code> from an enumerable of <code>TextMetadata</code></summary>
		/// <param name="hiddenTexts">The list of figure markers to be parsed</param>
		/// <param name="job">Supplies the source of the illustrations.</param>
		public static IllustrationCollection FromHiddenTexts(List<TextMetadata> hiddenTexts, Job job)
		{
			// Figure markers that fail to parse are dropped silently, but a duplicate FullLinkID
			// throws through AddIllustration.
			return hiddenTexts.Aggregate(Empty(), (illustrations, hiddenText) =>
			{
				var illustration = new IllustrationInfo(hiddenText, job);
				if (illustration.Parse())
				{
					return illustrations.AddIllustration(illustration);
				}
				else
				{
					return illustrations;
				}
			});
		}

		public IllustrationCollection AddIllustration(IllustrationInfo illustration)
		{
			// Check first so the error gives the user the "i"-prefixed link ID, not the
			// dictionary's generic duplicate-key exception.
			EnsureIsNotDuplicate(illustration);
			var items = new Dictionary<string, IllustrationInfo>();
			items.AddRange(IllustrationsDictionary);
			items.Add(illustration.FullLinkID, illustration);
			return new IllustrationCollection(items);
		}

		/// <summary>Checks if an IllustrationInfo with the supplied key is in this collection</summary>
		/// <param name="fullLinkID">The key</param>
		/// <returns>Whether it exists</returns>
		public bool Contains(string fullLinkID)
		{
			return IllustrationsDictionary.ContainsKey(fullLinkID);
		}

		public ManualInsertionItemCollection ToManualInsertionItems(PAStoryBase story)
		{
			var result = new SortedDictionary<string, ManualInsertionItem>();
			foreach (var item in IllustrationsDictionary)
			{
				var newMii = ManualInsertionItem.FromIllustrationInfo(item.Value, story);
				// Putting the verse number first makes the sorted dictionary order items by
				// reference. The link ID keeps two figures on one verse from colliding. The number
				// is zero padded so that books with differing digit counts compare in order.
				var combKey = newMii.BBBCCCVVV.ToString().PadLeft(9, '0') + item.Key;
				result.Add(combKey, newMii);
			}
			return new ManualInsertionItemCollection(result);
		}

		void EnsureIsNotDuplicate(IllustrationInfo illustrationInfo)
		{
			string key = illustrationInfo.FullLinkID;
			if (IllustrationsDictionary.ContainsKey(key))
			{
				var typeNameErrMsg = string.Format("There are two illustrations in this document with the same identification code: \"{0}\". You may need to create this document again.", "i" + illustrationInfo.LinkID);
				var userErrMsg = string.Format(Localizer.Str("There are two illustrations in this document with the same identification code: \"{0}\". You may need to create this document again.", "PublishingAssistant:Illustrations.IllustrationCollection.DuplicateIllustrationIdentificationError" +
				UserErrorAppendix.UIParatext8, "", ""), "i" + illustrationInfo.LinkID);
				throw new InvalidPADataException(typeNameErrMsg, userErrMsg);
			}
		}

		/// <summary>
		/// Extends this collection of IllustrationInfos with another
		/// </summary>
		/// <param name="illustrations">The other collection</param>
		/// <returns>An extended IllustrationCollection</returns>
		public IllustrationCollection Extend(IllustrationCollection illustrations)
		{
			// No duplicate check is done here, unlike AddIllustration; a shared key fails in
			// AddRange.
			var items = new Dictionary<string, IllustrationInfo>();
			items.AddRange(IllustrationsDictionary);
			items.AddRange(illustrations.IllustrationsDictionary);
			return new IllustrationCollection(items);
		}

		public IEnumerator<(string key, IllustrationInfo info)> GetEnumerator()
		{
			foreach (KeyValuePair<string, IllustrationInfo> kvp in IllustrationsDictionary)
			{
				yield return (kvp.Key, kvp.Value);
			}
		}

		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}
}
