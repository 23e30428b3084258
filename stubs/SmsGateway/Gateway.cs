// Stand-in for the SMS provider's site and web API, which can't be had here: an HttpListener server that
// keeps accounts, sender names, groups and messages in memory and answers the library's calls from them.
// It sends no SMS: an activation code goes to the console instead of the account's mobile.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Web;
using System.Web.Script.Serialization;
using System.Xml.Linq;

namespace SmsGateway
{
    public class Account { public int ID, Balance, Hanged; public string UserName, Password, Name, Email, Mobile; }
    public class SenderName { public int ID, UserID; public string Name, State, Code; public bool IsDefault; }
    public class Group { public int ID, UserID; public string Name; public List<Number> Numbers = new List<Number>(); }
    public class Number { public int ID; public string Mobile; }
    public class Message { public int ID, UserID; public string Number, Text, Sender; public DateTime Time; }

    public class Gateway
    {
        public readonly List<Account> Accounts = new List<Account>();
        public readonly List<SenderName> Senders = new List<SenderName>();
        public readonly List<Group> Groups = new List<Group>();
        public readonly List<Message> Sent = new List<Message>(), Scheduled = new List<Message>();
        readonly HttpListener listener = new HttpListener();
        readonly Random random = new Random();
        int lastId;

        /// <summary>Seeds the accounts and their activated sender names from the data file.</summary>
        public Gateway(string accountsFile)
        {
            foreach (var line in File.ReadAllLines(accountsFile).Where(l => l.Trim() != "" && !l.StartsWith("#")))
            {
                var f = line.Split(',');
                var account = new Account { ID = ++lastId, UserName = f[0], Password = f[1], Name = f[2], Email = f[3], Mobile = f[4], Balance = int.Parse(f[5]) };
                Accounts.Add(account);
                foreach (var name in f[6].Split(';'))
                    Senders.Add(new SenderName { ID = ++lastId, UserID = account.ID, Name = name, State = "yes", IsDefault = !Senders.Any(s => s.UserID == account.ID) });
            }
        }

        public void Start(int port)
        {
            listener.Prefixes.Add("http://*:" + port + "/");
            listener.Start();
            listener.BeginGetContext(Next, null);
        }

        void Next(IAsyncResult request)
        {
            HttpListenerContext context;
            try
            {
                context = listener.EndGetContext(request);
                listener.BeginGetContext(Next, null);
            }
            catch (Exception)
            {
                return; // stopped
            }
            Handle(context);
        }

        public void Stop() { listener.Close(); }

        void Handle(HttpListenerContext context)
        {
            string reply;
            try
            {
                // A proxied request line is in absolute form; the site name is ignored, the file name picks the call.
                string raw = context.Request.RawUrl;
                int query = raw.IndexOf('?');
                var p = HttpUtility.ParseQueryString(query < 0 ? "" : raw.Substring(query + 1));
                if (context.Request.HasEntityBody)
                    using (var body = new StreamReader(context.Request.InputStream, Encoding.UTF8))
                        p.Add(HttpUtility.ParseQueryString(body.ReadToEnd()));
                string path = query < 0 ? raw : raw.Substring(0, query);
                lock (this)
                    reply = Answer(path.Substring(path.LastIndexOf('/') + 1).ToLowerInvariant(), p);
                context.Response.StatusCode = reply == null ? 404 : 200;
            }
            catch (Exception e)
            {
                context.Response.StatusCode = 500;
                reply = e.Message;
            }
            var bytes = Encoding.UTF8.GetBytes(reply ?? "not found");
            context.Response.ContentType = "text/plain; charset=utf-8";
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }

