namespace Paratext.Base.Archiving
{
	/// <summary>
	/// The Digital Bible Library account that archiving works with.
	/// </summary>
	public class DBLUser
	{
		public string Username { get; set; }
		public string DBLKey { get; set; }
		/// <summary>The token the DBL hands out at login; null until logged in.</summary>
		public string JwtAuthToken { get; set; }
	}
}
