/*
 * Drives the SMSManager API end to end against a local Gateway that plays the SMS site, and checks
 * replies, balances and archives. xUnit makes a new LibraryTests for each test, so each test gets
 * a fresh gateway. The constructor starts that gateway from accounts.csv on a free loopback port,
 * points the library's proxy settings at it, connects with the security code and sets the demo
 * credentials; Dispose stops it. Provider, User and proxy are reached as process-wide state, so
 * test parallelization is turned off for the whole assembly. Each test expects the demo account to
 * start with 100 points and the senders Shop and Promo.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Xml.Linq;
using SMSManager;
using SmsGateway;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

public class LibraryTests : IDisposable
{
    /// <summary>
    /// The reply that every guarded call is expected to return verbatim once the security code has
    /// been rejected.
    /// </summary>
    const string Refused = "غير مصرح لك بالعملية";
    /// <summary>
    /// The accounts file is read from the test assembly's own folder, so it must be copied there
    /// with the build.
    /// </summary>
    readonly Gateway gateway = new Gateway(Path.Combine(Path.GetDirectoryName(typeof(LibraryTests).Assembly.Location), "accounts.csv"));

    public LibraryTests()
    {
        // Binding to port 0 lets the system pick a free port; the listener is stopped again so
        // that the gateway can take that port.
        var free = new TcpListener(IPAddress.Loopback, 0);
        free.Start();
        int port = ((IPEndPoint)free.LocalEndpoint).Port;
        free.Stop();
        gateway.Start(port);
        // Every request for sms.example goes through this proxy, which is the gateway, so the
        // tests need no real site.
        proxy.UseProxy = true;
        proxy.ProxyServer = "127.0.0.1";
        proxy.ProxyPort = port.ToString();
        // Connect runs before the credentials are set; CheckUser and the other calls rely on
        // CanContinue from this step.
        Connect("SECURITY_CODE_PLACEHOLDER");
        User.UserName = "demo";
        User.Password = "demo123";
    }

    public void Dispose() { gateway.Stop(); }

    static void Connect(string code)
    {
        Provider.Domain = "sms.example";
        Provider.GetAPI(code);
    }

    /// <summary>
    /// Reads the text of one child of a reply's root; a missing element makes Element return null,
    /// so .Value throws and the test fails.
    /// </summary>
    static string Field(string xml, string name) { return XElement.Parse(xml).Element(name).Value; }

    [Fact]
    public void ConnectAndSignIn_ReadTheAccount()
    {
        Assert.True(Provider.CanContinue);
        Assert.True(Functions.CheckUser());
        Assert.Equal("Demo Customer", User.Name);
        Assert.Equal("demo@example.com", User.Email);
        Assert.Equal("966500000001", User.Mobile);
        Assert.Equal(100m, User.Balance);
        int code;
        // GetUser reports its status through the out parameter; 104 is the value this account is
        // expected to give.
        Functions.GetUser(out code);
        Assert.Equal(104, code);
        Provider.Domain = "https://sms.example";
        Provider.GetAPI("SECURITY_CODE_PLACEHOLDER");
        Assert.Equal("https://www.sms.example/", Provider.Domain);
    }

    [Fact]
    public void WrongPassword_IsRefusedWithTheSitesMessage()
    {
        User.Password = "wrong";
        Assert.False(Functions.CheckUser());
        Assert.Equal("اسم المستخدم أو كلمة المرور غير صحيحة", Provider.Error);
    }

    [Fact]
    public void WrongSecurityCode_StopsConnectAndTheGuardedCalls()
    {
        Connect("wrong");
        Assert.False(Provider.CanContinue);
        Assert.Equal(Refused, Provider.Error);
        // Each of these calls answers with the same refusal text instead of reaching the site.
        Assert.Equal(Refused, Senders.AddSender("New", "string"));
        Assert.Equal(Refused, Senders.ActivateSender("1", "1"));
        Assert.Equal(Refused, Contacts.Insert("0", "966500000002", "string"));
        Assert.Equal(Refused, MyGroupsSystem.Register("1", "966500000002"));
    }

    [Fact]
    public void SendNow_TakesOnePointANumberAndArchivesEachNumber()
    {
        // 966500000002 appears twice, yet only 2 points are expected to go (100 to 98), and the
        // archive lists each number once, in order of first appearance.
        string reply = SMS.Send("tests", "1", "966500000002,966500000003,966500000002", "Shop", "Buy 1+1 & save", "1");
        Assert.Equal("1", Field(reply, "Code"));
        Assert.Equal(98m, Functions.GetBalance());
        Assert.StartsWith("Local IP: ", Info.IP());
        // Filters today's archive by sender and by part of the text, so the "&" in the message
        // must survive the round trip.
        string archive = Functions.GetArchieve(datetime: DateTime.Now.ToString("yyyy-MM-dd"), sendername: "Shop", msg: "1+1 & save");
        Assert.Equal(new[] { "966500000002", "966500000003" }, XElement.Parse(archive).Elements("SMS").Select(m => m.Element("Number").Value));
        Assert.Empty(XElement.Parse(Functions.GetArchieve(datetime: DateTime.Now.AddDays(-1).ToString("yyyy-MM-dd"))).Elements("SMS"));
    }

    [Fact]
    public void SendLater_HoldsThePointsAsTheHangedBalance()
    {
        // Two days ahead, inside the window from today to three days on that is searched below.
        string when = DateTime.Now.AddDays(2).ToString("yyyy-MM-dd HH:mm");
        SMS.Send("tests", "1", "966500000002", "Shop", "later 1+1", "0", when);
        // A scheduled send is expected to take its point from the balance (100 to 99) and hold it
        // in HangedBalance, and it does not appear in the sent archive.
        Assert.Equal(99m, Functions.GetBalance());
        Assert.Equal(1m, User.HangedBalance);
        string later = Functions.GetArchieveLater(datetime: DateTime.Now.ToString("yyyy-MM-dd"), datetime2: DateTime.Now.AddDays(3).ToString("yyyy-MM-dd"), msg: "1+1");
        Assert.Equal("later 1+1", XElement.Parse(later).Element("SMS").Element("Text").Value);
        Assert.Empty(XElement.Parse(Functions.GetArchieve()).Elements("SMS"));
    }

    [Fact]
    public void SendPastTheBalance_OrWithAnotherSender_IsRefused()
    {
        // 101 numbers, 966500000100 to 966500000200, need 101 points against a balance of 100, so
        // code 1010 is expected.
        string numbers = string.Join(",", Enumerable.Range(0, 101).Select(i => "966500000" + (100 + i)));
        Assert.Equal("1010", Field(SMS.Send("tests", "1", numbers, "Shop", "hello", "1"), "Code"));
        // Nobody is not a sender of this account, so 1013 is expected, and neither refusal charges
        // anything.
        Assert.Equal("1013", Field(SMS.Send("tests", "1", "966500000002", "Nobody", "hello", "1"), "Code"));
        Assert.Equal(100m, Functions.GetBalance());
    }

    [Fact]
    public void CountPoints_CountsPartsPerNumberAndTakesNothing()
    {
        // 70 letters plus "&" make 71 characters, and the expected 4 points come to 2 for each of
        // the 2 numbers.
        string reply = SMS.CountPoints("966500000002,966500000003", new string('ب', 70) + "&", "1");
        Assert.Equal("4", Field(reply, "Points"));
        Assert.Equal(100m, Functions.GetBalance());
    }

    static string Batch(params string[] rows)
    {
        // Rows go into the XML as they are, unescaped, so a caller must pass text that is already
        // escaped, as with "&amp;" further down.
        string xml = "<SMS>" + string.Concat(rows.Select(r => "<Message><Number>966500000002</Number><Text>" + r + "</Text><Sender>Shop</Sender></Message>")) + "</SMS>";
        return xml;
    }

    [Fact]
    public void SendPrivate_CalculatesRefusesOrSendsUntilTheChargeEnds()
    {
        // At 153 characters a part, 160 × 153 characters make 160 parts; with 1 for "second" the
        // total is 161.
        string big = Batch(new string('a', 160 * 153), "second");
        Assert.Equal("161", Field(SMS.SendPrivate("tests", "1", big, "tests", justcalc: "1"), "Points"));
        // Without justcalc the same 161 points exceed the balance of 100, so the whole batch is
        // refused.
        Assert.Equal("1010", Field(SMS.SendPrivate("tests", "1", big, "tests"), "Code"));
        // With senduntilendofcharge, "first" is sent for 1 point, and then the 160-part text does
        // not fit in the 99 left, so sending stops with 1 sent.
        string reply = SMS.SendPrivate("tests", "1", Batch("first", new string('a', 160 * 153), "third"), "tests", senduntilendofcharge: "1");
        Assert.Equal("1", Field(reply, "Sent"));
        Assert.Equal(99m, Functions.GetBalance());
        // Scheduled for tomorrow: 1 more point leaves the balance and is held, and the escaped
        // &amp; reads back as a plain &.
        SMS.SendPrivate("tests", "1", Batch("soon &amp; later"), "tests", DateTime.Now.AddDays(1).ToString("yyyy-MM-dd HH:mm"));
        Assert.Equal(98m, Functions.GetBalance());
        Assert.Equal(1m, User.HangedBalance);
        Assert.Equal("soon & later", XElement.Parse(Functions.GetArchieveLater()).Element("SMS").Element("Text").Value);
    }

    [Fact]
    public void Senders_AreListedAddedActivatedMadeDefaultAndDeleted()
    {
        // These are the two senders the gateway starts with, listed in this order.
        Assert.Equal(new[] { "Shop", "Promo" }, Senders.GetSenders().Select(s => s.SenderName));
        Assert.StartsWith("1:", Senders.AddSender("Club A&B", "string"));
        var club = Senders.GetSenders().Single(s => s.SenderName == "Club A&B");
        Assert.Equal(Senders.SenderStatus.New, club.Status);
        // A newly added sender is not counted among the activated ones until its code is
        // confirmed.
        Assert.Equal(2, Senders.GetActivated().Count);
        Assert.StartsWith("0:", Senders.ActivateSender(club.ID.ToString(), "wrong"));
        // The right code is taken from the gateway's record of the sender that was added last.
        Assert.StartsWith("1:", Senders.ActivateSender(club.ID.ToString(), gateway.Senders.Last().Code));
        Assert.Equal("مفعل", Senders.GetActivated().Last().State);
        // Once activated, the new sender can be used to send.
        Assert.Equal("1", Field(SMS.Send("tests", "1", "966500000002", "Club A&B", "hello", "1"), "Code"));
        Assert.StartsWith("1:", Senders.SetDefualtSender(club.ID.ToString()));
        Assert.Equal("Club A&B", Senders.GetSenders().Single(s => s.ISDefult).SenderName);
        // Deleting the added sender brings the list back to its original two entries.
        Assert.StartsWith("1:", Senders.DeleteSender(club.ID.ToString()));
        Assert.Equal(2, Senders.GetSenders().Count);
    }

    [Fact]
    public void GroupNumbers_AreInsertedAddedListedAndDeleted()
    {
        // Group 0 makes a new group, and its ID is read from the reply and used for the later
        // calls.
        string group = Field(Contacts.Insert("0", "+966500000002,966500000003", "xml", "friends"), "GroupID");
        Assert.Equal("1", Field(Contacts.Add(group, "966500000004", "xml"), "Added"));
        var numbers = XElement.Parse(Functions.GetNumbers(group, searchword: "0000")).Elements("Mobile").ToList();
        Assert.Equal(3, numbers.Count);
        Assert.Single(XElement.Parse(Functions.GetNumbers(group, searchword: "+966")).Elements("Mobile"));
        Assert.StartsWith("1:", Contacts.Delete(numbers[0].Element("ID").Value));
        // After one of the three numbers is deleted, this paged query is expected to return only
        // 966500000004.
        var page = XElement.Parse(Functions.GetNumbers(group, "2", "1")).Elements("Mobile");
        Assert.Equal("966500000004", page.Single().Element("Number").Value);
    }

    [Fact]
    public void ChangePassword_NeedsTheCurrentOne()
    {
        // The wrong current password is refused with 103, and the password stays unchanged.
        Assert.StartsWith("103:", Functions.ChangePassword("wrong", "next"));
        Assert.StartsWith("1:", Functions.ChangePassword("demo123", "n&xt+1"));
        // After the change, the old password in User no longer signs in, while the account's
        // senders and group access carry on under the new one.
        Assert.False(Functions.CheckUser());
        User.Password = "n&xt+1";
        Assert.True(Functions.CheckUser());
        Assert.Equal(2, Senders.GetSenders().Count);
        Assert.Equal("1", Field(Contacts.Add("0", "966500000004", "xml"), "Added"));
    }

    [Fact]
    public void GroupSubscription_RegistersAndCancels()
    {
        string group = Field(Contacts.Insert("0", "966500000002", "xml"), "GroupID");
        Assert.StartsWith("1:", MyGroupsSystem.Register(group, "966500000009"));
        Assert.Contains("966500000009", Functions.GetNumbers(group));
        Assert.StartsWith("1:", MyGroupsSystem.Cancel(group, "966500000009"));
        // Cancelling a number that is no longer subscribed is expected to answer 0.
        Assert.StartsWith("0:", MyGroupsSystem.Cancel(group, "966500000009"));
    }

    [Fact]
    public void FilterNumbers_SplitsNormalisesAndDropsRepeats()
    {
        // The separators are ";", space, "-" and "|". The repeated 0501234567 is kept once, both
        // local 05 and 00966 forms become 9665…, and the short 12345 and 9665012345 are dropped.
        string numbers = "0501234567;0501234567 00966501234568-12345|9665012345";
        Mobile.FilterNumbers(ref numbers, true);
        Assert.Equal("966501234567,966501234568", numbers);
        // The plus, spaces, brackets and the 0 after the country code are removed.
        string number = "+966 (050) 1234567";
        Assert.True(Mobile.IsTrueNumber(ref number));
        Assert.Equal("966501234567", number);
    }

    [Fact]
    public void Proxy_CarriesTheUrlCheckAndTheRawCall()
    {
        Assert.True(Functions.chekURL("www.sms.example/api/getbalance.php"));
        Assert.False(Functions.chekURL("www.sms.example/api/missing.php"));
        // PublicFunction returns the site's raw reply text for any full URL.
        Assert.Equal("117: الرصيد بالنقاط", Functions.PublicFunction("http://www.sms.example/api/getbalance.php?username=demo&password=demo123"));
    }
}
