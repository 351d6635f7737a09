// Command line of the stand-in web services (see GisServer.cs):
//   mono GisServer.exe <folder of vector files> [port]
// prints the REST and WFS addresses and serves until Enter is pressed.
using System;

namespace GisServer
{
    static class Program
    {
        static int Main(string[] args)
        {
            if (args.Length < 1)
            {
                Console.Error.WriteLine("usage: GisServer.exe <folder of vector files> [port]");
                return 2;
            }
            using (var server = new GisServer(args[0], args.Length > 1 ? int.Parse(args[1]) : 0))
            {
                Console.WriteLine("ArcGIS REST: " + server.RestUrl);
                Console.WriteLine("WFS:         " + server.WfsUrl);
                Console.WriteLine("Enter stops.");
                Console.ReadLine();
            }
            return 0;
        }
    }
}
