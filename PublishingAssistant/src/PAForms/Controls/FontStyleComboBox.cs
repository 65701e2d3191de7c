using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace PublishingAssistant.PAForms.Controls
{
    /// <summary>
    /// A combo box for selecting a font style
    /// </summary>
    public class FontStyleComboBox : ComboBoxWithMemory
    {
        /// <summary>
        /// The corresponding FontFamilyComboBox. Used for determining the width of the drop-down box.
        /// </summary>
        public FontFamilyComboBox LinkedFontFamilyComboBox;

        private IContainer components;

        /// <summary>
        /// Throws if no family combo box is linked or it has no selection; every cache lookup below
        /// goes through this, so a family must be selected before the drop-down opens.
        /// </summary>
        private string CurrentFontFamily => LinkedFontFamilyComboBox.SelectedItem.ToString();
        /// <summary>
        /// Keyed by font family name, so each family keeps its own widest-style value for as long
        /// as this control lives.
        /// </summary>
        private Dictionary<string, double> LongestFontStyleWidthCache { get; } = new Dictionary<string, double>();

        public FontStyleComboBox()
        {
            InitializeComponent();
            DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            NetLoc.ParatextLocalizer.Ctrl(this);
        }

        /// <summary>
        /// Makes sure cached values are initialized for the given font family: if not, re-calculates them
        /// </summary>
        /// <param name="currentlySelectedFontFamily"></param>
        private void EnsureCacheEntryForCurrentlySelectedFontFamily(
            string currentlySelectedFontFamily)
        {
            // The expensive full-list measurement runs only the first time a family is seen; later
            // drop-downs reuse the stored value.
            if (!LongestFontStyleWidthCache.ContainsKey(currentlySelectedFontFamily))
            {
                LongestFontStyleWidthCache[currentlySelectedFontFamily] =
                    CalculateWidthOfLongestItemInCharacters();
            }
        }

        /// <summary>
        /// Increases our cached maximum width value if we find a greater width on the current item
        /// </summary>
        private void UpdateFontStyleWidthCache()
        {
            double width = CalculateWidthOfCurrentlySelectedItem();
            // The cached width only ever grows, so a narrower current item never shrinks the
            // drop-down.
            if (LongestFontStyleWidthCache[CurrentFontFamily] < width)
            {
                LongestFontStyleWidthCache[CurrentFontFamily] = width;
            }
        }

        protected override void OnDropDown(EventArgs e)
        {
            // The entry must exist before UpdateFontStyleWidthCache reads it by key, or that
            // lookup throws KeyNotFoundException.
            EnsureCacheEntryForCurrentlySelectedFontFamily(CurrentFontFamily);
            // recalculate the maximum width every time, in case of custom font styles
            UpdateFontStyleWidthCache();

            // The cast is checked, so a cached width beyond int range throws OverflowException
            // instead of wrapping; any fractional part is truncated.
            DropDownWidth = checked((int)LongestFontStyleWidthCache[CurrentFontFamily]);

            base.OnDropDown(e);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }

        #endregion
    }
}
