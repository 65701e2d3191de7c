using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.XPath;
using NetLoc;
using quavitra;
using Paratext.Data;
using Paratext.Data.Feedback;
using Paratext.SubsystemInterfaces;
using PtxUtils;
using PtxUtils.Progress;
using Control = System.Windows.Forms.Control;
using Form = System.Windows.Forms.Form;

namespace HelpSystem.Internal
{
	/// <summary>
	/// Side panel kept beside the guided form. The constructor and GuidedForm_ParentChanged
	/// subscribe to events on the guided form and on its top-level form. Dispose removes those
	/// subscriptions only while the guided form is not yet disposed.
	/// </summary>
	[WMClass(
		"paratext9",
		"ParatextGuideWindow"
		)]
	internal class GuideForm : Form, IGuideWindow
	{
		/// <summary>
		/// Holds one entry per guide step whose control name was found on the guided form.
		/// RemoveGuideSteps detaches these entries and clears the list.
		/// </summary>
		private readonly List<GuideStepControl> guideStepControls = new List<GuideStepControl>();

		private readonly Form guidedForm;
		private readonly string guidedFormName;
		private readonly HelpManager helpManager;
		private readonly bool allowResizeGuidedForm;

		private string guideXml;

		/// <summary>
		/// These are the guided form's bounds before PutGuideAndFormOnScreen changed them. Dispose
		/// restores them only when the size changed.
		/// </summary>
		private Rectangle originalGuidedFormBounds;
		/// <summary>
		/// Captured at Shown, before the guided form can be shrunk. Step labels are positioned
		/// against this rectangle rather than the current one.
		/// </summary>
		private Rectangle originalClientRect;

		private bool guidedFormResizedToFitGuide;

		private Form topmostForm;
		private readonly bool rtl;
		/// <summary>
		/// Handle of the pending idle callback, handed back to InvokeLaterOnIdle on the next
		/// resize. It is reset to null once the callback has run.
		/// </summary>
		private EventHandler resizeOnIdleEvent = null;
		private System.ComponentModel.IContainer components;
		private HtmlEditorAdaptorWithoutWsPreWrap uiHtmlEditor;

		GuideForm()
		{
			InitializeComponent();

			ParatextLocalizer.Ctrl(this);
		}

		public GuideForm(Form guidedForm, string guidedFormName, bool allowResizeGuidedForm)
			: this()
		{
			if (PtxUtils.Platform.IsLinux)
			{
				// see PT-10696
				this.FormBorderStyle = FormBorderStyle.Fixed3D;
				this.Text = string.Empty;
				this.MinimizeBox = false;
				this.MaximizeBox = false;
			}

			helpManager = HelpSystemAccess.HelpManagerInternal;
			this.guidedForm = guidedForm;
			this.guidedFormName = guidedFormName;
			this.allowResizeGuidedForm = allowResizeGuidedForm;

			helpManager.RightToLeft = RightToLeftLayout;

			guidedForm.LocationChanged += guidedForm_LocationChanged;
			guidedForm.SizeChanged += guidedForm_SizeChanged;
			guidedForm.VisibleChanged += guidedForm_VisibleChanged;
			guidedForm.ParentChanged += GuidedForm_ParentChanged;
			guidedForm.Activated += GuidedForm_Activated;
			guidedForm.Deactivate += GuidedForm_Deactivate;

			// A form hosted inside another form keeps its Location when the outer form moves. The
			// outer form's move and size events are therefore watched as well.
			var topLevelForm = guidedForm.TopLevelControl as Form;
			if (topLevelForm != null && guidedForm != topLevelForm)
			{
				topmostForm = topLevelForm;
				topmostForm.LocationChanged += guidedForm_LocationChanged;
				topmostForm.SizeChanged += guidedForm_SizeChanged;
			}

			// On Mono, destroy our window handle as soon as the guided form is closed.
			if (Platform.IsMono)
			{
				guidedForm.FormClosed += guidedForm_FormClosed;
			}

			rtl = Localizer.RightToLeft;

			ArrangeForm();
		}