        string Answer(string file, NameValueCollection p)
        {
            if (file == "getapi.php")
                return string.IsNullOrEmpty(p["hashcodeis"]) ? null : "<API><General>api</General><Private>apis</Private></API>";
            if (file == "registermesubscrip.php" || file == "registermeunsubscrip.php")
            {
                var group = Groups.FirstOrDefault(g => g.ID.ToString() == p["groupCode"]);
                if (group == null)
                    return Reply(p, 0, "المجموعة غير موجودة");
                if (file == "registermeunsubscrip.php")
                    return group.Numbers.RemoveAll(n => n.Mobile == p["mobile"]) > 0 ? Reply(p, 1, "تم إلغاء الاشتراك") : Reply(p, 0, "الرقم غير مشترك");
                if (!group.Numbers.Any(n => n.Mobile == p["mobile"]))
                    group.Numbers.Add(new Number { ID = ++lastId, Mobile = p["mobile"] });
                return Reply(p, 1, "تم الاشتراك في المجموعة");
            }
            var me = Accounts.FirstOrDefault(a => a.UserName == p["username"] && a.Password == p["password"]);
            if (!AccountFiles.Contains(file))
                return null;
            if (me == null)
                return Reply(p, 103, "اسم المستخدم أو كلمة المرور غير صحيحة");
            switch (file)
            {
                case "getuser.php":
                    return Reply(p, 104, "تم التحقق من الحساب", "User", new[] { Row("ID", me.ID, "Name", me.Name, "UserName", me.UserName, "Email", me.Email, "Balance", me.Balance, "Mobile", me.Mobile) });
                case "getbalance.php":
                    return Reply(p, 117, "الرصيد بالنقاط", "Balance", p["hangedBalance"] == "true" ? me.Hanged : me.Balance);
                case "getallsenders.php":
                    var senders = Senders.Where(s => s.UserID == me.ID && (p["SnderType"] != "Yes" || s.State == "yes"));
                    return Reply(p, 1, "أسماء المرسلين", "Sender", Page(senders.Select((s, i) => Row("Row", i + 1, "ID", s.ID, "UserID", s.UserID,
                        "State", s.State, "ActiveState", s.State == "yes" ? 1 : 0, "IsDefault", s.IsDefault ? 1 : 0, "Name", s.Name)), "1", p["maxperone"]));
                case "sendsms.php":
                case "countsmspoints.php":
                    {
                        var numbers = Numbers(p["numbers"], ",", p["Rmduplicated"] == "1");
                        string text = p["message"] ?? "";
                        int points = numbers.Count * Parts(text);
                        if (numbers.Count == 0)
                            return Reply(p, 0, "لا توجد أرقام");
                        if (file == "countsmspoints.php")
                            return Reply(p, 1, "عدد النقاط: " + points, "Points", points);
                        bool later = !string.IsNullOrEmpty(p["datetime"]);
                        DateTime? when = When(p);
                        if (when == null)
                            return Reply(p, 0, "وقت الإرسال غير صحيح");
                        string refused = Refusal(me, new[] { p["sender"] }, points);
                        if (refused != null)
                            return Reply(p, refused == Short ? 1010 : 1013, refused);
                        me.Balance -= points;
                        if (later)
                            me.Hanged += points;
                        foreach (var number in numbers)
                            (later ? Scheduled : Sent).Add(new Message { ID = ++lastId, UserID = me.ID, Number = number, Text = text, Sender = p["sender"], Time = when.Value });
                        return Reply(p, 1, (later ? "تمت جدولة الرسالة، النقاط: " : "تم إرسال الرسالة، النقاط: ") + points, "Points", points);
                    }
                case "sendsmsspi.php":
                    {
                        // One row per message: number(s), text and sender, by position.
                        var data = new DataSet();
                        data.ReadXml(new StringReader(p["xmlstring"] ?? ""));
                        var rows = data.Tables[0].Rows.Cast<DataRow>().Select(r => new { Numbers = Numbers(r[0].ToString(), ",", false), Text = r[1].ToString(), Sender = r[2].ToString() }).ToList();
                        int total = rows.Sum(r => r.Numbers.Count * Parts(r.Text));
                        if (!string.IsNullOrEmpty(p["justcalc"]))
                            return Reply(p, 1, "عدد النقاط المطلوبة: " + total, "Points", total);
                        bool later = !string.IsNullOrEmpty(p["datetime"]);
                        DateTime? when = When(p);
                        if (when == null)
                            return Reply(p, 0, "وقت الإرسال غير صحيح");
                        string refused = Refusal(me, rows.Select(r => r.Sender), string.IsNullOrEmpty(p["senduntilendofcharge"]) ? total : 0);
                        if (refused != null)
                            return Reply(p, refused == Short ? 1010 : 1013, refused);
                        int sent = 0, used = 0;
                        foreach (var row in rows)
                        {
                            int points = row.Numbers.Count * Parts(row.Text);
                            if (points > me.Balance)
                                break;
                            me.Balance -= points;
                            if (later)
                                me.Hanged += points;
                            used += points;
                            sent++;
                            foreach (var number in row.Numbers)
                                (later ? Scheduled : Sent).Add(new Message { ID = ++lastId, UserID = me.ID, Number = number, Text = row.Text, Sender = row.Sender, Time = when.Value });
                        }
                        return Reply(p, 1, "تم إرسال " + sent + " رسالة، النقاط: " + used, "Sent", sent, "Points", used);
                    }
                case "addsender.php":
                    {
                        string name = (p["Sendername"] ?? "").Trim();
                        if (name == "" || Senders.Any(s => s.UserID == me.ID && s.Name == name))
                            return Reply(p, 0, "اسم المرسل فارغ أو موجود");
                        var sender = new SenderName { ID = ++lastId, UserID = me.ID, Name = name, State = "new", Code = random.Next(1000, 10000).ToString() };
                        Senders.Add(sender);
                        Console.WriteLine("SMS to " + me.Mobile + ": the activation code of sender " + name + " is " + sender.Code);
                        return Reply(p, 1, "تمت إضافة اسم المرسل، وأرسل كود التفعيل إلى جوالك", "SenderID", sender.ID);
                    }
                case "activesendername.php":
                    {
                        var sender = Mine(me, p["Snderid"]);
                        if (sender == null || sender.State != "new" || sender.Code != p["Activecode"])
                            return Reply(p, 0, "كود التفعيل غير صحيح");
                        sender.State = "yes";
                        return Reply(p, 1, "تم تفعيل اسم المرسل");
                    }
                case "setdefultsender.php":
                    {
                        var sender = Mine(me, p["SenderId"]);
                        if (sender == null || sender.State != "yes")
                            return Reply(p, 0, "اسم المرسل غير مفعل");
                        foreach (var s in Senders.Where(s => s.UserID == me.ID))
                            s.IsDefault = s == sender;
                        return Reply(p, 1, "تم تعيين اسم المرسل الافتراضي");
                    }
                case "deletesender.php":
                    return Senders.Remove(Mine(me, p["SenderId"])) ? Reply(p, 1, "تم حذف اسم المرسل") : Reply(p, 0, "اسم المرسل غير موجود");
                case "addnumbers.php":
                    {
                        var group = p["gId"] == "0" ? new Group { ID = ++lastId, UserID = me.ID, Name = p["name"] ?? "" } : Groups.FirstOrDefault(g => g.UserID == me.ID && g.ID.ToString() == p["gId"]);
                        if (group == null)
                            return Reply(p, 0, "المجموعة غير موجودة");
                        if (p["gId"] == "0")
                            Groups.Add(group);
                        var numbers = Numbers(p["numbers"], string.IsNullOrEmpty(p["nSeparator"]) ? "," : p["nSeparator"], false);
                        foreach (var number in numbers)
                            group.Numbers.Add(new Number { ID = ++lastId, Mobile = number });
                        return Reply(p, 1, "تمت إضافة " + numbers.Count + " رقم إلى المجموعة " + group.ID, "Added", numbers.Count, "GroupID", group.ID);
                    }
                case "deletenumber.php":
                    return Groups.Where(g => g.UserID == me.ID).Sum(g => g.Numbers.RemoveAll(n => n.ID.ToString() == p["id"])) > 0 ? Reply(p, 1, "تم حذف الرقم") : Reply(p, 0, "الرقم غير موجود");
                case "getgroupnumbers.php":
                    {
                        var group = Groups.FirstOrDefault(g => g.UserID == me.ID && g.ID.ToString() == p["gsubid"]);
                        if (group == null)
                            return Reply(p, 0, "المجموعة غير موجودة");
                        return Reply(p, 1, "أرقام المجموعة", "Mobile", Page(group.Numbers.Where(n => n.Mobile.Contains(p["searchword"] ?? ""))
                            .Select(n => Row("ID", n.ID, "Number", n.Mobile)), p["page"], p["maxperone"]));
                    }
                case "getarchive.php":
                case "getarchivelaster.php":
                    {
                        bool later = file == "getarchivelaster.php";
                        DateTime from, to;
                        bool hasFrom = DateTime.TryParse(p["datetime"], out from), hasTo = DateTime.TryParse(p["datetime2"], out to);
                        var messages = (later ? Scheduled : Sent).Where(m => m.UserID == me.ID && m.Number.Contains(p["recivername"] ?? "")
                            && m.Text.Contains(p["msg"] ?? "") && m.Sender.Contains(p["sendername"] ?? "")
                            && (!hasFrom || (later ? m.Time.Date >= from.Date : m.Time.Date == from.Date)) && (!later || !hasTo || m.Time.Date <= to.Date));
                        return Reply(p, 1, later ? "الرسائل المجدولة" : "الرسائل المرسلة", "SMS", Page(messages.Select(m => Row("ID", m.ID, "Number", m.Number,
                            "Text", m.Text, "Sender", m.Sender, "DateTime", m.Time.ToString("yyyy-MM-dd HH:mm"))), p["page"], p["maxperone"]));
                    }
                case "changepassword.php":
                    if (string.IsNullOrEmpty(p["newPass"]))
                        return Reply(p, 0, "كلمة المرور الجديدة فارغة");
                    me.Password = p["newPass"];
                    return Reply(p, 1, "تم تغيير كلمة المرور");
            }
            return null;
        }

