// The library's example: signs in, sends one text with the first activated sender and shows the balance.
// mono Example.exe SITE USERNAME PASSWORD SECURITY_CODE NUMBERS MESSAGE
using System;
using SMSManager;

class Program
{
    static int Main(string[] args)
    {
        if (args.Length < 6)
        {
            Console.WriteLine("usage: Example.exe SITE USERNAME PASSWORD SECURITY_CODE NUMBERS MESSAGE");
            return 2;
        }
        Provider.Domain = args[0];
        Provider.GetAPI(args[3]);
        if (!Provider.CanContinue)
        {
            Console.WriteLine(Provider.Error);
            return 1;
        }
        User.UserName = args[1];
        User.Password = args[2];
        if (!Functions.CheckUser())
        {
            Console.WriteLine(Provider.Error);
            return 1;
        }
        Console.WriteLine("Name: " + User.Name);
        Console.WriteLine("Balance: " + User.Balance);
        var senders = Senders.GetActivated();
        if (senders.Count == 0)
        {
            Console.WriteLine("No activated sender name");
            return 1;
        }
        Console.WriteLine("Reply: " + SMS.Send("Example", "1.0", args[4], senders[0].SenderName, args[5], "1"));
        Console.WriteLine("Balance: " + Functions.GetBalance());
        return 0;
    }
}
