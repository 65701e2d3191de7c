// Replacement of outside code: the account and organisation helpers of archiving to the Digital Bible
// Library, written from the callers in this repo (005 Archiver, DBLDetailsServices; 011 PrintDBLDetailsControl).
using System;

namespace Paratext.Data.Archiving
{
	/// <summary>The library account the archiving works under.</summary>
	public class DBLUser
	{
		/// <summary>The account's e-mail address.</summary>
		public string Username { get; set; }

		/// <summary>The account's key for the calls that authenticate by name and key.</summary>
		public string DBLKey { get; set; }

		/// <summary>The token a login gave (null until the user has logged in).</summary>
		public string JwtAuthToken { get; set; }
	}
}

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
