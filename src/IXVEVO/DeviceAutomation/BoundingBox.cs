/*
 * Immutable rectangle value built from a top-left Coordinate and a Size. The constructor derives
 * every edge and dimension property once, so they always agree with Location and Size. Equality,
 * hashing and the == and != operators compare only Location and Size.
 */
using System;
using System.Diagnostics;

namespace IXVEVO.DeviceAutomation
{
    [DebuggerDisplay("X = {Left}, Y = {Top}, Width = {Width}, Height = {Height}")]
    public struct BoundingBox : IEquatable<BoundingBox>
    {
        public Coordinate Location { get; }
        public Size Size { get; }

        public int Left { get; }
        public int Right { get; }
        public int Top { get; }
        public int Bottom { get; }
        public int Width { get; }
        public int Height { get; }

        /// <summary>
        /// Right and Bottom add the size to the origin: a box at (10, 20) with size 30 by 40 gets
        /// Right 40 and Bottom 60.
        /// </summary>
        public BoundingBox(Coordinate location, Size size)
        {
            Location = location;
            Size = size;
            Left = location.X;
            Right = location.X + size.Width;
            Top = location.Y;
            Bottom = location.Y + size.Height;
            Width = size.Width;
            Height = size.Height;
        }

        public override string ToString()
        {
            string rect = $"(X = {Left}, Y = {Top}, Width = {Width}, Height = {Height})";
            return rect;
        }

        public bool Equals(BoundingBox other)
        {
            bool result = Location == other.Location && Size == other.Size;
            return result;
        }

        public override bool Equals(object obj)
        {
            if (!(obj is BoundingBox other))
            {
                return false;
            }

            bool result = Equals(other);
            return result;
        }

        public override int GetHashCode()
        {
            // Equal boxes share Location and Size, so the summed hash codes match whenever Equals
            // is true.
            int hashCode = Location.GetHashCode() + Size.GetHashCode();
            return hashCode;
        }

        public static bool operator ==(BoundingBox left, BoundingBox right)
        {
            return left.Equals(right);
        }

        public static bool operator !=(BoundingBox left, BoundingBox right)
        {
            return !left.Equals(right);
        }
    }
}
