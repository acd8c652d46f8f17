/*
 * Console entry point that runs one full link resolve and prints its start time, finish time and
 * the elapsed span between them.
 */
using System;


namespace Zalnolor.MsdnLinksResolver
{
    static class Module1
    {
        [STAThread()]
        public static void Main()
        {
            var start = DateTime.Now;
            Console.WriteLine("Started at: " + start.ToLongTimeString());
            var resolver = new LinkResolver();
            resolver.ResolveAll();
            var end = DateTime.Now;
            Console.WriteLine("Finished at: " + end.ToLongTimeString());
            Console.WriteLine("Total time: " + end.Subtract(start));
        }
    }
}
