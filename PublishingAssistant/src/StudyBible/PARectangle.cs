using InDesign;
using PublishingAssistant.Extensions;
using PublishingAssistant.Geometry;
using PublishingAssistant.Illustrations;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.StudyBible
{
	/// <summary>
	/// A rectangle on a page with the image of an illustration placed in it; the rectangle keeps
	/// the space between the image and its caption below the image.
	/// </summary>
	public class PARectangle
	{
		private readonly BreakingChanges breakingChanges;

		public PARectangle(Rectangle rectangle, BreakingChanges breakingChanges)
		{
			Rectangle = rectangle;
			this.breakingChanges = breakingChanges;
		}

		public Rectangle Rectangle { get; }

		/// <summary>The placed graphic, once PlaceImage has run.</summary>
		public object Image { get; private set; }

		public Bounds Bounds
		{
			get => Rectangle.GetBounds();
			set => Rectangle.SetBounds(value);
		}

		public Bounds ImageBounds
		{
			get => IDO.GetBounds(Image);
			set => IDO.SetGeometricBounds(Image, value.ToArray());
		}

		/// <summary>
		/// Places the illustration's file, sized to its width on the page (IllustrationInfo.CalculateWidth)
		/// with its proportions kept, at the top margin on the side the text starts; the rectangle
		/// reaches imageToCaptionSpace below the image. Returns this rectangle.
		/// </summary>
		public PARectangle PlaceImage(IllustrationInfo info, string groupStyleName, SBPageDefinition sbPageDefinition,
			double imageToCaptionSpace, bool rtl)
		{
			Image = Rectangle.PlaceImageFile(info.FilePath);
			Rectangle.Label = info.FullLinkID;
			var page = IDUtilities.MyParentPage(Rectangle);
			var width = IllustrationUtilities.CalculateIllustrationWidth(info, page, sbPageDefinition);
			var size = ImageBounds.Size;
			var margins = page.GetMarginBounds();
			var imageBounds = Bounds.FromCoords(margins.Top, rtl ? margins.Right - width : margins.Left, margins.Top, 0)
				.WithWidth(width)
				.WithHeight(size.Width == 0 ? size.Height : size.Height * width / size.Width);
			Bounds = imageBounds.WithBottomLowerBy(imageToCaptionSpace);
			ImageBounds = imageBounds;
			return this;
		}

		public void Delete() => Rectangle.Delete();
	}
}
