using System.ComponentModel;
using System.Windows.Forms;
using HelpSystem;

namespace Paratext.Base.Help
{
	/// <summary>
	/// Hosts the help system's help box on a form of this library; the control's Text is the help
	/// text shown.
	/// </summary>
	public class HelpBoxControlProxy : UserControl
	{
		private readonly HelpBoxControl helpBox;

		public HelpBoxControlProxy()
		{
			helpBox = new HelpBoxControl { Dock = DockStyle.Fill };
			Controls.Add(helpBox);
		}

		[Browsable(true)]
		[EditorBrowsable(EditorBrowsableState.Always)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public override string Text
		{
			get => helpBox.HelpText;
			set => helpBox.HelpText = value;
		}

		/// <summary>
		/// Hides the help box while keeping its place in the layout.
		/// </summary>
		[DefaultValue(false)]
		public bool Hidden
		{
			get => !helpBox.Visible;
			set => helpBox.Visible = !value;
		}
	}
}
