/*
 * Provides a dialog for editing a study Bible page layout on a scaled preview of one page. Init
 * copies page size and margins from the calling job form, then ShowPage turns them into a
 * pixels-per-millimetre factor and a text-area rectangle. DrawFrames then rebuilds one picture box
 * per frame definition inside that rectangle. Mouse drags resize or move a box and write its pixel
 * edges back into the frame's four bound strings, keeping each bound's existing unit. Before each
 * add, delete or drag starts, a snapshot of the frame dictionaries goes onto an undo stack. OK
 * validates the frames, saves them to the job directory and copies the page values back to the
 * calling form.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using NetLoc;
using Paratext.Data;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;
using static NetLoc.ParatextLocalizer;

namespace PublishingAssistant.PAForms
{

	/// <summary>
	/// Init is expected after the three-argument constructor, because Init, ShowPage, save and
	/// import all read values from the calling job form. The parameterless constructor leaves that
	/// form null.
	/// </summary>
	public class CustomPageLayoutForm : Form
	{
		/// <summary>
		/// One undo or redo step: copies of the live and deleted frame dictionaries. The
		/// dictionaries are rebuilt rather than shared, so adding or removing live entries later
		/// does not change a stored step.
		/// </summary>
		private class UndoPoint
		{
			public readonly Dictionary<string, SBFrameProperties> FrameDefinitions;
			public readonly Dictionary<string, SBFrameProperties> DeletedFrameDefinitions;

			public UndoPoint(Dictionary<string, SBFrameProperties> frameDefinitions, Dictionary<string, SBFrameProperties> deletedFrameDefs)
			{
				FrameDefinitions = CloneFrameDefinitions(frameDefinitions);
				DeletedFrameDefinitions = CloneFrameDefinitions(deletedFrameDefs);
			}

			private static Dictionary<string, SBFrameProperties> CloneFrameDefinitions(Dictionary<string, SBFrameProperties> col)
			{
				// The copy is keyed by each clone's SbfName, not by the key it had in the source
				// dictionary. Two frames with the same name make ToDictionary throw.
				return col.Values.Select(frameProperties => frameProperties.Clone()).ToDictionary(sbf => sbf.SbfName);
			}
		}

		private JobSpecificationsForm m_CallingJobSpecsForm;
		private SBPageDefinition m_SBPageDef;
		private ScrText project;
		private Job job;
		/// <summary>
		/// True from the first left-button mouse-move of a drag until mouse-up or a move without
		/// the left button. While it is set, the edge chosen at drag start is kept, even if the
		/// cursor strays from that edge.
		/// </summary>
		private bool m_MovingObject;
		private MoveTypes m_MoveType;
		/// <summary>
		/// Panel-relative mouse point last used by MoveAll. Point.Empty means no whole-frame move
		/// has started, which lets the first MoveAll event record a starting point.
		/// </summary>
		private Point m_LastMousePosition;
		/// <summary>
		/// Preview pixels per page millimetre, set in ShowPage from the fixed panel height. Every
		/// frame conversion depends on it indirectly through the text-area sizes.
		/// </summary>
		private double m_ConversionFactor;
		protected int m_PageTextAreaWidthInPixels;
		protected int m_PageTextAreaHeightInPixels;
		/// <summary>
		/// Top and left offsets of the text area inside PanelPage. Frames are children of
		/// PanelPage, so these offsets are added when placing a frame and subtracted when reading
		/// its position back.
		/// </summary>
		protected int m_PageTextAreaTopInPixels;
		protected int m_PageTextAreaLeftInPixels;
		protected double m_PageTextAreaHeightInMMs;
		protected double m_PageTextAreaWidthInMMs;
		/// <summary>
		/// Top and bottom body margins in millimetres, including the header (and footer) band, as
		/// computed in ShowPage. DrawFrames reuses them so its millimetre text height matches the
		/// pixel height ShowPage produced.
		/// </summary>
		private double topBodyMarginInMMs;
		private double bottomBodyMarginInMMs;
		private IContainer components;

		/// <summary>
		/// Frames removed in this session, keyed by name. Undo snapshots carry this dictionary
		/// along with the live one.
		/// </summary>
		private Dictionary<string, SBFrameProperties> m_DeletedFrameDefs = new Dictionary<string, SBFrameProperties>();
		private readonly List<UndoPoint> m_UndoStack = new List<UndoPoint>();
		private List<UndoPoint> m_RedoStack = new List<UndoPoint>();
		/// <summary>
		/// Name of the frame that the previous MoveAll call handled. It is cleared on mouse-up, so
		/// the first MoveAll of each drag only records a starting point and moves nothing.
		/// </summary>
		private string m_SenderName = "";

		private enum MoveTypes
		{
			MoveNone,
			MoveTop,
			MoveLeft,
			MoveBottom,
			MoveRight,
			MoveAll
		}

		public CustomPageLayoutForm()
		{
			InitializeComponent();
			Ctrl(this);
		}

		/// <summary>
		/// Custom layout form constructor
		/// </summary>
		public CustomPageLayoutForm(JobSpecificationsForm callingForm, ScrText project, Job job)
			: this()
		{
			Icon = ResourceUtilities.GetIconResource("PA7");
			m_CallingJobSpecsForm = callingForm;
			this.project = project;
			this.job = job;
		}

		/// <summary>
		/// Initializes the form from the given page definition and the calling job's page settings.
		/// </summary>
		/// <param name="sbPageDef"></param>
		public void Init(SBPageDefinition sbPageDef)
		{
			m_SBPageDef = sbPageDef;

			// Runs before the checkboxes are loaded below, so it first uses the designer's
			// checkbox state. Setting CheckBoxManualSidebars.Checked on the next lines fires
			// CheckedChanged when the value changes, and that handler calls this again.
			EnableDisableControls();
			SetLabelsTagData();

			// The text boxes must be filled before ShowPage, because ShowPage and DrawFrames parse
			// their text rather than the calling form's properties.
			ppPageWidth.Text = m_CallingJobSpecsForm.PageWidth;
			ppPageHeight.Text = m_CallingJobSpecsForm.PageHeight;
			ppMarginTop.Text = m_CallingJobSpecsForm.MarginTop;
			ppMarginBottom.Text = m_CallingJobSpecsForm.MarginBottom;
			ppMarginInside.Text = m_CallingJobSpecsForm.MarginInside;
			ppMarginOutside.Text = m_CallingJobSpecsForm.MarginOutside;

			CheckBoxMirrorPages.Checked = m_SBPageDef.MirroredPages;
			// If this changes the checked state, CheckBoxManualSidebars_CheckedChanged runs now.
			// It can create or reset the "sbar" frame and redraw the page before the list is built
			// below.
			CheckBoxManualSidebars.Checked = m_SBPageDef.ManualSideBars;

			// Each name in FrameDisplayOrder is looked up in FrameDefs with the dictionary
			// indexer. A name missing from the dictionary throws KeyNotFoundException.
			UpdateFrameList(sbPageDef.FrameDefs);

			ShowPage();

			CheckEnableDeleteRenameFrameButtons();
		}

		private void EnableDisableControls()
		{
			// Manual sidebars can be switched only for complex layouts. The sidebar edit button
			// follows the checkbox, whether or not the checkbox is enabled.
			CheckBoxManualSidebars.Enabled = m_SBPageDef.ComplexLayout;
			ButtonEditSbarFrame.Enabled = CheckBoxManualSidebars.Checked;
		}

		private void ShowPage()
		{
			int pageMargin = Convert.ToInt32((Width - ClientSize.Width) / 2.0);
			int captionHeight = Convert.ToInt32(Height - ClientSize.Height - 2 * pageMargin);

			// The page height and width are read in millimetres from the text boxes. Both are
			// needed to size the preview panel.
			var pageHMMs = UnitUtilities.ConvertStringValueToUnits(ppPageHeight.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			var pageWMMs = UnitUtilities.ConvertStringValueToUnits(ppPageWidth.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);

			// A zero dimension would make the conversion factor infinite or the panel width
			// meaningless. Instead, the user is told, the form is closed and no geometry is
			// recomputed, so the text-area fields keep their earlier values.
			if (pageHMMs == 0 || pageWMMs == 0)
			{
				UI.TestableMessageBox("This job's page size values are invalid. Please correct and try again.",
					Localizer.Str("This job's page size values are invalid. Please correct and try again."),
					Localizer.Str("Invalid Size"),
					MessageBoxButtons.OK,
					MessageBoxIcon.Hand);
				Close();
				return;
			}

			// The panel height set by the designer is fixed, and the width is derived from it to
			// keep the page's proportions. Example: a 229 mm × 152 mm page in a 590-pixel panel
			// gives 590 / 229 ≈ 2.576 px/mm and a width of 152 × 2.576 ≈ 391.6, rounded to 392
			// pixels.
			m_ConversionFactor = PanelPage.Height / pageHMMs;
			PanelPage.Width = Convert.ToInt32(pageWMMs * m_ConversionFactor);
			LabelPageLayout.Width = PanelPage.Width;

			// The body starts below the top margin plus the header frame and the space below it.
			// The bottom adds the same header sizes only when the job has a footer. Example: top
			// margin 15 mm, header 5 mm, space 3 mm gives 23 mm, or 23 × 2.576 ≈ 59 pixels at the
			// factor above.
			topBodyMarginInMMs = UnitUtilities.ConvertStringValueToUnits(ppMarginTop.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) +
				m_CallingJobSpecsForm.HeaderFrameMMs + m_CallingJobSpecsForm.HeaderSpaceBelowMMs;
			bottomBodyMarginInMMs = UnitUtilities.ConvertStringValueToUnits(ppMarginBottom.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) +
				(m_CallingJobSpecsForm.HasFooter ? m_CallingJobSpecsForm.HeaderFrameMMs + m_CallingJobSpecsForm.HeaderSpaceBelowMMs : 0.0);
			PanelTextArea.Top = Convert.ToInt32(topBodyMarginInMMs * m_ConversionFactor);
			// The inside margin is applied on the left of the preview, and the outside margin is
			// taken off the right below. Each margin is rounded to pixels separately, so the width
			// can differ by a pixel from the text width converted directly.
			PanelTextArea.Left = Convert.ToInt32(UnitUtilities.ConvertStringValueToUnits(ppMarginInside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) * m_ConversionFactor);
			PanelTextArea.Width = PanelPage.Width - PanelTextArea.Left -
				Convert.ToInt32(UnitUtilities.ConvertStringValueToUnits(ppMarginOutside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) * m_ConversionFactor);
			PanelTextArea.Height = PanelPage.Height - PanelTextArea.Top -
				Convert.ToInt32(bottomBodyMarginInMMs * m_ConversionFactor);

			// These offsets are captured here, while the width and height in pixels are captured
			// in DrawFrames. Both must be set before any bound string is converted.
			m_PageTextAreaTopInPixels = PanelTextArea.Top;
			m_PageTextAreaLeftInPixels = PanelTextArea.Left;

			DrawFrames();
		}

		private void ImportFrameDefinitions()
		{
			m_SBPageDef = SBPageDefinition.InitializeFromFile(m_CallingJobSpecsForm.Job.JobDirectory);
		}

		/// <summary>
		/// Rebuilds every frame picture box from the current page definition, so it is called after
		/// any change that affects geometry, order or frame names in bulk.
		/// </summary>
		private void DrawFrames()
		{
			// Remove all of the existing ones
			foreach (var ctrl in PanelPage.Controls.Cast<Control>().ToList())
			{
				// The control list is copied first because boxes are removed while looping. Only
				// picture boxes are removed, so PanelTextArea stays. Their handlers are unhooked,
				// and their images and the boxes themselves are disposed, so repeated redraws do
				// not keep old bitmaps alive.
				if (ctrl is PictureBox pictureBox)
				{
					pictureBox.MouseMove -= MyFrameMouseMove;
					pictureBox.MouseUp -= MyFrameMouseUp;
					pictureBox.DoubleClick -= MyFrameDoubleClick;
					PanelPage.Controls.Remove(pictureBox);
					pictureBox.Image?.Dispose();
					pictureBox.Dispose();
				}
			}

			// These pixel sizes come from the text-area panel that ShowPage last sized, and the
			// conversion helpers below divide by them.
			m_PageTextAreaWidthInPixels = PanelTextArea.Width;
			m_PageTextAreaHeightInPixels = PanelTextArea.Height;

			var pageHMMs = UnitUtilities.ConvertStringValueToUnits(ppPageHeight.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			var pageWMMs = UnitUtilities.ConvertStringValueToUnits(ppPageWidth.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);

			// This uses the same subtraction as ShowPage, so that millimetres and pixels describe
			// the same text rectangle.
			m_PageTextAreaHeightInMMs = pageHMMs - topBodyMarginInMMs - bottomBodyMarginInMMs;
			m_PageTextAreaWidthInMMs = pageWMMs -
				UnitUtilities.ConvertStringValueToUnits(ppMarginInside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) -
				UnitUtilities.ConvertStringValueToUnits(ppMarginOutside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);

			// Frames are added in display order, and each one is brought to the front, so the last
			// frame in FrameDisplayOrder draws on top of the others.
			foreach (var frameProperties in m_SBPageDef.FrameDisplayOrder
				.Select(x => m_SBPageDef.FrameDefs[x]))
			{
				// While manual sidebars are on, the "sbar" frame is edited through its own dialog
				// and is neither drawn nor listed.
				if (FrameDefIsCustomSBar(frameProperties))
					continue;

				var myFrame = new SelectablePictureBox();

				//Set its properties
				myFrame.Name = frameProperties.SbfName;
				myFrame.AutoSize = false;
				myFrame.BorderStyle = BorderStyle.FixedSingle;
				myFrame.SizeMode = PictureBoxSizeMode.StretchImage;

				//Set event handlers
				myFrame.MouseMove += MyFrameMouseMove;
				myFrame.MouseUp += MyFrameMouseUp;
				myFrame.DoubleClick += MyFrameDoubleClick;

				// Only one or two columns get an image. Any other column count leaves Image null,
				// which shows an empty bordered box.
				if (frameProperties.SbfCols == 1)
				{
					if (frameProperties.SbfRuleAbove)
					{
						myFrame.Image = new Bitmap(ResourceUtilities.GetImageResource("SingleColumnImageWithRule"));
					}
					else
					{
						myFrame.Image = new Bitmap(ResourceUtilities.GetImageResource("SingleColumnImage"));
					}
				}
				else if (frameProperties.SbfCols == 2)
				{
					if (frameProperties.SbfRuleAbove)
					{
						myFrame.Image = new Bitmap(ResourceUtilities.GetImageResource("DoubleColumnImageWithRule"));
					}
					else
					{
						myFrame.Image = new Bitmap(ResourceUtilities.GetImageResource("DoubleColumnImage"));
					}
				}

				// Bound slots are [0] top, [1] left, [2] bottom, [3] right, measured from the
				// text-area origin. Example: "0 %" and "25%" in a 400 × 500 pixel text area give a
				// box of 100 × 125 pixels.
				myFrame.Size = new Size
				{
					Width = ConvertStringHorizontalValueToPixels(frameProperties.SbfGeometricBounds[3]) - ConvertStringHorizontalValueToPixels(frameProperties.SbfGeometricBounds[1]),
					Height = ConvertStringVerticalValueToPixels(frameProperties.SbfGeometricBounds[2]) - ConvertStringVerticalValueToPixels(frameProperties.SbfGeometricBounds[0])
				};

				// The text-area offsets are added because the box's location is in PanelPage
				// coordinates.
				myFrame.Location = new Point
				{
					X = ConvertStringHorizontalValueToPixels(frameProperties.SbfGeometricBounds[1]) + m_PageTextAreaLeftInPixels,
					Y = ConvertStringVerticalValueToPixels(frameProperties.SbfGeometricBounds[0]) + m_PageTextAreaTopInPixels
				};

				//Add it to the PanelPage
				PanelPage.Controls.Add(myFrame);

				//Bring the one just added in front of the panel
				myFrame.BringToFront();
			}
		}

		/// <summary>
		/// A value with "%" after its first character is read as a percentage of the text width.
		/// Anything else goes through unit conversion to millimetres and is divided by the text
		/// width in millimetres. Example: if "30mm" converts to 30, a 100 mm, 400-pixel-wide text
		/// area gives 0.3 × 400 = 120 pixels.
		/// </summary>
		protected int ConvertStringHorizontalValueToPixels(string value)
		{
			double fraction;
			if (value.IndexOf("%", StringComparison.Ordinal) > 0)
			{
				fraction = ParseUtilities.ParseDoublePercent(value) / 100.0;
			}
			else
			{
				fraction =
					UnitUtilities.ConvertStringValueToUnits(value, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) / m_PageTextAreaWidthInMMs;
			}
			return Convert.ToInt32(fraction * m_PageTextAreaWidthInPixels);
		}

		/// <summary>
		/// Works like the horizontal conversion, but the fraction is taken of the text height in
		/// millimetres and in pixels.
		/// </summary>
		protected int ConvertStringVerticalValueToPixels(string value)
		{
			double fraction;
			if (value.IndexOf("%", StringComparison.Ordinal) > 0)
			{
				fraction = ParseUtilities.ParseDoublePercent(value) / 100.0;
			}
			else
			{
				fraction =
					UnitUtilities.ConvertStringValueToUnits(value, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) / m_PageTextAreaHeightInMMs;
			}
			return Convert.ToInt32(fraction * m_PageTextAreaHeightInPixels);
		}

		/// <summary>
		/// The list names come from FrameDisplayOrder. The frames argument is used only to hide the
		/// manual sidebar. Clearing the items also clears the current selection.
		/// </summary>
		private void UpdateFrameList(Dictionary<string, SBFrameProperties> frames)
		{
			ListBoxFrames.BeginUpdate();
			ListBoxFrames.Items.Clear();
			foreach (var frameName in m_SBPageDef.FrameDisplayOrder)
			{
				if (!FrameDefIsCustomSBar(frames[frameName]))
					ListBoxFrames.Items.Add(frameName);
			}
			ListBoxFrames.EndUpdate();
		}

		/// <summary>
		/// Renames a frame and repoints the glue and grow-to references held by every other frame.
		/// The renamed frame itself is skipped in the loop and then moved to its new key at the
		/// end.
		/// </summary>
		private void UpdateReferencesToFrame(string oldName, string newName)
		{
			foreach (var sbfProp in m_SBPageDef.FrameDefs.Values)
			{
				if (sbfProp.SbfName.Equals(oldName))
					continue;

				bool updateList = false;

				if (sbfProp.GlueToFrame != null && sbfProp.GlueToFrame.Equals(oldName))
				{
					sbfProp.GlueToFrame = newName;
					updateList = true;
				}

				if (sbfProp.GrowToFrames.Any(gtf => gtf.GrowToFrameName == oldName))
				{
					// The first matching grow-to entry is cloned under the new name and appended,
					// and then every entry with the old name is removed. Several matches therefore
					// collapse into one entry, and that entry moves to the end of the list.
					var item = sbfProp.GrowToFrames.First(f => f.GrowToFrameName == oldName).Clone();
					item.GrowToFrameName = newName;
					sbfProp.GrowToFrames.Add(item);

					// Remove the old frame name
					sbfProp.GrowToFrames.RemoveAll(f => f.GrowToFrameName == oldName);
					updateList = true;
				}

				if (updateList)
				{
					UpdateFrameList(m_SBPageDef.FrameDefs);
				}
			}

			// The same SBFrameProperties instance is moved to the new key, so code already holding
			// it sees the new SbfName.
			var frame = m_SBPageDef.FrameDefs[oldName];
			frame.SbfName = newName;
			m_SBPageDef.FrameDefs.Remove(oldName);
			m_SBPageDef.FrameDefs.Add(newName, frame);
		}

		#region Button and KeyStroke handlers

		/// <summary>
		/// Validation runs first and saving second. DialogResult is set only when both succeed,
		/// which closes the modal dialog. On any problem the form stays open with its edits intact.
		/// </summary>
		private void cmdOK_Click(object sender, EventArgs e) => DebugUtilities.CatchClickExceptions(() =>
		{

			var errors = ValidateSBFrameDefinitions();
			// An empty or whitespace first string means no problems were found.
			if (!string.IsNullOrWhiteSpace(errors.Item1))
			{
				UI.TestableMessageBox(errors.Item1, errors.Item2,
					Localizer.Str("Validation Errors"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
				return;
			}

			if (!SaveChanges())
				return;

			DialogResult = DialogResult.OK;
		});

		/// <summary>
		/// Validates the frame definitions against the text area of the page.
		/// </summary>
		public Tuple<string, string> ValidateSBFrameDefinitions()
		{
			return ValidateSBFrameDefinitions(m_SBPageDef);
		}

		private Tuple<string, string> ValidateSBFrameDefinitions(SBPageDefinition pageDefinition)
		{
			// The width is the page width less the inside and outside margins, which matches the
			// text width used for drawing.
			var pageWMMs = UnitUtilities.ConvertStringValueToUnits(ppPageWidth.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) -
				UnitUtilities.ConvertStringValueToUnits(ppMarginInside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) -
				UnitUtilities.ConvertStringValueToUnits(ppMarginOutside.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			var textHMMs = UnitUtilities.ConvertStringValueToUnits(ppPageHeight.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) -
				UnitUtilities.ConvertStringValueToUnits(ppMarginTop.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) -
				UnitUtilities.ConvertStringValueToUnits(ppMarginBottom.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);

			// The text height used here is the page height minus only the top and bottom margins.
			// The page definition gives its problems in the user's language only.
			var problems = pageDefinition.ValidateFrameDefinitions(pageWMMs, textHMMs, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			// Both tuple slots carry the same problem text, and cmdOK_Click passes them as the two
			// message strings.
			return Tuple.Create(problems, problems);
		}

		/// <summary>
		/// The frame named exactly "sbar" counts as the custom sidebar only while manual sidebars
		/// are on. Otherwise it is listed and drawn like any other frame.
		/// </summary>
		private bool FrameDefIsCustomSBar(SBFrameProperties fd)
		{
			return fd.SbfName == "sbar" && m_SBPageDef.ManualSideBars;
		}

		/// <summary>
		/// Save changes made to the custom layout page.
		/// </summary>
		/// <returns></returns>
		private bool SaveChanges()
		{
			// The path is used only in the failure message. The page definition saves itself from
			// the job directory.
			var path = PathUtilities.GetStudyBibleLayoutFilePath(m_CallingJobSpecsForm.Job.JobDirectory);
			// The checkbox states are copied into the definition here because the mirror checkbox
			// has no change handler.
			m_SBPageDef.MirroredPages = CheckBoxMirrorPages.Checked;
			m_SBPageDef.ManualSideBars = CheckBoxManualSidebars.Checked;

			bool success = m_SBPageDef.SaveChanges(m_CallingJobSpecsForm.Job.JobDirectory);
			if (!success)
			{
				var messageToUser = string.Format("Problem saving to file: \"{0}\".", path);
				var message = string.Format(Localizer.Str("Problem saving to file: \"{0}\"."), path);
				UI.TestableMessageBox(messageToUser, message,
					Localizer.Str("Save Changes"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
				return success;
			}

			// The page values go back to the calling form only after a successful save. On failure
			// the calling form keeps its old values.
			m_CallingJobSpecsForm.PageWidth = ppPageWidth.Text;
			m_CallingJobSpecsForm.PageHeight = ppPageHeight.Text;
			m_CallingJobSpecsForm.MarginTop = ppMarginTop.Text;
			m_CallingJobSpecsForm.MarginBottom = ppMarginBottom.Text;
			m_CallingJobSpecsForm.MarginInside = ppMarginInside.Text;
			m_CallingJobSpecsForm.MarginOutside = ppMarginOutside.Text;
			return success;
		}

		/// <summary>
		/// Add a new frame to the page.
		/// </summary>
		private void ButtonAddFrame_Click(object sender, EventArgs e) => DebugUtilities.CatchClickExceptions(() =>
		{
			using (var form = new EditPropertyForm(Localizer.Str("Frame Name"), string.Empty))
			{
				if (form.PAShowDialog() == DialogResult.OK)
				{
					// Names are lower-cased before the empty and duplicate checks, so "Notes" is
					// rejected when a frame "notes" already exists.
					var newName = form.PropertyValue.ToLowerInvariant();
					if (newName.Length == 0)
					{
						UI.TestableMessageBox("You must specify a frame name.",
							Localizer.Str("You must specify a frame name."),
							Localizer.Str("Add Frame"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
					}
					else if (m_SBPageDef.FrameDefs.Keys.Contains(newName))
					{
						var messageToUser = string.Format("The frame name {0} has already been used. Try another name.", newName);
						var message = string.Format(Localizer.Str("The frame name {0} has already been used. Try another name."), newName);
						UI.TestableMessageBox(messageToUser, message,
							Localizer.Str("Add Frame"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
					}
					else
					{
						Trace.TraceInformation("~~~ CPL AddFrame {0}", newName);
						// The snapshot is taken before the frame is added, so Undo returns to the
						// layout without it.
						AddUndoPoint();

						// New frames start as one column glued to the page bottom, with no rule,
						// zero gutter and zero glue spacing in points.
						var newFrame = new SBFrameProperties
						{
							SbfName = newName,
							SbfGeometricBounds = new string[4],
							GluePosition = GluePositionTypes.GpGlueToPageBottom,
							SbfCols = 1,
							Gutter = ParseUtilities.AddDefaultUnitIfNecessary("0", MeasuringUnits.MuPoints),
							SbfSfmNewLines = new List<Tuple<string, string>>(),
							SbfRuleAbove = false,
							GrowToFrames = new List<SBGrowToFrameItem>(),
							SbfSfms = new List<SBSfm>(),
							GlueToFrameSpace = ParseUtilities.AddDefaultUnitIfNecessary("0", MeasuringUnits.MuPoints),
						};

						// The new frame starts at the text area's top-left corner and reaches a
						// quarter of the way across and down.
						newFrame.SbfGeometricBounds[0] = "0 %";
						newFrame.SbfGeometricBounds[1] = "0 %";
						newFrame.SbfGeometricBounds[2] = "25%"; // Give it some space to start with
						newFrame.SbfGeometricBounds[3] = "25%";

						m_SBPageDef.FrameDefs.Add(newFrame.SbfName, newFrame);

						// create an empty list so that the footnote properties dialog will have something to work with
						newFrame.NoteConfiguration = new List<List<Tuple<string, string>>>();

						DrawFrames();
					}
				}
				// The list is rebuilt even when the dialog was cancelled or the name rejected.
				UpdateFrameList(m_SBPageDef.FrameDefs);
			}
		});

		/// <summary>
		/// Returns the unit suffix of a bound string. "pt" is tested before "p" because "pt"
		/// contains "p". A suffix counts only after at least one character, so "12pt" gives "pt",
		/// "25%" gives "%", and a bare number gives "".
		/// </summary>
		private static string GetCurrentUnitsOfMeasure(string value)
		{
			if (value.IndexOf("pt", StringComparison.Ordinal) > 0)
				return "pt";
			if (value.IndexOf("p", StringComparison.Ordinal) > 0)
				return "p";
			if (value.IndexOf("in", StringComparison.Ordinal) > 0)
				return "in";
			if (value.IndexOf("mm", StringComparison.Ordinal) > 0)
				return "mm";
			if (value.IndexOf("cm", StringComparison.Ordinal) > 0)
				return "cm";
			if (value.IndexOf("%", StringComparison.Ordinal) > 0)
				return "%";
			return "";
		}

		private void UpdateFrameMetricsInfo(PictureBox pic)
		{
			// Converts the box's pixel edges back into the four bound strings. Each bound keeps
			// the unit it already had, so a bound typed in millimetres stays in millimetres after
			// a drag.
			var frameDef = m_SBPageDef.FrameDefs[pic.Name];

			// Force a unit measurement since we divide by the number there
			frameDef.SbfGeometricBounds[0] = ConvertVerticalPixelValueToString(pic.Top, GetCurrentUnitsOfMeasure(frameDef.SbfGeometricBounds[0]));
			frameDef.SbfGeometricBounds[1] = ConvertHorizontalPixelValueToString(pic.Left, GetCurrentUnitsOfMeasure(frameDef.SbfGeometricBounds[1]));
			frameDef.SbfGeometricBounds[2] = ConvertVerticalPixelValueToString(pic.Top + pic.Height, GetCurrentUnitsOfMeasure(frameDef.SbfGeometricBounds[2]));
			frameDef.SbfGeometricBounds[3] = ConvertHorizontalPixelValueToString(pic.Left + pic.Width, GetCurrentUnitsOfMeasure(frameDef.SbfGeometricBounds[3]));
		}

		/// <summary>
		/// Converts a PanelPage pixel into a fraction of the text height, then formats it in the
		/// requested unit using the text height in millimetres. Example: with the text top at 59
		/// and a height of 500 pixels, a bottom edge at 184 gives (184 − 59) / 500 = 0.25.
		/// </summary>
		protected string ConvertVerticalPixelValueToString(int value, string currentUnits)
		{
			value -= m_PageTextAreaTopInPixels;
			return UnitUtilities.ConvertPercentValueToString(value / (double)m_PageTextAreaHeightInPixels,
				UnitUtilities.ConvertSuffixToMeasuringUnit(currentUnits),
				m_PageTextAreaHeightInMMs);
		}

		/// <summary>
		/// Works like the vertical version, using the text-area left offset, width in pixels and
		/// width in millimetres.
		/// </summary>
		protected string ConvertHorizontalPixelValueToString(int value, string currentUnits)
		{
			value -= m_PageTextAreaLeftInPixels;
			return UnitUtilities.ConvertPercentValueToString(value / (double)m_PageTextAreaWidthInPixels,
				UnitUtilities.ConvertSuffixToMeasuringUnit(currentUnits),
				m_PageTextAreaWidthInMMs);
		}

		/// <summary>
		/// Marks the box whose Name matches the list selection and clears the mark on all others.
		/// Refresh repaints each box at once so the border changes.
		/// </summary>
		private void SetSelectedFrame()
		{
			foreach (var value in PanelPage.Controls)
			{
				if (value is SelectablePictureBox myFrame)
				{
					myFrame.selected = ListBoxFrames.SelectedItem != null && myFrame.Name == ListBoxFrames.SelectedItem.ToString();
					myFrame.Refresh();
				}
			}
		}

		private void MyFrameMouseUp(object sender, MouseEventArgs e)
		{
			// Releasing the mouse selects the dragged frame in the list and resets all drag state,
			// so the next drag chooses its edge again and MoveAll starts from scratch.
			ListBoxFrames.SelectedItem = ((PictureBox)sender).Name;
			m_MovingObject = false;
			m_MoveType = MoveTypes.MoveNone;
			m_SenderName = string.Empty;
			m_LastMousePosition = Point.Empty;
			SetSelectedFrame();
		}

		/// <summary>
		/// Frame-definition errors raised as PAException are shown to the user. Other exceptions go
		/// to the click wrapper.
		/// </summary>
		private void MyFrameDoubleClick(object sender, EventArgs e) => DebugUtilities.CatchClickExceptions(() =>
		{
			try
			{
				OpenFrameDefinitionsForSelectedItem();
			}
			catch (PAException exception)
			{
				exception.ReportToUser();
			}
		});

		private void MyFrameMouseMove(object sender, MouseEventArgs e)
		{
			// Set property based on where we are
			var myFrame = ((PictureBox)sender);
			var localMousePosition = myFrame.PointToClient(Cursor.Position);
			var panelRelativeMousePosition = new Point(myFrame.Left + localMousePosition.X, myFrame.Top + localMousePosition.Y);

			// The edge is chosen only between drags, using a 5-pixel band around each edge. Top
			// and bottom are tested before left and right, so a corner resizes vertically.
			// Example: in a 100 × 50 box, local point (2, 3) lies near the top and selects
			// MoveTop.
			if (!m_MovingObject)
			{
				if (IsNearPoint(localMousePosition.Y, 0)) // Top
				{
					m_MoveType = MoveTypes.MoveTop;
					myFrame.Cursor = Cursors.HSplit;
				}
				else if (IsNearPoint(localMousePosition.Y, myFrame.Height)) // Bottom
				{
					m_MoveType = MoveTypes.MoveBottom;
					myFrame.Cursor = Cursors.HSplit;
				}
				else if (IsNearPoint(localMousePosition.X, 0)) // Left
				{
					m_MoveType = MoveTypes.MoveLeft;
					myFrame.Cursor = Cursors.VSplit;
				}
				else if (IsNearPoint(localMousePosition.X, myFrame.Width)) // Right
				{
					m_MoveType = MoveTypes.MoveRight;
					myFrame.Cursor = Cursors.VSplit;
				}
				else if (PointIsInsidePicFrame(localMousePosition, myFrame))
				{
					m_MoveType = MoveTypes.MoveAll;
					myFrame.Cursor = Cursors.SizeAll;
				}
				else
				{
					m_MoveType = MoveTypes.MoveNone;
					myFrame.Cursor = Cursors.Default;
				}
			}

			// A drag acts only with the left button down and a resize or move cursor showing. The
			// first such event pushes one undo point, so a whole drag undoes in one step.
			if ((e.Button == MouseButtons.Left) && (myFrame.Cursor != Cursors.Default))
			{
				if (!m_MovingObject) // Start of a new mouse move event
					AddUndoPoint();
				m_MovingObject = true;

				switch (m_MoveType)
				{
					case MoveTypes.MoveTop:
						MoveTopEdge(panelRelativeMousePosition, myFrame);
						break;
					case MoveTypes.MoveLeft:
						MoveLeftEdge(panelRelativeMousePosition, myFrame);
						break;
					case MoveTypes.MoveBottom:
						MoveBottomEdge(panelRelativeMousePosition, myFrame);
						break;
					case MoveTypes.MoveRight:
						MoveRightEdge(panelRelativeMousePosition, myFrame);
						break;
					case MoveTypes.MoveAll:
						MoveAll(panelRelativeMousePosition, myFrame);
						break;
				}
				myFrame.Refresh();
			}
			else
			{
				// Any move without the left button ends the drag, even if mouse-up was missed.
				m_MovingObject = false;
			}
		}

		/// <summary>
		/// Test for snapping to top or top of text area.
		/// Top of text area as defined by inside border so that it will be closest top left corner
		/// </summary>
		/// <returns>TRUE if snap occurs; amountToMove will also have a value</returns>
		private bool SnapTop(int panelRelativeMousePosition, PictureBox picFrame, out int amountToMove)
		{
			// Test top of text area
			if (MathUtilities.DoubleEquals(panelRelativeMousePosition, m_PageTextAreaTopInPixels, 5))
			{
				// The text-area top is tested before the page top. The returned amount is relative
				// to the box's current top. Example: with the text top at 59, a box top at 70 and
				// the mouse at 62, the result is 59 − 70 = −11.
				amountToMove = m_PageTextAreaTopInPixels - picFrame.Top;
				return true;
			}
			// Test absolute top
			if (MathUtilities.DoubleEquals(panelRelativeMousePosition, 0.0, 5) || (panelRelativeMousePosition < 0))
			{
				// A mouse above the panel also snaps to the page top, so an edge cannot be dragged
				// above the page.
				amountToMove = 0 - picFrame.Top;
				return true;
			}
			// otherwise its not close to top, it isn't < 0, so it is not top
			amountToMove = 0;
			return false;
		}

		/// <summary>
		/// Test for snapping to left or left of text area
		/// Left of text area as defined by inside border so that it will be closest to top left corner
		/// </summary>
		/// <returns>TRUE if snap occurs; amountToMove will also have a value</returns>
		private bool SnapLeft(int panelRelativeMousePosition, PictureBox picFrame, out int amountToMove)
		{
			// Test left of text area
			if (MathUtilities.DoubleEquals(panelRelativeMousePosition, m_PageTextAreaLeftInPixels, 5))
			{
				// Works like SnapTop, using the text-area left offset and then the page's left
				// edge.
				amountToMove = m_PageTextAreaLeftInPixels - picFrame.Left;
				return true;
			}
			// Test absolute left
			if (MathUtilities.DoubleEquals(panelRelativeMousePosition, 0.0, 5) || (panelRelativeMousePosition < 0))
			{
				amountToMove = 0 - picFrame.Left;
				return true;
			}
			// otherwise its not close to left, it isn't < 0, so it is not left
			amountToMove = 0;
			return false;
		}

		/// <summary>
		/// Test for snapping to Bottom.
		/// Bottom of text area as defined by OUTSIDE border so that it will be closest to bottom right corner
		/// </summary>
		/// <returns>TRUE if snap occurs; amountToMove will also have a value</returns>
		private bool SnapBottom(int panelRelativeMousePosition, PictureBox picFrame, out int amountToMove)
		{
			// Test bottom of text area
			if (MathUtilities.DoubleEquals(panelRelativeMousePosition, m_PageTextAreaTopInPixels + m_PageTextAreaHeightInPixels, 5))
			{
				// The amount moves the box's Bottom onto the text-area bottom. The text-area
				// bottom is tested before the page bottom.
				amountToMove = m_PageTextAreaTopInPixels + m_PageTextAreaHeightInPixels - picFrame.Bottom;
				return true;
			}
			// Test absolute Bottom
			if (MathUtilities.DoubleEquals(panelRelativeMousePosition, PanelPage.Height, 5) || (panelRelativeMousePosition > PanelPage.Height))
			{
				// The page-bottom snap places the box's Bottom two pixels above the panel height.
				// Example: a panel height of 590, a box bottom of 580 and the mouse at 593 give 8,
				// so the bottom becomes 588.
				amountToMove = PanelPage.Height - picFrame.Bottom - 2;
				return true;
			}
			// otherwise its not close to Bottom, it isn't > PanelPage.Height, so it is not Bottom
			amountToMove = 0;
			return false;
		}

		/// <summary>
		/// Test for snapping to Right.
		/// Right of text area as defined by OUTSIDE border so that it will be closest to bottom right corner
		/// </summary>
		/// <returns>TRUE if snap occurs; amountToMove will also have a value</returns>
		private bool SnapRight(int panelRelativeMousePosition, PictureBox picFrame, out int amountToMove)
		{
			// Test right of text area
			if (MathUtilities.DoubleEquals(panelRelativeMousePosition, m_PageTextAreaLeftInPixels + m_PageTextAreaWidthInPixels, 5))
			{
				amountToMove = m_PageTextAreaLeftInPixels + m_PageTextAreaWidthInPixels - picFrame.Right;
				return true;
			}
			// Test absolute Right
			if (MathUtilities.DoubleEquals(panelRelativeMousePosition, PanelPage.Width, 5) || (panelRelativeMousePosition > PanelPage.Width))
			{
				// Works like SnapBottom horizontally, leaving the box's Right two pixels inside
				// the panel width.
				amountToMove = PanelPage.Width - picFrame.Right - 2;
				return true;
			}
			// otherwise its not close to Right, it isn't > PanelPage.Width, so it is not Right
			amountToMove = 0;
			return false;
		}

		/// <summary>
		/// Processes moving the top edge of the given picframe.
		/// </summary>
		private void MoveTopEdge(Point panelRelativeMousePosition, PictureBox picFrame)
		{
			// Without a snap, the top edge follows the mouse exactly. Height changes by the
			// opposite amount, so the bottom edge stays where it was.
			if (!SnapTop(panelRelativeMousePosition.Y, picFrame, out int amountToMove))
			{
				amountToMove = panelRelativeMousePosition.Y - picFrame.Top;
			}
			picFrame.Top += amountToMove;
			picFrame.Height += 0 - amountToMove;
			UpdateFrameMetricsInfo(picFrame);
		}

		/// <summary>
		/// Processes moving the Left edge of the given picframe.
		/// </summary>
		private void MoveLeftEdge(Point panelRelativeMousePosition, PictureBox picFrame)
		{
			if (!SnapLeft(panelRelativeMousePosition.X, picFrame, out int amountToMove))
			{
				amountToMove = panelRelativeMousePosition.X - picFrame.Left;
			}
			// Left moves and Width shrinks or grows by the opposite amount, so the right edge
			// stays fixed.
			picFrame.Left += amountToMove;
			picFrame.Width += 0 - amountToMove;
			UpdateFrameMetricsInfo(picFrame);
		}

		/// <summary>
		/// Processes moving the Bottom edge of the given picframe.
		/// </summary>
		private void MoveBottomEdge(Point panelRelativeMousePosition, PictureBox picFrame)
		{
			if (!SnapBottom(panelRelativeMousePosition.Y, picFrame, out int amountToMove))
			{
				amountToMove = panelRelativeMousePosition.Y - picFrame.Bottom;
			}
			// Only Height changes, so the top edge stays fixed.
			picFrame.Height += amountToMove;
			UpdateFrameMetricsInfo(picFrame);
		}

		/// <summary>
		/// Processes moving the Right edge of the given picframe.
		/// </summary>
		private void MoveRightEdge(Point panelRelativeMousePosition, PictureBox picFrame)
		{
			if (!SnapRight(panelRelativeMousePosition.X, picFrame, out int amountToMove))
			{
				amountToMove = panelRelativeMousePosition.X - picFrame.Right;
			}
			// Only Width changes, so the left edge stays fixed.
			picFrame.Width += amountToMove;
			UpdateFrameMetricsInfo(picFrame);
		}

		/// <summary>
		/// In order to snap do an entire move, we have to track amountToMove all the way through,
		/// snapping individual edges to the points necessary and then updating the picFrame
		/// </summary>
		private void MoveAll(Point panelRelativeMousePosition, PictureBox picFrame)
		{
			var amountToMoveDown = 0;
			var amountToMoveRight = 0;
			// Moves nothing until the same frame is handled twice in a row, so the first event of
			// a drag only records a starting mouse point. Each snap test uses the edge where the
			// mouse delta would put it. Top is tried before bottom, and left before right.
			if (m_SenderName == picFrame.Name) //This ensures we are dealing with the same one we clicked on.
			{
				var snaptotop = SnapTop(panelRelativeMousePosition.Y - m_LastMousePosition.Y + picFrame.Top, picFrame, out amountToMoveDown);
				if (!snaptotop)
				{
					snaptotop = SnapBottom(panelRelativeMousePosition.Y - m_LastMousePosition.Y + picFrame.Bottom, picFrame, out amountToMoveDown);
				}
				var snaptoleft = SnapLeft(panelRelativeMousePosition.X - m_LastMousePosition.X + picFrame.Left, picFrame, out amountToMoveRight);
				if (!snaptoleft)
				{
					snaptoleft = SnapRight(panelRelativeMousePosition.X - m_LastMousePosition.X + picFrame.Right, picFrame, out amountToMoveRight);
				}

				if (!snaptotop)
					amountToMoveDown = panelRelativeMousePosition.Y - m_LastMousePosition.Y;
				if (!snaptoleft)
					amountToMoveRight = panelRelativeMousePosition.X - m_LastMousePosition.X;
			}

			// The last mouse point advances only when the box moves, or when none was recorded
			// yet. A snap that yields zero therefore lets the delta build up. Example: with the
			// box top on the text top at 59, a 3-pixel drag projects 62 and stays snapped. The
			// next event, 7 pixels from the stored point, projects 66, is outside the band, and
			// moves the box by 7.
			if ((amountToMoveRight != 0) || amountToMoveDown != 0 || ((m_LastMousePosition.X == 0) && (m_LastMousePosition.Y == 0)))
			{
				m_LastMousePosition = panelRelativeMousePosition;
			}

			if ((amountToMoveRight != 0) || (amountToMoveDown != 0))
			{
				picFrame.Top += amountToMoveDown;
				picFrame.Left += amountToMoveRight;
			}
			UpdateFrameMetricsInfo(picFrame);

			m_SenderName = picFrame.Name;
		}

		/// <summary>
		/// True when the local point is not within 5 pixels of any of the four edges.
		/// </summary>
		private static bool PointIsInsidePicFrame(Point localMousePosition, PictureBox picFrame)
		{
			return !IsNearPoint(localMousePosition.Y, 0) && // Top
				   !IsNearPoint(localMousePosition.Y, picFrame.Height) && // Bottom
				   !IsNearPoint(localMousePosition.X, 0) && // Left
				   !IsNearPoint(localMousePosition.X, picFrame.Width);
		}
		/// <summary>
		/// The default 5-pixel variance matches the tolerance used by the snap tests.
		/// </summary>
		private static bool IsNearPoint(int currentPoint, int targetPoint, int variance = 5)
		{
			return MathUtilities.DoubleEquals(currentPoint, targetPoint, variance);
		}

		/// <summary>
		/// Import a layout file into the current job.
		/// </summary>
		private void ButtonImport_Click(object sender, EventArgs e) => DebugUtilities.CatchClickExceptions(() =>
		{
			using (var openFileDialog = new OpenFileDialog())
			{
				openFileDialog.CheckFileExists = true;
				openFileDialog.AutoUpgradeEnabled = true;
				openFileDialog.CheckPathExists = true;
				openFileDialog.InitialDirectory = PAGlobal.SettingsDirectory;
				openFileDialog.Multiselect = false;
				openFileDialog.Title = Localizer.Str("Browse for file:");
				openFileDialog.Filter = "StudyBibleLayout files|StudyBibleLayout.xml|All Files|*.*";
				// Any result other than Cancel proceeds with the import.
				if (openFileDialog.PAShowDialog() != DialogResult.Cancel)
				{
					// The job's current layout file is first copied to a ".bak" file, overwriting
					// any earlier backup. The chosen file is then copied over the layout path
					// under the job's own file name, so the import reaches the disk before OK is
					// pressed.
					Trace.TraceInformation("~~~ CPL Import Layout {0}", openFileDialog.FileName);

					//Create a backup of the file before overwriting it.
					FileUtils.CopyFile(PathUtilities.GetStudyBibleLayoutFilePath(m_CallingJobSpecsForm.Job.JobDirectory),
						PathUtilities.GetStudyBibleLayoutFilePath(m_CallingJobSpecsForm.Job.JobDirectory) + ".bak", true);
					// regardless of the incoming file's name, use the one that PA wants
					FileUtils.CopyFile(openFileDialog.FileName,
						PathUtilities.GetStudyBibleLayoutFilePath(m_CallingJobSpecsForm.Job.JobDirectory), true);

					// The old category list is captured before the reload, because
					// ImportFrameDefinitions replaces the whole page definition.
					var oldCategoryDefs = m_SBPageDef.CategoryDefs;

					ImportFrameDefinitions();

					//Add any old ones back in that are not in the new one
					foreach (var oldCategoryDef in oldCategoryDefs)
					{
						// Old categories are added back only when no imported category has the
						// same name, so imported definitions win on name clashes.
						var oldDefinitionName = oldCategoryDef.Name;
						if (m_SBPageDef.CategoryDefs.All(cd => cd.Name != oldDefinitionName))
							m_SBPageDef.CategoryDefs.Add(oldCategoryDef);
					}

					ShowPage();
				}
			}

			UpdateFrameList(m_SBPageDef.FrameDefs);
		});

		/// <summary>
		/// Sets the tag values for each help-box LinkLabel which is displayed to the user
		/// when that LinkLabel is clicked.
		/// </summary>
		private void SetLabelsTagData()
		{
			// The help text shown for each label is stored in its Tag, ending with a note on
			// default units, and ShowLabelHelp reads it back.
			var unitsDefaultDetails = Localizer.Str("(default units: mm)");

			LabelppMarginOutside.Tag = Localizer.Str("Enter the outside margin. Specify partial values with decimals, e.g. .75 _not_ 3/4.") +
									   "\r\n" + unitsDefaultDetails;
			LabelppMarginInside.Tag = Localizer.Str("Enter the inside margin. Specify partial values with decimals, e.g. .75 _not_ 3/4.") +
									  "\r\n" + unitsDefaultDetails;
			LabelppMarginBottom.Tag = Localizer.Str("Enter the bottom margin. Specify partial values with decimals, e.g. .75 _not_ 3/4.") +
									  "\r\n" + unitsDefaultDetails;
			LabelppMarginTop.Tag = Localizer.Str("Enter the top margin. Specify partial values with decimals, e.g. .75 _not_ 3/4.") +
								   "\r\n" + unitsDefaultDetails;
			LabelppPageHeight.Tag = Localizer.Str("Enter the page height. Specify partial values with decimals, e.g. 8.5 _not_ 8 1/2.") +
									"\r\n" + unitsDefaultDetails;
			LabelppPageWidth.Tag = Localizer.Str("Enter the page width. Specify partial values with decimals, e.g. 8.5 _not_ 8 1/2.") +
								   "\r\n" + unitsDefaultDetails;
		}

		/// <summary>
		/// Displays a popup box with the tag-content of the clicked object.  Used for link-labels.
		/// </summary>
		private static void ShowLabelHelp(object sender)
		{
			// Generic help box for link tags, displays tag content.
			// Assumes control has tag property.
			var msgBoxStr = ((Control)sender).Tag.ToString();
			// The Tag text is passed as both message strings, because it is already localized.
			UI.TestableMessageBox(msgBoxStr, msgBoxStr, Localizer.Str("Help"),
				MessageBoxButtons.OK, MessageBoxIcon.None);
		}

		private void LinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			ShowLabelHelp(sender);
		}

		private void ppControl_Leave(object sender, EventArgs e)
		{
			// Leaving a size or margin box redraws the preview with the new value. These edits
			// push no undo point and reach the calling form only through a successful save.
			ShowPage();
		}

		private void ppControl_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Return)
				ShowPage();
		}

		private void CustomPageLayoutForm_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.Control && e.KeyCode == Keys.Z)
			{
				// KeyPreview lets the form see Ctrl+Z and Ctrl+Y before the focused control does.
				// Suppressing the key press keeps a text box from also handling it.
				e.SuppressKeyPress = true;
				Undo();
			}
			else if (e.Control && e.KeyCode == Keys.Y)
			{
				e.SuppressKeyPress = true;
				Redo();
			}
		}

		#endregion

		private void Undo()
		{
			if (m_UndoStack.Count == 0)
				return;
			// The current state goes onto the redo stack before the latest snapshot becomes live.
			// The snapshot's dictionaries are used directly, because they are removed from the
			// stack.
			m_RedoStack.Add(new UndoPoint(m_SBPageDef.FrameDefs, m_DeletedFrameDefs));
			var undoPoint = m_UndoStack.Last();
			m_SBPageDef.FrameDefs = undoPoint.FrameDefinitions;
			m_DeletedFrameDefs = undoPoint.DeletedFrameDefinitions;
			m_UndoStack.RemoveAt(m_UndoStack.Count - 1);
			DrawFrames();
			UpdateFrameList(m_SBPageDef.FrameDefs);
		}

		private void Redo()
		{
			if (m_RedoStack.Count == 0)
				return;
			// This mirrors Undo: the current state moves onto the undo stack and the latest redo
			// snapshot becomes live.
			m_UndoStack.Add(new UndoPoint(m_SBPageDef.FrameDefs, m_DeletedFrameDefs));
			var undoPoint = m_RedoStack.Last();
			m_SBPageDef.FrameDefs = undoPoint.FrameDefinitions;
			m_DeletedFrameDefs = undoPoint.DeletedFrameDefinitions;
			m_RedoStack.RemoveAt(m_RedoStack.Count - 1);
			DrawFrames();
			UpdateFrameList(m_SBPageDef.FrameDefs);
		}

		private void AddUndoPoint()
		{
			// Every undo point also writes the debug layout files, including at the start of each
			// drag.
			SaveDebugLayoutFile();
			m_UndoStack.Add(new UndoPoint(m_SBPageDef.FrameDefs, m_DeletedFrameDefs));
			// Any new edit drops the redo history.
			m_RedoStack = new List<UndoPoint>();
		}

		/// <summary>
		/// Keeps a copy of the previous layout file in the job's debug directory and
		/// saves the current page layout there.
		/// </summary>
		private void SaveDebugLayoutFile()
		{
			// If loading throws an exception, this old file will
			// be handy for seeing what has changed.
			var oldDebugFile = Path.Combine(m_CallingJobSpecsForm.Job.DebugDirectory,
				Path.GetFileName(SBUtilities.DeserializableFilePath(m_CallingJobSpecsForm.Job.JobDirectory)) + ".Bad");
			// The previous ".Bad" copy is deleted and replaced by a copy of the job's current
			// file. The page definition, with the checkbox states copied in, is then saved into
			// the debug directory instead of the job directory.
			File.Delete(oldDebugFile);

			FileUtils.CopyFile(SBUtilities.DeserializableFilePath(m_CallingJobSpecsForm.Job.JobDirectory), oldDebugFile, true);
			m_SBPageDef.MirroredPages = CheckBoxMirrorPages.Checked;
			m_SBPageDef.ManualSideBars = CheckBoxManualSidebars.Checked;
			m_SBPageDef.SaveChanges(m_CallingJobSpecsForm.Job.DebugDirectory);
		}

		private void PanelTextArea_Paint(object sender, PaintEventArgs e)
		{
			// The rectangle is one pixel smaller than the panel, so its right and bottom lines
			// fall inside the visible area.
			e.Graphics.DrawRectangle(Pens.LightGray, 0, 0, PanelTextArea.Width - 1, PanelTextArea.Height - 1);
			base.OnPaint(e);
		}

		private void CheckBoxManualSidebars_CheckedChanged(object sender, EventArgs e)
		{
			EnableDisableControls();
			m_SBPageDef.ManualSideBars = CheckBoxManualSidebars.Checked;
			Trace.TraceInformation("~~~ CPL Check manual sidebars {0}", CheckBoxManualSidebars.Checked);
			// Turning manual sidebars on reuses an existing "sbar" frame or builds one spanning
			// the left half. In both cases it is reset to the full text height, glued to the page
			// top, with no grow-to frames. Turning them off leaves "sbar" in place, so it then
			// shows as an ordinary frame.
			if (m_SBPageDef.ManualSideBars)
			{
				SBFrameProperties sbar;
				if (m_SBPageDef.FrameDefs.Keys.Contains("sbar"))
				{
					sbar = m_SBPageDef.FrameDefs["sbar"];
				}
				else
				{
					sbar = new SBFrameProperties { SbfName = "sbar" };
					var defaultEsbSFM = new SBSfm("esb");
					sbar.SbfSfms = new List<SBSfm> { defaultEsbSFM };

					sbar.SbfGeometricBounds = new string[4];
					sbar.SbfGeometricBounds[1] = "0%";
					sbar.SbfGeometricBounds[3] = "50%";
					sbar.SbfCols = 1;
					sbar.Gutter = "12pt";
					sbar.SbfSfmNewLines = new List<Tuple<string, string>>();
					sbar.SbfRuleAbove = false;
					sbar.GrowToFrames = new List<SBGrowToFrameItem>();

					// create an empty list so that the footnote properties dialog will have something to work with
					sbar.NoteConfiguration = new List<List<Tuple<string, string>>>();
				}

				sbar.SbfGeometricBounds[0] = "0%";
				sbar.SbfGeometricBounds[2] = "100%";
				sbar.GrowToFrames = new List<SBGrowToFrameItem>();
				sbar.GluePosition = GluePositionTypes.GpGlueToPageTop;

				// Update sbar in list
				m_SBPageDef.FrameDefs.Remove("sbar");
				// Removing and re-adding the key stores the frame under "sbar" whether it was
				// found or newly built.
				m_SBPageDef.FrameDefs.Add("sbar", sbar);
			}

			UpdateFrameList(m_SBPageDef.FrameDefs);
			ShowPage();
		}

		/// <summary>
		/// The frame is built the same way as in the checkbox handler. For an existing "sbar", the
		/// bound, grow-to and glue resets change the stored object before the dialog opens, so they
		/// remain even if the dialog is cancelled.
		/// </summary>
		private void ButtonEdit_Click(object sender, EventArgs e)
		{
			// This button is only enabled when the Manual Sidebars check box is checked
			SBFrameProperties sbFrameProps;
			if (m_SBPageDef.FrameDefs.Keys.Contains("sbar"))
			{
				sbFrameProps = m_SBPageDef.FrameDefs["sbar"];
			}
			else
			{
				sbFrameProps = new SBFrameProperties { SbfName = "sbar" };
				var defaultEsbSFM = new SBSfm("esb");
				sbFrameProps.SbfSfms = new List<SBSfm> { defaultEsbSFM };

				sbFrameProps.SbfGeometricBounds = new string[4];
				sbFrameProps.SbfGeometricBounds[1] = "0%";
				sbFrameProps.SbfGeometricBounds[3] = "50%";
				sbFrameProps.SbfCols = 1;
				sbFrameProps.Gutter = "12pt";
				sbFrameProps.SbfSfmNewLines = new List<Tuple<string, string>>();
				sbFrameProps.SbfRuleAbove = false;
				sbFrameProps.GrowToFrames = new List<SBGrowToFrameItem>();
			}
			sbFrameProps.SbfGeometricBounds[0] = "0%";
			sbFrameProps.SbfGeometricBounds[2] = "100%";
			sbFrameProps.GrowToFrames = new List<SBGrowToFrameItem>();
			sbFrameProps.GluePosition = GluePositionTypes.GpGlueToPageTop;

			using (var sidebarDefinitionForm = new EditSidebarDefinitionForm(sbFrameProps))
			{
				if (sidebarDefinitionForm.PAShowDialog(this) == DialogResult.OK)
				{
					Trace.TraceInformation("~~~ CPL Edit Sidebar");
					// Update sbar in list
					m_SBPageDef.FrameDefs.Remove("sbar");
					// On OK the dialog's returned definition replaces whatever was stored under
					// "sbar".
					m_SBPageDef.FrameDefs.Add("sbar", sidebarDefinitionForm.SbarDef);
				}
			}

			UpdateFrameList(m_SBPageDef.FrameDefs);
		}

		private void ListBoxFrames_DoubleClick(object sender, EventArgs e) => DebugUtilities.CatchClickExceptions(
			OpenFrameDefinitionsForSelectedItem);

		private void OpenFrameDefinitionsForSelectedItem()
		{
			if (ListBoxFrames.SelectedIndex == -1)
				return;
			var selectedFrameName = ListBoxFrames.SelectedItem.ToString();
			var frameProps = m_SBPageDef.FrameDefs[selectedFrameName];
			// The dialog receives only the frames shown in the list, so the manual sidebar is not
			// offered there.
			var dictFrameDefsForForm = new Dictionary<string, SBFrameProperties>();
			foreach (var dictionaryName in ListBoxFrames.Items)
			{
				var name = dictionaryName.ToString();
				dictFrameDefsForForm.Add(name, m_SBPageDef.FrameDefs[name]);
			}
			using (var frmEditFrameProperties =
				new FrameDefinitionsForm(frameProps, dictFrameDefsForForm, CheckBoxManualSidebars.Checked, project, job))
			{
				// The dialog opens only if it reports itself valid. On OK the whole page
				// definition is saved straight to the job directory, before the main OK, and the
				// preview is redrawn.
				if (frmEditFrameProperties.IsValid && frmEditFrameProperties.PAShowDialog() == DialogResult.OK)
				{
					// Save SBPageDefinition
					m_SBPageDef.SaveChanges(m_CallingJobSpecsForm.Job.JobDirectory);
					DrawFrames();
				}
			}
		}

		private void ButtonDeleteFrame_Click(object sender, EventArgs e)
		{
			DeleteSelectedFrame();
		}

		private void ListBoxFrames_KeyUp(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Delete)
			{
				DeleteSelectedFrame();
			}

			if (e.KeyCode == Keys.Return)
				OpenFrameDefinitionsForSelectedItem();
		}

		private void DeleteSelectedFrame()
		{
			if (ListBoxFrames.SelectedItem != null)
			{
				// The frame is recorded as deleted before the undo point, so the snapshot already
				// lists it. If the name was deleted earlier, the first stored definition is kept.
				var selectedFrameName = ListBoxFrames.SelectedItem.ToString();

				Trace.TraceInformation("~~~ CPL DeleteFrame {0}", selectedFrameName);

				if (!m_DeletedFrameDefs.ContainsKey(selectedFrameName)) // A file load doesn't have a deleted frame undo yet
					m_DeletedFrameDefs.Add(selectedFrameName, m_SBPageDef.FrameDefs[selectedFrameName]);

				// The snapshot is taken while the frame is still in FrameDefs, so Undo brings it
				// back.
				AddUndoPoint();

				// Remove from the FrameDefs
				m_SBPageDef.FrameDefs.Remove(selectedFrameName);
				// Also make sure this frame we are removing is not associated with anyone else
				foreach (var frameProperties in m_SBPageDef.FrameDefs.Values)
				{
					// Glue references to the deleted frame are cleared to an empty string, and its
					// grow-to entries are removed from every remaining frame.
					if (frameProperties.GlueToFrame == selectedFrameName)
						frameProperties.GlueToFrame = string.Empty;
					frameProperties.GrowToFrames.RemoveAll(f => f.GrowToFrameName == selectedFrameName);
				}

				UpdateFrameList(m_SBPageDef.FrameDefs);
				CheckEnableDeleteRenameFrameButtons();
				ShowPage(); // Will call draw frames
			}
		}

		private void ListBoxFrames_SelectedIndexChanged(object sender, EventArgs e)
		{
			CheckEnableDeleteRenameFrameButtons();
			SetSelectedFrame();
		}

		private void CheckEnableDeleteRenameFrameButtons()
		{
			// Delete and rename need a selected frame, so both buttons follow the list selection.
			if (ListBoxFrames.SelectedItem != null)
			{
				ButtonDeleteFrame.Enabled = true;
				ButtonRenameFrame.Enabled = true;
			}
			else
			{
				ButtonDeleteFrame.Enabled = false;
				ButtonRenameFrame.Enabled = false;
			}
		}

		private void ButtonRenameFrame_Click(object sender, EventArgs e)
		{
			if (ListBoxFrames.SelectedItem != null)
			{
				var oldName = ListBoxFrames.SelectedItem.ToString();
				using (var form = new EditPropertyForm(Localizer.Str("New Frame Name"), oldName))
				{
					if (form.PAShowDialog() == DialogResult.OK)
					{
						// Uses the same rules as adding a frame. A rename that only changes letter
						// case is rejected, because the lower-cased name is already a key.
						var newName = form.PropertyValue.ToLowerInvariant();
						if (newName.Length == 0)
						{
							UI.TestableMessageBox("You must specify a frame name.",
								Localizer.Str("You must specify a frame name."),
								Localizer.Str("Rename Frame"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
						}
						else if (m_SBPageDef.FrameDefs.Keys.Contains(newName))
						{
							var messageToUser = string.Format("The frame name {0} has already been used. Try another name.", newName);
							var message = string.Format(Localizer.Str("The frame name {0} has already been used. Try another name."), newName);
							UI.TestableMessageBox(messageToUser, message,
								Localizer.Str("Rename Frame"), MessageBoxButtons.OK, MessageBoxIcon.Hand);
						}
						else
						{
							// A rename pushes no undo point. The matching picture box is renamed
							// in place, so no redraw is needed to keep mouse handling tied to the
							// right definition.
							Trace.TraceInformation("~~~ RenameFrame from {0} to {1}", oldName, newName);
							// Fix up any references in frames
							UpdateReferencesToFrame(oldName, newName);

							UpdateFrameList(m_SBPageDef.FrameDefs);

							// Now the picturebox with the old name and rename it
							foreach (Control control in PanelPage.Controls)
							{
								if (control is PictureBox && control.Name == oldName)
									control.Name = newName;
							}

							return;
						}
					}
				}
			}
		}

		/// <summary>
		/// Load runs when the form is first shown, after Init, so deletions start empty for each
		/// showing.
		/// </summary>
		private void CustomPageLayoutForm_Load(object sender, EventArgs e)
		{
			//init the new dictionary
			m_DeletedFrameDefs = new Dictionary<string, SBFrameProperties>();
		}

		private void ButtonMoveUp_Click(object sender, EventArgs e)
		{
			// The first item cannot move up, and SelectedItem is null when nothing is selected.
			// Example: index 3 moves to index 2, and the list is rebuilt and reselected there. The
			// redraw changes which frame paints on top.
			if ((ListBoxFrames.SelectedIndex == 0) || ListBoxFrames.SelectedItem == null)
				return;
			var selected = ListBoxFrames.SelectedIndex - 1;
			Trace.TraceInformation("~~~ CPL Move {0} Frame Up from {1} to {2}", ListBoxFrames.SelectedItem, selected + 1, selected);
			m_SBPageDef.FrameDisplayOrder.MoveItemToIndex(ListBoxFrames.SelectedIndex, selected);
			UpdateFrameList(m_SBPageDef.FrameDefs);
			DrawFrames();
			ListBoxFrames.SelectedIndex = selected;
		}

		private void ButtonMoveDown_Click(object sender, EventArgs e)
		{
			// The last item cannot move down. Otherwise this mirrors the move-up handler.
			if (ListBoxFrames.SelectedIndex == (ListBoxFrames.Items.Count - 1) ||
				ListBoxFrames.SelectedItem == null)
				return;
			var selected = ListBoxFrames.SelectedIndex + 1;
			m_SBPageDef.FrameDisplayOrder.MoveItemToIndex(ListBoxFrames.SelectedIndex, selected);
			UpdateFrameList(m_SBPageDef.FrameDefs);
			DrawFrames();
			ListBoxFrames.SelectedIndex = selected;
		}
		#region Windows Form Designer generated code

		/// <summary>
		/// Child class that can tell DrawFrames that it has been selected.
		/// This is to show that it is an item of focus for editting
		/// </summary>
		private class SelectablePictureBox : PictureBox
		{
			/// <summary>
			/// Set by SetSelectedFrame. While true, painting drops the normal border and draws a
			/// green one around the clip rectangle, which covers the whole box after Refresh.
			/// </summary>
			public bool selected = false;

			protected override void OnPaint(PaintEventArgs pe) => DebugUtilities.CatchEventExceptions(() =>
			{
				base.OnPaint(pe);
				if (selected)
				{
					this.BorderStyle = BorderStyle.None;
					ControlPaint.DrawBorder(pe.Graphics, pe.ClipRectangle,
						Color.LawnGreen, ButtonBorderStyle.Solid);
				}
				else
					this.BorderStyle = BorderStyle.FixedSingle;
			});
		}

		/// <summary>
		/// Disposes designer components. The frame picture boxes are children of PanelPage and are
		/// released with it, or earlier by DrawFrames.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Builds the dialog's controls, sizes and event wiring. PanelPage's height set here is the
		/// basis of the conversion factor in ShowPage, and KeyPreview enables the undo and redo
		/// shortcuts.
		/// </summary>
		private void InitializeComponent()
		{
			components = new Container();
			this.ppMarginOutside = new TextBox();
			this.LabelppMarginOutside = new LinkLabel();
			this.LabelppMarginInside = new LinkLabel();
			this.ButtonDeleteFrame = new Button();
			this.ButtonRenameFrame = new Button();
			this.LabelFrameDefinitions = new Label();
			this.FlowLayoutPanel2 = new FlowLayoutPanel();
			this.ListBoxFrames = new ListBox();
			this.CheckBoxMirrorPages = new CheckBox();
			this.GroupBoxPageSize = new GroupBox();
			this.ppPageHeight = new TextBox();
			this.LabelppPageHeight = new LinkLabel();
			this.LabelppPageWidth = new LinkLabel();
			this.ppPageWidth = new TextBox();
			this.GroupBoxPageMargins = new GroupBox();
			this.ppMarginInside = new TextBox();
			this.ppMarginBottom = new TextBox();
			this.LabelppMarginBottom = new LinkLabel();
			this.LabelppMarginTop = new LinkLabel();
			this.ppMarginTop = new TextBox();
			this.CheckBoxManualSidebars = new CheckBox();
			this.ButtonEditSbarFrame = new Button();
			this.FlowLayoutPanel3 = new FlowLayoutPanel();
			this.cmdOK = new Button();
			this.cmdCancel = new Button();
			this.FlowLayoutPanel1 = new FlowLayoutPanel();
			this.LabelPageLayout = new Label();
			this.PanelPage = new Panel();
			this.PanelTextArea = new Panel();
			this.FlowLayoutPanel4 = new FlowLayoutPanel();
			this.ButtonAddFrame = new Button();
			this.ButtonImport = new Button();
			this.FlowLayoutPanel5 = new FlowLayoutPanel();
			this.ButtonMoveUp = new Button();
			this.ButtonMoveDown = new Button();
			this.TableLayoutPanel1 = new TableLayoutPanel();
			this.FlowLayoutPanel2.SuspendLayout();
			this.GroupBoxPageSize.SuspendLayout();
			this.GroupBoxPageMargins.SuspendLayout();
			this.FlowLayoutPanel3.SuspendLayout();
			this.FlowLayoutPanel1.SuspendLayout();
			this.PanelPage.SuspendLayout();
			this.FlowLayoutPanel4.SuspendLayout();
			this.FlowLayoutPanel5.SuspendLayout();
			this.TableLayoutPanel1.SuspendLayout();
			this.SuspendLayout();
			this.ppMarginOutside.Font = new Font("Arial", 9F);
			this.ppMarginOutside.Location = new Point(83, 90);
			this.ppMarginOutside.Margin = new Padding(2, 2, 2, 2);
			this.ppMarginOutside.Name = "ppMarginOutside";
			this.ppMarginOutside.Size = new Size(132, 21);
			this.ppMarginOutside.TabIndex = 92;
			this.ppMarginOutside.WordWrap = false;
			this.ppMarginOutside.KeyDown += new KeyEventHandler(this.ppControl_KeyDown);
			this.ppMarginOutside.Leave += new EventHandler(this.ppControl_Leave);
			this.LabelppMarginOutside.AutoSize = true;
			this.LabelppMarginOutside.Font = new Font("Tahoma", 8.25f);
			this.LabelppMarginOutside.LinkBehavior = LinkBehavior.HoverUnderline;
			this.LabelppMarginOutside.LinkColor = SystemColors.HotTrack;
			this.LabelppMarginOutside.Location = new Point(22, 94);
			this.LabelppMarginOutside.Margin = new Padding(2, 2, 2, 2);
			this.LabelppMarginOutside.Name = "LabelppMarginOutside";
			this.LabelppMarginOutside.Size = new Size(44, 13);
			this.LabelppMarginOutside.TabIndex = 94;
			this.LabelppMarginOutside.TabStop = true;
			this.LabelppMarginOutside.Text = "Outside";
			this.LabelppMarginOutside.LinkClicked += new LinkLabelLinkClickedEventHandler(this.LinkLabel_LinkClicked);
			this.LabelppMarginInside.AutoSize = true;
			this.LabelppMarginInside.Font = new Font("Tahoma", 8.25f);
			this.LabelppMarginInside.LinkBehavior = LinkBehavior.HoverUnderline;
			this.LabelppMarginInside.LinkColor = SystemColors.HotTrack;
			this.LabelppMarginInside.Location = new Point(22, 70);
			this.LabelppMarginInside.Margin = new Padding(2, 2, 2, 2);
			this.LabelppMarginInside.Name = "LabelppMarginInside";
			this.LabelppMarginInside.Size = new Size(36, 13);
			this.LabelppMarginInside.TabIndex = 93;
			this.LabelppMarginInside.TabStop = true;
			this.LabelppMarginInside.Text = "Inside";
			this.LabelppMarginInside.LinkClicked += new LinkLabelLinkClickedEventHandler(this.LinkLabel_LinkClicked);
			this.ButtonDeleteFrame.BackColor = SystemColors.Control;
			this.ButtonDeleteFrame.Enabled = false;
			this.ButtonDeleteFrame.Font = new Font("Arial", 8f);
			this.ButtonDeleteFrame.Location = new Point(231, 3);
			this.ButtonDeleteFrame.Name = "ButtonDeleteFrame";
			this.ButtonDeleteFrame.Size = new Size(108, 26);
			this.ButtonDeleteFrame.TabIndex = 102;
			this.ButtonDeleteFrame.Text = "Delete Frame";
			this.ButtonDeleteFrame.UseVisualStyleBackColor = false;
			this.ButtonDeleteFrame.Click += new EventHandler(this.ButtonDeleteFrame_Click);
			this.ButtonRenameFrame.BackColor = SystemColors.Control;
			this.ButtonRenameFrame.Enabled = false;
			this.ButtonRenameFrame.Font = new Font("Arial", 8f);
			this.ButtonRenameFrame.Location = new Point(345, 3);
			this.ButtonRenameFrame.Name = "ButtonRenameFrame";
			this.ButtonRenameFrame.Size = new Size(108, 26);
			this.ButtonRenameFrame.TabIndex = 103;
			this.ButtonRenameFrame.Text = "Rename Frame";
			this.ButtonRenameFrame.UseVisualStyleBackColor = false;
			this.ButtonRenameFrame.Click += new EventHandler(this.ButtonRenameFrame_Click);
			this.LabelFrameDefinitions.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.LabelFrameDefinitions.Location = new Point(3, 0);
			this.LabelFrameDefinitions.Name = "LabelFrameDefinitions";
			this.LabelFrameDefinitions.Size = new Size(234, 20);
			this.LabelFrameDefinitions.TabIndex = 7;
			this.LabelFrameDefinitions.Text = "Frame Definitions";
			this.LabelFrameDefinitions.TextAlign = ContentAlignment.TopCenter;
			this.FlowLayoutPanel2.Controls.Add(this.LabelFrameDefinitions);
			this.FlowLayoutPanel2.Controls.Add(this.ListBoxFrames);
			this.FlowLayoutPanel2.Controls.Add(this.CheckBoxMirrorPages);
			this.FlowLayoutPanel2.Controls.Add(this.GroupBoxPageSize);
			this.FlowLayoutPanel2.Controls.Add(this.GroupBoxPageMargins);
			this.FlowLayoutPanel2.Controls.Add(this.CheckBoxManualSidebars);
			this.FlowLayoutPanel2.Controls.Add(this.ButtonEditSbarFrame);
			this.FlowLayoutPanel2.Dock = DockStyle.Fill;
			this.FlowLayoutPanel2.Location = new Point(507, 17);
			this.FlowLayoutPanel2.Margin = new Padding(2, 2, 2, 2);
			this.FlowLayoutPanel2.Name = "FlowLayoutPanel2";
			this.FlowLayoutPanel2.Size = new Size(260, 614);
			this.FlowLayoutPanel2.TabIndex = 105;
			this.ListBoxFrames.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.ListBoxFrames.FormattingEnabled = true;
			this.ListBoxFrames.Location = new Point(3, 23);
			this.ListBoxFrames.Name = "ListBoxFrames";
			this.ListBoxFrames.Size = new Size(231, 329);
			this.ListBoxFrames.TabIndex = 101;
			this.ListBoxFrames.SelectedIndexChanged += new EventHandler(this.ListBoxFrames_SelectedIndexChanged);
			this.ListBoxFrames.DoubleClick += new EventHandler(this.ListBoxFrames_DoubleClick);
			this.ListBoxFrames.KeyUp += new KeyEventHandler(this.ListBoxFrames_KeyUp);
			this.CheckBoxMirrorPages.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.CheckBoxMirrorPages.Font = new Font("Tahoma", 8.25f);
			this.CheckBoxMirrorPages.Location = new Point(3, 358);
			this.CheckBoxMirrorPages.Name = "CheckBoxMirrorPages";
			this.CheckBoxMirrorPages.Size = new Size(231, 17);
			this.CheckBoxMirrorPages.TabIndex = 97;
			this.CheckBoxMirrorPages.Text = "Mirror Pages";
			this.CheckBoxMirrorPages.UseVisualStyleBackColor = true;
			this.GroupBoxPageSize.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.GroupBoxPageSize.Controls.Add(this.ppPageHeight);
			this.GroupBoxPageSize.Controls.Add(this.LabelppPageHeight);
			this.GroupBoxPageSize.Controls.Add(this.LabelppPageWidth);
			this.GroupBoxPageSize.Controls.Add(this.ppPageWidth);
			this.GroupBoxPageSize.Font = new Font("Arial", 9F, FontStyle.Italic, GraphicsUnit.Point, 0);
			this.GroupBoxPageSize.Location = new Point(3, 381);
			this.GroupBoxPageSize.Name = "GroupBoxPageSize";
			this.GroupBoxPageSize.Size = new Size(231, 75);
			this.GroupBoxPageSize.TabIndex = 96;
			this.GroupBoxPageSize.TabStop = false;
			this.GroupBoxPageSize.Text = "Page Size";
			this.ppPageHeight.Font = new Font("Arial", 9F);
			this.ppPageHeight.Location = new Point(83, 42);
			this.ppPageHeight.Margin = new Padding(2, 2, 2, 2);
			this.ppPageHeight.Name = "ppPageHeight";
			this.ppPageHeight.Size = new Size(132, 21);
			this.ppPageHeight.TabIndex = 82;
			this.ppPageHeight.WordWrap = false;
			this.ppPageHeight.KeyDown += new KeyEventHandler(this.ppControl_KeyDown);
			this.ppPageHeight.Leave += new EventHandler(this.ppControl_Leave);
			this.LabelppPageHeight.AutoSize = true;
			this.LabelppPageHeight.Font = new Font("Tahoma", 8.25f);
			this.LabelppPageHeight.LinkBehavior = LinkBehavior.HoverUnderline;
			this.LabelppPageHeight.LinkColor = SystemColors.HotTrack;
			this.LabelppPageHeight.Location = new Point(22, 46);
			this.LabelppPageHeight.Margin = new Padding(2, 2, 2, 2);
			this.LabelppPageHeight.Name = "LabelppPageHeight";
			this.LabelppPageHeight.Size = new Size(38, 13);
			this.LabelppPageHeight.TabIndex = 85;
			this.LabelppPageHeight.TabStop = true;
			this.LabelppPageHeight.Text = "Height";
			this.LabelppPageHeight.LinkClicked += new LinkLabelLinkClickedEventHandler(this.LinkLabel_LinkClicked);
			this.LabelppPageWidth.AutoSize = true;
			this.LabelppPageWidth.Font = new Font("Tahoma", 8.25f);
			this.LabelppPageWidth.LinkBehavior = LinkBehavior.HoverUnderline;
			this.LabelppPageWidth.LinkColor = SystemColors.HotTrack;
			this.LabelppPageWidth.Location = new Point(22, 21);
			this.LabelppPageWidth.Margin = new Padding(2, 2, 2, 2);
			this.LabelppPageWidth.Name = "LabelppPageWidth";
			this.LabelppPageWidth.Size = new Size(35, 13);
			this.LabelppPageWidth.TabIndex = 84;
			this.LabelppPageWidth.TabStop = true;
			this.LabelppPageWidth.Text = "Width";
			this.LabelppPageWidth.LinkClicked += new LinkLabelLinkClickedEventHandler(this.LinkLabel_LinkClicked);
			this.ppPageWidth.Font = new Font("Arial", 9F);
			this.ppPageWidth.Location = new Point(83, 18);
			this.ppPageWidth.Margin = new Padding(2, 2, 2, 2);
			this.ppPageWidth.Name = "ppPageWidth";
			this.ppPageWidth.Size = new Size(132, 21);
			this.ppPageWidth.TabIndex = 81;
			this.ppPageWidth.WordWrap = false;
			this.ppPageWidth.KeyDown += new KeyEventHandler(this.ppControl_KeyDown);
			this.ppPageWidth.Leave += new EventHandler(this.ppControl_Leave);
			this.GroupBoxPageMargins.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.GroupBoxPageMargins.Controls.Add(this.ppMarginOutside);
			this.GroupBoxPageMargins.Controls.Add(this.LabelppMarginOutside);
			this.GroupBoxPageMargins.Controls.Add(this.LabelppMarginInside);
			this.GroupBoxPageMargins.Controls.Add(this.ppMarginInside);
			this.GroupBoxPageMargins.Controls.Add(this.ppMarginBottom);
			this.GroupBoxPageMargins.Controls.Add(this.LabelppMarginBottom);
			this.GroupBoxPageMargins.Controls.Add(this.LabelppMarginTop);
			this.GroupBoxPageMargins.Controls.Add(this.ppMarginTop);
			this.GroupBoxPageMargins.Font = new Font("Arial", 9F, FontStyle.Italic, GraphicsUnit.Point, 0);
			this.GroupBoxPageMargins.Location = new Point(3, 462);
			this.GroupBoxPageMargins.Name = "GroupBoxPageMargins";
			this.GroupBoxPageMargins.Size = new Size(231, 122);
			this.GroupBoxPageMargins.TabIndex = 95;
			this.GroupBoxPageMargins.TabStop = false;
			this.GroupBoxPageMargins.Text = "Page Margins";
			this.ppMarginInside.Font = new Font("Arial", 9F);
			this.ppMarginInside.Location = new Point(83, 66);
			this.ppMarginInside.Margin = new Padding(2, 2, 2, 2);
			this.ppMarginInside.Name = "ppMarginInside";
			this.ppMarginInside.Size = new Size(132, 21);
			this.ppMarginInside.TabIndex = 91;
			this.ppMarginInside.WordWrap = false;
			this.ppMarginInside.KeyDown += new KeyEventHandler(this.ppControl_KeyDown);
			this.ppMarginInside.Leave += new EventHandler(this.ppControl_Leave);
			this.ppMarginBottom.Font = new Font("Arial", 9F);
			this.ppMarginBottom.Location = new Point(83, 42);
			this.ppMarginBottom.Margin = new Padding(2, 2, 2, 2);
			this.ppMarginBottom.Name = "ppMarginBottom";
			this.ppMarginBottom.Size = new Size(132, 21);
			this.ppMarginBottom.TabIndex = 87;
			this.ppMarginBottom.WordWrap = false;
			this.ppMarginBottom.KeyDown += new KeyEventHandler(this.ppControl_KeyDown);
			this.ppMarginBottom.Leave += new EventHandler(this.ppControl_Leave);
			this.LabelppMarginBottom.AutoSize = true;
			this.LabelppMarginBottom.Font = new Font("Tahoma", 8.25f);
			this.LabelppMarginBottom.LinkBehavior = LinkBehavior.HoverUnderline;
			this.LabelppMarginBottom.LinkColor = SystemColors.HotTrack;
			this.LabelppMarginBottom.Location = new Point(22, 46);
			this.LabelppMarginBottom.Margin = new Padding(2, 2, 2, 2);
			this.LabelppMarginBottom.Name = "LabelppMarginBottom";
			this.LabelppMarginBottom.Size = new Size(41, 13);
			this.LabelppMarginBottom.TabIndex = 90;
			this.LabelppMarginBottom.TabStop = true;
			this.LabelppMarginBottom.Text = "Bottom";
			this.LabelppMarginBottom.LinkClicked += new LinkLabelLinkClickedEventHandler(this.LinkLabel_LinkClicked);
			this.LabelppMarginTop.AutoSize = true;
			this.LabelppMarginTop.Font = new Font("Tahoma", 8.25f);
			this.LabelppMarginTop.LinkBehavior = LinkBehavior.HoverUnderline;
			this.LabelppMarginTop.LinkColor = SystemColors.HotTrack;
			this.LabelppMarginTop.Location = new Point(22, 21);
			this.LabelppMarginTop.Margin = new Padding(2, 2, 2, 2);
			this.LabelppMarginTop.Name = "LabelppMarginTop";
			this.LabelppMarginTop.Size = new Size(25, 13);
			this.LabelppMarginTop.TabIndex = 89;
			this.LabelppMarginTop.TabStop = true;
			this.LabelppMarginTop.Text = "Top";
			this.LabelppMarginTop.LinkClicked += new LinkLabelLinkClickedEventHandler(this.LinkLabel_LinkClicked);
			this.ppMarginTop.Font = new Font("Arial", 9F);
			this.ppMarginTop.Location = new Point(83, 18);
			this.ppMarginTop.Margin = new Padding(2, 2, 2, 2);
			this.ppMarginTop.Name = "ppMarginTop";
			this.ppMarginTop.Size = new Size(132, 21);
			this.ppMarginTop.TabIndex = 86;
			this.ppMarginTop.WordWrap = false;
			this.ppMarginTop.KeyDown += new KeyEventHandler(this.ppControl_KeyDown);
			this.ppMarginTop.Leave += new EventHandler(this.ppControl_Leave);
			this.CheckBoxManualSidebars.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.CheckBoxManualSidebars.Font = new Font("Tahoma", 7.8f, FontStyle.Italic, GraphicsUnit.Point, 0);
			this.CheckBoxManualSidebars.Location = new Point(3, 590);
			this.CheckBoxManualSidebars.Name = "CheckBoxManualSidebars";
			this.CheckBoxManualSidebars.Size = new Size(121, 17);
			this.CheckBoxManualSidebars.TabIndex = 99;
			this.CheckBoxManualSidebars.Text = "Manual Sidebars";
			this.CheckBoxManualSidebars.UseVisualStyleBackColor = true;
			this.CheckBoxManualSidebars.CheckedChanged += new EventHandler(this.CheckBoxManualSidebars_CheckedChanged);
			this.ButtonEditSbarFrame.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.ButtonEditSbarFrame.BackColor = SystemColors.Control;
			this.ButtonEditSbarFrame.Cursor = Cursors.Default;
			this.ButtonEditSbarFrame.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.ButtonEditSbarFrame.ForeColor = SystemColors.ControlText;
			this.ButtonEditSbarFrame.Location = new Point(130, 590);
			this.ButtonEditSbarFrame.Name = "ButtonEditSbarFrame";
			this.ButtonEditSbarFrame.Size = new Size(108, 26);
			this.ButtonEditSbarFrame.TabIndex = 100;
			this.ButtonEditSbarFrame.Text = "Edit Sbar Frame";
			this.ButtonEditSbarFrame.UseVisualStyleBackColor = false;
			this.ButtonEditSbarFrame.Click += new EventHandler(this.ButtonEdit_Click);
			this.FlowLayoutPanel3.Controls.Add(this.cmdOK);
			this.FlowLayoutPanel3.Controls.Add(this.cmdCancel);
			this.FlowLayoutPanel3.Location = new Point(507, 635);
			this.FlowLayoutPanel3.Margin = new Padding(2, 2, 2, 2);
			this.FlowLayoutPanel3.Name = "FlowLayoutPanel3";
			this.FlowLayoutPanel3.Size = new Size(260, 35);
			this.FlowLayoutPanel3.TabIndex = 106;
			this.cmdOK.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.cmdOK.BackColor = SystemColors.Control;
			this.cmdOK.Cursor = Cursors.Default;
			this.cmdOK.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.cmdOK.ForeColor = SystemColors.ControlText;
			this.cmdOK.Location = new Point(3, 3);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.Size = new Size(108, 26);
			this.cmdOK.TabIndex = 9;
			this.cmdOK.Text = "&OK";
			this.cmdOK.UseVisualStyleBackColor = false;
			this.cmdOK.Click += new EventHandler(this.cmdOK_Click);
			this.cmdCancel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.cmdCancel.BackColor = SystemColors.Control;
			this.cmdCancel.Cursor = Cursors.Default;
			this.cmdCancel.DialogResult = DialogResult.Cancel;
			this.cmdCancel.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.cmdCancel.ForeColor = SystemColors.ControlText;
			this.cmdCancel.Location = new Point(117, 3);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new Size(108, 26);
			this.cmdCancel.TabIndex = 10;
			this.cmdCancel.Text = "&Cancel";
			this.cmdCancel.UseVisualStyleBackColor = false;
			this.FlowLayoutPanel1.AutoSize = true;
			this.FlowLayoutPanel1.Controls.Add(this.LabelPageLayout);
			this.FlowLayoutPanel1.Controls.Add(this.PanelPage);
			this.FlowLayoutPanel1.Location = new Point(17, 17);
			this.FlowLayoutPanel1.Margin = new Padding(2, 2, 2, 2);
			this.FlowLayoutPanel1.Name = "FlowLayoutPanel1";
			this.FlowLayoutPanel1.Size = new Size(472, 610);
			this.FlowLayoutPanel1.TabIndex = 104;
			this.LabelPageLayout.Location = new Point(3, 0);
			this.LabelPageLayout.Name = "LabelPageLayout";
			this.LabelPageLayout.Size = new Size(392, 20);
			this.LabelPageLayout.TabIndex = 14;
			this.LabelPageLayout.Text = "Right Page Layout";
			this.LabelPageLayout.TextAlign = ContentAlignment.TopCenter;
			this.PanelPage.BackColor = Color.White;
			this.PanelPage.BackgroundImageLayout = ImageLayout.None;
			this.PanelPage.BorderStyle = BorderStyle.FixedSingle;
			this.PanelPage.Controls.Add(this.PanelTextArea);
			this.PanelPage.ForeColor = SystemColors.Window;
			this.PanelPage.Location = new Point(0, 20);
			this.PanelPage.Margin = new Padding(0, 0, 0, 0);
			this.PanelPage.Name = "PanelPage";
			this.PanelPage.Padding = new Padding(0, 0, 26, 0);
			this.PanelPage.Size = new Size(472, 590);
			this.PanelPage.TabIndex = 13;
			this.PanelTextArea.BackColor = Color.White;
			this.PanelTextArea.ForeColor = SystemColors.ControlLightLight;
			this.PanelTextArea.Location = new Point(12, 22);
			this.PanelTextArea.Margin = new Padding(0, 0, 0, 0);
			this.PanelTextArea.Name = "PanelTextArea";
			this.PanelTextArea.Size = new Size(425, 535);
			this.PanelTextArea.TabIndex = 9;
			this.PanelTextArea.Paint += new PaintEventHandler(this.PanelTextArea_Paint);

			this.FlowLayoutPanel4.Controls.Add(this.ButtonAddFrame);
			this.FlowLayoutPanel4.Controls.Add(this.ButtonImport);
			this.FlowLayoutPanel4.Controls.Add(this.ButtonDeleteFrame);
			this.FlowLayoutPanel4.Controls.Add(this.ButtonRenameFrame);
			this.FlowLayoutPanel4.Location = new Point(17, 635);
			this.FlowLayoutPanel4.Margin = new Padding(2, 2, 2, 2);
			this.FlowLayoutPanel4.Name = "FlowLayoutPanel4";
			this.FlowLayoutPanel4.Size = new Size(486, 35);
			this.FlowLayoutPanel4.TabIndex = 107;
			this.ButtonAddFrame.BackColor = SystemColors.Control;
			this.ButtonAddFrame.Cursor = Cursors.Default;
			this.ButtonAddFrame.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.ButtonAddFrame.ForeColor = SystemColors.ControlText;
			this.ButtonAddFrame.Location = new Point(3, 3);
			this.ButtonAddFrame.Name = "ButtonAddFrame";
			this.ButtonAddFrame.Size = new Size(108, 26);
			this.ButtonAddFrame.TabIndex = 11;
			this.ButtonAddFrame.Text = "Add Frame";
			this.ButtonAddFrame.UseVisualStyleBackColor = false;
			this.ButtonAddFrame.Click += new EventHandler(this.ButtonAddFrame_Click);
			this.ButtonImport.BackColor = SystemColors.Control;
			this.ButtonImport.Cursor = Cursors.Default;
			this.ButtonImport.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.ButtonImport.ForeColor = SystemColors.ControlText;
			this.ButtonImport.Location = new Point(117, 3);
			this.ButtonImport.Name = "ButtonImport";
			this.ButtonImport.Size = new Size(108, 26);
			this.ButtonImport.TabIndex = 12;
			this.ButtonImport.Text = "Import";
			this.ButtonImport.UseVisualStyleBackColor = false;
			this.ButtonImport.Click += new EventHandler(this.ButtonImport_Click);

			this.FlowLayoutPanel5.Controls.Add(this.ButtonMoveUp);
			this.FlowLayoutPanel5.Controls.Add(this.ButtonMoveDown);
			this.FlowLayoutPanel5.Dock = DockStyle.Fill;
			this.FlowLayoutPanel5.Location = new Point(772, 18);
			this.FlowLayoutPanel5.Name = "FlowLayoutPanel5";
			this.FlowLayoutPanel5.Size = new Size(44, 612);
			this.FlowLayoutPanel5.TabIndex = 108;
			this.ButtonMoveUp.FlatAppearance.BorderSize = 0;
			this.ButtonMoveUp.FlatAppearance.MouseDownBackColor = Color.Silver;
			this.ButtonMoveUp.FlatAppearance.MouseOverBackColor = Color.FromArgb(224, 224, 224);
			this.ButtonMoveUp.FlatStyle = FlatStyle.Flat;
			this.ButtonMoveUp.Image = Properties.Resources.ArrowUp;
			this.ButtonMoveUp.Location = new Point(3, 40);
			this.ButtonMoveUp.Margin = new Padding(3, 40, 3, 40);
			this.ButtonMoveUp.Name = "ButtonMoveUp";
			this.ButtonMoveUp.Size = new Size(41, 23);
			this.ButtonMoveUp.TabIndex = 3;
			this.ButtonMoveUp.TabStop = false;
			this.ButtonMoveUp.UseVisualStyleBackColor = true;
			this.ButtonMoveUp.Click += new EventHandler(this.ButtonMoveUp_Click);
			this.ButtonMoveDown.FlatAppearance.BorderSize = 0;
			this.ButtonMoveDown.FlatAppearance.MouseDownBackColor = Color.Silver;
			this.ButtonMoveDown.FlatAppearance.MouseOverBackColor = Color.FromArgb(224, 224, 224);
			this.ButtonMoveDown.FlatStyle = FlatStyle.Flat;
			this.ButtonMoveDown.Image = Properties.Resources.ArrowDown;
			this.ButtonMoveDown.Location = new Point(3, 106);
			this.ButtonMoveDown.Margin = new Padding(3, 3, 3, 40);
			this.ButtonMoveDown.Name = "ButtonMoveDown";
			this.ButtonMoveDown.Size = new Size(41, 23);
			this.ButtonMoveDown.TabIndex = 4;
			this.ButtonMoveDown.TabStop = false;
			this.ButtonMoveDown.UseVisualStyleBackColor = true;
			this.ButtonMoveDown.Click += new EventHandler(this.ButtonMoveDown_Click);

			this.TableLayoutPanel1.ColumnCount = 3;
			this.TableLayoutPanel1.ColumnStyles.Add(new ColumnStyle());
			this.TableLayoutPanel1.ColumnStyles.Add(new ColumnStyle());
			this.TableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 50));
			this.TableLayoutPanel1.Controls.Add(this.FlowLayoutPanel2, 1, 0);
			this.TableLayoutPanel1.Controls.Add(this.FlowLayoutPanel1, 0, 0);
			this.TableLayoutPanel1.Controls.Add(this.FlowLayoutPanel3, 1, 1);
			this.TableLayoutPanel1.Controls.Add(this.FlowLayoutPanel4, 0, 1);
			this.TableLayoutPanel1.Controls.Add(this.FlowLayoutPanel5, 2, 0);
			this.TableLayoutPanel1.Location = new Point(4, 12);
			this.TableLayoutPanel1.Margin = new Padding(2, 2, 2, 2);
			this.TableLayoutPanel1.Name = "TableLayoutPanel1";
			this.TableLayoutPanel1.Padding = new Padding(15);
			this.TableLayoutPanel1.RowCount = 2;
			this.TableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 100));
			this.TableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 40));
			this.TableLayoutPanel1.Size = new Size(827, 688);
			this.TableLayoutPanel1.TabIndex = 107;
			this.AutoScaleDimensions = new SizeF(96f, 96f);
			this.AutoScaleMode = AutoScaleMode.Dpi;
			this.AutoSize = true;
			this.CancelButton = this.cmdCancel;
			this.ClientSize = new Size(835, 713);

			this.Controls.Add(this.TableLayoutPanel1);

			this.Name = "CustomPageLayoutForm";
			this.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "Custom Page Layout";

			this.Load += new EventHandler(this.CustomPageLayoutForm_Load);
			this.KeyPreview = true;
			this.KeyDown += new KeyEventHandler(this.CustomPageLayoutForm_KeyDown);
			this.FlowLayoutPanel2.ResumeLayout(false);
			this.GroupBoxPageSize.ResumeLayout(false);
			this.GroupBoxPageSize.PerformLayout();
			this.GroupBoxPageMargins.ResumeLayout(false);
			this.GroupBoxPageMargins.PerformLayout();
			this.FlowLayoutPanel3.ResumeLayout(false);
			this.FlowLayoutPanel1.ResumeLayout(false);
			this.PanelPage.ResumeLayout(false);
			this.FlowLayoutPanel4.ResumeLayout(false);
			this.FlowLayoutPanel5.ResumeLayout(false);
			this.TableLayoutPanel1.ResumeLayout(false);
			this.TableLayoutPanel1.PerformLayout();
			this.ResumeLayout(false);
		}

		internal TextBox ppMarginOutside;
		internal LinkLabel LabelppMarginOutside;
		internal LinkLabel LabelppMarginInside;
		internal Button ButtonDeleteFrame;
		internal Button ButtonRenameFrame;
		internal Label LabelFrameDefinitions;
		internal FlowLayoutPanel FlowLayoutPanel2;
		internal ListBox ListBoxFrames;
		internal CheckBox CheckBoxMirrorPages;
		internal GroupBox GroupBoxPageSize;
		internal TextBox ppPageHeight;
		internal LinkLabel LabelppPageHeight;
		internal LinkLabel LabelppPageWidth;
		internal TextBox ppPageWidth;
		internal GroupBox GroupBoxPageMargins;
		internal TextBox ppMarginInside;
		internal TextBox ppMarginBottom;
		internal LinkLabel LabelppMarginBottom;
		internal LinkLabel LabelppMarginTop;
		internal TextBox ppMarginTop;
		internal CheckBox CheckBoxManualSidebars;
		public Button ButtonEditSbarFrame;
		internal FlowLayoutPanel FlowLayoutPanel3;
		public Button cmdOK;
		public Button cmdCancel;
		internal FlowLayoutPanel FlowLayoutPanel1;
		internal Label LabelPageLayout;
		/// <summary>
		/// The page preview. Frame picture boxes are added here, not to PanelTextArea, so their
		/// coordinates include the text-area offsets.
		/// </summary>
		internal Panel PanelPage;

		/// <summary>
		/// Only marks the text rectangle. Its position and size are recomputed by ShowPage from the
		/// margins.
		/// </summary>
		internal Panel PanelTextArea;
		internal FlowLayoutPanel FlowLayoutPanel4;
		public Button ButtonAddFrame;
		public Button ButtonImport;
		internal FlowLayoutPanel FlowLayoutPanel5;
		internal Button ButtonMoveUp;
		internal Button ButtonMoveDown;
		private TableLayoutPanel TableLayoutPanel1;
		#endregion
	}
}
