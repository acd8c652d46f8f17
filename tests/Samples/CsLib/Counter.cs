namespace Sample.CsLib
{
    /// <summary>
    /// Counts from zero, up or down.
    /// </summary>
    public class Counter : ICounter
    {
        /// <summary>
        /// Raised when the count changes.
        /// </summary>
        public event CountChangedHandler Changed;

        /// <summary>
        /// Which way the count goes.
        /// </summary>
        public Direction Direction = Direction.Up;

        /// <summary>
        /// The count so far.
        /// </summary>
        public int Value { get; private set; }

        /// <summary>
        /// Adds one to the count.
        /// </summary>
        /// <returns>The new count.</returns>
        public int Increment()
        {
            Value += Direction == Direction.Up ? 1 : -1;
            if (Changed != null)
            {
                Changed(Value);
            }
            return Value;
        }
    }
}
