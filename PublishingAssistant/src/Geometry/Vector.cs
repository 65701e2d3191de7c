using System;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.Geometry
{
    /// <summary>
    /// A two-component vector in two-dimensional space. 
    /// A vector represents a quantity existing in the XY plane which can be moved but not 
    /// really be anchored anywhere. In InDesign, a point or box may be represented with a vector 
    /// relative to the origin (usually top left corner) of the document.
    /// </summary>
    public readonly struct Vector
    {
        #region Private fields
        /// <summary>
        /// Fields are set only in constructors; every operation below returns a new Vector rather
        /// than changing this one.
        /// </summary>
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
            // Shared length check for array input; any length but two throws ArgumentException
            // naming it, e.g. three values gives "received 3".
            if (length != 2)
            {
                throw new ArgumentException($"Two values expected: received {length}");
            }
        }
        #endregion

        #region Private constructors
        /// <summary>
        /// Constructor for a vector from an array of double
        /// </summary>
        /// <param name="values">the array of two values to use</param>
        /// <exception cref="ArgumentException">if the array doesn't have two values</exception>
        private Vector(double[] values)
        {
            // A null array fails on Length here with NullReferenceException before the check runs.
            EnsureTwo(values.Length);
            this.x = values[0];
            this.y = values[1];
        }
        #endregion

        #region Public constructors
        /// <summary>
        /// Constructor for a vector
        /// </summary>
        /// <param name="x">x-component</param>
        /// <param name="y">y-component</param>
        public Vector(double x, double y)
        {
            this.x = x;
            this.y = y;
        }
        #endregion

        #region Operator

        /// <summary>
        /// Get the result of adding together two vectors
        /// </summary>
        /// <param name="left">the left-hand operand</param>
        /// <param name="right">the right-hand operand</param>
        /// <returns>a new vector</returns>
        public static Vector operator +(Vector left, Vector right)
        {
            // Component-wise: (1, 2) + (3, -1) = (4, 1).
            return new Vector(left.X + right.X, left.Y + right.Y);
        }
        /// <summary>
        /// Get the result of "negating" a vector.
        /// </summary>
        /// <param name="vector">the vector operand</param>
        /// <returns>a new vector</returns>
        public static Vector operator -(Vector vector)
        {
            return new Vector(-vector.X, -vector.Y);
        }

        /// <summary>
        /// Get the result of subtracting two vectors
        /// </summary>
        /// <param name="left">the left-hand operand</param>
        /// <param name="right">the right-hand operand</param>
        /// <returns>a new vector</returns>
        public static Vector operator -(Vector left, Vector right)
        {
            // Built from negation and addition, so it follows + exactly: (5, 3) - (2, 1) = (5, 3)
            // + (-2, -1) = (3, 2).
            return left + (-right);
        }
        #endregion

        /// <summary>
        /// Convert a <see cref="Vector"/> to a <see cref="Point"/>. This should be the exact same
        /// x and y components, except that a <see cref="Point"/> is absolute in space (hence
        /// name) whereas a <see cref="Vector"/> is not.
        /// </summary>
        /// <returns>the converted <see cref="Point"/></returns>
        public Point ToPoint()
        {
            return new Point(x, y);
        }
        #region Public methods

        /// <summary>
        /// Defined vector to array
        /// </summary>
        public double[] ToArray()
        {
            // Returns a fresh two-element array on each call; changing it does not affect this
            // vector.
            return new double[2] { x, y };
        }

        /// <summary>
        /// Return the vector (0, 0)
        /// </summary>
        public static Vector Default()
        {
            // Same value as default(Vector), since unset double fields are 0.
            return new Vector(0, y: 0);
        }

        public Vector WithX(double newX1)
        {
            return new Vector(newX1, y);
        }

        public Vector WithY(double newY1)
        {
            return new Vector(x, newY1);
        }

        /// <summary>
        /// Each axis is compared on its own with the same tolerance; both must pass, so this is not
        /// a distance check.
        /// </summary>
        public bool IsVeryCloseTo(Vector other, double tolerance)
        {
            return this.X.IsVeryCloseTo(other.X, tolerance)
                && this.Y.IsVeryCloseTo(other.Y, tolerance);
        }
        /// <summary>
        /// Uses the double extension's own default tolerance.
        /// </summary>
        public bool IsVeryCloseTo(Vector other)
        {
            return this.X.IsVeryCloseTo(other.X)
                   && this.Y.IsVeryCloseTo(other.Y);
        }

        public override string ToString()
        {
            return $"Vector(x={x}; y={y})";
        }
        #endregion
    }
}
