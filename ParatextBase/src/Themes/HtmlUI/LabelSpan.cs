/*
 * Declares text alignment options and a label span that appends its CSS and HTML to a
 * StringBuilder.
 */
using Paratext.InternalShared.ScriptureEditor;
using System.Text;

namespace Paratext.Base.Themes.HtmlUI
{
	public enum TextAlign
	{
		None,
		Left,
		Center,
		Right,
		Justify
	}

	public interface ILabelSpan
	{
		void AddExtraCSS(StringBuilder strBldr);
		void AddHtml(StringBuilder strBldr);
	}
}
