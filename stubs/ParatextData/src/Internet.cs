// Replacement of outside code: internet access settings and the web client, written from the callers in
// this repo (InternetAccess.Status/RawStatus/server addresses, RESTClient, ApplicationProduct, HttpException).
// Stand-in for internet services: nothing here reaches the network; every request answers "not reachable".
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Reflection;

namespace Paratext.Data
{
	/// <summary>The user's choice of internet use.</summary>
	public enum InternetUse
	{
		Enabled = 0,
		Disabled = 1,
		Offline = 2,
		/// <summary>No internet use at all.</summary>
		none = Disabled,
		/// <summary>Internet use by every route (proxies included).</summary>
		unlimited = Enabled,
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

	/// <summary>
	/// A client of a web service: builds each request's address from the base address, the relative address
	/// and the name/value pairs. Stand-in: no request is sent; every request fails with "not reachable"
	/// (CannotConnectException).
	/// </summary>
	public class RESTClient
	{
		/// <summary>The program name sent with requests (instead of the application version).</summary>
		public static string OverrideApplicationAgent { get; set; }

		public RESTClient(string baseUri, string applicationVersion = null)
		{
			BaseUri = baseUri;
			ApplicationVersion = applicationVersion;
		}

		public string BaseUri { get; }

		public string ApplicationVersion { get; }

		/// <summary>How long a request may take, in milliseconds.</summary>
		public int Timeout { get; set; } = 100000;

		/// <summary>"Socks" when the internet is reached through a SOCKS proxy (ALL_PROXY socks://...), else "".</summary>
		public static string ProxyMode
		{
			get
			{
				string proxy = Environment.GetEnvironmentVariable("ALL_PROXY") ?? Environment.GetEnvironmentVariable("all_proxy") ?? "";
				return proxy.StartsWith("socks", StringComparison.OrdinalIgnoreCase) ? "Socks" : "";
			}
		}

		/// <summary>Options of one request: extra headers, and a field whose value must not show in traces.</summary>
		public class CgiCallOptions
		{
			public IDictionary<string, string> Headers { get; set; }
			public string UnsafeTraceField { get; set; }
		}

		/// <summary>A file sent in a multi-part form.</summary>
		public class FileData
		{
			public string Name { get; set; }
			public string FileName { get; set; }
			public byte[] Data { get; set; }
			public string MimeType { get; set; }
		}

		public static FileData EncodeFile(string name, string fileName, byte[] data, string mimeType) =>
			new FileData { Name = name, FileName = fileName, Data = data, MimeType = mimeType };

		/// <summary>The path followed by "?name=value&amp;..." (escaped); the path alone when there are no arguments.</summary>
		public static string BuildCgiCall(string path, Dictionary<string, string> args)
		{
			if (args == null || args.Count == 0)
				return path;
			return path + (path.Contains("?") ? "&" : "?") + string.Join("&",
				args.Select(a => Uri.EscapeDataString(a.Key) + "=" + Uri.EscapeDataString(a.Value ?? "")));
		}

		public string Get(CgiCallOptions options, string relativeUri, params string[] nameValuePairs) =>
			throw NotReachable(options, relativeUri, nameValuePairs);

		public string Post(CgiCallOptions options, string relativeUri, params string[] nameValuePairs) =>
			throw NotReachable(options, relativeUri, nameValuePairs);

		public string PostMultiPartFormData(CgiCallOptions options, string relativeUri, Dictionary<string, string> fields, FileData[] files) =>
			throw NotReachable(options, relativeUri, new string[0]);

		/// <summary>The failure of a request, naming its address (without the value of the unsafe field).</summary>
		private CannotConnectException NotReachable(CgiCallOptions options, string relativeUri, string[] nameValuePairs)
		{
			var args = new Dictionary<string, string>();
			for (int i = 0; i + 1 < nameValuePairs.Length; i += 2)
				args[nameValuePairs[i]] = nameValuePairs[i] == options?.UnsafeTraceField ? "***" : nameValuePairs[i + 1];
			return new CannotConnectException("The server is not reachable: " + BaseUri + BuildCgiCall(relativeUri, args));
		}
	}

	/// <summary>The program's product facts sent to servers.</summary>
	public static class ApplicationProduct
	{
		/// <summary>The program and its version ("Name/1.2.3.4"), from the program that is running.</summary>
		public static string DefaultVersion
		{
			get
			{
				var name = (Assembly.GetEntryAssembly() ?? typeof(ApplicationProduct).Assembly).GetName();
				return name.Name + "/" + name.Version;
			}
		}
	}

	/// <summary>No connection to a server could be made.</summary>
	public class CannotConnectException : Exception
	{
		public CannotConnectException(string message) : base(message)
		{
		}
	}
}