		/// <summary>
		/// Deferred so that focus has settled. The panel stays visible only if focus moved into the
		/// panel itself.
		/// </summary>
		private void GuidedForm_Deactivate(object sender, EventArgs e)
		{
			ProgressUtils.InvokeLaterOnUIThread(() => Visible = ContainsFocus);
		}

		private void GuidedForm_Activated(object sender, EventArgs e)
		{
			ProgressUtils.InvokeLaterOnUIThread(() => Visible = guidedForm.ContainsFocus);
		}

		private void AddGuideSteps()
		{
			var controlMap = new Dictionary<string, Control>();

			// Names found inside a UserControl get that control's name and a dot as a prefix, so
			// the guide XML has to use the qualified name.
			GuideStepControl.GetAllControlsByName(controlMap, guidedForm, "");

			var doc = new XPathDocument(new StringReader(guideXml));
			var nav = doc.CreateNavigator();

			// A step naming a control that is not in the map is skipped without any message.
			foreach (XPathNavigator ctrlNav in nav.Select("//guidestep"))
			{
				string controlName = ctrlNav.GetAttribute("control", "");
				string tooltip = ctrlNav.GetAttribute("label", "");

				if (controlMap.ContainsKey(controlName))
				{
					var guideStep = new GuideStepControl(guidedForm, controlMap[controlName], tooltip);
					guideStepControls.Add(guideStep);
					guideStep.Attach(originalClientRect);
				}
			}
		}

		private void RemoveGuideSteps()
		{
			foreach (var control in guideStepControls)
			{
				control.Detach();
			}
			guideStepControls.Clear();
		}

		/// <summary>
		/// The panel must not take focus from the guided form, because the Activated and Deactivate
		/// handlers decide visibility from where focus is.
		/// </summary>
		protected override bool ShowWithoutActivation
		{
			get
			{
				return true;
			}
		}

		public string GuidedFormName
		{
			get
			{
				return guidedFormName;
			}
		}

		private void GuidedForm_ParentChanged(object sender, EventArgs e)
		{
			if (guidedForm.Parent == null)
			{
				// Form being removed from a parent; no need to reparent
				return;
			}

			if (topmostForm != null)
			{
				topmostForm.LocationChanged -= guidedForm_LocationChanged;
				topmostForm.SizeChanged -= guidedForm_SizeChanged;
				topmostForm = null;
			}

			// The handlers on the old outer form were removed above, so a move is never handled
			// twice.
			var topLevelForm = guidedForm.TopLevelControl as Form;
			if (topLevelForm != null && topLevelForm != guidedForm)
			{
				topmostForm = topLevelForm;
				topmostForm.LocationChanged += guidedForm_LocationChanged;
				topmostForm.SizeChanged += guidedForm_SizeChanged;
				// As an owned form, the panel stays above the guided form and is minimised with
				// it.
				Owner = guidedForm;
			}

			ProgressUtils.InvokeLaterOnUIThread(
				() =>
				{
					ArrangeForm();
					// Same rule as the Activated and Deactivate handlers: show the panel if either
					// form has focus.
					Visible = guidedForm.ContainsFocus || ContainsFocus;
				});
		}

		private void guidedForm_VisibleChanged(object sender, EventArgs e)
		{
			// Let GuideForm close eventually in workspace test at finally
			// block of Close.
			if (Disposing)
			{
				return;
			}

			// Hiding happens at once. Showing is deferred until the guided form's own visibility
			// change has been processed.
			if (!guidedForm.Visible)
			{
				Visible = false;
				return;
			}
			else
			{
				ProgressUtils.InvokeLaterOnUIThread(() => Visible = true);
			}
		}

		private void guidedForm_SizeChanged(object sender, EventArgs e)
		{
			if (Platform.IsCinnamonDesktop && guidedForm.WindowState == FormWindowState.Minimized)
			{
				// When the guided form is minimized on the Cinnamon desktop, just close.
				// See TE-2562.
				Close();
				return;
			}

			// Defer resizing of guide controls since we may be called many times in response to
			// repeated resizes of guidedForm.
			resizeOnIdleEvent =
				ProgressUtils.InvokeLaterOnIdle(
					() =>
					{
						ArrangeForm();
						// The panel is placed first, then each label is repositioned against the
						// original client rectangle.
						foreach (var control in guideStepControls)
						{
							control.UpdatePosition(originalClientRect);
						}

						resizeOnIdleEvent = null;
					},
					resizeOnIdleEvent,
					500);
		}

