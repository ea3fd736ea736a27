// Stand-in for the vendor's cloud sign-in service: the program.
// Usage: CloudSignIn.exe <listen prefix, e.g. http://127.0.0.1:9340/> <relay namespace, e.g. 127.0.0.1:9350>
// The service finds it through the SignInEndpoint registry value (Software\Dormetro\SecAttr).
using System;
using System.Threading;

namespace CloudSignIn
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length != 2)
            {
                Console.Error.WriteLine("usage: CloudSignIn.exe <listen prefix> <relay namespace host:port>");
                return 2;
            }
            var server = new SignInServer(args[0], args[1]);
            server.Start();
            Console.WriteLine($"Sign-in stand-in listening on {args[0]}; relay namespace {args[1]}.");
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }
    }
}
