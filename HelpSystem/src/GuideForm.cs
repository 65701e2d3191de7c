using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.XPath;
using PtxUtils;
using PtxUtils.UI;
using NetLoc;

namespace HelpSystem
{
	/// <summary>
	/// Represents a window that holds the guide steps and which hugs the target form
	/// </summary>
	[WMClass("paratext9", "ParatextGuideWindow")]
	public partial class GuideForm : Form
	{
		private List<GuideStepControl> guideStepControls = new List<GuideStepControl>();
		private readonly Form guidedForm;
		private readonly string guidedFormName;
		private bool guidedFormResizedToFitGuide;
		private readonly HelpManager helpManager;
		private string guideXml;
		/// <summary>
		/// Bounds before PutGuideAndFormOnScreen moved or resized the dialog. They are restored on
		/// close only if the size actually changed.
		/// </summary>
		private Rectangle originalGuidedFormBounds;
		private readonly bool allowResizeGuidedForm;
		/// <summary>
		/// Required for designer use
		/// </summary>
		private GuideForm()
		{
			InitializeComponent();
			ParatextLocalizer.Ctrl(this);
		}

		/// <summary>
		/// GuideForm constructor
		/// </summary>
		/// <param name="guidedForm">The form that this GuideForm is guiding</param>
		/// <param name="guidedFormName">The name of the form that this GuideForm is guiding</param>
		/// <param name="allowResizeGuidedForm">indicates whether the GuideForm is allowed to resize the guidedForm</param>
		public GuideForm(Form guidedForm, string guidedFormName, bool allowResizeGuidedForm)
			: this()
		{
			if (Platform.IsLinux)
			{
				FormBorderStyle = FormBorderStyle.Fixed3D;
				Text = string.Empty;
				MinimizeBox = false;
				MaximizeBox = false;
			}

			helpManager = HelpManager.Default;

			this.guidedForm = guidedForm;
			this.guidedFormName = guidedFormName;
			this.allowResizeGuidedForm = allowResizeGuidedForm;

			RightToLeft = HelpManager.Default.RightToLeft ? RightToLeft.Yes : RightToLeft.No;

			// Removed in GuideForm_FormClosed. Otherwise the dialog would keep calling into a
			// closed guide.
			guidedForm.LocationChanged += guidedForm_LocationChanged;
			guidedForm.SizeChanged += guidedForm_SizeChanged;
			guidedForm.VisibleChanged += guidedForm_VisibleChanged;
			FormClosed += GuideForm_FormClosed;

			// Only on Mono does the guide react to the dialog closing, by destroying its own
			// handle.
			if (Platform.IsMono)
				guidedForm.FormClosed += guidedForm_FormClosed;

			ArrangeForm();
		}

		private void AddGuideSteps()
		{
			Dictionary<string, Control> controlMap = new Dictionary<string, Control>();
			GuideStepControl.GetAllControlsByName(controlMap, guidedForm, "");

			// guideXml is set by the loc updater in GuideForm_Shown, which runs before this call.
			XPathDocument doc = new XPathDocument(new StringReader(guideXml));
			XPathNavigator nav = doc.CreateNavigator();
			foreach (XPathNavigator step in nav.Select("//guidestep"))
			{
				string name = step.GetAttribute("control", "");
				string label = step.GetAttribute("label", "");

				// Steps that name a control not found on the dialog are skipped. Controls inside a
				// UserControl are named as "Outer.Inner".
				if (controlMap.ContainsKey(name))
				{

					var stepControl = new GuideStepControl(guidedForm, controlMap[name], label);
					guideStepControls.Add(stepControl);
					stepControl.Attach();
				}
			}
		}

		private void RemoveGuideSteps()
		{
			foreach (GuideStepControl guideStepControl in guideStepControls)
				guideStepControl.Detach();
			guideStepControls = new List<GuideStepControl>();
		}

		/// <summary>
		/// Showing the guide does not take focus away from the dialog.
		/// </summary>
		protected override bool ShowWithoutActivation
		{
			get { return true; }
		}

		public string GuidedFormName
		{
			get { return guidedFormName; }
		}

		private void GuideForm_FormClosed(object sender, FormClosedEventArgs e)
		{
			guidedForm.LocationChanged -= guidedForm_LocationChanged;
			guidedForm.SizeChanged -= guidedForm_SizeChanged;
			guidedForm.VisibleChanged -= guidedForm_VisibleChanged;

			RemoveGuideSteps();
			if (guidedFormResizedToFitGuide)
				guidedForm.Bounds = originalGuidedFormBounds;

			if (Platform.IsMono)
				guidedForm.FormClosed -= guidedForm_FormClosed;
		}

		void guidedForm_VisibleChanged(object sender, EventArgs e)
		{
			// Check if Disposing here because we don't want to hide this guide when it is closing.
			if (!Disposing)
				Visible = guidedForm.Visible;
		}

		void guidedForm_SizeChanged(object sender, EventArgs e)
		{
			// The following if condition is a workaround for a bug that causes the Cinnamon
			// desktop to hang. This occurs when a guided form is minimized. The GuideForm doesn't handle this
			// well, so the guide is closed instead.
			if (Platform.IsCinnamonDesktop && guidedForm.WindowState == FormWindowState.Minimized)
			{
				Close();
				return;
			}

			ArrangeForm();
			foreach (GuideStepControl guideStepControl in guideStepControls)
				guideStepControl.UpdatePosition();
		}

