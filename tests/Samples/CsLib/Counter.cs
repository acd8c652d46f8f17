namespace Sample.CsLib
{
    /// <summary>
    /// Counts up from zero.
    /// </summary>
    public class Counter
    {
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
            return ++Value;
        }
    }
}
