using System.Collections.Generic;

namespace quavitra.Extensions
{
	/// <summary>Questions asked of elements and ranges of an editor's document.</summary>
	public static class HtmlElementExtensions
	{
		/// <summary>The element's ancestors, nearest first (the element itself first when <paramref name="includeSelf"/>).</summary>
		public static IEnumerable<IHTMLElement> Ancestors(this IHTMLElement element, bool includeSelf)
		{
			for (var e = includeSelf ? element : element?.parentElement; e != null; e = e.parentElement)
				yield return e;
		}

		/// <summary>True for an element whose text is edited as an input's value.</summary>
		public static bool IsInput(this IHTMLElement element) => element is IHTMLInputElement;

		/// <summary>True when the range selects nothing (a caret).</summary>
		public static bool IsInsertionPoint(this IHTMLTxtRange range) => range.Length() == 0;
	}
}