		void guidedForm_LocationChanged(object sender, EventArgs e)
		{
			ArrangeForm();
		}

		private void guidedForm_FormClosed(object sender, EventArgs e)
		{
			// Destroy the handle so that the Form.Closing event fires
			DestroyHandle();
		}

		private void ArrangeForm()
		{
			// Docks to the right of the dialog, top-aligned and the same height. Example: a dialog
			// at (100,50) that is 400 wide puts the guide at (500,50).
			Location = new Point(guidedForm.Location.X + guidedForm.Width, guidedForm.Location.Y);
			Height = guidedForm.Height;
		}

		private void uiHtmlEditor_BeforeNavigate(object s, quavitra.BeforeNavigateEventArgs e)
		{
			// Every navigation inside the editor is cancelled. A "link:" target opens the second
			// '/'-separated part after the prefix, so "link:x/Page" opens "Page".
			e.Cancel = true;
			if (e.Target.StartsWith("link:"))
			{
				string url = e.Target.Substring(5).Split('/')[1];
				new HelpBrowserForm(url, "", guidedForm, guidedForm.Name).Show(guidedForm);
			}
			helpManager.HandleBrowserNavigate(uiHtmlEditor, e);
		}

		/// <summary>
		/// If the dialog and the guide together are wider than the working area, the dialog is
		/// narrowed (when allowed) and moved to the left edge. Otherwise the dialog is only shifted
		/// left until the guide fits.
		/// </summary>
		private void PutGuideAndFormOnScreen()
		{
			this.originalGuidedFormBounds = this.guidedForm.Bounds;

			Rectangle guidedFormRect = new Rectangle(this.originalGuidedFormBounds.Location, this.originalGuidedFormBounds.Size);
			Rectangle screenWorkingArea = Screen.GetWorkingArea(guidedFormRect);

			if (guidedFormRect.Width + Width > screenWorkingArea.Width)
			{
				if (allowResizeGuidedForm)
				{
					bool wasAutoSize = guidedForm.AutoSize;
					guidedForm.AutoSize = false;

					// Example: a 1280 working area and a 264 guide give a dialog 1016 wide, but
					// never less than 100 or its MinimumSize. If that still overflows, the guide
					// is narrowed to the space left, to at least 100.
					guidedFormRect.Width = Math.Max(Math.Max(100, screenWorkingArea.Width - Width), guidedForm.MinimumSize.Width);
					if (guidedFormRect.Width + Width > screenWorkingArea.Width)
						Width = Math.Max(screenWorkingArea.Width - guidedFormRect.Width, 100);
					guidedFormRect.X = screenWorkingArea.Left;
					guidedForm.Bounds = guidedFormRect;
					guidedFormResizedToFitGuide = guidedForm.Size != this.originalGuidedFormBounds.Size;

					if (wasAutoSize)
					{
						// AutoSize only operates during layout. Therefore, if AutoSize was on, we need to keep the form
						// from resizing itself during later layouts.
						new DialogResizeStopper(guidedForm);
					}
				}
			}
			// Otherwise, check if part of our form is off the right edge of the screen;
			// if so, move the form fully onto the screen.
			else if (guidedFormRect.Right + Width > screenWorkingArea.Right)
			{
				// Example: working area right edge 1280, guide 264, dialog right edge 1200. The
				// dialog moves left by 184.
				guidedFormRect.X += screenWorkingArea.Right - Width - guidedFormRect.Right;
				guidedForm.Bounds = guidedFormRect;
			}
		}

		private void GuideForm_Shown(object sender, EventArgs e)
		{
			// The updater reloads the page whenever the language changes. It also runs once right
			// away, so guideXml is ready for AddGuideSteps.
			Localizer.Default.RegisterAndUpdateLocUpdater(new ActionLocUpdater<GuideForm>(this, (obj, loc) =>
			{
				HelpDataSet.HelpItemsRow row = obj.helpManager.FindGuide(obj.guidedFormName);
				obj.guideXml = obj.helpManager.WikiToAnswerXml(row.Answer);
				var html = obj.helpManager.HelpXmlToBrowserHtml(obj.guideXml);
				obj.uiHtmlEditor.LoadDocument(html);
			}));
			AddGuideSteps();
			PutGuideAndFormOnScreen();
		}

		// In mono, the guide window is activated before it handles a close message.
		protected override void WndProc(ref Message m)
		{
			// On Mono a close message is only handled once the guide is active. This waits up to
			// 1.5 seconds for activation, pumping messages meanwhile.
			if (m.Msg == 0x10 && Platform.IsMono && Form.ActiveForm != this)
			{
				var start = DateTime.Now;
				Activate();
				while (Form.ActiveForm != this)
				{
					// If, for some reason, the guide window never becomes active, don't just go off on an extended blocking loop processing messages
					if ((DateTime.Now - start).TotalMilliseconds > 1500)
						break;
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
			}
		}
	}
}
