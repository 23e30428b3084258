/*
 * Wraps a remote SMS account API as static helpers that each build a GET URL from the credentials
 * held in User, send it through the shared proxy settings and read the response body. CheckUser
 * and GetUser parse the XML reply into a DataSet and treat a code of 104 in the first table as
 * success. On success they copy account fields into User and then call GetBalance, which makes two
 * more requests and stores both balances on User. The archive, number and password helpers return
 * the trimmed body unparsed. Failures show differently per method: false, an empty string, text in
 * Provider.Error, or an exception passed up from GetBalance and the archive helpers.
 */
using System;
using System.Net;
using System.Data;
using System.Data.SqlClient;
using System.IO;
namespace SMSManager
{
    public class Functions
    {
        /// <summary>
        /// Percent-encodes a query value with Uri.EscapeDataString, so "a b&amp;c" becomes
        /// "a%20b%26c" and cannot split into extra parameters. Null becomes an empty string, so
        /// optional filters still produce a field such as "&amp;page=". MyGroupsSystem also calls
        /// this method.
        /// </summary>
        internal static string Encode(string value)
        {
            return value == null ? string.Empty : Uri.EscapeDataString(value);
        }

        /// <summary>
        /// Reports whether url answers a plain GET. It returns true only if the response arrives
        /// and its body reads through, and false on any exception, including the WebException
        /// thrown for an error HTTP status.
        /// </summary>
        public static bool chekURL(string url)
        {
            if (!url.ToLower().StartsWith("http://") && !url.ToLower().StartsWith("https://"))
            {
                url = "http://" + url;
            }
            bool Test = false;
            try
            {


                WebRequest Myrequests = WebRequest.Create(url);
                WebProxy myProxy = new WebProxy();
                // With UseProxy set, a WebProxy is built from ProxyServer and ProxyPort only when
                // both are non-empty; Convert.ToInt32 throws on a non-numeric port. Otherwise the
                // parameterless WebProxy is kept. Either way it gets the proxy credentials, skips
                // the proxy for local addresses and is attached to the request. Every request
                // method here repeats this block.
                if (proxy.UseProxy == true)
                {
                    if (proxy.ProxyServer != string.Empty && proxy.ProxyPort != string.Empty)
                    {
                        myProxy = new WebProxy(proxy.ProxyServer, Convert.ToInt32(proxy.ProxyPort));
                    }
                    NetworkCredential myCreden = new NetworkCredential(proxy.ProxyUser, proxy.ProxyPassword);
                    myProxy.Credentials = myCreden;
                    myProxy.BypassProxyOnLocal = true;
                    Myrequests.Proxy = myProxy;
                }
                // The body is read and thrown away; only whether an exception occurs decides the
                // result.
                using (StreamReader sr1 = new StreamReader(Myrequests.GetResponse().GetResponseStream()))
                {
                    sr1.ReadToEnd();
                }
                Test = true;
            }
            catch (Exception exp)
            {

            }
            return Test;
        }
        /// <summary>
        /// Checks the stored User credentials against getUser.php. On success it fills User's ID,
        /// Name, Email, Mobile and Balance and returns true; otherwise it returns false and leaves
        /// a message in Provider.Error.
        /// </summary>
        public static bool CheckUser()
        {
            bool Test = false;
            try
            {


                string Url = Provider.PrivateAPI + "getUser.php?username="
                      + Encode(User.UserName) + "&password=" + Encode(User.Password) + "&return=xml";
                WebRequest Myrequests = WebRequest.Create(Url);

                WebProxy myProxy = new WebProxy();
                if (proxy.UseProxy == true)
                {
                    if (proxy.ProxyServer != string.Empty && proxy.ProxyPort != string.Empty)
                    {
                        myProxy = new WebProxy(proxy.ProxyServer, Convert.ToInt32(proxy.ProxyPort));
                    }
                    NetworkCredential myCreden = new NetworkCredential(proxy.ProxyUser, proxy.ProxyPassword);
                    myProxy.Credentials = myCreden;
                    myProxy.BypassProxyOnLocal = true;
                    Myrequests.Proxy = myProxy;
                }
                using (StreamReader sr1 = new StreamReader(Myrequests.GetResponse().GetResponseStream()))
                {


                    string xmlstr = sr1.ReadToEnd();
                    StringReader theReader = new StringReader(xmlstr);
                    DataSet theDataSet = new DataSet();

                    // The code expects the parsed reply to have a status table first, with the
                    // code in column 0 and a message in column 1, followed by an account table.
                    theDataSet.ReadXml(theReader);
                    // int.Parse throws on a non-numeric code, and a missing table or row throws
                    // IndexOutOfRangeException; both end in the outer catch.
                    int ErrorCode = int.Parse(theDataSet.Tables[0].Rows[0].ItemArray[0].ToString());
                    // 104 is the only code taken as success; any other value goes to the else
                    // branch.
                    if (ErrorCode == 104)
                    {
                        Test = true;
                        // Account fields are read by position (0, 1, 3 and 5) from the second
                        // table's first row, so a change in the reply's element order shifts them.
                        User.ID = int.Parse(theDataSet.Tables[1].Rows[0].ItemArray[0].ToString());
                        User.Name = theDataSet.Tables[1].Rows[0].ItemArray[1].ToString();
                        User.Email = theDataSet.Tables[1].Rows[0].ItemArray[3].ToString();
                        User.Mobile = theDataSet.Tables[1].Rows[0].ItemArray[5].ToString();
                        // GetBalance sends two more requests and can throw; the outer catch then
                        // records its message.
                        User.Balance = GetBalance();
                    }
                    else
                    {
                        Test = false;
                        try
                        {
                            // If the reply has no second column, this lookup throws and the fixed
                            // Arabic fallback message is stored instead.
                            Provider.Error = theDataSet.Tables[0].Rows[0].ItemArray[1].ToString();
                        }
                        catch
                        {
                            Provider.Error = "تأكد من صحة البيانات";
                        }

                    }
                }
            }
            catch (Exception exl)
            {
                // Network, proxy and parse errors all end here, and the exception text goes into
                // Provider.Error.
                Provider.Error = exl.Message;
            }
            return Test;
        }

