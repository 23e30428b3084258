// Starts the stand-in SMS gateway: mono SmsGateway.exe PORT
using System;
using System.IO;
using System.Threading;

namespace SmsGateway
{
    static class Program
    {
        static void Main(string[] args)
        {
            new Gateway(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "accounts.csv")).Start(int.Parse(args[0]));
            Console.WriteLine("SMS gateway stand-in listening on port " + args[0]);
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
