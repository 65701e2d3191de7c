using System;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Geometry
{
    /// <summary>
    /// A point in two-dimensional space.
    /// </summary>
    public readonly struct Point
    {
        #region Private fields
        private readonly double x;
        private readonly double y;
        #endregion

        #region Properties
        public double X { get { return x; } }

        public double Y { get { return y; } }
        #endregion

        #region Class methods
        /// <summary>
        /// Ensure that the passed length is the expected 2. Throw if not.
        /// </summary>
        /// <param name="length">the length to check</param>
        public static void EnsureTwo(int length)
        {
            if (length != 2)
            {
                throw new ArgumentException($"Two values expected: received {length}");
            }
        }
        #endregion

        #region Private constructor
        /// <summary>
        /// Constructor for a point from an array of double
        /// </summary>
        /// <param name="values">the array of two values to use</param>
        /// <exception cref="ArgumentException">if the array doesn't have two values</exception>
        private Point(double[] values)
        {
            // An array of any length other than two throws ArgumentException.
            EnsureTwo(values.Length);
            this.x = values[0];
            this.y = values[1];
        }
        #endregion

        #region Point constructors
        /// <summary>
        /// Constructor for a point
        /// </summary>
        /// <param name="x">x-component</param>
        /// <param name="y">y-component</param>
        public Point(double x, double y)
        {
            this.x = x;
            this.y = y;
        }
        /// <summary>
        /// Accepts a tuple such as (3.0, 4.0) and forwards its items as x and y.
        /// </summary>
        public Point((double x, double y) point) : this(point.x, point.y)
        {

        }

        #endregion

        #region Factory methods
        public double[] ToArray()
        {
            return new double[2] { x, y };
        }
        public static Point FromCoords(double x, double y)
        {
            return new Point(x, y);
        }

        /// <summary>
        /// Takes a two-element array in x, y order; any other length throws ArgumentException.
        /// </summary>
        public static Point FromIDArray(double[] point)
        {
            return new Point(point);
        }
        #endregion

        #region Public methods
        /// <summary>
        /// Construct a point with (0, 0), e.g. for the origin of a document.
        /// </summary>
        public static Point Default()
        {
            return Point.FromCoords(0, 0);
        }

        public Point WithX(double newX1)
        {
            return Point.FromCoords(newX1, y);
        }

        public Point WithY(double newY1)
        {
            return Point.FromCoords(x, newY1);
        }

        public bool IsVeryCloseTo(Point otherPoint, double tolerance)
        {
            return MathUtilities.PrettyDarnClose(this, otherPoint, tolerance);
        }
        public bool IsVeryCloseTo(Point otherPoint)
        {
            return MathUtilities.PrettyDarnClose(this, otherPoint);
        }

        /// <summary>
        /// NOTE: we take above to mean displaced (by subtraction) downward.
        /// </summary>
        public bool IsAbove(Point other)
        {
            // Smaller Y counts as above, so Y grows down the page. Points with equal Y are neither
            // above nor below each other.
            return this.Y < other.Y;
        }
        /// <summary>
        /// NOTE: we take below to mean displaced (by addition) downward.
        /// </summary>
        public bool IsBelow(Point other)
        {
            return this.Y > other.Y;
        }

        #endregion

        #region Operator

        public static Point operator +(Point point, Vector vector)
        {
            return Point.FromCoords(point.X + vector.X, point.Y + vector.Y);
        }

        /// <summary>
        /// Point minus vector moves the point back: (5, 5) - (1, 2) = (4, 3).
        /// </summary>
        public static Point operator -(Point point, Vector vector)
        {
            return point + (-vector);
        }

        /// <summary>
        /// The difference of two points is the vector from right to left: (5, 7) - (2, 3) = (3, 4).
        /// It goes through Point - Vector and then converts back.
        /// </summary>
        public static Vector operator -(Point left, Point right)
        {
            return (left - right.ToVec()).ToVec();
        }
        #endregion
        /// <summary>
        /// Same components as the point; the counterpart of Vector.ToPoint.
        /// </summary>
        public Vector ToVec()
        {
            return new Vector(X, Y);
        }

        public override string ToString()
        {
            return $"Point(x={x}; y={y})";
        }
    }
}
