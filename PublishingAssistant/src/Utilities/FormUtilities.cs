/*
 * Helpers for WinForms selection, control-tree searches, vertical tab drawing, modal dialog
 * display and DPI-based resizing. The combo and list box setters try an exact item match first,
 * then fall back to case-insensitive, ToString or prefix matching depending on their flags. Every
 * PAShowDialog overload sets shared state (an IDObjectCacheContext push, FontCatalog.JustIdling
 * and, for forms, CancelUtilities.BlockClicking) before the modal loop and undoes it in a finally
 * block, so the state is restored even when the dialog throws. ExtractControlSizes traces sizes
 * with "name" and "name-row" keys, and SetControlSizes takes sizes under the same keys and scales
 * them by DpiScalingFactor.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using NetLoc;
using Paratext.Base;
using Paratext.Data;
using PtxUtils;

namespace PublishingAssistant.Utilities
{
    public static class FormUtilities
    {
        /// <summary>
        /// Standard Win32 virtual-key codes for Ctrl, Alt, Shift and Caps Lock, meant to be passed
        /// to GetKeyState.
        /// </summary>
        public const short VK_CONTROL = 0x11;
        public const short VK_MENU = 0x12;
        public const short VK_SHIFT = 0x10;
        public const short VK_CAPITAL = 0x14;

        /// <summary>
        /// Win32 GetKeyState: a negative result (high bit set) means the key is down, and the low
        /// bit gives the toggle state, as for Caps Lock.
        /// </summary>
        [DllImport("user32", EntryPoint = "GetKeyState")]
        public static extern short GetKeyState(int vk);

        /// <summary>
        /// Tries matches from strictest to loosest and stops at the first hit: exact
        /// Items.Contains, then a case-insensitive ordinal match if requested, then either a
        /// ToString match (when partial matching is off) or a prefix match. An empty text never
        /// selects anything. A miss returns false and leaves SelectedIndex unchanged.
        /// </summary>
        private static bool SetComboBoxIndex(string text, ComboBox combo, bool partialMatchOK, string delimiter, bool caseInsensitive)
        {
            if (text == "")
                return false;
            if (combo.Items.Contains(text))
            {
                combo.SelectedIndex = combo.Items.IndexOf(text);
                return true;
            }
            if (caseInsensitive)
            {
                for (int i = 0; i <= (combo.Items.Count - 1); i++)
                {
                    if (text.Equals(combo.Items[i].ToString(), System.StringComparison.OrdinalIgnoreCase))
                    {
                        combo.SelectedIndex = i;
                        return true;
                    }
                }
            }

            if (!partialMatchOK)
            {
                // Items.Contains uses Equals, so non-string items such as ListItem objects need
                // this extra pass comparing their ToString text. The first item's type decides
                // whether the pass runs.
                if (combo.Items.Count > 0 && !(combo.Items[0] is string))
                {
                    for (int i = 0; i <= (combo.Items.Count - 1); i++)
                    {
                        if (combo.Items[i].ToString() == text)
                        {
                            combo.SelectedIndex = i;
                            return true;
                        }
                    }
                }
                return false;
            }
            for (int i = 0; i <= (combo.Items.Count - 1); i++)
            {
                // Prefix match, case-insensitive on the item's leading part: with text "GEN" and
                // delimiter " - ", an item whose StringUtilities.Left result upper-cases to "GEN -
                // " matches, as does an item whose text is exactly "GEN".
                if (StringUtilities.Left(combo.Items[i].ToString(), text.Length + delimiter.Length).ToUpper() == (text.ToUpper() + delimiter) || combo.Items[i].ToString() == text)
                {
                    combo.SelectedIndex = i;
                    return true;
                }
            }
            return false;
        }

        public static bool SetComboBoxIndex(string text, ComboBox combo, bool partialMatchOK = false, string delimiter = "")
        {
            return SetComboBoxIndex(text, combo, partialMatchOK, delimiter, false);
        }

        public static bool SetComboBoxIndexCaseInsensitive(string text, ComboBox combo)
        {
            return SetComboBoxIndex(text, combo, false, "", true);
        }

        /// <summary>
        /// Same exact-then-prefix search as the combo version, but without the case-insensitive and
        /// non-string passes.
        /// </summary>
        public static bool SetListBoxIndex(string text, ListBox listBox, bool partialMatchOK = false, string delimiter = "")
        {
            if (text == "")
                return false;
            if (listBox.Items.Contains(text))
            {
                listBox.SelectedIndex = listBox.Items.IndexOf(text);
                return true;
            }
            if (!partialMatchOK)
                return false;

            for (int i = 0; i <= (listBox.Items.Count - 1); i++)
            {
                if (StringUtilities.Left(listBox.Items[i].ToString(), text.Length + delimiter.Length).ToUpper() == (text.ToUpper() + delimiter) || listBox.Items[i].ToString() == text)
                {
                    listBox.SelectedIndex = i;
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Every item is cast to ListItem, so a combo holding any other item type throws
        /// InvalidCastException. When no key matches, the selection is cleared and the key is shown
        /// as free text.
        /// </summary>
        public static void SetComboListIndexByKey(string key, ComboBox combo)
        {
            if (key == "")
                return;
            for (int i = 0; i <= combo.Items.Count - 1; i++)
            {
                if (((ListItem)combo.Items[i]).Key.ToString() == key)
                {
                    combo.SelectedIndex = i;
                    return;
                }
            }
            combo.SelectedIndex = -1;
            combo.Text = key;
        }

        /// <summary>
        /// Clears the list first, so repeated calls rebuild the list rather than append to it.
        /// </summary>
        public static void PopulateStylesheetsControl(ListBox control, Job job)
        {
            control.Items.Clear();
            PopulateStylesheetsControl(new System.Action<string>((s) => control.Items.Add(s)), job);
        }

        /* The action parameter takes a string because it could be a function on an ItemCollection or a listBox. */
        private static void PopulateStylesheetsControl(System.Action<string> addAction, Job job)
        {
            // Lists .isty files whose names don't start with "tb_", then .tb files. Each group
            // gets a localized header line only if it has at least one file, and the second group
            // is preceded by a blank entry. The headers and blank line are ordinary items, so a
            // selection can land on them.
            bool first = true;
            foreach (FileInfo fileInfo in FileUtils.GetFilesInFolder(PathUtilities.StylesAndTemplatesDirectory, "*.isty", false))
            {
                if (!fileInfo.Name.StartsWith("tb_", System.StringComparison.Ordinal))
                {
                    if (first)
                    {
                        addAction("============== " + Localizer.Str("Style Templates") + " ==============");
                        first = false;
                    }
                    addAction(fileInfo.Name);
                }
            }
            first = true;
            foreach (FileInfo fileInfo in FileUtils.GetFilesInFolder(PathUtilities.StylesAndTemplatesDirectory, "*.tb", false))
            {
                if (first)
                {
                    addAction(" ");
                    addAction("============== " + Localizer.Str("Template Bundles") + " ==============");
                    first = false;
                }
                addAction(fileInfo.Name);
            }
        }

        /// <summary>
        /// Defers creating the dialog: each call of the returned action builds a new T, shows it
        /// through PAShowDialog and disposes it when it closes.
        /// </summary>
        public static System.Action RunDialogAction<T>() where T : Form, new()
        {
            return new System.Action(() =>
            {
                using (var dialog = new T())
                {
                    dialog.PAShowDialog();
                }
            });
        }

        /// <summary>
        /// BeginUpdate/EndUpdate suppress repainting while the combo is filled. Supporters get
        /// IncludeProjects.All with no filter, and everyone else gets IncludeProjects.None with
        /// ParatextUtils.IsPublishable as the filter.
        /// </summary>
        public static void FillPAProjectCombo(ComboBox combo, ScrText textToSelect = null)
        {
            combo.BeginUpdate();
            if (PADeveloper.IsSupporter)
                ParatextUtils.FillProjectCombo(combo, textToSelect, true, IncludeProjects.All, null);
            else
                ParatextUtils.FillProjectCombo(combo, textToSelect, true, IncludeProjects.None, ParatextUtils.IsPublishable);
            combo.EndUpdate();
        }

        /// <summary>Find the subControl by name.
        /// </summary>
        /// <param name="controlName">The name of the control for which the search is made.</param>
        /// <param name="container">The container control in which the search is going to be made.</param>
        /// <returns>The control found or null.</returns>
        public static Control FindSubControlByName(string controlName, Control container)
        {
            // Depth-first: each child's subtree is searched before its next sibling, and the
            // container's own name is checked only after all descendants, so a descendant with the
            // same name wins over the container.
            foreach (Control ctrl in container.Controls)
            {
                if (ctrl.Name == controlName)
                    return ctrl;
                if (ctrl.Controls.Count > 0)
                {
                    // Search in the children
                    Control subCtrl = FindSubControlByName(controlName, ctrl);
                    if (subCtrl != null)
                        return subCtrl;
                }
            }
            if (container.Name == controlName)
                return container;
            return null;
        }

        /// <summary>
        /// Matches the exact runtime type only, so controls of derived types are not returned.
        /// </summary>
        public static List<Control> GetSubControlsByType(System.Type t, Control container)
        {
            return GetSubControlsByCondition(c => c.GetType() == t, container);
        }

        /// <summary>
        /// Pre-order walk of the whole subtree, returning matching controls in visit order. The
        /// container itself is never tested.
        /// </summary>
        public static List<Control> GetSubControlsByCondition(System.Func<Control, bool> condition, Control container)
        {
            List<Control> controlList = new List<Control>();
            foreach (Control control in container.Controls)
            {
                if (condition(control))
                {
                    controlList.Add(control);
                }
                controlList.AddRange(GetSubControlsByCondition(condition, control));
            }
            return controlList;
        }

        public static void DrawVerticalTabControl(TabControl sender, DrawItemEventArgs e)
        {
            if (sender.TabPages.Count <= e.Index)
                return;    // avoid eternal loop

            // The selected tab is white and the others use ControlLight.
            var backColor = Convert.ToBoolean(e.State & DrawItemState.Selected) ? Color.White : SystemColors.ControlLight;

            var graphics = e.Graphics;
            graphics.FillRectangle(new SolidBrush(backColor), e.Bounds);

            var tabPage = sender.TabPages[e.Index];
            var tabText = tabPage.Text;
            var size = graphics.MeasureString(tabText, sender.Font);
            var x = e.Bounds.Left + 6;
            // Centers the text vertically: bounds with Top 10 and Height 30 and text 14 high give
            // y = 10 + 8 = 18, with the text inset 6 pixels from the left edge.
            var y = (int)(e.Bounds.Top + (e.Bounds.Height - size.Height) / 2d);

            graphics.DrawString(tabText, sender.Font, Brushes.Black, x, y);
        }
        
        public static DialogResult PAShowDialog(this Form form)
        {
            // BlockClicking is cleared for the modal loop so the dialog can take clicks, and its
            // earlier value is restored in finally.
            IDObjectCacheContext.SafeContextPush(false);
            FontCatalog.JustIdling = true;
            bool origBlockClicking = CancelUtilities.BlockClicking;
            CancelUtilities.BlockClicking = false;
            try
            {
                // The form starts TopMost so it appears above other windows. A timer ticking every
                // 8 s stops forcing this once the form is visible, or just stops if the form has
                // already been disposed.
                form.TopMost = true;
                var topMostTimer = new Timer();
                topMostTimer.Interval = 8000;
                topMostTimer.Tick += (sender, e) =>
                {
                    if (form.IsDisposed)
                        topMostTimer.Stop();
                    if (form.Visible)
                    {
                        form.TopMost = false;
                        topMostTimer.Stop();
                    }
                };
                topMostTimer.Start();
                return form.ShowDialog();
            }
            finally
            {
                FontCatalog.JustIdling = false;
                IDObjectCacheContext.SafeContextPop();
                CancelUtilities.BlockClicking = origBlockClicking;
            }
        }

        /// <summary>
        /// Owned variant: no TopMost timer. The form is brought to the front and shown modally over
        /// the owner, with the same shared-state handling as the overload above.
        /// </summary>
        public static DialogResult PAShowDialog(this Form form, Form owner)
        {
            IDObjectCacheContext.SafeContextPush(false);
            FontCatalog.JustIdling = true;
            bool origBlockClicking = CancelUtilities.BlockClicking;
            CancelUtilities.BlockClicking = false;
            try
            {
                form.BringToFront();
                return form.ShowDialog(owner);
            }
            finally
            {
                FontCatalog.JustIdling = false;
                IDObjectCacheContext.SafeContextPop();
                CancelUtilities.BlockClicking = origBlockClicking;
            }
        }

        /// <summary>
        /// Common dialogs get the cache-context and JustIdling handling but leave BlockClicking
        /// untouched.
        /// </summary>
        public static DialogResult PAShowDialog(this CommonDialog dialog)
        {
            IDObjectCacheContext.SafeContextPush(false);
            FontCatalog.JustIdling = true;
            try
            {
                return dialog.ShowDialog();
            }
            finally
            {
                FontCatalog.JustIdling = false;
                IDObjectCacheContext.SafeContextPop();
            }
        }

        public static DialogResult PAShowDialog(this CommonDialog dialog, Form owner)
        {
            IDObjectCacheContext.SafeContextPush(false);
            FontCatalog.JustIdling = true;
            try
            {
                return dialog.ShowDialog(owner);
            }
            finally
            {
                FontCatalog.JustIdling = false;
                IDObjectCacheContext.SafeContextPop();
            }
        }
        
        /// <summary>
        /// Creates a Graphics object on each call and disposes it. SetControlSizes uses the result
        /// as its multiplier.
        /// </summary>
        public static double DpiScalingFactor(Control f)
        {
            // 96 dpi is the Windows baseline, so 120 dpi gives 1.25 and 192 dpi gives 2.0.
            // Control.DeviceDpi (.NET 4.7) is missing under Mono: the control's Graphics tells the same
            using (var g = f.CreateGraphics()) return g.DpiX / 96.0;
        }

        public static void FrontForm(this Form form)
        {
            form.Activate();
        }

        public static void ExtractControlSizes(this Form form)
        {
            // Each entry holds width, height, location x and y, and font size, keyed by control
            // name.
            var sizes = new Dictionary<string, Tuple<int /* width */, int /* height */, int /* x */, int /* y */, double /* fontSize */>>();

            // Controls with an empty name are skipped together with their whole subtree. A name
            // that repeats anywhere in the tree makes Dictionary.Add throw ArgumentException.
            void ExtractControlSize(Control k)
            {
                if (!string.IsNullOrEmpty(k.Name))
                {
                    sizes.Add(k.Name, new Tuple<int, int, int, int, double>(k.Width, k.Height, k.Location.X, k.Location.Y, k.Font.Size));
                    if (k is TableLayoutPanel t)
                    {
                        for (int r = 0; r < t.RowStyles.Count; r++)
                        {
                            // Each TableLayoutPanel row is stored as "panelName-rowIndex", keeping
                            // only the rounded row height. These keys are the ones SetControlSizes
                            // recognizes.
                            sizes.Add($"{k.Name}-{r}", new Tuple<int, int, int, int, double>(0, (int)Math.Round(t.RowStyles[r].Height), 0, 0, 0));
                        }
                    }
                    foreach (var c in k.Controls)
                    {
                        ExtractControlSize((Control)c);
                    }
                }
            }

            ExtractControlSize(form);

            var s = "Form Name: " + form.Name + "\r\n";
            s += "AutoScaleBaseSize: " + form.AutoScaleBaseSize.ToString() + "\r\n";
            s += "AutoScaleDimensions: " + form.AutoScaleDimensions.ToString() + "\r\n";
            s += "AutoSize: " + form.AutoSize.ToString() + "\r\n";
            s += "AutoSizeMode: " + form.AutoSizeMode.ToString() + "\r\n";

            foreach (var kvp in sizes)
            {
                // One line per control, for example "okButton: 75x23 (10, 20) 8.25", all sent as a
                // single trace message.
                s += $"{kvp.Key}: {kvp.Value.Item1}x{kvp.Value.Item2} ({kvp.Value.Item3}, {kvp.Value.Item4}) {kvp.Value.Item5}\r\n";
            }
            Trace.TraceInformation(s);
        }

        public static void SetControlSizes(this Form form, List<Tuple<string, int, int>> sizes)
        {
            // Depth-first search from f. The first control whose name equals the key is resized. A
            // key of the form "panelName-r" on a TableLayoutPanel sets row r's height and ignores
            // the width. Returns true as soon as one match is applied.
            bool SetControlSize(Control f, string name, int width, int height)
            {
                if (f.Name == name)
                {
                    f.Size = new Size(width, height);
                    return true;
                }
                else if (name.StartsWith(f.Name + "-", System.StringComparison.Ordinal))
                {
                    if (f is TableLayoutPanel t)
                    {
                        for (int r = 0; r < t.RowStyles.Count; r++)
                        {
                            if (name == $"{f.Name}-{r}")
                            {
                                t.RowStyles[r].Height = height;
                                return true;
                            }
                        }
                    }
                }
                foreach (var c in f.Controls)
                {
                    if (SetControlSize((Control)c, name, width, height))
                        return true;
                }
                return false;
            }

            double ratio = DpiScalingFactor(form);
            // Sizes are treated as values for 96 dpi, so nothing changes at or below that
            // baseline, and the method never shrinks anything.
            if (ratio <= 1.0)
                return;

            foreach (var t in sizes)
            {
                // Rounds up after scaling: 100x23 at a factor of 1.25 becomes 125x29 (28.75
                // rounded up). Keys that match no control are silently ignored.
                SetControlSize(form, t.Item1, (int)Math.Ceiling(t.Item2 * ratio), (int)Math.Ceiling(t.Item3 * ratio));
            }
        }
    }
}