		private void guidedForm_LocationChanged(object sender, EventArgs e)
		{
			ProgressUtils.InvokeLaterOnUIThread(ArrangeForm);
		}

		private void guidedForm_FormClosed(object sender, EventArgs e)
		{
			DestroyHandle();
		}

		private void ArrangeForm()
		{
			if (guidedForm.IsDisposed)
			{
				return;
			}
			Rectangle guideBounds = guidedForm.Bounds;
			// A nested form's Bounds are relative to its container, so they are converted to
			// screen coordinates before the panel is placed.
			if (topmostForm != null)
			{
				guideBounds = guidedForm.RectangleToScreen(guidedForm.Bounds);
				guideBounds.Y -= guidedForm.Top;
			}

			// For example, a guided form spanning x 100 to 600 with a 264-wide panel gives x =
			// 600, or x = -164 for right to left. ConstrainBounds then corrects any value that
			// does not fit.
			int x = rtl ? guideBounds.Left - Width : guideBounds.Right;
			var bestBounds = new Rectangle(
				x,
				guideBounds.Y,
				Width,
				guideBounds.Height);

			Bounds = ConstrainBounds(bestBounds, guideBounds);
		}

		void uiHtmlEditor_BeforeNavigate(object s, BeforeNavigateEventArgs e)
		{
			// Browser navigation is always cancelled; every target is handled below.
			e.Cancel = true;

			if (e.Target.StartsWith("link:", StringComparison.Ordinal))
			{
				// The target must contain a '/'. Only the segment after the first '/' is used as
				// the guide to open.
				var parts = e.Target.Substring(5).Split('/');
				var what = parts[1];

				// Launch (on top of the guideform) the guideform we are navigating to
				var helpform = new HelpBrowserForm(what, "", guidedForm, guidedForm.Name, Array.Empty<string>());
				helpform.Show(guidedForm);
			}
			else if (e.Target.StartsWith("assessment:", StringComparison.Ordinal))
			{
				// The format is assessment:<action>:<id>:<text>. Because the split is on ':', the
				// text cannot hold a literal colon without encoding.
				var parts = e.Target.Substring("assessment:".Length).Split(new string[]{":"}, StringSplitOptions.None).ToArray();
				string id = parts[1];
				string text = parts[2];

				// The text was encoded to fit into a URL; literal colons were replaced by '¦'.
				string visibleTextForFeedback = StringUtils.ToUnsafeText(text).Replace('¦', ':');

				if (parts[0] == "feedback")
				{
					// Display feedback form
					var assessment = helpManager.AssessmentManager.GetAssessment(id);
					if (!assessment.HasValue)
					{
						Trace.TraceInformation("Unexpected null value from AssessmentManager.GetAssessment()!");
					}

					// A missing assessment is reported as negative feedback.
					var type = assessment.HasValue && assessment.Value ? FeedbackType.Positive : FeedbackType.Negative;
					var showFeedbackForm = helpManager.ShowFeedbackFormCallback;
					showFeedbackForm?.Invoke(type, visibleTextForFeedback);
					return;
				}

				var upVote = "";
				// Any other action still saves and redraws the element, without changing the
				// stored value.
				if (parts[0] == "unhelpful")
				{
					helpManager.AssessmentManager.SetAssessment(id, false);
					upVote = "Unhelpful";
				}
				else if (parts[0] == "helpful")
				{
					helpManager.AssessmentManager.SetAssessment(id, true);
					upVote = "Helpful";
				}

				((PersistedFile)helpManager.AssessmentManager).Save();

				// Update display by updating the text for that element, rather than the whole page to avoid
				// scrolling issues and ensuing bad user experience. See PT-9775.
				IHTMLElement elt = uiHtmlEditor.DocumentHTML.GetElementByID(id);
				elt.outerHTML = helpManager.GetUserFeedbackHtml(id, text);  // text contains literal colons

				PtxUtils.UsageTrackingCallbacks.TrackUsage("HelpFeedback", visibleTextForFeedback, upVote);
			}
			else
			{
				// handle mailto: and other links
				helpManager.HandleBrowserNavigate(this, uiHtmlEditor, e);
			}
		}

