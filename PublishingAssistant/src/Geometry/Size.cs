/*
 * An immutable width and height, as Bounds.Size gives and Bounds.WithSize applies; each With
 * method returns a new Size.
 */
namespace PublishingAssistant.Geometry
{
    /// <summary>
    /// A width and a height, as of a Bounds. Every operation returns a new Size.
    /// </summary>
    public readonly struct Size
    {
        public double Width { get; }
        public double Height { get; }

        public Size(double width, double height)
        {
            Width = width;
            Height = height;
        }

        public Size WithWidth(double width) => new Size(width, Height);
        public Size WithHeight(double height) => new Size(Width, height);
        /// <summary>
        /// Height scales by new width over old, so (200, 100) with width 50 gives (50, 25); a zero
        /// width keeps the height and avoids dividing by zero.
        /// </summary>
        public Size WithWidthAndProportionalHeight(double width) => new Size(width, Width == 0 ? Height : Height * width / Width);
        public Size WithHeightAndProportionalWidth(double height) => new Size(Height == 0 ? Width : Width * height / Height, height);

        /// <summary>
        /// Compares each dimension on its own with MathUtilities' default closeness test.
        /// </summary>
        public bool IsVeryCloseTo(Size other) =>
            Utilities.MathUtilities.PrettyDarnClose(Width, other.Width) && Utilities.MathUtilities.PrettyDarnClose(Height, other.Height);

        public override string ToString() => $"Size(width={Width}; height={Height})";
    }
}
