using System.Drawing;
using System.Windows.Forms;

namespace PtxUtils.UI
{
	/// <summary>
	/// Shows a hint (e.g. "Text filter") in a text box while it is empty: a label laid over the
	/// box that the box's own text replaces. Clicking the hint puts the focus in the box.
	/// </summary>
	public static class PromptHelper
	{
		/// <summary>A one-line hint at the box's left, in its background.</summary>
		public static void CreatePrompt(TextBoxBase box, string prompt, Color foreColor, bool hideWhenFocused)
		{
			CreatePrompt(box, prompt, foreColor, Color.Transparent, ContentAlignment.MiddleLeft, false, false, hideWhenFocused);
		}

		/// <summary>
		/// A hint in the colors (a transparent background takes the box's) at the alignment;
		/// wordWrap breaks a long hint into lines, fillBox lets it take the whole box (for
		/// multi-line boxes) rather than one line; hideWhenFocused hides it while the user is in
		/// the box, not only once it has text.
		/// </summary>
		public static void CreatePrompt(TextBoxBase box, string prompt, Color foreColor, Color backColor, ContentAlignment align,
			bool wordWrap, bool fillBox, bool hideWhenFocused)
		{
			var label = new Label
			{
				Text = prompt, ForeColor = foreColor, TextAlign = align, AutoEllipsis = !wordWrap, Cursor = Cursors.IBeam,
				BackColor = backColor == Color.Transparent ? box.BackColor : backColor,
				Dock = fillBox ? DockStyle.Fill : DockStyle.None
			};
			if (!fillBox)
			{
				label.Size = new Size(box.ClientSize.Width, box.Font.Height + 2);
				label.Anchor = AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Top;
			}
			void Update() => label.Visible = box.TextLength == 0 && !(hideWhenFocused && box.Focused);
			box.TextChanged += (s, e) => Update();
			box.GotFocus += (s, e) => Update();
			box.LostFocus += (s, e) => Update();
			label.Click += (s, e) => box.Focus();
			box.Controls.Add(label);
			Update();
		}
	}
}