		/// <summary>
		/// Moves or narrows the guided form so that it and the panel fit side by side in the
		/// working area of its screen.
		/// </summary>
		private void PutGuideAndFormOnScreen()
		{
			originalGuidedFormBounds = guidedForm.Bounds;
			var bestBounds = new Rectangle(originalGuidedFormBounds.Location, originalGuidedFormBounds.Size);
			var screen = Screen.GetWorkingArea(bestBounds);

			// Make sure both the guide form and our form will fit on the screen
			if (bestBounds.Width + Width > screen.Width)
			{
				if (allowResizeGuidedForm)
				{
					bool autoSize = guidedForm.AutoSize;
					guidedForm.AutoSize = false;
					// For example, on a 1920-wide screen with a 264-wide panel, the width becomes
					// 1656. If MinimumSize.Width is 1700, the panel shrinks instead to max(220,
					// 100) = 220.
					bestBounds.Width = Math.Max(Math.Max(100, screen.Width - Width), guidedForm.MinimumSize.Width);
					if (bestBounds.Width + Width > screen.Width)
					{
						// Calculating screen.Width - guideBounds.Width causes our width to exceed screen width.
						Width = Math.Max(screen.Width - bestBounds.Width, 100);
					}
					bestBounds.X = screen.Left;
					guidedForm.Bounds = bestBounds;
					// Only a real size change is undone in Dispose; a pure move is not.
					guidedFormResizedToFitGuide = guidedForm.Size != originalGuidedFormBounds.Size;

					if (autoSize)
					{
						// In Mono, it is possible to resize a form that has autosize set to true.
						// That results in ugly white spaces inside the form's window. Therefore,
						// we temporarily block resizing the form in this case.
						new DialogResizeStopper(guidedForm);
					}
				}
			}
			else if (bestBounds.Right + Width > screen.Right)
			{
				// For example, with a right edge of 1800, a panel width of 264 and a screen right
				// of 1920, the form shifts by -144.
				bestBounds.X += screen.Right - Width - bestBounds.Right;
				guidedForm.Bounds = bestBounds;
			}
		}

		/// <summary>
		/// AddGuideSteps reads guideXml, so it must run after the updater registration that fills
		/// guideXml in.
		/// </summary>
		private void GuideForm_Shown(object sender, EventArgs e)
		{
			Localizer.Default.RegisterAndUpdateLocUpdater(new ActionLocUpdater<GuideForm>(this, (obj, loc) =>
			{
				var helpManager = obj.helpManager;
				var help = helpManager.FindGuide(obj.guidedFormName);
				obj.guideXml = helpManager.WikiToAnswerXml(help.Answer, true, false);
				string html = helpManager.HelpXmlToBrowserHtml(obj.guideXml, "", false, true, true);

				// Add feedback controls to the bottom of the HTML contributed by wiki. See PT-9774.
				string feedbackHtml = helpManager.GetUserFeedbackHtml(help.Id, help.Question);
				html = html.Replace("</body>",
					feedbackHtml +
					"</body>");

				if (rtl)
				{
					// For right to left alignment, insert a direction property <style> in the
					// <head> element. We cannot use dir attribute since not all elements are
					// supported by HTML browsers.
					html = html.Replace("<head>",
						"<head>" +
						"<style>body { direction: rtl; }</style>");
				}

				obj.uiHtmlEditor.LoadDocument(html);
			}));

			// Captured before PutGuideAndFormOnScreen can shrink the guided form.
			originalClientRect = guidedForm.ClientRectangle;
			AddGuideSteps();
			PutGuideAndFormOnScreen();
		}

