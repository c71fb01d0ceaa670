using System;
using System.Diagnostics;

namespace IXVEVO.DeviceAutomation
{
    /// <summary>
    /// Represents an (x, y) point on a device screen. Negative values are allowed; some panels
    /// take (-1, -1) as a point off the screen.
    /// </summary>
    [DebuggerDisplay("X = {X}, Y = {Y}")]
    public struct Coordinate : IEquatable<Coordinate>
    {
        /// <summary>
        /// Gets the horizontal position.
        /// </summary>
        public int X { get; }

        /// <summary>
        /// Gets the vertical position.
        /// </summary>
        public int Y { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="Coordinate"/> structure.
        /// </summary>
        /// <param name="x">The horizontal position.</param>
        /// <param name="y">The vertical position.</param>
        public Coordinate(int x, int y)
        {
            X = x;
            Y = y;
        }

        /// <inheritdoc />
        public override string ToString()
        {
            var message = $"(X = {X}, Y = {Y})";
            return message;
        }

        /// <inheritdoc />
        public bool Equals(Coordinate other)
        {
            return X == other.X && Y == other.Y;
        }

        /// <inheritdoc />
        public override bool Equals(object obj)
        {
            return obj is Coordinate && Equals((Coordinate)obj);
        }

        /// <inheritdoc />
        public override int GetHashCode()
        {
            return (X * 1000) + Y;
        }

        /// <summary>
        /// Determines whether two Coordinate structures are equal.
        /// </summary>
        public static bool operator ==(Coordinate left, Coordinate right)
        {
            return left.Equals(right);
        }

        /// <summary>
        /// Determines whether two Coordinate structures are not equal.
        /// </summary>
        public static bool operator !=(Coordinate left, Coordinate right)
        {
            return !left.Equals(right);
        }
    }
}