        static readonly string[] AccountFiles = { "getuser.php", "getbalance.php", "getallsenders.php", "sendsms.php", "countsmspoints.php", "sendsmsspi.php", "addsender.php",
            "activesendername.php", "setdefultsender.php", "deletesender.php", "addnumbers.php", "deletenumber.php", "getgroupnumbers.php", "getarchive.php", "getarchivelaster.php", "changepassword.php" };
        const string Short = "رصيدك غير كاف";

        /// <summary>Why a send is refused: a sender that is not an activated one of the account, or too few points.</summary>
        string Refusal(Account me, IEnumerable<string> senders, int points)
        {
            if (senders.Any(name => !Senders.Any(s => s.UserID == me.ID && s.Name == name && s.State == "yes")))
                return "اسم المرسل غير مفعل لحسابك";
            return points > me.Balance ? Short : null;
        }

        /// <summary>The asked send time: now when none is asked, null when it can't be read.</summary>
        static DateTime? When(NameValueCollection p)
        {
            DateTime when;
            return string.IsNullOrEmpty(p["datetime"]) ? DateTime.Now : DateTime.TryParse(p["datetime"], out when) ? when : (DateTime?)null;
        }

        SenderName Mine(Account me, string id)
        {
            return Senders.FirstOrDefault(s => s.UserID == me.ID && s.ID.ToString() == id);
        }