        /// <summary>
        /// Runs the same getUser.php check as CheckUser but returns the reply's message text and
        /// puts the status code in Code. It fills User only when the code is 104.
        /// </summary>
        public static string GetUser(out int Code)
        {
            string MyMessage = "";
            try
            {
                string Url = Provider.PrivateAPI + "getUser.php?username="
                    + Encode(User.UserName) + "&password=" + Encode(User.Password) + "&return=xml";
                WebRequest Myrequests = WebRequest.Create(Url);

                WebProxy myProxy = new WebProxy();
                if (proxy.UseProxy == true)
                {
                    if (proxy.ProxyServer != string.Empty && proxy.ProxyPort != string.Empty)
                    {
                        myProxy = new WebProxy(proxy.ProxyServer, Convert.ToInt32(proxy.ProxyPort));
                    }
                    NetworkCredential myCreden = new NetworkCredential(proxy.ProxyUser, proxy.ProxyPassword);
                    myProxy.Credentials = myCreden;
                    myProxy.BypassProxyOnLocal = true;
                    Myrequests.Proxy = myProxy;
                }
                using (StreamReader sr1 = new StreamReader(Myrequests.GetResponse().GetResponseStream()))
                {

                    // MyMessage holds the raw XML only until the status message below replaces it.
                    MyMessage = sr1.ReadToEnd();

                    StringReader theReader = new StringReader(MyMessage);
                    DataSet theDataSet = new DataSet();

                    theDataSet.ReadXml(theReader);
                    int ErrorCode = int.Parse(theDataSet.Tables[0].Rows[0].ItemArray[0].ToString());
                    if (ErrorCode == 104)
                    {
                        User.ID = int.Parse(theDataSet.Tables[1].Rows[0].ItemArray[0].ToString());
                        User.Name = theDataSet.Tables[1].Rows[0].ItemArray[1].ToString();
                        User.Email = theDataSet.Tables[1].Rows[0].ItemArray[3].ToString();
                        User.Mobile = theDataSet.Tables[1].Rows[0].ItemArray[5].ToString();
                        User.Balance = GetBalance();
                    }
                    // The message is returned for every status code, success included.
                    MyMessage = theDataSet.Tables[0].Rows[0].ItemArray[1].ToString();
                    Code = ErrorCode;
                }
            }
            catch (Exception exp)
            {
                // Code is 0 after a local failure such as a network or parse error, and the
                // returned text holds the exception message followed by its stack trace. C#
                // requires the out parameter to be set on both paths.
                Code = 0;
                MyMessage = exp.Message + exp.StackTrace;
            }
            return MyMessage;
        }
        /// <summary>
        /// Fetches the regular and the hanging balance in two getbalance.php requests, one after
        /// the other. It stores them in User.Balance and User.HangedBalance and returns the regular
        /// one. Nothing here catches exceptions, so any request or parse failure passes to the
        /// caller; CheckUser and GetUser call it inside their try blocks.
        /// </summary>
        public static Decimal GetBalance()
        {
            #region Calc Normal Balance
            string Url = Provider.GeneralAPIURL + "getbalance.php?username="
                       + Encode(User.UserName) + "&password=" + Encode(User.Password) + "&return=xml";
            WebRequest Myrequests = WebRequest.Create(Url);

            WebProxy myProxy = new WebProxy();
            if (proxy.UseProxy == true)
            {
                if (proxy.ProxyServer != string.Empty && proxy.ProxyPort != string.Empty)
                {
                    myProxy = new WebProxy(proxy.ProxyServer, Convert.ToInt32(proxy.ProxyPort));
                }
                NetworkCredential myCreden = new NetworkCredential(proxy.ProxyUser, proxy.ProxyPassword);
                myProxy.Credentials = myCreden;
                myProxy.BypassProxyOnLocal = true;
                Myrequests.Proxy = myProxy;
            }
            using (StreamReader sr1 = new StreamReader(Myrequests.GetResponse().GetResponseStream()))
            {

                string responseText = (sr1.ReadToEnd().Trim());
                StringReader theReader = new StringReader(responseText);
                DataSet theDataSet = new DataSet();

                theDataSet.ReadXml(theReader);
                // Both replies are read from column 2 of the first row. Convert.ToDecimal parses
                // that text with the current culture's number format.
                User.Balance = Convert.ToDecimal( theDataSet.Tables[0].Rows[0].ItemArray[2].ToString());
            }
  
            #endregion


            #region Calc Hanging Balance
            // Same request with hangedBalance=true added. User.Balance is already stored by now,
            // so a failure here leaves the new Balance beside the previous HangedBalance.
            Url = Provider.GeneralAPIURL + "getbalance.php?username="
                       + Encode(User.UserName) + "&password=" + Encode(User.Password) + "&return=xml&&hangedBalance=true";
            Myrequests = WebRequest.Create(Url);

            myProxy = new WebProxy();
            if (proxy.UseProxy == true)
            {
                if (proxy.ProxyServer != string.Empty && proxy.ProxyPort != string.Empty)
                {
                    myProxy = new WebProxy(proxy.ProxyServer, Convert.ToInt32(proxy.ProxyPort));
                }
                NetworkCredential myCreden = new NetworkCredential(proxy.ProxyUser, proxy.ProxyPassword);
                myProxy.Credentials = myCreden;
                myProxy.BypassProxyOnLocal = true;
                Myrequests.Proxy = myProxy;
            }
            using (StreamReader sr2 = new StreamReader(Myrequests.GetResponse().GetResponseStream()))
            {

                string responseText2 = (sr2.ReadToEnd().Trim());
                StringReader theReader2 = new StringReader(responseText2);
                DataSet theDataSet2 = new DataSet();
            
                theDataSet2.ReadXml(theReader2);
                User.HangedBalance = Convert.ToDecimal(theDataSet2.Tables[0].Rows[0].ItemArray[2].ToString());
            }
            
            #endregion
            
            return User.Balance;
        }
        /// <summary>
        /// Returns the trimmed raw XML from getarchive.php for the given page and filters. Every
        /// filter is sent even when empty, for instance as "&amp;msg=". Exceptions are not caught
        /// here and reach the caller.
        /// </summary>
        public static string GetArchieve(string Page = "", string maxperone = "", string recivername = "", string msg = "", string sendername = "", string datetime = "")
        {
            string Url = Provider.PrivateAPI + "getarchive.php?username="
           + Encode(User.UserName) + "&password=" + Encode(User.Password);

            Url += "&page=" + Encode(Page);
            Url += "&maxperone=" + Encode(maxperone);
            Url += "&recivername=" + Encode(recivername);
            Url += "&msg=" + Encode(msg);
            Url += "&sendername=" + Encode(sendername);
            Url += "&datetime=" + Encode(datetime);

            Url += "&return=xml";


            WebRequest Myrequests = WebRequest.Create(Url);
            WebProxy myProxy = new WebProxy();
            if (proxy.UseProxy == true)
            {
                if (proxy.ProxyServer != string.Empty && proxy.ProxyPort != string.Empty)
                {
                    myProxy = new WebProxy(proxy.ProxyServer, Convert.ToInt32(proxy.ProxyPort));
                }
                NetworkCredential myCreden = new NetworkCredential(proxy.ProxyUser, proxy.ProxyPassword);
                myProxy.Credentials = myCreden;
                myProxy.BypassProxyOnLocal = true;
                Myrequests.Proxy = myProxy;
            }

            using (StreamReader sr1 = new StreamReader(Myrequests.GetResponse().GetResponseStream()))
            {

                return sr1.ReadToEnd().Trim();
            }
        }
        /// <summary>
        /// Works like GetArchieve against getarchivelaster.php, with an extra datetime2 field; it
        /// also lets exceptions reach the caller.
        /// </summary>
        public static string GetArchieveLater(string Page = "", string maxperone = "", string recivername = "", string msg = "", string sendername = "", string datetime = "", string datetime2 = "")
        {
            string Url = Provider.PrivateAPI + "getarchivelaster.php?username="
                + Encode(User.UserName) + "&password=" + Encode(User.Password);

            Url += "&page=" + Encode(Page);
            Url += "&maxperone=" + Encode(maxperone);
            Url += "&recivername=" + Encode(recivername);
            Url += "&msg=" + Encode(msg);
            Url += "&sendername=" + Encode(sendername);
            Url += "&datetime=" + Encode(datetime);
            Url += "&datetime2=" + Encode(datetime2);

            Url += "&return=xml";

            WebRequest Myrequests = WebRequest.Create(Url);

            WebProxy myProxy = new WebProxy();
            if (proxy.UseProxy == true)
            {
                if (proxy.ProxyServer != string.Empty && proxy.ProxyPort != string.Empty)
                {
                    myProxy = new WebProxy(proxy.ProxyServer, Convert.ToInt32(proxy.ProxyPort));
                }
                NetworkCredential myCreden = new NetworkCredential(proxy.ProxyUser, proxy.ProxyPassword);
                myProxy.Credentials = myCreden;
                myProxy.BypassProxyOnLocal = true;
                Myrequests.Proxy = myProxy;
            }

            using (StreamReader sr1 = new StreamReader(Myrequests.GetResponse().GetResponseStream()))
            {

                return sr1.ReadToEnd().Trim();
            }
        }
        /// <summary>
        /// Returns the trimmed XML from getGroupNumbers.php for group gsubid, the page and the
        /// search word. On any failure it returns an empty string, which a caller cannot tell apart
        /// from an empty reply.
        /// </summary>
        public static string GetNumbers(string gsubid = "", string Page = "", string maxperone = "", string searchword = "")
        {
            string MI = "";
            try
            {
                string Url = Provider.PrivateAPI + "getGroupNumbers.php?username="
                + Encode(User.UserName) + "&password=" + Encode(User.Password);

                Url += "&page=" + Encode(Page);
                Url += "&maxperone=" + Encode(maxperone);
                Url += "&gsubid=" + Encode(gsubid);
                Url += "&searchword=" + Encode(searchword);

                Url += "&return=xml";

                WebRequest Myrequests = WebRequest.Create(Url);
                WebProxy myProxy = new WebProxy();
                if (proxy.UseProxy == true)
                {
                    if (proxy.ProxyServer != string.Empty && proxy.ProxyPort != string.Empty)
                    {
                        myProxy = new WebProxy(proxy.ProxyServer, Convert.ToInt32(proxy.ProxyPort));
                    }
                    NetworkCredential myCreden = new NetworkCredential(proxy.ProxyUser, proxy.ProxyPassword);
                    myProxy.Credentials = myCreden;
                    myProxy.BypassProxyOnLocal = true;
                    Myrequests.Proxy = myProxy;
                }
                using (StreamReader sr1 = new StreamReader(Myrequests.GetResponse().GetResponseStream()))
                {
                    return sr1.ReadToEnd().Trim();
                }

            }
            catch (Exception exp)
            {
                MI = "";
            }
            return MI;


        }

