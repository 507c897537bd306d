// Stand-in for PowerPoint: starts the host with the add-in named on the command line and runs the
// commands read from standard input. See Host.cs.
using System;

namespace PowerPoint
{
    public static class Program
    {
        [STAThread]
        public static int Main(string[] args)
        {
            if (args.Length != 1)
            {
                Console.WriteLine("Usage: PowerPoint.exe ADDIN-PROGID");
                return 1;
            }
            var host = new Host(args[0], Console.Out);
            string line;
            while ((line = Console.ReadLine()) != null)
            {
                if (!host.Execute(line)) return 0;
            }
            host.Execute("quit");
            return 0;
        }
    }
}
