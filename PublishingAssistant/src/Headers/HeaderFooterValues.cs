namespace PublishingAssistant.Headers
{
	/// <summary>
	/// The texts of a page's running header and footer, outside, centre and inside (see
	/// HeaderFooterDataGatherer.CalculateHeaderFooterValues).
	/// </summary>
	public class HeaderFooterValues
	{
		public string HeaderOutside = "";
		public string HeaderCenter = "";
		public string HeaderInside = "";
		public string FooterOutside = "";
		public string FooterCenter = "";
		public string FooterInside = "";
	}
}
