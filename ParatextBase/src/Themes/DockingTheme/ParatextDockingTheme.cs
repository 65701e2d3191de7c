/*
 * Customises the WeifenLuo DockPanel for Paratext by putting its own factories on the theme's
 * Extender, so that each dock window, pane, caption, tab strip, outline, indicator, auto-hide
 * strip and splitter the panel creates is a Paratext subclass. The constructor sets shared
 * measures and the skin; the nested classes read those measures back through DockPanel.Theme.
 * During a drag, CreateDockIndicator stores the drag handler and an outermost-docking flag in
 * static fields, and the pane and panel indicators created later read them. Linux gets separate
 * tab-strip and dock-indicator subclasses that call private library members through reflection.
 * The auto-hide strip on the right edge keeps its expanded or collapsed state in Settings and
 * animates between the two widths.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using NetLoc;
using PtxUtils;
using PtxUtils.Extensions;
using PtxUtils.Progress;
using PtxUtils.UI;
using PtxUtils.UI.Winforms;
using Paratext.Base.ParatextWindows;
using Paratext.Base.SharedSettings;
using Paratext.SubsystemInterfaces;
using WeifenLuo.WinFormsUI.Docking;
using Drawing2D = System.Drawing.Drawing2D;
using Settings = Paratext.Base.SharedSettings.Settings;

namespace Paratext.Base.Themes.DockingTheme
{
/// <summary>
/// This class extends and customizes the theme page for DockingPanel.
/// </summary>
public class ParatextDockingTheme : ThemeBase
{
    /// <summary>
    /// Standard Win32 message ids compared with Message.Msg below: double-clicks are dropped by the
    /// tab strip and the caption, and WM_CLOSE makes the drag form and the Linux dock indicator
    /// dispose themselves.
    /// </summary>
    private const int WM_CLOSE = 0x0010;
    private const int WM_LBUTTONDBLCLK = 0x0203;

    /// --------------------------------------------------------------------------------------------
    public ParatextDockingTheme()
    {
        // Only the Linux path changes this flag; on other platforms the library's default stays in
        // place.
        if (Platform.IsLinux)
            PatchController.EnableActiveXFix = false;
        // These measures are read back later: ParatextSplitter returns SplitterSize, and the
        // auto-hide strip uses DockPadding in all of its layout sums, for example 3 px above and
        // below the tabs and 3 px between them.
        Measures.SplitterSize = 4;
        Measures.DockPadding = 3;
        Skin = new ParatextSkin();
        // The factories are set in the constructor, so every panel that uses this theme builds its
        // parts through the Paratext classes below and not through the library defaults.
        Extender.FloatWindowFactory = new ParatextFloatWindowFactory();
        Extender.DockPaneCaptionFactory = new ParatextPaneCaptionFactory();
        Extender.DockPaneFactory = new ParatextDockPaneFactory();
        Extender.DockPaneSplitterControlFactory = new ParatextDockPaneSplitterControlFactory();
        Extender.DockWindowFactory = new ParatextDockWindowFactory();
        Extender.DockPaneStripFactory = new ParatextDockPaneStripFactory();
        Extender.DockOutlineFactory = new ParatextDockOutlineFactory();
        Extender.PaneIndicatorFactory = new ParatextPaneIndicatorFactory();
        Extender.PanelIndicatorFactory = new ParatextPanelIndicatorFactory();
        Extender.DockIndicatorFactory = new ParatextDockIndicatorFactory();
        Extender.AutoHideWindowFactory = new ParatextAutoHideWindowFactory();
        Extender.AutoHideStripFactory = new ParatextAutoHideStripFactory();
        Extender.WindowSplitterControlFactory = new ParatextWindowSplitterControlFactory();

        // With this false, hovering over an auto-hide tab does not slide its content out.
        ShowAutoHideContentOnHover = false;
    }
        
    private sealed class ParatextDockWindowFactory : DockPanelExtender.IDockWindowFactory
    {
        /// <summary>
        /// Called by the panel for each dock state it needs a window for; the result only changes
        /// the border, the name and the document rectangle.
        /// </summary>
        public DockWindow CreateDockWindow(DockPanel dockPanel, DockState dockState)
        {
            return new ParatextDockWindow(dockPanel, dockState);
        }

        private sealed class ParatextDockWindow : DockWindow
        {
            public ParatextDockWindow(DockPanel dockPanel, DockState dockState)
                : base(dockPanel, dockState)
            {
                // No border is drawn around dock windows, and each one gets the same fixed control
                // name.
                BorderStyle = BorderStyle.None;
                Name = "paratextDockWindow";
            }

            public override Rectangle DisplayingRectangle
            {
                get
                {
                    // Example: a base rectangle of (10,10,200,100) becomes (9,9,202,102) in the
                    // Document state; every other state returns it unchanged.
                    Rectangle rectangle = base.DisplayingRectangle;
                    // For documents, expand the displaying rectangle 1 pixel in all
                    // directions to make sure the highlight of the focused document is not clipped.
                    if (DockState == DockState.Document)
                        rectangle.Inflate(1, 1);
                    return rectangle;
                }
            }
        }
    }

    private sealed class ParatextDockPaneSplitterControlFactory : DockPanelExtender.IDockPaneSplitterControlFactory
    {
        /// ------------------------------------------------------------------------------------
        /// <summary>
        /// Creates the splitter control.
        /// </summary>
        /// <param name="pane"></param>
        /// <returns></returns>
        /// ------------------------------------------------------------------------------------
        public DockPane.SplitterControlBase CreateSplitterControl(DockPane pane)
        {
            // The splitter between panes gets the themed colour below and otherwise keeps the
            // library's behaviour.
            return new ParatextDockPaneSplitterControl(pane);
        }

        /// ------------------------------------------------------------------------------------
        private sealed class ParatextDockPaneSplitterControl : DockPane.SplitterControlBase
        /// ------------------------------------------------------------------------------------
        {
            public ParatextDockPaneSplitterControl(DockPane pane)
                : base(pane)
            {
                // The colour is read once from the current theme, here in the constructor, so a
                // splitter keeps the colour that was current when it was created.
                BackColor = ThemeEx.GetColor(Data.Themes.Theme.Current, "line_darker_gray");
            }
        }
    }
        
    private sealed class ParatextDockPaneFactory : DockPanelExtender.IDockPaneFactory
    {
        /// <summary>
        /// The four overloads match the library's four ways of creating a pane (by dock state,
        /// inside a float window, beside a previous pane, or with float bounds) and forward their
        /// arguments unchanged to ParatextDockPane.
        /// </summary>
        public DockPane CreateDockPane(IDockContent content, DockState visibleState, bool show)
        {
            return new ParatextDockPane(content, visibleState, show);
        }

        public DockPane CreateDockPane(IDockContent content, FloatWindow floatWindow, bool show)
        {
            return new ParatextDockPane(content, floatWindow, show);
        }

        public DockPane CreateDockPane(IDockContent content, DockPane previousPane, DockAlignment alignment,
            double proportion, bool show)
        {
            return new ParatextDockPane(content, previousPane, alignment, proportion, show);
        }

        public DockPane CreateDockPane(IDockContent content, Rectangle floatWindowBounds, bool show)
        {
            return new ParatextDockPane(content, floatWindowBounds, show);
        }
    }
        
    private sealed class ParatextFloatWindowFactory : DockPanelExtender.IFloatWindowFactory
    {
        /// --------------------------------------------------------------------------------------------
        /// <summary>
        /// Creates a floating window.
        /// </summary>
        /// <param name="dockPanel">The panel to which this window belongs.</param>
        /// <param name="pane">The pane to contain in the floating window.</param>
        /// <param name="bounds">The bounds for the floating window.</param>
        /// <returns>The dock window created.</returns>
        /// --------------------------------------------------------------------------------------------
        public FloatWindow CreateFloatWindow(DockPanel dockPanel, DockPane pane, Rectangle bounds)
        {
            // Both overloads only forward to ParatextFloatWindow; the one with bounds also passes
            // the starting window rectangle.
            return new ParatextFloatWindow(dockPanel, pane, bounds);
        }

        /// --------------------------------------------------------------------------------------------
        /// <summary>
        /// Creates a floating window.
        /// </summary>
        /// <param name="dockPanel">The panel to which this window belongs.</param>
        /// <param name="pane">The pane to contain in the floating window.</param>
        /// <returns>The dock window created.</returns>
        /// --------------------------------------------------------------------------------------------
        public FloatWindow CreateFloatWindow(DockPanel dockPanel, DockPane pane)
        {
            return new ParatextFloatWindow(dockPanel, pane);
        }
    }

    private sealed class ParatextDockPaneStripFactory : DockPanelExtender.IDockPaneStripFactory
    {
        public DockPaneStripBase CreateDockPaneStrip(DockPane pane)
        {
            // Linux gets the subclass that starts tab drags itself; other platforms use the plain
            // Paratext strip.
            return Platform.IsLinux ? new LinuxParatextDockPaneStrip(pane) : (DockPaneStripBase)new ParatextDockPaneStrip(pane);
        }

        /// <summary>
        /// The tab strip hands measuring, hit testing, tab bounds and the menu to
        /// PaneCaptionHelper, and gives that helper the tab list through ITabsProvider.
        /// </summary>
        class ParatextDockPaneStrip : DockPaneStripBase, PaneCaptionHelper.ITabsProvider, IMenuProvider
        {
            /// <summary>
            /// Created in the constructor and set to null on dispose, so a second Dispose call does
            /// nothing.
            /// </summary>
            private PaneCaptionHelper captionHelper;

            public ParatextDockPaneStrip(DockPane pane)
                : base(pane)
            {
                // The control paints itself, double-buffered, and is fully repainted whenever it
                // is resized.
                SetStyle(
                    ControlStyles.UserPaint |
                    ControlStyles.ResizeRedraw |
                    ControlStyles.AllPaintingInWmPaint |
                    ControlStyles.OptimizedDoubleBuffer, true);

                captionHelper = new PaneCaptionHelper(this, pane);
            }

            public int TabCount => Tabs.Count;

            /// <summary>
            /// Is -1 when the pane has no active content; IndexOf also gives -1 when that content
            /// is not among Tabs.
            /// </summary>
            public int ActiveTabIndex => DockPane.ActiveContent == null ? -1 : Tabs.IndexOf(DockPane.ActiveContent);

            public IDockContent GetTabContent(int index)
            {
                // An index out of range, including the -1 that HitTest gives for empty space,
                // yields null instead of throwing.
                return (index < 0 || index >= Tabs.Count) ? null : Tabs[index].Content;
            }

            public void ToggleShowMenu(string acceleratorKey = null)
            {
                captionHelper.ToggleShowMenu(acceleratorKey);
            }

            /// <summary>
            /// A right-click on a tab that holds a ParatextWindow opens a menu that moves that
            /// window between document, floating and right auto-hide states; any other button or
            /// target does nothing.
            /// </summary>
            protected override void OnMouseClick(MouseEventArgs e)
            {
                base.OnMouseClick(e);
                if (e.Button != MouseButtons.Right)
                    return;
                // The hit test uses the current cursor position, converted to client coordinates.
                int index = HitTest(PointToClient(Control.MousePosition));
                if (!(GetTabContent(index) is ParatextWindow ptWindow))
                    return;
                ContextMenuStrip menu = new ContextMenuStrip();
                
                // Dock the window back into the document area.
                if (DockPane.DockState == DockState.Float || DockPane.DockState == DockState.DockRightAutoHide)
                {
                    menu.Items.Add(new ToolStripMenuItem(Localizer.Str("Dock window"), null, (s, ev) =>
                    {
                        ptWindow.ChangeDockState(DockState.Document);
                    }, "dockWindow"));
                }

                // Floating is offered for any pane that is not floating, and for a floating pane
                // only when its float window shows more than one nested pane; if FloatWindow is
                // null, the lifted comparison is false.
                if (DockPane.DockState != DockState.Float || DockPane.FloatWindow?.VisibleNestedPanes.Count > 1)
                {
                    menu.Items.Add(new ToolStripMenuItem(Localizer.Str("Open as a floating window"), null, (s, ev) =>
                    {
                        ptWindow.ChangeDockState(DockState.Float);
                    }, "floatWindow"));
                }

                // Moving to auto-hide is offered unless the pane is already in right auto-hide.
                if (DockPane.DockState != DockState.DockRightAutoHide)
                {
                    menu.Items.Add(new ToolStripMenuItem(Localizer.Str("Move to autohide"), null, (s, ev) =>
                    {
                        ptWindow.ChangeDockState(DockState.DockRightAutoHide);
                    }, "autohideWindow"));
                }

                // The finished item list is passed to usage tracking before the menu is shown.
                UsageTracker.Default.TrackContextMenu(ptWindow, menu);

                // The menu is disposed later, when the application is idle, and not inside its own
                // Closed event.
                menu.Closed += (s, ev) => ProgressUtils.InvokeLaterOnIdle(() => menu.Dispose());
                menu.Show(Control.MousePosition);
            }

            /// <summary>
            /// Disposes the helper only on explicit dispose, then hands on to the base.
            /// </summary>
            protected override void Dispose(bool disposing)
            {
                if (disposing)
                {
                    captionHelper?.Dispose();
                    captionHelper = null;
                }

                base.Dispose(disposing);
            }

            /// <summary>
            /// The helper recomputes its layout first, so the repaint that Invalidate requests uses
            /// the new tab bounds.
            /// </summary>
            protected override void OnRefreshChanges()
            {
                captionHelper.OnRefreshChanges();
                Invalidate();
            }

            protected override int MeasureHeight()
            {
                return captionHelper.MeasureHeight();
            }

            /// <summary>
            /// Content that is not in Tabs is ignored, and a refresh runs only when the helper's
            /// EnsureTabVisible returns true.
            /// </summary>
            protected override void EnsureTabVisible(IDockContent content)
            {
                int index = Tabs.IndexOf(content);
                if (index >= 0 && captionHelper.EnsureTabVisible(index))
                    captionHelper.OnRefreshChanges();
            }

            /// <summary>
            /// Maps the helper's ClientRectangle to the control's own client area.
            /// </summary>
            Rectangle PaneCaptionHelper.ITabsProvider.ClientRectangle => ClientRectangle;

            protected override int HitTest(Point point)
            {
                return captionHelper.HitTest(point);
            }

            /// <summary>
            /// The returned path is in screen coordinates and is empty when the helper gives the
            /// tab no bounds; the caller owns it, and ParatextDockOutline disposes it.
            /// </summary>
            public override Drawing2D.GraphicsPath GetOutline(int index)
            {
                Drawing2D.GraphicsPath path = new Drawing2D.GraphicsPath();
                Rectangle rectTab = captionHelper.GetTabBounds(index);
                if (!rectTab.IsEmpty)
                {
                    path.AddRectangle(RectangleToScreen(rectTab));
                }
                return path;
            }

            protected override Rectangle GetTabBounds(DockPaneStripBase.Tab tab)
            {
                // A tab that is not in Tabs gets Rectangle.Empty; otherwise its bounds come from
                // the helper by index.
                int index = Tabs.IndexOf(tab);
                if (index < 0)
                    return Rectangle.Empty;

                return captionHelper.GetTabBounds(index);
            }

            protected override void WndProc(ref Message m)
            {
                // Ignore double-clicks on the tab strip
                if (m.Msg == WM_LBUTTONDBLCLK)
                    return;

                // A ref parameter cannot be captured by a lambda, so the message is copied in,
                // handled through ErrorUtils.IgnoreErrors, and the result copied back to m.
                Message message = m;
                ErrorUtils.IgnoreErrors("Suppressing display errors from user.", () =>
                {
                    base.WndProc(ref message);
                });
                m = message;
            }
        }

        /// <summary>
        /// Overrides mouse-move handling on Linux and starts docking drags by calling library
        /// members that are not public.
        /// </summary>
        private sealed class LinuxParatextDockPaneStrip : ParatextDockPaneStrip
        {
            /// <summary>
            /// Built on the first drag from the dragged control's form and the panel's form, then
            /// dropped by OnRefreshChanges so the next drag builds a new one.
            /// </summary>
            private WindowListener _windowListener;

            public LinuxParatextDockPaneStrip(DockPane pane)
                : base(pane)
            { }

            /// <summary>
            /// Replaces the base handler completely and does not call base; only moves with the
            /// left button held can start a drag.
            /// </summary>
            protected override void OnMouseMove(MouseEventArgs e)
            {
                if (e.Button != MouseButtons.Left)
                    return;

                // Reads the library's private _dragBox field by reflection; if that field is not
                // found, no drag starts.
                FieldInfo dragBox = typeof(DockPaneStripBase).GetField("_dragBox",
                    BindingFlags.NonPublic | BindingFlags.Instance);
                if (dragBox == null)
                    return;

                // While the pointer is still inside the drag box, the move counts as a click and
                // not a drag.
                if (((Rectangle)dragBox.GetValue(this)).Contains(e.Location))
                    return;
                if (DockPane.ActiveContent == null)
                    return;
                // The pane must allow drag and drop, and its active content must allow docking by
                // the end user.
                if (!(DockPane.AllowDockDragAndDrop && DockPane.ActiveContent.DockHandler.AllowEndUserDocking))
                    return;

                DockPanel dp = DockPane.DockPanel;
                
                if (_windowListener == null)
                {
                    var dc = ((IDragSource)DockPane.ActiveContent.DockHandler).DragControl;
                    _windowListener = new WindowListener(dc.FindForm(), dp.FindForm());
                }
                
                // BeginDrag is private to DockPanel, so it is looked up by reflection; if it is
                // not found, method?.Invoke does nothing, and an OutOfMemoryException from drawing
                // is ignored.
                MethodInfo method = typeof(DockPanel).GetMethod("BeginDrag", BindingFlags.NonPublic | BindingFlags.Instance);
                ErrorUtils.IgnoreError<OutOfMemoryException>("Graphical drawing error - suppressing from user.", () =>
                {
                    method?.Invoke(dp, new object[]
                    {
                        DockPane.ActiveContent.DockHandler  // implements IDragSource
                    });
                });
            }
            
            protected override void OnRefreshChanges()
            {
                // Clearing the listener first means a refresh between drags leads to a new
                // listener built from the current forms.
                _windowListener = null;
                base.OnRefreshChanges();
            }
        }
    }

    private sealed class ParatextPaneCaptionFactory : DockPanelExtender.IDockPaneCaptionFactory
    {
        public DockPaneCaptionBase CreateDockPaneCaption(DockPane pane)
        {
            return new ParatextPaneCaption(pane);
        }

        /// <summary>
        /// The caption presents exactly one tab, the pane's active content, so the same
        /// PaneCaptionHelper layout serves captions as well as tab strips.
        /// </summary>
        private sealed class ParatextPaneCaption : DockPaneCaptionBase, PaneCaptionHelper.ITabsProvider
        {
            private readonly PaneCaptionHelper captionHelper;

            public ParatextPaneCaption(DockPane pane)
                : base(pane)
            {
                captionHelper = new PaneCaptionHelper(this, pane);
            }

            public int TabCount => 1;

            public int ActiveTabIndex => 0;

            /// <summary>
            /// The index is ignored; every request returns the active content, which may be null.
            /// </summary>
            public IDockContent GetTabContent(int index)
            {
                return DockPane.ActiveContent;
            }

            protected override void Dispose(bool disposing)
            {
                if (disposing)
                    captionHelper.Dispose();

                base.Dispose(disposing);
            }

            /// <summary>
            /// Lets the caption be dragged while its pane is auto-hidden.
            /// </summary>
            protected override bool CanDragAutoHide => true;

            protected override int MeasureHeight()
            {
                return captionHelper.MeasureHeight();
            }

            protected override void OnRefreshChanges()
            {
                captionHelper.OnRefreshChanges();
                Invalidate();
            }

            Rectangle PaneCaptionHelper.ITabsProvider.ClientRectangle => ClientRectangle;

            // ------------------------------------------------------------------------------------
            protected override void WndProc(ref Message m)
            {
                // Ignore double-clicks on the caption
                if (m.Msg == WM_LBUTTONDBLCLK)
                    return;

                base.WndProc(ref m);
            }
        }
    }

    private sealed class ParatextDockOutlineFactory : DockPanelExtender.IDockOutlineFactory
    {
        public DockOutlineBase CreateDockOutline()
        {
            return new ParatextDockOutline();
        }

        /// <summary>
        /// Shows where dragged content would land as a half-transparent form in the theme's
        /// line_blue colour, placed and shaped by the SetOutline overloads.
        /// </summary>
        private class ParatextDockOutline : DockOutlineBase
        {
            /// <summary>
            /// One drag form serves for the whole life of the outline; every SetDragForm call moves
            /// and reshapes it.
            /// </summary>
            private readonly DragForm dragForm;

            // ---------------------------------------------------------------------------------------
            public ParatextDockOutline()
            {
                // The form starts with empty bounds and an empty region and is shown at once, so
                // it is present but draws nothing until OnShow places it.
                dragForm = new SnappingDragForm();
                SetDragForm(Rectangle.Empty);
                dragForm.BackColor = ThemeEx.GetColor(Data.Themes.Theme.Current, "line_blue");
                dragForm.Opacity = 0.5;
                dragForm.Show(false);
            }

            // ---------------------------------------------------------------------------------------
            /// <summary>
            /// Hook for inheritors to apply their customizations.
            /// </summary>
            protected override void OnShow()
            {
                // The colour is read again on each show, so a theme change made after construction
                // is picked up.
                CalculateRegion();
                dragForm.BackColor = ThemeEx.GetColor(Data.Themes.Theme.Current, "line_blue");
            }

            // ---------------------------------------------------------------------------------------
            /// <summary>
            /// Hook for inheritors to apply their customizations.
            /// </summary>
            protected override void OnClose()
            {
                dragForm.Visible = false;
                dragForm.Close();
            }

            // ---------------------------------------------------------------------------------------
            private void CalculateRegion()
            {
                // When the drop target has not changed since the last call, the form is left as it
                // is.
                if (SameAsOldValue)
                    return;

                // Non-empty float bounds take priority over any dock target.
                if (!FloatWindowBounds.IsEmpty)
                {
                    SetOutline(FloatWindowBounds);
                    return;
                }

                // For a DockPanel target, a ContentIndex other than 0 selects the full panel edge;
                // a DockPane target passes its content index; any other target hides the outline.
                if (DockTo is DockPanel)
                    SetOutline(DockTo as DockPanel, Dock, (ContentIndex != 0));
                else if (DockTo is DockPane)
                    SetOutline(DockTo as DockPane, Dock, ContentIndex);
                else
                    SetOutline();
            }

            // ---------------------------------------------------------------------------------------
            private void SetOutline()
            {
                SetDragForm(Rectangle.Empty);
            }

            // ---------------------------------------------------------------------------------------
            private void SetOutline(Rectangle floatWindowBounds)
            {
                SetDragForm(floatWindowBounds);
            }

            // ---------------------------------------------------------------------------------------
            private void SetOutline(DockPanel dockPanel, DockStyle dock, bool fullPanelEdge)
            {
                // Example: with an area at screen (100,50) sized 800x600 and a bottom dock size of
                // 200, the outline becomes (100,450,800,200).
                Rectangle rect = fullPanelEdge ? dockPanel.DockArea : dockPanel.DocumentWindowBounds;
                rect.Location = dockPanel.PointToScreen(rect.Location);

                if (dock == DockStyle.Top)
                {
                    int height = dockPanel.GetDockWindowSize(DockState.DockTop);
                    rect = new Rectangle(rect.X, rect.Y, rect.Width, height);
                }
                else if (dock == DockStyle.Bottom)
                {
                    int height = dockPanel.GetDockWindowSize(DockState.DockBottom);
                    rect = new Rectangle(rect.X, rect.Bottom - height, rect.Width, height);
                }
                else if (dock == DockStyle.Left)
                {
                    int width = dockPanel.GetDockWindowSize(DockState.DockLeft);
                    rect = new Rectangle(rect.X, rect.Y, width, rect.Height);
                }
                else if (dock == DockStyle.Right)
                {
                    int width = dockPanel.GetDockWindowSize(DockState.DockRight);
                    rect = new Rectangle(rect.Right - width, rect.Y, width, rect.Height);
                }
                else if (dock == DockStyle.Fill)
                {
                    // Fill ignores fullPanelEdge and the dock sizes and covers the document bounds
                    // in screen coordinates.
                    rect = dockPanel.DocumentWindowBounds;
                    rect.Location = dockPanel.PointToScreen(rect.Location);
                }

                SetDragForm(rect);
            }

            // ---------------------------------------------------------------------------------------
            private void SetOutline(DockPane pane, DockStyle dock, int contentIndex)
            {
                // Edge docking into a pane shows the matching half of the pane's displaying
                // rectangle.
                if (dock != DockStyle.Fill)
                {
                    Rectangle rect = pane.DisplayingRectangle;

                    // Example: a 401-wide pane docked Right moves X by 200 and then keeps 401 -
                    // 200 = 201 px, so the odd pixel stays in the outlined half.
                    if (dock == DockStyle.Right)
                        rect.X += rect.Width / 2;
                    if (dock == DockStyle.Bottom)
                        rect.Y += rect.Height / 2;
                    if (dock == DockStyle.Left || dock == DockStyle.Right)
                        rect.Width -= rect.Width / 2;
                    if (dock == DockStyle.Top || dock == DockStyle.Bottom)
                        rect.Height -= rect.Height / 2;
                    rect.Location = pane.PointToScreen(rect.Location);

                    SetDragForm(rect);
                    return;
                }

                // A content index of -1 outlines the whole pane; any other index outlines that tab
                // alone.
                if (contentIndex == -1)
                {
                    Rectangle rect = pane.DisplayingRectangle;
                    rect.Location = pane.PointToScreen(rect.Location);
                    SetDragForm(rect);
                }
                else
                {
                    // The tab strip's GetOutline returns a screen-coordinate path, which the using
                    // block disposes after the region has been built from it.
                    using (Drawing2D.GraphicsPath path = pane.TabStripControl.GetOutline(contentIndex))
                    {
                        RectangleF rectF = path.GetBounds();
                        // Float bounds are truncated to whole pixels.
                        Rectangle rect = new Rectangle((int)rectF.X, (int)rectF.Y, (int)rectF.Width, (int)rectF.Height);

                        // The matrix maps the rectangle's top-left, top-right and bottom-left
                        // corners to (0,0), (W,0) and (0,H), which moves the path into
                        // form-relative coordinates at the same scale.
                        using (var matrix = new Drawing2D.Matrix(rect, new[]
                                   { new Point(0, 0), new Point(rect.Width, 0), new Point(0, rect.Height) }))
                        {
                            path.Transform(matrix);
                        }

                        // The new Region is handed to the drag form and is not disposed here.
                        Region region = new Region(path);
                        SetDragForm(rect, region);
                    }
                }
            }

            // ---------------------------------------------------------------------------------------
            private void SetDragForm(Rectangle rect)
            {
                // Bounds are always set; the region then decides what part of the form is visible.
                dragForm.Bounds = rect;
                if (rect.IsEmpty)
                {
                    // The Region constructor doesn't like negative-dimensioned rectangles, which
                    // can occur in a multi-display environment, so here we pass the
                    // literal empty rectangle for this case, rather than rect.

                    dragForm.Region?.Dispose();
                    dragForm.Region = new Region(Rectangle.Empty);
                }
                else if (dragForm.Region != null)
                {
                    // For a non-empty rectangle, any earlier region is disposed and removed, so
                    // the whole bounds show again.
                    dragForm.Region.Dispose();
                    dragForm.Region = null;
                }
            }

            // ---------------------------------------------------------------------------------------
            private void SetDragForm(Rectangle rect, Region region)
            {
                // The caller's region replaces the current one directly, without disposing it.
                dragForm.Bounds = rect;
                dragForm.Region = region;
            }
        }
        
        /// <summary>
        /// A drag form that hands each window message to SnappingFormHelper before normal handling.
        /// </summary>
        private sealed class SnappingDragForm: DragForm
        {
            private readonly SnappingFormHelper snappingHelper;

            public SnappingDragForm()
            {
                snappingHelper = new SnappingFormHelper(this, true);
            }

            protected override void WndProc(ref Message m)
            {
                // The helper sees each message first, and it may change m before the close check
                // and the base handler see it.
                snappingHelper.HandleWndProc(ref m);
                if (m.Msg == WM_CLOSE)
                    Dispose();
                base.WndProc(ref m);
            }
        }
    }
        
    private sealed class ParatextDockIndicatorFactory : DockPanelExtender.IDockIndicatorFactory
    {
        /// <summary>
        /// Shared by all dock indicators; it is set again by each CreateDockIndicator call and read
        /// by ShouldPanelIndicatorVisible.
        /// </summary>
        private static bool AllowOutermostDocking;
        public DockPanel.DockDragHandler.DockIndicator CreateDockIndicator(DockPanel.DockDragHandler dockDragHandler)
        {
            // Example: two visible document panes set this to true and one sets it to false, so
            // the outer top, bottom and left targets appear only when the document area is already
            // split.
            AllowOutermostDocking = dockDragHandler.DockPanel.DockWindows[DockState.Document].VisibleNestedPanes.Count > 1;
            // The pane indicator factory reads this stored handler when it creates its indicator,
            // so it relies on this call coming first in each drag.
            ParatextPaneIndicatorFactory.CurrentDragHandler = dockDragHandler;
            return Platform.IsLinux ? new LinuxParatextDockIndicator(dockDragHandler) : (DockPanel.DockDragHandler.DockIndicator)new ParatextDockIndicator(dockDragHandler);
        }

        class ParatextDockIndicator : DockPanel.DockDragHandler.DockIndicator
        {
            public ParatextDockIndicator(DockPanel.DockDragHandler dragHandler)
                : base(dragHandler)
            {
            }

            // DockPanelSuite 3.1.1 keeps these two private, so they are not overrides there.
            protected virtual bool ShouldPanelIndicatorVisible(DockState dockState)
            {
                // Returns false when the indicator is hidden, or when the handler or drag source
                // is null or rejects the state, since null != true.
                if (!Visible || DragHandler?.DragSource?.IsDockStateValid(dockState) != true)
                    return false;

                if (dockState == DockState.Document)
                {
                    // The document target is offered only while the document area has no visible
                    // panes.
                    return DragHandler.DockPanel.DockWindows[DockState.Document].VisibleNestedPanes.Count == 0;
                }

                if (dockState == DockState.DockTop || dockState == DockState.DockBottom || dockState == DockState.DockLeft)
                {
                    return AllowOutermostDocking;
                }

                // DockRight, and any other state that passes the checks above, is always offered.
                return true;
            }

            protected virtual bool ShouldPaneDiamondVisible()
            {
                // No diamond appears without a target pane or when nested docking is turned off
                // for the panel.
                if (DockPane == null || !DockPanel.AllowEndUserNestedDocking)
                    return false;
                return DragHandler.DragSource.CanDockTo(DockPane);
            }
        }

        /// <summary>
        /// On Linux, picks a target pane itself when the library has none, and keeps that target in
        /// step with WindowListener.
        /// </summary>
        private sealed class LinuxParatextDockIndicator : ParatextDockIndicator
        {
            /// <summary>
            /// Set for the length of ShouldPaneDiamondVisible; a nested call made while it is set
            /// returns false at once.
            /// </summary>
            private bool inShouldPaneDiamondVisible;
            /// <summary>
            /// The pane last reported by WindowListener, or the panel's last pane when none has
            /// been reported yet.
            /// </summary>
            private DockPane _target;

            public LinuxParatextDockIndicator(DockPanel.DockDragHandler dragHandler) : base(dragHandler)
            {
            }

            private void OnTargetDockPaneChanged(DockPane pane)
            {
                _target = pane;
            }

            /// <summary>
            /// TargetDockPaneChanged is static, so this handler is removed here; a static event
            /// would otherwise hold the indicator after disposal.
            /// </summary>
            protected override void Dispose(bool disposing)
            {
                if (disposing)
                    WindowListener.TargetDockPaneChanged -= OnTargetDockPaneChanged;
                base.Dispose(disposing);
            }

            protected override bool ShouldPaneDiamondVisible()
            {
                if (inShouldPaneDiamondVisible)
                    return false;

                inShouldPaneDiamondVisible = true;

                // Reads and writes the DockPane property by reflection on the runtime type; if it
                // is not found, the ?. calls do nothing.
                PropertyInfo dockPaneProp = GetType().GetProperty("DockPane");
                if (DockPanel.Panes.Count > 0)
                {
                    if (dockPaneProp?.GetValue(this) == null)
                    {
                        // With no reported target, the panel's last pane becomes the default.
                        if (_target == null)
                            _target = DockPanel.Panes.Last();
                        dockPaneProp?.SetValue(this, _target);
                        
                        // When windows change their docking one window at a time, or when new windows are added, the
                        // _target pane may be equal to the pane being dragged currently. This leaves the fancy diamond
                        // thing presenting the user without any options, so a new target must be selected. WindowListener
                        // detects when the main frame loses focus to set a new target pane, but we still have to set a new
                        // one now.
                        WindowListener.TargetDockPaneChanged -= OnTargetDockPaneChanged;
                        // Removing before adding leaves exactly one subscription, however often
                        // this branch runs.
                        WindowListener.TargetDockPaneChanged += OnTargetDockPaneChanged;
                    }
                }

                // The guard is cleared before the checks below, which read DockPane directly.
                inShouldPaneDiamondVisible = false;

                if (DockPane == null)
                    return false;
                if (DragHandler == null)
                    return false;
                // The diamond shows only if the drag source accepts the chosen pane; a null source
                // gives false.
                return DragHandler.DragSource?.CanDockTo(DockPane) == true;
            }

            protected override CreateParams CreateParams
            {
                get
                {
                    CreateParams cp = base.CreateParams;
                    // The extended style is copied from a plain Form's parameters, and position
                    // and size are set to the indicator's current bounds.
                    cp.ExStyle = LinuxDockHelperForm.GetCreateParams().ExStyle;
                    cp.X = Left;
                    cp.Y = Top;
                    cp.Width = Width;
                    cp.Height = Height;
                    return cp;
                }
            }

            protected override void WndProc(ref Message m)
            {
                // WM_CLOSE disposes the indicator, and the message is still passed to the base
                // handler below with any OutOfMemoryException ignored.
                if (m.Msg == WM_CLOSE)
                    Dispose();

                Message message = m;
                ErrorUtils.IgnoreError<OutOfMemoryException>("Graphical drawing error - suppressing from user.", () =>
                {
                    base.WndProc(ref message);
                });
                m = message;
            }

            /// <summary>
            /// Exists only to reach a Form's protected CreateParams through a private instance
            /// method.
            /// </summary>
            class LinuxDockHelperForm : Form
            {
                private CreateParams GetCreateParamsInternal()
                {
                    return CreateParams;
                }

                /// <summary>
                /// Builds a new helper form on each call and returns its parameters.
                /// </summary>
                public static CreateParams GetCreateParams()
                {
                    LinuxDockHelperForm form = new LinuxDockHelperForm();
                    return form.GetCreateParamsInternal();
                }
            }
        }
    }

    private sealed class ParatextPaneIndicatorFactory : DockPanelExtender.IPaneIndicatorFactory
    {
        // DockPanelSuite 3.1.1 hands no drag handler here; the dock indicator factory keeps the current one.
        internal static DockPanel.DockDragHandler CurrentDragHandler;

        public DockPanel.IPaneIndicator CreatePaneIndicator(ThemeBase theme)
        {
            // The indicator is given the handler stored by the last dock indicator created, not
            // one passed in by this call.
            return new ParatextPaneIndicator(CurrentDragHandler);
        }

        /// <summary>
        /// A transparent overlay the size of the target pane; HitTest divides the pane into a
        /// central fill area and four edge triangles.
        /// </summary>
        private sealed class ParatextPaneIndicator : Control, DockPanel.IPaneIndicator, DockPanel.IHitTest
        {
            private DockPane dockPane;

            private readonly DockPanel.DockDragHandler dragHandler;

            public ParatextPaneIndicator(DockPanel.DockDragHandler dragHandler)
            {
                // Transparent back colour support has to be switched on before BackColor can be
                // set to Color.Transparent.
                SetStyle(ControlStyles.SupportsTransparentBackColor, true);
                this.dragHandler = dragHandler;
                BackColor = Color.Transparent;
                ParentChanged += ParatextPaneIndicator_ParentChanged;
            }

            private void ParatextPaneIndicator_ParentChanged(object sender, EventArgs e)
            {
                // Once the indicator is parented, its form's own back colour becomes the
                // transparency key, so areas painted in that colour are see-through.
                Form myForm = FindForm();
                if (myForm != null)
                    myForm.TransparencyKey = myForm.BackColor;
            }

            /// <summary>
            /// Setter only: sizes the indicator to the pane and sets a rectangular displaying path
            /// over the whole of it; the value must not be null.
            /// </summary>
            public DockPane DockPane
            {
                set
                {
                    dockPane = value;

                    Size = dockPane.Size;

                    Drawing2D.GraphicsPath path = new Drawing2D.GraphicsPath();
                    path.AddRectangle(new Rectangle(Point.Empty, Size));

                    DisplayingGraphicsPath = path;
                }
            }

            public DockStyle HitTest(Point pt)
            {
                if (!Visible || !IsHandleCreated)
                    return DockStyle.None;

                // Dropping the pane's only displayed content back onto its own pane always counts
                // as Fill.
                DockContent draggedContent = dragHandler.DragSource.DragControl as DockContent;
                if (draggedContent?.Pane == dockPane && dockPane.DisplayingContents.Count == 1)
                    return DockStyle.Fill;

                Point point = PointToClient(pt);
                // The caption height is taken as the pane height minus the active content form's
                // height, and the point is shifted up by that amount.
                int contentHeight = dockPane.ActiveContent.DockHandler.Form.Height;
                int captionHeight = dockPane.Height - contentHeight;
                point.Y -= captionHeight;
                // Example: width 400, content 300 and caption 20 give Fill when X is in 100..300
                // and the shifted Y is in 95..245.
                if (point.X >= Width / 4 && point.X <= Width - Width / 4 &&
                    point.Y >= contentHeight / 4 + captionHeight && point.Y <= contentHeight - contentHeight / 4 + captionHeight)
                    return DockStyle.Fill;

                // The four triangles share a centre point and are tested in the order top, bottom,
                // left, right; the first that holds the point wins, and a point in none gives
                // None.
                Point center = new Point(Width / 2, dockPane.ActiveContent.DockHandler.Form.Height / 2 + captionHeight);
                Triangle triangle = new Triangle(new Point(0, captionHeight), center, new Point(Width, captionHeight));
                if (triangle.PointInside(point))
                    return DockStyle.Top;
                triangle = new Triangle(new Point(0, Height), center, new Point(Width, Height));
                if (triangle.PointInside(point))
                    return DockStyle.Bottom;
                triangle = new Triangle(new Point(0, captionHeight), center, new Point(0, Height));
                if (triangle.PointInside(point))
                    return DockStyle.Left;
                triangle = new Triangle(new Point(Width, captionHeight), center, new Point(Width, Height));
                if (triangle.PointInside(point))
                    return DockStyle.Right;
                return DockStyle.None;
            }

            #region IPaneIndicator

            /// <summary>
            /// Status is stored for the library and is not read by this class.
            /// </summary>
            public DockStyle Status { get; set; }

            Point DockPanel.IPaneIndicator.Location
            {
                get => Location;
                set => Location = value;
            }

            bool DockPanel.IPaneIndicator.Visible
            {
                get => Visible;
                set => Visible = value;
            }

            int DockPanel.IPaneIndicator.Left => Left;

            int DockPanel.IPaneIndicator.Top => Top;

            int DockPanel.IPaneIndicator.Right => Right;

            int DockPanel.IPaneIndicator.Bottom => Bottom;

            Rectangle DockPanel.IPaneIndicator.ClientRectangle => ClientRectangle;

            int DockPanel.IPaneIndicator.Width => Width;

            int DockPanel.IPaneIndicator.Height => Height;

            public Drawing2D.GraphicsPath DisplayingGraphicsPath { get; private set; }

            #endregion
        }
    }

    private sealed class ParatextPanelIndicatorFactory : DockPanelExtender.IPanelIndicatorFactory
    {
        public DockPanel.IPanelIndicator CreatePanelIndicator(DockStyle style, ThemeBase theme)
        {
            return new ParatextPanelIndicator(style);
        }

        private sealed class ParatextPanelIndicator : Control, DockPanel.IPanelIndicator, DockPanel.IHitTest
        {
            /// <summary>
            /// Thickness in pixels of the top, bottom, left and right drop strips.
            /// </summary>
            private const int dropZoneSize = 30;

            private readonly DockStyle dockStyle;

            public ParatextPanelIndicator(DockStyle style)
            {
                SetStyle(ControlStyles.SupportsTransparentBackColor, true);
                BackColor = Color.Transparent;
                dockStyle = style;
            }

            /// <summary>
            /// Setter only: top and bottom strips span the panel width at 30 px high, left and
            /// right strips span its height at 30 px wide, Fill covers the whole panel, and any
            /// other style keeps the current size.
            /// </summary>
            public DockPanel DockPanel
            {
                set
                {
                    switch (dockStyle)
                    {
                        case DockStyle.Top:
                            Size = new Size(value.Width, dropZoneSize);
                            break;
                        case DockStyle.Bottom:
                            Size = new Size(value.Width, dropZoneSize);
                            break;
                        case DockStyle.Left:
                            Size = new Size(dropZoneSize, value.Height);
                            break;
                        case DockStyle.Right:
                            Size = new Size(dropZoneSize, value.Height);
                            break;
                        case DockStyle.Fill:
                            Size = value.Size;
                            break;
                    }
                }
            }

            #region IHitTest

            public DockStyle HitTest(Point pt)
            {
                if (!IsHandleCreated || !Visible)
                    return DockStyle.None;

                // Reports this indicator's own style whenever the screen point falls inside its
                // client area, otherwise None.
                var hitTest = ClientRectangle.Contains(PointToClient(pt)) ? dockStyle : DockStyle.None;
                   
                return hitTest;
            }

            #endregion

            #region IPanelIndicator 

            public DockStyle Status { get; set; }

            Point DockPanel.IPanelIndicator.Location
            {
                get => Location;
                set => Location = value;
            }

            bool DockPanel.IPanelIndicator.Visible
            {
                get => Visible;
                set => Visible = value;
            }

            int DockPanel.IPanelIndicator.Width => Width;

            int DockPanel.IPanelIndicator.Height => Height;

            #endregion
        }
    }

    private sealed class ParatextAutoHideStripFactory : DockPanelExtender.IAutoHideStripFactory
    {
        public AutoHideStripBase CreateAutoHideStrip(DockPanel panel)
        {
            return new ParatextAutoHideStrip(panel);
        }

        /// <summary>
        /// Draws the right-edge auto-hide bar: an expand button on top, then one 20 px tab per
        /// auto-hidden window, with icons and badges, titles when expanded, and a vertical scroll
        /// bar when the tabs do not fit.
        /// </summary>
        private sealed class ParatextAutoHideStrip : AutoHideStripBase
        {
            /// <summary>
            /// Layout sizes in pixels: button height, tab height, inner padding, and bar width when
            /// expanded.
            /// </summary>
            private const int expandButtonTabHeight = 14;
            private const int tabHeight = 20;
            private const int padding = 2;
            private const int expandedSize = 90;
            private readonly VScrollBar scrollBar;
            private readonly ToolTip tooltip;
            /// <summary>
            /// Loaded from Settings.Default.AutoHideBarExpanded and saved again on each toggle, so
            /// the choice carries over between sessions.
            /// </summary>
            private bool expanded;
            private bool mouseOverExpandButton;
            private bool mouseDown;
            /// <summary>
            /// Horizontal shift added to the button and the tabs while the expand or collapse
            /// animation runs; 0 when the bar is at rest.
            /// </summary>
            private int animationOffset;
            /// <summary>
            /// Collapsed width, either tabHeight or 28 depending on the scroll-group badge check in
            /// OnRefreshChanges.
            /// </summary>
            private int collapsedSize;

            public ParatextAutoHideStrip(DockPanel panel)
                : base(panel)
            {
                SetStyle(
                    ControlStyles.UserPaint |
                    ControlStyles.ResizeRedraw |
                    ControlStyles.AllPaintingInWmPaint |
                    ControlStyles.OptimizedDoubleBuffer, true);

                // The tooltip shows a tab's full text, appears after a 100 ms delay even when the
                // form is inactive, and stays up for 30 seconds.
                tooltip = new ToolTip
                {
                    AutomaticDelay = 100,
                    ShowAlways = true,
                    AutoPopDelay = 30000
                };

                expanded = Settings.Default.AutoHideBarExpanded;
                collapsedSize = tabHeight;
                
                scrollBar = new VScrollBar();
                // The scroll bar sits at the right edge starting at this offset and is anchored so
                // it stretches with the strip's height.
                int y = 16 + DockPanel.Theme.Measures.DockPadding + 2;
                scrollBar.Height = Height - y;
                scrollBar.Minimum = 0;
                scrollBar.SmallChange = 1;
                scrollBar.Location = new Point(Right - scrollBar.Width, y);
                scrollBar.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right;
                scrollBar.Scroll += ScrollBar_Scroll;
                Controls.Add(scrollBar);
            }

            private Rectangle AutoHideRightBounds
            {
                get
                {
                    var dockPadding = DockPanel.Theme.Measures.DockPadding;
                    int measureHeight = MeasureHeight();
                    // Example: Width 93, MeasureHeight 93 and DockPadding 3 give X = 3 and width
                    // 90, with the height taken from AutoHideHeight.
                    return new Rectangle(Width - measureHeight + dockPadding, ClientRectangle.Y + dockPadding, measureHeight - dockPadding, AutoHideHeight);
                }
            }

            /// <summary>
            /// Client height less the padding at the top and at the bottom.
            /// </summary>
            private int AutoHideHeight => ClientRectangle.Height - DockPanel.Theme.Measures.DockPadding * 2;

            private Rectangle ExpandButtonBounds
            {
                get
                {
                    Rectangle autoHideRightBounds = AutoHideRightBounds;
                    int y = autoHideRightBounds.Y;
                    // The button sits at the top of the right bounds, 14 px high and shifted by
                    // animationOffset.
                    return new Rectangle(autoHideRightBounds.X + animationOffset, y, autoHideRightBounds.Width, expandButtonTabHeight);
                }
            }

            private bool ShouldScrollBarBeVisible
            {
                get
                {
                    int itemHeight = tabHeight + DockPanel.Theme.Measures.DockPadding;
                    // Example: a client height of 200 gives AutoHideHeight 194, (194 - 14) / 23 =
                    // 7 tabs fit, so an eighth tab turns the scroll bar on.
                    return AllTabs.Count() > (AutoHideHeight - expandButtonTabHeight) / itemHeight;
                }
            }

            /// <summary>
            /// Tabs of all right auto-hide panes, flattened in pane order; the cast works because
            /// CreateTab makes only ParatextTab objects.
            /// </summary>
            private IEnumerable<ParatextTab> AllTabs => GetPanes(DockState.DockRightAutoHide).SelectMany(p => p.AutoHideTabs).Cast<ParatextTab>();

            protected override void Dispose(bool disposing)
            {
                SuspendLayout();

                ResumeLayout(false);
                base.Dispose(disposing);
            }

            protected override int MeasureHeight()
            {
                // An empty bar measures 0, which makes the right bounds and the button width
                // negative, so nothing is drawn.
                if (!AllTabs.Any())
                    return 0;
                else
                {
                    // Example: expanded gives 90 + 3 = 93 and collapsed gives 20 + 3 = 23, plus
                    // the scroll bar's width when it is shown.
                    var measureHeight = (expanded ? expandedSize : collapsedSize) + DockPanel.Theme.Measures.DockPadding;
                    if (ShouldScrollBarBeVisible)
                        measureHeight += scrollBar.Width;
                    return measureHeight;
                }
            }

            protected override IDockContent HitTest(Point point)
            {
                // Returns the first tab whose stored bounds contain the point, using the positions
                // last set by CalculateTabBounds.
                foreach (var tab in AllTabs)
                {
                    if (tab.Bounds.Contains(point))
                        return tab.Content;
                }

                return null;
            }

            protected override Rectangle GetTabBounds(AutoHideStripBase.Tab tab)
            {
                ParatextTab paratextTab = (ParatextTab)tab;
                return paratextTab.Bounds;
            }

            protected override AutoHideStripBase.Tab CreateTab(IDockContent content)
            {
                return new ParatextTab(content);
            }

            protected override void OnRefreshChanges()
            {
                // When ShouldHideScrollingGroupBadge is false, the collapsed bar is 28 px wide
                // instead of tabHeight.
                collapsedSize = ScrollGroupBadgeHelper.ShouldHideScrollingGroupBadge()
                    ? tabHeight
                    : 28;
                // Visibility is set before CalculateTabBounds, which only applies scroll offsets
                // while the bar is visible.
                scrollBar.Visible = ShouldScrollBarBeVisible;
                CalculateTabBounds();
                Invalidate();
            }

            protected override void OnMouseDown(MouseEventArgs e)
            {
                base.OnMouseDown(e);
                if (e.Button != MouseButtons.Left)
                    return;
                // The pressed state is tracked for each left press, but a repaint is needed only
                // over the button, whose image reflects it.
                mouseDown = true;
                if (!mouseOverExpandButton)
                    return;
                Invalidate();
            }

            protected override void OnMouseUp(MouseEventArgs e)
            {
                base.OnMouseUp(e);
                if (e.Button != MouseButtons.Left)
                    return;
                mouseDown = false;
                if (!mouseOverExpandButton)
                    return;
                Invalidate();
            }

            protected override void OnMouseMove(MouseEventArgs e)
            {
                base.OnMouseMove(e);
                // Over a tab, the tooltip is set only when its text differs, and the method
                // returns before the button hover state is touched.
                foreach (ParatextTab allTab in AllTabs)
                {
                    if (GetTabBounds(allTab).Contains(e.Location))
                    {
                        if (tooltip.GetToolTip(this) != allTab.Content.DockHandler.TabText)
                            tooltip.SetToolTip(this, allTab.Content.DockHandler.TabText);
                        return;
                    }
                }

                // Away from every tab the tooltip is cleared, and a repaint follows only when the
                // hover state over the button changes.
                tooltip.SetToolTip(this, null);
                bool flag = ExpandButtonBounds.Contains(e.Location);
                if (flag == mouseOverExpandButton)
                    return;
                mouseOverExpandButton = flag;
                Invalidate();
            }

            protected override void OnMouseLeave(EventArgs e)
            {
                base.OnMouseLeave(e);
                if (!mouseOverExpandButton)
                    return;
                mouseOverExpandButton = false;
                Invalidate();
            }

            protected override void OnMouseWheel(MouseEventArgs e)
            {
                base.OnMouseWheel(e);
                if (!scrollBar.Visible)
                    return;
                // The value stops at Maximum - LargeChange + 1, the last position a user can
                // reach; with 10 tabs and 7 visible that is 9 - 7 + 1 = 3.
                if (e.Delta < 0 && scrollBar.Value < scrollBar.Maximum - scrollBar.LargeChange + 1)
                    ++scrollBar.Value;
                else if (e.Delta > 0 && scrollBar.Value > 0)
                    --scrollBar.Value;
                CalculateTabBounds();
                Invalidate();
            }

            protected override void OnMouseClick(MouseEventArgs e)
            {
                base.OnMouseClick(e);
                if (!ExpandButtonBounds.Contains(e.Location))
                    return;

                // Expanding saves the setting and widens the bar first, then slides the content in
                // from an offset of 70 (90 - 20 when collapsed at 20) down to 0.
                if (!expanded)
                {
                    Settings.Default.AutoHideBarExpanded = expanded = true;
                    Settings.Default.SafeSave();
                    animationOffset = expandedSize - collapsedSize;
                    Parent?.PerformLayout();
                    PerformLayout();
                    AnimationHelper.RunAnimation(300, expandedSize - collapsedSize, 0, (v) =>
                    {
                        animationOffset = v;
                        Invalidate();
                        Update();
                    });
                }
                else
                {
                    // Collapsing slides the content out first and only narrows the bar and saves
                    // the setting in the completion callback, so it shrinks after the slide.
                    AnimationHelper.RunAnimation(300, 0, expandedSize - collapsedSize, (v) =>
                    {
                        animationOffset = v;
                        Invalidate();
                        Update();
                    }, () =>
                    {
                        Settings.Default.AutoHideBarExpanded = expanded = false;
                        Settings.Default.SafeSave();
                        animationOffset = 0;
                        Parent?.PerformLayout();
                        PerformLayout();
                    });
                }
            }

            protected override void OnPaint(PaintEventArgs e)
            {
                ParatextSkin skin = (ParatextSkin)DockPanel.Theme.Skin;
                Graphics g = e.Graphics;
                // Half pixel offset for the drawing that follows; the background gradient fills
                // the whole client area before the button and the tabs.
                g.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half;
                DrawingRoutines.SafelyDrawLinearGradient(ClientRectangle, skin.AutoHideStripSkin.DockStripGradient.StartColor,
                    skin.AutoHideStripSkin.DockStripGradient.EndColor, skin.AutoHideStripSkin.DockStripGradient.LinearGradientMode, g);
                DrawExpandButton(g, skin);
                Rectangle autoHideRightBounds = AutoHideRightBounds;
                // Tabs above this line, scrolled under the button, or reaching below the bounds
                // are skipped, so only fully visible tabs are drawn.
                int num1 = autoHideRightBounds.Y + expandButtonTabHeight + DockPanel.Theme.Measures.DockPadding;
                foreach (ParatextTab allTab in AllTabs)
                {
                    ParatextWindow content = allTab.Content as ParatextWindow;
                    Rectangle rectangle = allTab.Bounds;
                    if (rectangle.Y >= num1 && rectangle.Bottom <= autoHideRightBounds.Bottom)
                    {
                        if (scrollBar.Visible)
                            rectangle.Width -= scrollBar.Width;
                        rectangle.X += animationOffset;
                        Color startColor;
                        Color endColor;
                        Color textColor;
                        // The active gradient is used only when the tab's ParatextWindow pane is
                        // the active pane; other content gets the inactive colours.
                        if (content?.Pane.IsActivePane == true)
                        {
                            startColor = skin.AutoHideActiveTabGradient.StartColor;
                            endColor = skin.AutoHideActiveTabGradient.EndColor;
                            textColor = skin.AutoHideActiveTabGradient.TextColor;
                        }
                        else
                        {
                            startColor = skin.AutoHideInactiveTabGradient.StartColor;
                            endColor = skin.AutoHideInactiveTabGradient.EndColor;
                            textColor = skin.AutoHideInactiveTabGradient.TextColor;
                        }

                        DrawingRoutines.SafelyDrawLinearGradient(rectangle, startColor, endColor, skin.AutoHideActiveTabGradient.LinearGradientMode, g);
                        // The start colour at full and at zero alpha, used for the fade at the end
                        // of the title.
                        Color transColor = Color.FromArgb(0, startColor);
                        Color opaqColor = Color.FromArgb(255, startColor);

                        int badgeGap = 0;
                        // The icon, send/receive badge and scroll-group image are drawn only when
                        // the content is a ParatextWindow with a SizedIcon, and the badge gap then
                        // moves the title right.
                        if (content?.SizedIcon != null)
                        {
                            Rectangle iconRect = new Rectangle(rectangle.X + padding, rectangle.Y + padding, 16, 16);

                            g.DrawIcon(content.SizedIcon, iconRect);
                            SendReceiveBadgeHelper.DrawBadge(g, iconRect, iconRect.Width, new WeakReference<ParatextWindow>(content), false, false, false);

                            var scrollingGroupRect = new Rectangle(rectangle.X + padding, rectangle.Y + padding,
                                                                   rectangle.Width, rectangle.Height);
                            var scrollGroupCombined = ScrollGroupBadgeHelper.GetCombinedScrollingGroup(content.ScrollingGroup);
                            ScrollGroupBadgeHelper.DrawImage(g, scrollGroupCombined, scrollingGroupRect, scrollingGroupRect.X, true);
                            badgeGap = ScrollGroupBadgeHelper.GetBadgeGap(scrollGroupCombined);
                        }
                        
                        // Titles are drawn only while the bar is expanded.
                        if (expanded && allTab.Content.DockHandler.TabText != null)
                        {
                            Rectangle rectangle1 = new Rectangle(rectangle.X + padding + badgeGap + 16 + 4, rectangle.Y + padding,
                                rectangle.Width - 16 - 4, rectangle.Height - 4);

                            TextRenderer.DrawText(g, allTab.Content.DockHandler.TabText, Font, rectangle1, textColor,
                                TextFormatFlags.SingleLine | TextFormatFlags.VerticalCenter | TextFormatFlags.NoPadding);

                            // A 15 px gradient from transparent to opaque over the right end of
                            // the title fades out text that does not fit.
                            Rectangle rectangle2 = new Rectangle(rectangle1.Right - 15, rectangle1.Y, 15, rectangle1.Height);
                            DrawingRoutines.SafelyDrawLinearGradient(rectangle2, transColor, opaqColor, Drawing2D.LinearGradientMode.Horizontal, g);
                        }
                    }
                }
            }

            private void ScrollBar_Scroll(object sender, ScrollEventArgs e)
            {
                // Uses the event's NewValue so the tabs are placed for the position being scrolled
                // to.
                CalculateTabBounds(e.NewValue);
                Invalidate();
            }

            private void DrawExpandButton(Graphics g, ParatextSkin skin)
            {
                Rectangle expandButtonBounds = ExpandButtonBounds;
                // A width of 0 or less, as when there are no tabs, draws nothing.
                if (expandButtonBounds.Width <= 0)
                    return;
                DrawingRoutines.SafelyDrawLinearGradient(expandButtonBounds, skin.CaptionGradient.StartColor,
                    skin.CaptionGradient.EndColor, skin.CaptionGradient.LinearGradientMode, g);
                string imageName;
                // Pressed and hovered uses the plain image; hovered alone uses the mouseover
                // image; the expanded state picks collapse over expand.
                if (mouseOverExpandButton && mouseDown)
                    imageName = expanded ? "collapse_horiz" : "expand_horiz";
                else if (mouseOverExpandButton)
                    imageName = expanded ? "collapse_horiz_mouseover" : "expand_horiz_mouseover";
                else
                    imageName = expanded ? "collapse_horiz" : "expand_horiz";
                Image image = ThemeEx.GetImage(Data.Themes.Theme.Current, imageName, false);
                Rectangle autoHideRightBounds = AutoHideRightBounds;
                // The image is right-aligned 7 px inside the right bounds and centred vertically
                // in the button.
                Rectangle rectangle = new Rectangle(autoHideRightBounds.Right - image.Width - 2 - 5, expandButtonBounds.Y + (expandButtonBounds.Height - image.Height) / 2, image.Width, image.Height);
                g.DrawImage(image, rectangle);
            }

            /// <summary>
            /// A value of -1 means use the scroll bar's current value; nothing is laid out while
            /// the right bounds have no area.
            /// </summary>
            private void CalculateTabBounds(int scrollBarValue = -1)
            {
                Rectangle rectangle = AutoHideRightBounds;
                if (rectangle.Height <= 0 || rectangle.Width <= 0)
                    return;
                int dockPadding = DockPanel.Theme.Measures.DockPadding;
                int num1 = tabHeight + dockPadding;
                int num2 = rectangle.Y + expandButtonTabHeight + dockPadding;
                List<ParatextTab> list = AllTabs.ToList();
                if (scrollBar.Visible)
                {
                    // Example: with 3 px padding, a step of 23 px, and a first tab at Y + 17; a
                    // right bounds height of 194 gives LargeChange (194 - 14) / 23 = 7, and a
                    // scroll value of 2 moves every tab up 46 px.
                    int barTabCount = (rectangle.Height - expandButtonTabHeight) / num1;
                    if (scrollBar.LargeChange != barTabCount)
                        scrollBar.LargeChange = barTabCount;
                    // Maximum is the last tab index, so each scroll step moves the list by exactly
                    // one tab.
                    if (scrollBar.Maximum != list.Count - 1)
                        scrollBar.Maximum = list.Count - 1;
                    if (scrollBarValue == -1)
                        scrollBarValue = scrollBar.Value;
                    num2 -= scrollBarValue * num1;
                }
                foreach (ParatextTab paratextTab in list)
                {
                    // Tabs are stacked one step apart at the full bounds width; later ones may
                    // fall below the visible area, where OnPaint skips them.
                    paratextTab.Bounds = new Rectangle(rectangle.X, num2, rectangle.Width, tabHeight);
                    num2 += num1;
                }
            }

            private sealed class ParatextTab : Tab
            {
                /// <summary>
                /// Set by CalculateTabBounds and read for hit tests, tooltips and painting.
                /// </summary>
                public Rectangle Bounds;

                internal ParatextTab(IDockContent content)
                    : base(content)
                { }
            }
        }
    }

    private sealed class ParatextAutoHideWindowFactory : DockPanelExtender.IAutoHideWindowFactory
        {
        public DockPanel.AutoHideWindowControl CreateAutoHideWindow(DockPanel panel)
        {
            // Each panel's auto-hide window is a ParatextAutoHideWindow.
            return new ParatextAutoHideWindow(panel);
        }
    }

    private sealed class ParatextWindowSplitterControlFactory : DockPanelExtender.IWindowSplitterControlFactory
    {
        public SplitterBase CreateSplitterControl(ISplitterHost host)
        {
            return new ParatextSplitter(host);
        }

        /// <summary>
        /// Splitter between dock windows whose size comes from the theme's measures and whose drags
        /// are run by the host's panel.
        /// </summary>
        private class ParatextSplitter : SplitterBase
        {
            private ISplitterHost host;

            public ParatextSplitter(ISplitterHost host)
            {
                this.host = host;
            }

            /// <summary>
            /// Reads the theme currently on the host's panel, which is 4 px with this theme.
            /// </summary>
            protected override int SplitterSize => host.DockPanel.Theme.Measures.SplitterSize;

            protected override void StartDrag()
            {
                // The splitter's bounds are converted to screen coordinates through the host,
                // which is cast to Control, before the panel's drag begins.
                host.DockPanel.BeginDrag(host, ((Control)host).RectangleToScreen(Bounds));
            }
        }
    }
}
}
