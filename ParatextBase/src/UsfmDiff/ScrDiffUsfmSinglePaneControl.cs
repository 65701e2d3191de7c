using System;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Adaptor;
using Paratext.Base.ScriptureEditor;
using Paratext.InternalShared.ScriptureEditor;
using PtxUtils;

namespace Paratext.Base.UsfmDiff
{
	/// <summary>
	/// This class adds some enhancement to the standard UsfmSinglePaneControl in support of the
	/// Paratext scripture diff address.
	/// 1) Does not require the control to have focus in order to receive management commands. This
	///    control has no facility to accept focus.
	/// </summary>
	public class ScrDiffUsfmSinglePaneControl : UsfmSinglePaneControl
	{
		public ScrDiffUsfmSinglePaneControl() : base(null) { }

		/// <summary>
		/// Always true, so management commands reach this pane even though it never takes focus.
		/// </summary>
		public override bool CheckFocusOnPane
		{
			get { return true; }
		}

		protected override FirefoxHtmlEditorOptions FirefoxOptions
		{
			get {
				var options = new FirefoxHtmlEditorOptions();
				options.CopyPasteImplementation = new ScrDiffCopyPasteImplementation(this);
				return options;
			}
		}
		public class ScrDiffCopyPasteImplementation : DefaultCopyPasteImplementation
		{
			private readonly ScrDiffUsfmSinglePaneControl owner;

			public ScrDiffCopyPasteImplementation(ScrDiffUsfmSinglePaneControl owner)
			{
				this.owner = owner;
			}

			public override bool Paste()
			{
				// Read-only comparisons refuse pastes before any clipboard work is done.
				return owner.UserCanEdit && base.Paste();
			}

			/// <summary>
			/// Drops the diffadd and diffremove span wrappers from pasted HTML so pasted text does
			/// not carry diff styling.
			/// </summary>
			protected override string GetHtml(string insertingText)
			{
				var html = base.GetHtml(insertingText);

				// If we pasted into a diff-annotated region, we should remove that annotation
				var strippedHtml = new StringBuilder();
				bool stripping = false;
				int stripNo = 0;
				// The capturing group keeps each tag as its own part, so tags and text alternate
				// and empty parts between adjacent tags are skipped.
				foreach (var part in Regex.Split(html, "(<.*?>)"))
				{
					if (part.Length == 0)
						continue;
					if (part == "<span class=\"diffadd\">" || part == "<span class=\"diffremove\">")
					{
						stripping = true;
					}
					else
					{
						if (stripping)
						{
							// Counts spans nested inside a stripped span so that only the closing
							// tag matching the diff span is dropped.
							if (part.StartsWith("<span", StringComparison.Ordinal))
							{
								stripNo += 1;
							}
							else if (part == "</span>")
							{
								if (stripNo == 0)
								{
									stripping = false;
									// This closing tag belongs to the removed opening span, so it
									// is not copied.
									continue;
								}
								stripNo -= 1;
							}

						}
						strippedHtml.Append(part);
					}
				}
				return strippedHtml.ToString();
			}
		}
	}
}
