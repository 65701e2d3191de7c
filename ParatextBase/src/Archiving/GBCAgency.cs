using static Paratext.Base.DBLServices.DBLMetadata;
using System.Collections.Generic;
using Newtonsoft.Json.Linq;
using System.Text;
using System.Xml.Linq;
using System.Net;
using System.Linq;

namespace Paratext.Base.Archiving
{
	/// <summary>
	/// Data about a group bible collection administering agency (GBC Agency).
	/// </summary>
	public class GBCAgency : JsonServices.IGetString, IRightsholder
	{
		private readonly JObject agency;

		/// <summary>
		/// Throws on malformed JSON, since JObject.Parse does not tolerate it.
		/// </summary>
		internal GBCAgency(string json) : this(JObject.Parse(json)) { }

		internal GBCAgency(JObject agency)
		{
			this.agency = agency;
		}

		/// <summary>
		/// All the fields we need from the API to tell what content is available.
		/// </summary>
		internal static IEnumerable<string> PrimaryIdAndAccessFields => new List<string> {
			"id",
			"in_dbl",
		};

		/// <summary>
		/// The field keys which can be retrieved with GetString or GetInheritedString
		/// on this object, in no particular order. This list may include virtual fields,
		/// i.e. fields which don't exist in the given JSON but are calculated from other
		/// fields or metadata.
		/// </summary>
		internal static IEnumerable<string> SummaryFields => new List<string> {
			// get both Latin and local name concatenated, works under either locale
			"name,nameLocal:NameAndOrNameLocal()",
			"abbr",
			"url",
			"in_dbl:DBLOrEmpty()",
		};

		internal bool TryGetVirtualFieldValue(string key, out string value)
		{
			value = null;
			// Keys must match the SummaryFields entries exactly; any other key leaves value null,
			// so GetString falls back to a plain JSON lookup.
			switch (key) {
				case "name,nameLocal:NameAndOrNameLocal()":
					value = NameAndOrNameLocal();
					break;
				case "in_dbl:DBLOrEmpty()":
					value = DBLOrEmpty();
					break;
			}

			return value != null;
		}

		private string DBLOrEmpty()
		{
			// Empty when in_dbl is false, which makes the summary omit the archive marker
			// entirely.
			return JsonServices.GetBool(agency, "in_dbl") ? "dbl" : "";
		}

		private string NameAndOrNameLocal()
		{
			var name = GetString("name");
			var nameLocal = GetString("nameLocal");

			var sb = new StringBuilder();
			// GetString returns "" for missing fields, so Length is safe here. Example: name
			// "Bible Society", nameLocal "Sociedad" gives "Bible Society (Sociedad)"; with only
			// one present, that one alone.
			if (name.Length > 0)
				sb.Append(name);
			if (nameLocal.Length > 0) {
				if (sb.Length > 0)
					sb.AppendFormat(" ({0})", nameLocal);
				else
					sb.Append(nameLocal);
			}

			return sb.ToString();
		}

		public string Id => JsonServices.GetString(agency, "id", "");

		/// <summary>
		/// Get a string field by JSON key, or a "virtual field" defined by TryGetVirtualFieldValue.
		/// </summary>
		public string GetString(string s)
		{
			if (TryGetVirtualFieldValue(s, out var value))
				return value;

			return JsonServices.GetString(agency, s, "");
		}

		/// <summary>
		/// Get the text content of SummaryHtmlString() as a flat string with no markup.
		/// </summary>
		internal string SummaryHtmlInnerText()
		{
			var html = SummaryHtmlString();
			// Values were HTML-encoded, so wrapping them in one root element makes the summary
			// parseable XML and Value returns the decoded plain text.
			var xml = XElement.Parse("<html>" + html + "</html>");
			return xml.Value;
		}

		internal string SummaryHtmlString()
		{
			return SummaryHtmlString(this, SummaryFields);
		}

		private static string SummaryHtmlString(GBCAgency agency, IEnumerable<string> summaryFields)
		{
			StringBuilder html = new StringBuilder();
			foreach (var summaryField in summaryFields) {
				// Encoding happens before the emptiness test, so a field that is empty or missing
				// is skipped and never leaves a stray ", " separator.
				var value = WebUtility.HtmlEncode(agency.GetString(summaryField));

				if (value.Length == 0)
					continue;
				if (html.Length != 0)
					html.AppendFormat(", {0}", value);
				else
					html.Append(value);
			}

			// The summary is built as a single segment, so the join below adds no separator; an
			// empty summary yields an empty string.
			var htmlForWrapping = new[] { html.ToString() };
			var htmlString = string.Join(", ",
				htmlForWrapping.Where(str => !string.IsNullOrEmpty(str)));

			return htmlString;
		}

		public string Uid => Id;

		/// <summary>
		/// Become an <seealso cref="IRightsholder"/>.
		/// </summary>
		public string Name => JsonServices.GetString(agency, "name", "");

		/// <summary>
		/// Become an <seealso cref="IRightsholder"/>.
		/// </summary>
		public string NameLocal => JsonServices.GetString(agency, "nameLocal", "");

		/// <summary>
		/// Become an <seealso cref="IRightsholder"/>.
		/// </summary>
		public string Abbr => JsonServices.GetString(agency, "abbr", "");

		/// <summary>
		/// Become an <seealso cref="IRightsholder"/>.
		/// </summary>
		public string Url => JsonServices.GetString(agency, "url", "");
	}
}
