// Replacement of outside code: internet access settings and the web client, written from the callers in
// this repo (InternetAccess.Status/RawStatus/server addresses, RESTClient, HttpException).
// Stand-in for internet services: nothing here reaches the network; every request answers "not reachable".
using System;
using System.Net;

namespace Paratext.Data
{
	/// <summary>The user's choice of internet use.</summary>
	public enum InternetUse
	{
		Enabled = 0,
		Disabled = 1,
		Offline = 2,
	}

	/// <summary>The same choice under the name older callers use.</summary>
	public enum InternetAccessStatus
	{
		Enabled = InternetUse.Enabled,
		Disabled = InternetUse.Disabled,
		Offline = InternetUse.Offline,
	}

	/// <summary>Whether the program may use the internet, and the addresses of the services it uses.</summary>
	public static class InternetAccess
	{
		/// <summary>The user's setting (disabled until the user enables it).</summary>
		public static InternetUse RawStatus { get; set; } = InternetUse.Disabled;

		public static InternetUse Status => RawStatus;

		/// <summary>Base address of the services; none is reachable from here.</summary>
		private const string ServiceBase = "http://localhost/unreachable/";

		public static string RegistryServer => ServiceBase + "registry";
		public static string DBLApiServer => ServiceBase + "dbl/api/";
		public static string ParatextDBLServer => ServiceBase + "dbl/paratext/";
		public static string DBLWebsiteUrl => ServiceBase + "dbl/";

		/// <summary>Only web and mail links are followed from user text.</summary>
		public static bool IsLinkSafe(string link)
		{
			return Uri.TryCreate(link, UriKind.Absolute, out Uri uri) &&
				(uri.Scheme == Uri.UriSchemeHttp || uri.Scheme == Uri.UriSchemeHttps || uri.Scheme == Uri.UriSchemeMailto);
		}
	}

	/// <summary>A web request that failed, with the HTTP status code (0 when no server answered).</summary>
	public class HttpException : Exception
	{
		public HttpException(HttpStatusCode code, string message) : base(message)
		{
			Code = code;
		}

		public HttpStatusCode Code { get; }
	}

	/// <summary>A client of a web service. Stand-in: every request fails with "not reachable" (CannotConnectException).</summary>
	public class RESTClient
	{
		/// <summary>The program name sent with requests.</summary>
		public static string OverrideApplicationAgent { get; set; }

		public RESTClient(string baseUri, string applicationName = null)
		{
			BaseUri = baseUri;
		}

		public string BaseUri { get; }

		public string Get(string relativeUri = "") => throw NotReachable(relativeUri);

		public string Post(string relativeUri, string content = "") => throw NotReachable(relativeUri);

		private CannotConnectException NotReachable(string relativeUri) =>
			new CannotConnectException("The server is not reachable: " + BaseUri + relativeUri);
	}

	/// <summary>No connection to a server could be made.</summary>
	public class CannotConnectException : Exception
	{
		public CannotConnectException(string message) : base(message)
		{
		}
	}
}
