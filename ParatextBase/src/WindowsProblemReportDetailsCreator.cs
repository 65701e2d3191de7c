using System.Diagnostics;
using System.Text;
using System.Windows.Forms;
using Paratext.Data.ProblemReporter;
using PtxUtils;
using PtxUtils.UI;

namespace Paratext.Base
{
	/// <summary>
	/// This class creates a standard section of data about the installation of
	/// ParaText (and dependent dlls) on the current machine.  This section is
	/// used on the Problem Report form and on an email submission.
	/// </summary>
	public class WindowsProblemReportDetailsCreator : ProblemReportDetailsCreator
	{
		/// <summary>
		/// Each detail line is indented six spaces and ends in CRLF so it lines up with the other
		/// sections of the report.
		/// </summary>
		protected override void AppendProductDetails(StringBuilder sb)
		{
			sb.AppendFormat("      Product Name: {0}\r\n", Application.ProductName);
			sb.AppendFormat("      Product Version: {0}\r\n", Application.ProductVersion);
		}

		protected override void AppendPlatformDetails(StringBuilder sb)
		{
			// The trailing space before CRLF on these three lines is part of the report text.
			sb.AppendFormat("      Graphics Device: {0} \r\n", Platform.GetSystemGraphicsCard());
			sb.AppendFormat("      Graphics Driver: {0} \r\n", Platform.GetSystemGraphicsDriver());
			sb.AppendFormat("      Windows Text Scaling: {0} \r\n", GDI32.GetScalingFactor());
		}

		protected override void AppendDotNetVersion(StringBuilder sb)
		{
			// The version comes from the file holding System.Object, which is the core library
			// actually loaded, not the target framework.
			sb.AppendFormat("      .NET Version: {0}\r\n", System.Diagnostics.FileVersionInfo.GetVersionInfo(
				typeof(object).Assembly.Location).ProductVersion);
		}
	}
}
