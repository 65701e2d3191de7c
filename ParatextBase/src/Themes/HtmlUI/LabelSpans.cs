using System.Collections.Generic;
using System.Net;
using System.Text;
using Paratext.Data.Themes;

namespace Paratext.Base.Themes.HtmlUI
{
	/// <summary>
	/// How a text span is drawn: bold, and/or in a colour of the current theme.
	/// </summary>
	public class TextStyle
	{
		public TextStyle(bool bold)
		{
			Bold = bold;
		}

		public TextStyle(string colorName)
		{
			ColorName = colorName;
		}

		public bool Bold { get; }
		public string ColorName { get; }

		internal string Css()
		{
			var css = new StringBuilder();
			if (Bold)
				css.Append("font-weight:bold;");
			if (!string.IsNullOrEmpty(ColorName))
				css.Append("color:" + HtmlColor(ColorName) + ";");
			return css.ToString();
		}

		internal static string HtmlColor(string colorName)
		{
			var color = ThemeEx.GetColor(Theme.Current, colorName);
			return $"#{color.R:X2}{color.G:X2}{color.B:X2}";
		}
	}

	/// <summary>
	/// A piece of text; tabs become wide spaces.
	/// </summary>
	public class LabelTextSpan : ILabelSpan
	{
		private readonly string text;
		private readonly string toolTip;
		private readonly TextStyle style;

		public LabelTextSpan(string text, string toolTip = null, TextStyle style = null)
		{
			this.text = text ?? "";
			this.toolTip = toolTip;
			this.style = style;
		}

		public void AddExtraCSS(StringBuilder strBldr)
		{
		}

		public void AddHtml(StringBuilder strBldr)
		{
			strBldr.Append("<span");
			if (style != null)
				strBldr.Append(" style='" + style.Css() + "'");
			if (!string.IsNullOrEmpty(toolTip))
				strBldr.Append(" title='" + WebUtility.HtmlEncode(toolTip) + "'");
			strBldr.Append(">").Append(WebUtility.HtmlEncode(text).Replace("\t", "&emsp;&emsp;")).Append("</span>");
		}
	}

	/// <summary>
	/// A line break.
	/// </summary>
	public class LabelNewLineSpan : ILabelSpan
	{
		public void AddExtraCSS(StringBuilder strBldr)
		{
		}

		public void AddHtml(StringBuilder strBldr)
		{
			strBldr.Append("<br/>");
		}
	}

	/// <summary>
	/// Spans that are together one link; clicking it raises the label's LinkClicked with the
	/// target.
	/// </summary>
	public class LabelLinkSpan : ILabelSpan
	{
		protected readonly string target;
		protected readonly ILabelSpan[] contents;

		public LabelLinkSpan(string target, params ILabelSpan[] contents)
		{
			this.target = target;
			this.contents = contents;
		}

		public virtual void AddExtraCSS(StringBuilder strBldr)
		{
			foreach (var span in contents)
				span.AddExtraCSS(strBldr);
		}

		public virtual void AddHtml(StringBuilder strBldr)
		{
			strBldr.Append("<a href='" + WebUtility.HtmlEncode(target) + "'>");
			foreach (var span in contents)
				span.AddHtml(strBldr);
			strBldr.Append("</a>");
		}
	}

	/// <summary>
	/// A link drawn as a button in colours of the theme.
	/// </summary>
	public class LabelButtonSpan : LabelLinkSpan
	{
		private static int buttonCount;
		private readonly string cssClass = "lblButton" + ++buttonCount;
		private readonly string backColorName;
		private readonly string foreColorName;
		private readonly string hoverBackColorName;
		private readonly string toolTip;
		private readonly string extraStyle;

		public LabelButtonSpan(string target, string backColorName, string foreColorName, string hoverBackColorName,
			string toolTip, string extraStyle, ILabelSpan[] contents)
			: base(target, contents)
		{
			this.backColorName = backColorName;
			this.foreColorName = foreColorName;
			this.hoverBackColorName = hoverBackColorName;
			this.toolTip = toolTip;
			this.extraStyle = extraStyle;
		}

		public override void AddExtraCSS(StringBuilder strBldr)
		{
			base.AddExtraCSS(strBldr);
			strBldr.Append($"a.{cssClass} {{ background:{TextStyle.HtmlColor(backColorName)}; color:{TextStyle.HtmlColor(foreColorName)}; " +
				$"padding:2px 6px; text-decoration:none; {extraStyle} }}\r\n");
			strBldr.Append($"a.{cssClass}:hover {{ background:{TextStyle.HtmlColor(hoverBackColorName)}; }}\r\n");
		}

		public override void AddHtml(StringBuilder strBldr)
		{
			strBldr.Append("<a class='" + cssClass + "' href='" + WebUtility.HtmlEncode(target) + "'");
			if (!string.IsNullOrEmpty(toolTip))
				strBldr.Append(" title='" + WebUtility.HtmlEncode(toolTip) + "'");
			strBldr.Append(">");
			foreach (var span in contents)
				span.AddHtml(strBldr);
			strBldr.Append("</a>");
		}
	}

	/// <summary>
	/// An image of the current theme.
	/// </summary>
	public class LabelImageSpan : ILabelSpan
	{
		private readonly string imageName;
		private readonly bool textHeight;

		/// <param name="imageName">the image's name in the theme</param>
		/// <param name="textHeight">whether the image is drawn as high as the text</param>
		public LabelImageSpan(string imageName, bool textHeight = false)
		{
			this.imageName = imageName;
			this.textHeight = textHeight;
		}

		public void AddExtraCSS(StringBuilder strBldr)
		{
		}

		public void AddHtml(StringBuilder strBldr)
		{
			string path = Theme.Current.GetImagePath(imageName);
			if (string.IsNullOrEmpty(path))
				return;
			strBldr.Append("<img src='file://" + WebUtility.HtmlEncode(path) + "'" +
				(textHeight ? " style='height:1em;vertical-align:middle'" : "") + "/>");
		}
	}

	/// <summary>
	/// A check box with its label; clicking it raises the label's LinkClicked with a target that
	/// ParseLinkTarget reads back as the box's id and its new state.
	/// </summary>
	public class LabelCheckBoxSpan : LabelLinkSpan
	{
		private const string prefix = "checkbox:";
		private readonly bool isChecked;

		public LabelCheckBoxSpan(string id, bool isChecked, ILabelSpan[] contents)
			: base(prefix + id + ":" + (!isChecked).ToString().ToLowerInvariant(), contents)
		{
			this.isChecked = isChecked;
		}

		public override void AddHtml(StringBuilder strBldr)
		{
			strBldr.Append("<a href='" + WebUtility.HtmlEncode(target) + "'>" + (isChecked ? "&#9745;" : "&#9744;") + " ");
			foreach (var span in contents)
				span.AddHtml(strBldr);
			strBldr.Append("</a>");
		}

		/// <summary>
		/// Reads a target made by a check box span: the box's id and the state a click gives it.
		/// </summary>
		/// <returns>false when the target is not a check box's</returns>
		public static bool ParseLinkTarget(string target, out string id, out bool isChecked)
		{
			id = null;
			isChecked = false;
			if (target == null || !target.StartsWith(prefix, System.StringComparison.Ordinal))
				return false;
			int split = target.LastIndexOf(':');
			if (split <= prefix.Length - 1 || !bool.TryParse(target.Substring(split + 1), out isChecked))
				return false;
			id = target.Substring(prefix.Length, split - prefix.Length);
			return true;
		}
	}
}
