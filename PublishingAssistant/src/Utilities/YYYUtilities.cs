using System;

namespace PublishingAssistant.Utilities
{
	/// <summary>
	/// The factories of the page and document classes of the program that hosts this assembly: the
	/// VB program sets them at start-up to its study Bible page and document classes, for the code
	/// that makes pages and documents it does not know (008's PATextFrame made its pages so).
	/// </summary>
	public static class YYYUtilities
	{
		public static Func<Interfaces.ISBPage> CreateSBPage;
		public static Func<Job, InDesign.Document, Interfaces.IDocument> CreateClsDocument;
	}
}