		/// <summary>
		/// Candidates are tried in this order: the opposite side on the current screen, a screen in
		/// the reading direction, a screen against it, and finally the guided form's left edge.
		/// Only the horizontal fit is tested.
		/// </summary>
		private Rectangle ConstrainBounds(Rectangle bestBounds, Rectangle screenBounds)
		{
			// Get current screen. If the help form is too wide to fit in the current screen,
			// move it to the screen on the left or right depending on language sensitivity.
			var currentScreen = Screen.FromControl(guidedForm);
			var bestScreen = currentScreen;
			if (!WidthFitsInScreen(bestScreen.WorkingArea, bestBounds))
			{
				bestBounds = new Rectangle(
					rtl ? screenBounds.Right : screenBounds.Left - Width,
					screenBounds.Y,
					Width,
					screenBounds.Height);
			}

			if (!WidthFitsInScreen(bestScreen.WorkingArea, bestBounds) && Screen.AllScreens.Length > 1)
			{
				// FirstOrDefault takes the first match in AllScreens order, which is not
				// necessarily the adjacent screen.
				var newScreen = Screen.AllScreens.FirstOrDefault(s => IsBetterScreen(s.WorkingArea, currentScreen.WorkingArea, true));
				if (newScreen != null)
				{
					bestScreen = newScreen;
					bestBounds = new Rectangle(
						rtl ? bestScreen.WorkingArea.Right - Width : bestScreen.WorkingArea.X,
						screenBounds.Y,
						Width,
						screenBounds.Height);
				}
			}

			if (!WidthFitsInScreen(bestScreen.WorkingArea, bestBounds) && Screen.AllScreens.Length > 1)
			{
				var newScreen = Screen.AllScreens.FirstOrDefault(s => IsBetterScreen(s.WorkingArea, currentScreen.WorkingArea, false));
				if (newScreen != null)
				{
					bestScreen = newScreen;
					bestBounds = new Rectangle(
						rtl ? bestScreen.WorkingArea.X : bestScreen.WorkingArea.Right - Width,
						screenBounds.Y,
						Width,
						screenBounds.Height);
				}
			}

			// If still not wide enough, fall back to be within the boundaries of the form we are guiding.
			if (!WidthFitsInScreen(bestScreen.WorkingArea, bestBounds))
			{
				bestBounds = new Rectangle(
					screenBounds.Left,
					screenBounds.Y,
					Width,
					screenBounds.Height);
			}

			return bestBounds;
		}

		private bool WidthFitsInScreen(Rectangle screen, Rectangle formBounds)
		{
			// Vertical overflow is neither tested nor corrected here.
			return screen.Left <= formBounds.Left && screen.Right >= formBounds.Right;
		}

		/// <param name="screenRect">Screen to check.</param>
		/// <param name="currentScreen">Screen that contains the form being guided. </param>
		/// <param name="naturalDirection">True to look for a screen in the reading direction
		/// (to the right for left to right, to the left for right to left), else false.</param>
		private bool IsBetterScreen(Rectangle screenRect, Rectangle currentScreen, bool naturalDirection)
		{
			// When naturalDirection differs from rtl, the search looks to the right of the current
			// screen; otherwise it looks to the left.
			if ((!rtl && naturalDirection) || (rtl && !naturalDirection))
			{
				return screenRect.X > currentScreen.X;
			}

			return screenRect.X < currentScreen.X;
		}

