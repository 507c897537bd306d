using System;

namespace DraleRio.Uninstaller
{
    /// <summary>
    /// Writes the uninstaller's log lines to standard output.
    /// </summary>
    public static class Logger
    {
        /// <summary>
        /// Writes one formatted line.
        /// </summary>
        /// <param name="format">Composite format string.</param>
        /// <param name="args">Values for the format.</param>
        public static void Log(string format, params object[] args)
        {
            Console.WriteLine(format, args);
        }
    }
}
