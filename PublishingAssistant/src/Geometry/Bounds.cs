using System;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Geometry
{
    /// <summary>
    /// A rectangle in InDesign's geometric-bounds order: top, left, bottom, right (y grows down
    /// the page). Every operation returns a new Bounds.
    /// </summary>
    public readonly struct Bounds
    {
        #region Properties
        public double Top { get; }
        public double Left { get; }
        public double Bottom { get; }
        public double Right { get; }

        public double Width => Right - Left;
        public double Height => Bottom - Top;
        public double CentreX => (Left + Right) / 2;
        public Point TopLeft => Point.FromCoords(Left, Top);
        public Size Size => new Size(Width, Height);
        #endregion

        private Bounds(double top, double left, double bottom, double right)
        {
            Top = top;
            Left = left;
            Bottom = bottom;
            Right = right;
        }

        #region Factory methods
        public static Bounds FromCoords(double top, double left, double bottom, double right) => new Bounds(top, left, bottom, right);

        /// <summary>
        /// Takes InDesign's geometric bounds (an array of four numbers, as double[] or a boxed
        /// object[]); any other length throws ArgumentException.
        /// </summary>
        public static Bounds FromIDBounds(object idBounds)
        {
            var values = idBounds as double[] ?? Array.ConvertAll((object[])idBounds, Convert.ToDouble);
            if (values.Length != 4)
                throw new ArgumentException($"Four values expected: received {values.Length}");
            return new Bounds(values[0], values[1], values[2], values[3]);
        }

        public static Bounds Default() => new Bounds(0, 0, 0, 0);

        public double[] ToArray() => new[] { Top, Left, Bottom, Right };
        public static explicit operator double[](Bounds bounds) => bounds.ToArray();
        #endregion

        #region Public methods
        public Bounds WithTop(double top) => new Bounds(top, Left, Bottom, Right);
        public Bounds WithLeft(double left) => new Bounds(Top, left, Bottom, Right);
        public Bounds WithBottom(double bottom) => new Bounds(Top, Left, bottom, Right);
        public Bounds WithRight(double right) => new Bounds(Top, Left, Bottom, right);
        public Bounds WithXs(double left, double right) => new Bounds(Top, left, Bottom, right);
        /// <summary>Keeps the top-left corner.</summary>
        public Bounds WithWidth(double width) => new Bounds(Top, Left, Bottom, Left + width);
        /// <summary>Keeps the top-left corner.</summary>
        public Bounds WithHeight(double height) => new Bounds(Top, Left, Top + height, Right);
        public Bounds WithSize(Size size) => WithWidth(size.Width).WithHeight(size.Height);
        /// <summary>The width as the given percentage of this width (left edge kept).</summary>
        public Bounds WithWidthPercent(double percent) => WithWidth(Width * percent / 100);
        public Bounds WithHeightPercent(double percent) => WithHeight(Height * percent / 100);
        public Bounds WithBottomLowerBy(double amount) => WithBottom(Bottom + amount);
        public Bounds MoveLowerEdgeDown(double amount) => WithBottom(Bottom + amount);
        public Bounds MoveLowerEdgeUp(double amount) => WithBottom(Bottom - amount);
        public Bounds MoveRightEdge(double amount) => new Bounds(Top, Left, Bottom, Right - amount);

        /// <summary>Moves the rectangle (size kept) so that its top is at y.</summary>
        public Bounds TranslateWithTopAt(double y) => new Bounds(y, Left, y + Height, Right);
        public Bounds TranslateTopTo(double y) => TranslateWithTopAt(y);
        public Bounds TranslateWithBottomAt(double y) => TranslateWithTopAt(y - Height);
        public Bounds TranslateWithLeftAt(double x) => new Bounds(Top, x, Bottom, x + Width);
        public Bounds TranslateWithRightAt(double x) => TranslateWithLeftAt(x - Width);
        public Bounds TranslateCentreXTo(double x) => TranslateWithLeftAt(x - Width / 2);

        /// <summary>True when the two rectangles share some area (touching edges do not count).</summary>
        public bool OverlapsWith(Bounds other) =>
            Left < other.Right && other.Left < Right && Top < other.Bottom && other.Top < Bottom;

        public bool IsVeryCloseTo(Bounds other) => MathUtilities.PrettyDarnClose(this, other);
        public bool IsVeryCloseTo(Bounds other, double tolerance) => MathUtilities.PrettyDarnClose(this, other, tolerance);

        /// <summary>Gives an InDesign page item (or an IDTextFrame, or a PARectangle) these bounds.</summary>
        public void SetOn(object pageItem)
        {
            if (pageItem is IDTextFrame textFrame)
                textFrame.Bounds = this;
            else if (pageItem is StudyBible.PARectangle rectangle)
                rectangle.Bounds = this;
            else
                IDO.SetGeometricBounds(pageItem, ToArray());
        }
        #endregion

        public override string ToString() => $"Bounds(top={Top}; left={Left}; bottom={Bottom}; right={Right})";
    }
}