		protected override void WndProc(ref Message m)
		{
			const int WM_CLOSE = 0x0010;
			if (m.Msg == WM_CLOSE && Platform.IsMono && ActiveForm != this)
			{
				// On Mono, activate this form before it handles the close message, waiting
				// up to 1.5 seconds for the activation to take effect.
				var t = DateTime.Now;
				Activate();
				// Pumping messages and idle work here allows the activation to complete, but it
				// also lets other handlers run re-entrantly during the wait.
				while (ActiveForm != this)
				{
					if ((DateTime.Now - t).TotalMilliseconds > 1500)
					{
						break;
					}
					Application.DoEvents();
					Application.RaiseIdle(EventArgs.Empty);
				}
			}
			try
			{
				base.WndProc(ref m);
			}
			catch
			{
				// The uiHtmlEditor control sometimes causes a known (PT-9415) exception in its internal
				// WndProc. We just won't let it propagate to the caller and bring down the application.
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// If the guided form is already disposed, removing handlers and restoring its
				// bounds are both skipped.
				if (guidedForm != null && !guidedForm.IsDisposed)
				{
					guidedForm.LocationChanged -= guidedForm_LocationChanged;
					guidedForm.SizeChanged -= guidedForm_SizeChanged;
					guidedForm.VisibleChanged -= guidedForm_VisibleChanged;
					guidedForm.ParentChanged -= GuidedForm_ParentChanged;
					guidedForm.Activated -= GuidedForm_Activated;
					guidedForm.Deactivate -= GuidedForm_Deactivate;
					RemoveGuideSteps();

					if (guidedFormResizedToFitGuide)
					{
						// Restore the original bounds of the form we are guiding.
						guidedForm.Bounds = originalGuidedFormBounds;
					}

					if (Platform.IsMono)
					{
						guidedForm.FormClosed -= guidedForm_FormClosed;
					}
				}

				if (topmostForm != null)
				{
					topmostForm.LocationChanged -= guidedForm_LocationChanged;
					topmostForm.SizeChanged -= guidedForm_SizeChanged;
					topmostForm = null;
				}

				components?.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.uiHtmlEditor = new HtmlEditorAdaptorWithoutWsPreWrap();
			this.SuspendLayout();
			// 
			// uiHtmlEditor
			// 
			this.uiHtmlEditor.DefaultComposeSettings.BackColor = System.Drawing.Color.White;
			this.uiHtmlEditor.DefaultComposeSettings.DefaultFont = new System.Drawing.Font("Arial", 10F);
			this.uiHtmlEditor.DefaultComposeSettings.Enabled = false;
			this.uiHtmlEditor.DefaultComposeSettings.ForeColor = System.Drawing.Color.Black;
			this.uiHtmlEditor.DefaultPreamble = quavitra.EncodingType.Unicode;
			this.uiHtmlEditor.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uiHtmlEditor.DocumentEncoding = quavitra.EncodingType.UTF8;
			this.uiHtmlEditor.IsActivationEnabled = false;
			this.uiHtmlEditor.Location = new System.Drawing.Point(0, 0);
			this.uiHtmlEditor.Margin = new System.Windows.Forms.Padding(2);
			this.uiHtmlEditor.Name = "uiHtmlEditor";
			this.uiHtmlEditor.SelectionAlignment = System.Windows.Forms.HorizontalAlignment.Left;
			this.uiHtmlEditor.SelectionBackColor = System.Drawing.Color.Empty;
			this.uiHtmlEditor.SelectionBullets = false;
			this.uiHtmlEditor.SelectionFont = null;
			this.uiHtmlEditor.SelectionForeColor = System.Drawing.Color.Empty;
			this.uiHtmlEditor.SelectionNumbering = false;
			this.uiHtmlEditor.Size = new System.Drawing.Size(264, 277);
			this.uiHtmlEditor.TabIndex = 0;
			this.uiHtmlEditor.Text = "#Replace at runtime (do not localize)";
			this.uiHtmlEditor.BeforeNavigate += new quavitra.BeforeNavigateEventHandler(this.uiHtmlEditor_BeforeNavigate);
			// 
			// GuideForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(264, 277);
			this.Controls.Add(this.uiHtmlEditor);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
			this.Margin = new System.Windows.Forms.Padding(2);
			this.Name = "GuideForm";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.Text = "Guide";
			this.Shown += new System.EventHandler(this.GuideForm_Shown);
			this.ResumeLayout(false);

		}
		#endregion

		#region IGuideWindow Members

		/// <summary>
		/// Forwards the interface call to Form.Close.
		/// </summary>
		void IGuideWindow.Close()
		{
			Close();
		}

		#endregion
	}
}
