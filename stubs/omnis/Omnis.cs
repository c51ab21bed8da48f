// Stand-in for the Omnis report engine (TORDEDOR.LBS) that the network service starts. It does no
// report: it writes the switches it was started with into the file that /RESULTFILE= names (with
// .txt), in its working folder, so that a run can be seen.
using System;
using System.IO;
using System.Linq;

static class Omnis
{
    static int Main(string[] args)
    {
        string result = args.FirstOrDefault(arg => arg.StartsWith("/RESULTFILE=", StringComparison.OrdinalIgnoreCase));
        if (result == null)
        {
            Console.Error.WriteLine("Omnis stand-in: no /RESULTFILE= switch");
            return 1;
        }
        File.WriteAllText(result.Substring("/RESULTFILE=".Length) + ".txt", string.Join(" ", args));
        return 0;
    }
}
