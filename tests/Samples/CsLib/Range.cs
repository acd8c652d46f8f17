using System;

namespace Sample.CsLib
{
    /// <summary>
    /// Which way a count goes.
    /// </summary>
    public enum Direction
    {
        /// <summary>Upwards.</summary>
        Up,
        /// <summary>Downwards.</summary>
        Down = -1
    }

    /// <summary>
    /// Something that counts.
    /// </summary>
    public interface ICounter
    {
        /// <summary>
        /// Adds one to the count.
        /// </summary>
        /// <returns>The new count.</returns>
        int Increment();
    }

    /// <summary>
    /// Tells that a count has changed.
    /// </summary>
    /// <param name="value">The new count.</param>
    public delegate void CountChangedHandler(int value);

    /// <summary>
    /// A range of whole numbers.
    /// </summary>
    [Serializable]
    public struct Range
    {
        /// <summary>
        /// The largest range that a count may cover.
        /// </summary>
        public const int MaxLength = 1000;

        /// <summary>
        /// The first number of the range.
        /// </summary>
        public int Start;

        /// <summary>
        /// The number after the last one of the range.
        /// </summary>
        public int End;

        /// <summary>
        /// The number at a place in the range.
        /// </summary>
        /// <param name="index">The place, from zero.</param>
        public int this[int index]
        {
            get { return Start + index; }
        }

        /// <summary>
        /// Joins two ranges into the range that covers both.
        /// </summary>
        /// <param name="a">The first range.</param>
        /// <param name="b">The second range.</param>
        /// <returns>The joined range.</returns>
        public static Range operator +(Range a, Range b)
        {
            return new Range { Start = Math.Min(a.Start, b.Start), End = Math.Max(a.End, b.End) };
        }
    }
}