        /// <summary>
        /// Fetches any URL the caller supplies with GET, through the shared proxy settings, and
        /// returns the trimmed body, or an empty string when anything throws. Unlike chekURL, it
        /// adds no scheme.
        /// </summary>
        public static string PublicFunction(string url)
        {
            string returnString = "";
            try
            {
                WebRequest Myrequests = WebRequest.Create(url);

                WebProxy myProxy = new WebProxy();
                if (proxy.UseProxy == true)
                {
                    if (proxy.ProxyServer != string.Empty && proxy.ProxyPort != string.Empty)
                    {
                        myProxy = new WebProxy(proxy.ProxyServer, Convert.ToInt32(proxy.ProxyPort));
                    }
                    NetworkCredential myCreden = new NetworkCredential(proxy.ProxyUser, proxy.ProxyPassword);
                    myProxy.Credentials = myCreden;
                    myProxy.BypassProxyOnLocal = true;
                    Myrequests.Proxy = myProxy;
                }
                using (StreamReader sr1 = new StreamReader(Myrequests.GetResponse().GetResponseStream()))
                {
                    return sr1.ReadToEnd().Trim();
                }
            }
            catch (Exception exp)
            {
            }
            return returnString;
        }

        /// <summary>
        /// Sends CurrenpPassword, not User.Password, together with the new password to
        /// changePassword.php. It returns the trimmed plain-text reply (return=string rather than
        /// xml), or an empty string on failure. User.Password is not updated here.
        /// </summary>
        public static string ChangePassword(string CurrenpPassword, string NewPassword)
        {
            try
            {
                string Url = Provider.PrivateAPI + "changePassword.php?userName="
                 + Encode(User.UserName) + "&password=" + Encode(CurrenpPassword);
                Url += "&newPass=" + Encode(NewPassword);
                Url += "&return=string";

                WebRequest Myrequests = WebRequest.Create(Url);

                WebProxy myProxy = new WebProxy();
                if (proxy.UseProxy == true)
                {
                    if (proxy.ProxyServer != string.Empty && proxy.ProxyPort != string.Empty)
                    {
                        myProxy = new WebProxy(proxy.ProxyServer, Convert.ToInt32(proxy.ProxyPort));
                    }
                    NetworkCredential myCreden = new NetworkCredential(proxy.ProxyUser, proxy.ProxyPassword);
                    myProxy.Credentials = myCreden;
                    myProxy.BypassProxyOnLocal = true;
                    Myrequests.Proxy = myProxy;
                }
                using (StreamReader sr1 = new StreamReader(Myrequests.GetResponse().GetResponseStream()))
                {

                    return sr1.ReadToEnd().Trim();
                }

            }
            catch (Exception exp)
            {
                return "";
            }

        }
    }
}
