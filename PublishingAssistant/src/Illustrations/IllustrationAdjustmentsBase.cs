/*
 * Base for changing an InDesign illustration made of an image object inside a rectangle, with a
 * caption frame, all in a group. Subclasses implement the public abstract operations and call the
 * protected Base helpers. The helpers work on geometric bounds arrays ordered top, left, bottom,
 * right. Before resizing or rotating, most helpers record the image top and the blank space
 * between the image bottom and the rectangle bottom, then rebuild the rectangle from the new image
 * bounds plus that space. Size settings travel as six pipe-separated fields: original width and
 * height in millimetres, setting kind, x, y and the aspect flag.
 */
using System;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using InDesign;
using NetLoc;
using PublishingAssistant.Documents;
using PublishingAssistant.Extensions;
using PublishingAssistant.Geometry;
using PublishingAssistant.Illustrations.Captions;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Illustrations
{
	public abstract class IllustrationAdjustmentsBase
	{
		protected Job job;

		public double[] IllustrationGB => IDO.GeometricBounds(ImageObject);

		public Document Document => IDDocument;

		public bool CaptionIsHidden => Caption.IsHidden;

		/// <summary>
		/// An illustration with no page counts as floating.
		/// </summary>
		public bool IllustrationIsFloating => Page == null;

		protected Job Job { get => job; set => job = value; }

		protected bool HideObjectsDuringChange { get; }

		protected Group Group { get; set; }

		protected ICaption Caption { get; set; }

		protected Rectangle Rectangle { get; set; }

		protected object ImageObject { get; set; }

		protected Page Page { get; set; }

		protected Document IDDocument { get; set; }

		protected PADocument PADocument { get; set; }

		protected PADocPreferences DocPreferences { get; set; }

		protected double OriginalXMMs { get; set; }

		protected double OriginalYMMs { get; set; }

		protected double SavedImageTop { get; set; }

		protected double SavedBlankSpace { get; set; }

		public abstract void ResizeByAbsolutePercent(double amountX, double amountY);

		public abstract void ResizeByExplicit(string amountX, string amountY);

		public abstract void ResizeByColumns(int numberOfCols, bool maintainAspectRatio);

		public abstract void ResizeByLines(double lines, bool maintainAspectRatio);

		public abstract void SetTextWrap(bool columnWide);

		public abstract bool GetTextWrap();

		public abstract void FlipIllustration(idFlip flipOption);

		public abstract void MoveAndStyleIllustration(Tuple<HorizontalPosition, VerticalPosition> position, bool inColumn);

		public abstract void RotateIllustration(bool rotateCounterClockWise);

		public abstract void ShowHideCaption(bool showCaption);

		public abstract void SaveSizeSettings(string setting, string x, string y, bool maintainAspectRatio);

		public enum HorizontalPosition
		{
			None,
			Left,
			Center,
			Right,
			NoChange
		}

		public enum VerticalPosition
		{
			None,
			Top,
			Center,
			Bottom,
			NoChange
		}

		/// <summary>
		/// Adds the amounts to the current scale percentages, e.g. 100 plus 10 gives 110, then
		/// shifts the new bounds so the top-left corner stays put. The rectangle is not resized
		/// here.
		/// </summary>
		protected void BaseResizeByRelativePercent(double amountX, double amountY)
		{
			SavedImageTop = IDO.GeometricBounds(ImageObject)[0];
			SavedBlankSpace = Rectangle.IDGeometricBounds()[2] - IDO.GeometricBounds(ImageObject)[2];
			double[] array = IDO.GeometricBounds(ImageObject);
			IDO.SetHorizontalScale(ImageObject, IDO.HorizontalScale(ImageObject) + amountX);
			IDO.SetVerticalScale(ImageObject, IDO.VerticalScale(ImageObject) + amountY);
			double[] array2 = IDO.GeometricBounds(ImageObject);
			array2[3] = array[1] + (array2[3] - array2[1]);
			array2[1] = array[1];
			array2[2] = array[0] + (array2[2] - array2[0]);
			array2[0] = array[0];
			IDO.SetGeometricBounds(ImageObject, array2);
		}

		/// <summary>
		/// Sizes the image to a percentage of its original millimetre size, e.g. 80 mm at 50 gives
		/// 40 mm, converted to ruler units. The image keeps its top edge, and the rectangle is
		/// rebuilt to end the saved blank space below it.
		/// </summary>
		protected void BaseResizeByAbsolutePercent(double amountX, double amountY, string originalSizeSettings)
		{
			Bounds bounds = IDO.GetBounds(ImageObject);
			Bounds bounds2 = Rectangle.GetBounds();
			SavedImageTop = bounds.Top;
			SavedBlankSpace = bounds2.Bottom - bounds.Bottom;
			string setting = "";
			string x = "";
			string y = "";
			bool maintainAspectRatio = true;
			BaseGetSizeSettings(ref setting, ref x, ref y, ref maintainAspectRatio, ref originalSizeSettings);
			double width = UnitUtilities.ConvertUnits(OriginalXMMs * amountX / 100.0, MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits, 1, IDDocument);
			double height = UnitUtilities.ConvertUnits(OriginalYMMs * amountY / 100.0, MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits, 2, IDDocument);
			Bounds bounds3 = bounds.WithWidth(width).WithHeight(height).TranslateWithTopAt(SavedImageTop);
			IDO.SetGeometricBounds(ImageObject, bounds3.ToArray());
			Bounds bounds4 = bounds3.MoveLowerEdgeDown(SavedBlankSpace);
			Rectangle.SetBounds(bounds4);
		}

		protected void BaseResizeByExplicit(string amountX, string amountY)
		{
			// Both values are converted to millimetres, and anything under 2 mm is rejected before
			// any bounds change.
			double num = UnitUtilities.ConvertStringValueToUnits(amountX, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			if (num < 2.0)
			{
				string message = "You have requested an image width less then 2 mm. This is too small.";
				string messageL10n = Localizer.Str("You have requested an image width less then 2 mm. This is too small.");
				throw new InvalidPADataException(message, messageL10n);
			}
			double num2 = UnitUtilities.ConvertStringValueToUnits(amountY, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters);
			if (num2 < 2.0)
			{
				string message = "You have requested an image height less then 2 mm. This is too small.";
				string messageL10n = Localizer.Str("You have requested an image height less then 2 mm. This is too small.");
				throw new InvalidPADataException(message, messageL10n);
			}
			SavedImageTop = IDO.GeometricBounds(ImageObject)[0];
			SavedBlankSpace = Rectangle.IDGeometricBounds()[2] - IDO.GeometricBounds(ImageObject)[2];
			double[] array = IDO.GeometricBounds(ImageObject);
			// Left and top stay put; right and bottom move to give exactly the requested width and
			// height.
			array[3] = array[1] + UnitUtilities.ConvertUnits(num, MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits, 1, IDDocument);
			array[2] = array[0] + UnitUtilities.ConvertUnits(num2, MeasuringUnits.MuMillimeters, MeasuringUnits.MuRulerUnits, 2, IDDocument);
			IDO.SetGeometricBounds(ImageObject, array);
			Bounds bounds = IDO.GetBounds(ImageObject);
			Bounds bounds2 = bounds.MoveLowerEdgeDown(SavedBlankSpace);
			Rectangle.SetBounds(bounds2);
		}

		protected void BaseResizeByLines(double lines, bool maintainAspectRatio)
		{
			// One line is the actual leading of the "default" paragraph style, converted from
			// points to ruler units.
			double num = UnitUtilities.ConvertUnits(IDDocument.ParagraphStyles.IDItem("default").IDActualLeading(), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, IDDocument);
			SavedImageTop = IDO.GeometricBounds(ImageObject)[0];
			SavedBlankSpace = Rectangle.IDGeometricBounds()[2] - IDO.GeometricBounds(ImageObject)[2];
			double[] array = IDO.GeometricBounds(ImageObject);
			double num2 = array[3] - array[1];
			double num3 = array[2] - array[0];
			// A negative line count shrinks the image. With the aspect ratio kept, the new width
			// is old width times new height over old height; e.g. 60 by 40 plus 2 lines of 5 gives
			// a height of 50 and a width of 75.
			array[2] = array[0] + num3 + lines * num;
			if (maintainAspectRatio)
			{
				array[3] = array[1] + num2 / (num3 / (array[2] - array[0]));
			}
			IDO.SetGeometricBounds(ImageObject, array);
			Bounds bounds = IDO.GetBounds(ImageObject);
			Bounds bounds2 = bounds.MoveLowerEdgeDown(SavedBlankSpace);
			Rectangle.SetBounds(bounds2);
		}

		/// <summary>
		/// A string with exactly six fields (upper bound 5) sets the ref values from fields 2 to 5.
		/// Any other string is replaced through the ref parameter by a default built from the
		/// original sizes with Percentage, 100, 100 and True. In that case the other ref values
		/// stay as the caller passed them.
		/// </summary>
		protected void BaseGetSizeSettings(
			ref string setting,
			ref string x,
			ref string y,
			ref bool maintainAspectRatio,
			ref string originalSizeSettings)
		{
			string[] array = originalSizeSettings.Split('|');
			if (array.GetUpperBound(0) == 5)
			{
				setting = array[2];
				x = array[3];
				y = array[4];
				maintainAspectRatio = array[5].Equals("true", StringComparison.OrdinalIgnoreCase);
			}
			else
			{
				array = new string[6]
				{
					OriginalXMMs.ToString(CultureInfo.InvariantCulture),
					OriginalYMMs.ToString(CultureInfo.InvariantCulture),
					"Percentage",
					"100",
					"100",
					"True"
				};
				originalSizeSettings = array[0] + "|" + array[1] + "|" + array[2] + "|" + array[3] + "|" + array[4] + "|" + array[5];
			}
		}

		/// <summary>
		/// The aspect flag is written as True or False, which BaseGetSizeSettings reads back
		/// case-insensitively.
		/// </summary>
		protected string BaseSaveSizeSettings(string setting, string x, string y, bool maintainAspectRatio)
		{
			return OriginalXMMs.ToString(CultureInfo.InvariantCulture) + "|" + OriginalYMMs.ToString(CultureInfo.InvariantCulture) + "|" + setting + "|" + x + "|" + y + "|" + maintainAspectRatio;
		}

		/// <summary>
		/// Turns the image about the centre anchor of the first layout window. It first centres the
		/// image in a box the size of its parent page, measured from the origin, then rotates by 90
		/// degrees. Finally it moves the image so its top-left matches the rectangle's old
		/// top-left.
		/// </summary>
		protected void BaseRotateIllustration(bool rotateCounterClockWise, string originalSizeSettings)
		{
			double[] array = Rectangle.IDGeometricBounds();
			SavedImageTop = array[0];
			SavedBlankSpace = array[2] - IDO.GeometricBounds(ImageObject)[2];
			((LayoutWindow)Document.LayoutWindows.IDFirst()).TransformReferencePoint = idAnchorPoint.idCenterAnchor;
			double[] array2 = IDO.GeometricBounds(ImageObject);
			double[] array3 = IDO.GeometricBounds(ImageObject);
			double[] array4 = IDUtilities.MyParentPage(ImageObject).IDBounds();
			array3[0] = (array4[2] - array4[0] + array2[0] - array2[2]) / 2.0;
			array3[2] = (array4[2] - array4[0] + array2[2] - array2[0]) / 2.0;
			array3[1] = (array4[3] - array4[1] + array2[1] - array2[3]) / 2.0;
			array3[3] = (array4[3] - array4[1] + array2[3] - array2[1]) / 2.0;
			IDO.SetGeometricBounds(ImageObject, array3);
			IDO.SetRotationAngle(ImageObject, IDO.RotationAngle(ImageObject) + (rotateCounterClockWise ? 90 : (-90)));
			double[] array5 = IDO.GeometricBounds(ImageObject);
			array5[3] = array[1] + (array5[3] - array5[1]);
			array5[1] = array[1];
			array5[2] = array[0] + (array5[2] - array5[0]);
			array5[0] = array[0];
			IDO.SetGeometricBounds(ImageObject, array5);
			// The rectangle takes the rotated image's right edge and its bottom plus the saved
			// blank space. The caption frame keeps its height, with its top moved to that new
			// bottom.
			array[2] = array5[2] + SavedBlankSpace;
			array[3] = array5[3];
			Rectangle.GeometricBounds = array;
			double[] array6 = Caption.CaptionFrame.IDGeometricBounds();
			array6[2] = array[2] + array6[2] - array6[0];
			array6[0] = array[2];
			Caption.CaptionFrame.GeometricBounds = array6;
			string setting = "";
			string x = "";
			string y = "";
			bool maintainAspectRatio = true;
			BaseGetSizeSettings(ref setting, ref x, ref y, ref maintainAspectRatio, ref originalSizeSettings);
			// Width and height swap, e.g. 50 by 80 mm becomes 80 by 50, and x and y are swapped to
			// match before the subclass stores them.
			double oriX = OriginalXMMs;
			OriginalXMMs = OriginalYMMs;
			OriginalYMMs = oriX;
			SaveSizeSettings(setting, y, x, maintainAspectRatio);
		}

		/// <summary>
		/// A blank setting, x or y falls back to Percentage, 100 and 100, giving the same six-field
		/// layout with the original sizes passed in as strings.
		/// </summary>
		protected static string BaseSaveSizeSettings(string setting, string x, string y, bool maintainAspectRatio, string origX, string origY)
		{
			string text = "False";
			if (maintainAspectRatio)
			{
				text = "True";
			}
			if (setting == "")
			{
				setting = "Percentage";
			}
			if (x == "")
			{
				x = "100";
			}
			if (y == "")
			{
				y = "100";
			}
			return origX + "|" + origY + "|" + setting + "|" + x + "|" + y + "|" + text;
		}

		internal bool InEsbNoteFrame(Group group)
		{
			return FindContainingESBNoteFrame(group) != null;
		}

		/// <summary>
		/// Only a group whose parent is a Character can be found here. The first of that
		/// character's parent text frames labelled "sbar" is returned, otherwise null.
		/// </summary>
		internal static IDTextFrame FindContainingESBNoteFrame(Group group)
		{
			if (group.Parent is Character parent)
			{
				foreach (IDTextFrame item in parent.IDParentTextFrames())
				{
					if (item.Label == "sbar")
					{
						return item;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Traces the image label, left empty for unknown graphic types, together with the page
		/// name or "Floating".
		/// </summary>
		protected void ReportSelection(string classType)
		{
			string text = "";
			if (!IllustrationUtilities.IsKnownImageType(ImageObject))
			{
				Trace.TraceInformation("Unknown InDesign graphic type: {0}", DebugUtilities.GetTypeName(ImageObject));
			}
			else
			{
				text = IDO.Label(ImageObject);
			}
			string text2 = ((Page == null) ? "Floating" : Page.Name);
			Trace.TraceInformation("~~~ Selected Illustration {0}: {1}; Page {2}.", classType, text, text2);
		}
	}
}