        /// <summary>One point per part per number: 160 then 153 characters a part in GSM/ASCII, else 70 then 67.</summary>
        static int Parts(string text)
        {
            bool gsm = text.All(c => c < 128);
            int one = gsm ? 160 : 70, many = gsm ? 153 : 67;
            return text.Length <= one ? 1 : (text.Length + many - 1) / many;
        }

        static List<string> Numbers(string list, string separator, bool unique)
        {
            var numbers = (list ?? "").Split(new[] { separator }, StringSplitOptions.None).Select(n => n.Trim()).Where(n => n != "");
            return (unique ? numbers.Distinct() : numbers).ToList();
        }

        static Dictionary<string, object> Row(params object[] pairs)
        {
            var row = new Dictionary<string, object>();
            for (int i = 0; i < pairs.Length; i += 2)
                row.Add((string)pairs[i], pairs[i + 1]);
            return row;
        }

        static List<Dictionary<string, object>> Page(IEnumerable<Dictionary<string, object>> rows, string page, string maxperone)
        {
            int size, number;
            size = int.TryParse(maxperone, out size) && size > 0 ? size : int.MaxValue;
            number = int.TryParse(page, out number) && number > 1 && size < int.MaxValue ? number : 1;
            return rows.Skip((number - 1) * size).Take(size).ToList();
        }

        /// <summary>The reply in the asked form: "code: message" for string, else XML or JSON with the code, the message and the rest.</summary>
        static string Reply(NameValueCollection p, int code, string message, params object[] more)
        {
            var fields = Row(new object[] { "Code", code, "Message", message }.Concat(more).ToArray());
            switch (p["return"])
            {
                case "xml":
                    return new XElement("SendSMS", fields.SelectMany(f => f.Value is IEnumerable<Dictionary<string, object>>
                        ? ((IEnumerable<Dictionary<string, object>>)f.Value).Select(r => new XElement(f.Key, r.Select(c => new XElement(c.Key, c.Value))))
                        : new[] { new XElement(f.Key, f.Value) })).ToString();
                case "json":
                    return new JavaScriptSerializer().Serialize(fields);
                default:
                    return code + ": " + message;
            }
        }
    }
}
