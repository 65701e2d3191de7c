using System;

namespace PtxUtils
{
	/// <summary>Marks for methods that build text for the user.</summary>
	public static class StringMethods
	{
		/// <summary>
		/// The text a method gives (or takes) is shown in the user interface language, so it must
		/// be quoted with the interface's quotation marks, not the project's vernacular ones.
		/// </summary>
		[AttributeUsage(AttributeTargets.Method | AttributeTargets.ReturnValue | AttributeTargets.Parameter | AttributeTargets.Property)]
		public class RequiresNonVernacularQuotesAttribute : Attribute
		{
		}
	}
}
