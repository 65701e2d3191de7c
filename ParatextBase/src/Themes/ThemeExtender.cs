/*
 * Stores, for each component, a theme colour or image name set through the three designer-provided
 * properties, and copies the matching value of the current theme onto the component's ForeColor,
 * BackColor or Image. A setter stores the name and applies it at once, except between BeginInit
 * and EndInit. In that window EndInit applies every stored name in one pass: fore colours, then
 * back colours, then images. Null or empty names are stored but change nothing on the component.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Paratext.Data.Themes;

namespace Paratext.Base.Themes
{
	/// <summary>
	/// Designer extender that gives controls and tool strip items the fore colour, back colour or
	/// image of the current theme by name; the values are applied when set, or at EndInit while
	/// the designer code is initializing.
	/// </summary>
	[ProvideProperty("ThemeForeColor", typeof(Component))]
	[ProvideProperty("ThemeBackColor", typeof(Component))]
	[ProvideProperty("ThemeImage", typeof(Component))]
	public class ThemeExtender : Component, IExtenderProvider, ISupportInitialize
	{
		/// <summary>
		/// Keyed by component, so setting a name again for the same component replaces the earlier
		/// one; entries are kept so EndInit can apply them again.
		/// </summary>
		private readonly Dictionary<Component, string> foreColors = new Dictionary<Component, string>();
		private readonly Dictionary<Component, string> backColors = new Dictionary<Component, string>();
		private readonly Dictionary<Component, string> images = new Dictionary<Component, string>();
		/// <summary>
		/// True from BeginInit to EndInit; while true the setters only record names.
		/// </summary>
		private bool initializing;

		/// <summary>
		/// Restricts the three properties to controls and tool strip items; ApplyColor and
		/// ApplyImage check the same types.
		/// </summary>
		public bool CanExtend(object extendee) => extendee is Control || extendee is ToolStripItem;

		public string GetThemeForeColor(Component component) => foreColors.TryGetValue(component, out var name) ? name : null;
		public string GetThemeBackColor(Component component) => backColors.TryGetValue(component, out var name) ? name : null;
		public string GetThemeImage(Component component) => images.TryGetValue(component, out var name) ? name : null;

		public void SetThemeForeColor(Component component, string colorName)
		{
			foreColors[component] = colorName;
			if (!initializing)
				ApplyForeColor(component, colorName);
		}

		public void SetThemeBackColor(Component component, string colorName)
		{
			backColors[component] = colorName;
			if (!initializing)
				ApplyBackColor(component, colorName);
		}

		public void SetThemeImage(Component component, string imageName)
		{
			images[component] = imageName;
			if (!initializing)
				ApplyImage(component, imageName);
		}

		public void BeginInit()
		{
			initializing = true;
		}

		public void EndInit()
		{
			// Every stored name is applied, including ones set before an earlier EndInit, so each
			// initialization reapplies all components.
			initializing = false;
			foreach (var pair in foreColors)
				ApplyForeColor(pair.Key, pair.Value);
			foreach (var pair in backColors)
				ApplyBackColor(pair.Key, pair.Value);
			foreach (var pair in images)
				ApplyImage(pair.Key, pair.Value);
		}

		private static void ApplyForeColor(Component component, string colorName) => ApplyColor(component, colorName, true);

		private static void ApplyBackColor(Component component, string colorName) => ApplyColor(component, colorName, false);

		private static void ApplyColor(Component component, string colorName, bool foreColor)
		{
			if (string.IsNullOrEmpty(colorName))
				return;
			var color = ThemeEx.GetColor(Theme.Current, colorName);
			if (component is Control control)
			{
				if (foreColor)
					control.ForeColor = color;
				else
					control.BackColor = color;
			}
			else if (component is ToolStripItem item)
			{
				if (foreColor)
					item.ForeColor = color;
				else
					item.BackColor = color;
			}
		}

		/// <summary>
		/// Only tool strip items, button controls and picture boxes take an image; for any other
		/// control the name is stored but not applied. A missing theme file yields a blank 16x16
		/// image.
		/// </summary>
		private static void ApplyImage(Component component, string imageName)
		{
			if (string.IsNullOrEmpty(imageName))
				return;
			var image = ThemeEx.GetImage(Theme.Current, imageName);
			if (component is ToolStripItem item)
				item.Image = image;
			else if (component is ButtonBase button)
				button.Image = image;
			else if (component is PictureBox picture)
				picture.Image = image;
		}
	}
}
