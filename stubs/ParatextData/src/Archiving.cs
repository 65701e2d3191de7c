// Replacement of outside code: the organisation helpers of archiving to the Digital Bible Library, written
// from the callers in this repo (005 Archiver).
using System;

namespace Paratext.Data.DBLServices
{
	public static class DBLOrgServices
	{
		/// <summary>The organisation id at the end of an ".../organizations/&lt;id&gt;" address (null when it names none).</summary>
		public static string GetOrgUidInUrl(string url)
		{
			const string part = "/organizations/";
			int at = (url ?? "").LastIndexOf(part, StringComparison.OrdinalIgnoreCase);
			if (at < 0)
				return null;
			string id = url.Substring(at + part.Length).Trim('/');
			int end = id.IndexOfAny(new[] { '/', '?' });
			return end < 0 ? id : id.Substring(0, end);
		}
	}
}
