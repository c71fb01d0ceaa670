using System;
using System.Diagnostics;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// Represents a width and height on a device screen.
    /// </summary>
    [DebuggerDisplay("Width = {Width}, Height = {Height}")]
    public struct Size : IEquatable<Size>
    {
        /// <summary>
        /// Gets a value indicating the width.
        /// </summary>
        public int Width { get; }

        /// <summary>
        /// Gets a value indicating the height.
        /// </summary>
        public int Height { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="Size"/> structure.
        /// </summary>
        public Size(int width, int height)
        {
            if (width < 0)
                throw new ArgumentOutOfRangeException(nameof(width), width, "Width cannot be less than zero.");
            if (height < 0)
                throw new ArgumentOutOfRangeException(nameof(height), height, "Height cannot be less than zero.");

            Width = width;
            Height = height;
        }

        /// <summary>
        /// Creates a size from two sets of coordinates.
        /// </summary>
        /// <param name="topLeft">Top left coordinate in the size.</param>
        /// <param name="bottomRight">Bottom right coordinate in the size.</param>
        public Size(Coordinate topLeft, Coordinate bottomRight)
        {
            Width = Math.Abs(bottomRight.X - topLeft.X);
            Height = Math.Abs(bottomRight.Y - topLeft.Y);
        }

        /// <inheritdoc />
        public override string ToString()
        {
            var message = $"(Width = {Width}, Height = {Height})";
            return message;
        }

        /// <inheritdoc />
        public bool Equals(Size other)
        {
            return Width == other.Width && Height == other.Height;
        }

        /// <inheritdoc />
        public override bool Equals(object obj)
        {
            return obj is Size && Equals((Size)obj);
        }

        /// <inheritdoc />
        public override int GetHashCode()
        {
            return (Width * 1000) + Height;
        }

        /// <summary>
        /// Determines whether two Size structures are equal.
        /// </summary>
        public static bool operator ==(Size left, Size right)
        {
            return left.Equals(right);
        }

        /// <summary>
        /// Determines whether two Size structures are not equal.
        /// </summary>
        public static bool operator !=(Size left, Size right)
        {
            return !left.Equals(right);
        }
    }
}
