/*
 * Subscribes and unsubscribes a mobile number to a group through two GET endpoints that carry no
 * user credentials, using the same proxy handling as Functions. Both methods refuse at the start
 * when Provider.CodeRequired is set but Provider.IsMathch is false. Both return the trimmed reply,
 * or an empty string on any exception.
 */
using System;
using System.Net;
using System.IO;
using System.Data.SqlClient;
namespace SMSManager
{
    public class MyGroupsSystem
    {
        public static string Register(string groupnum,string number)
        {
            string MI = "";
            // The refusal returns a fixed Arabic message before any request is built, so nothing
            // is sent unless the gate passes.
            if (Provider.CodeRequired == true && Provider.IsMathch == false)
            {
                return "غير مصرح لك بالعملية";
            }
            try
            {
                WebRequest Myrequests;
                WebProxy myProxy = new WebProxy();
                // groupnum goes into the URL as given while number is percent-encoded, so groupnum
                // must already be URL-safe.
                string Url = Provider.PrivateAPI + "registerMeSubscrip.php?groupCode=" + groupnum + "&mobile=" + Functions.Encode(number);
                Myrequests = WebRequest.Create(Url);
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
                    MI = sr1.ReadToEnd().Trim();
                    return MI;
                }
            }
            catch (Exception exp)
            {
            }

            // Reached only after an exception, so the result is then empty.
            return MI;
        }
        /// <summary>
        /// Mirror of Register for registerMeUnSubscrip.php; the same gate and encoding rules apply.
        /// </summary>
        public static string Cancel(string groupnum, string number)
        {
            string MI = "";
            if (Provider.CodeRequired == true && Provider.IsMathch == false)
            {
                return "غير مصرح لك بالعملية";
            }
            try
            {
                WebRequest Myrequests;
                WebProxy myProxy = new WebProxy();
                string Url = Provider.PrivateAPI + "registerMeUnSubscrip.php?groupCode=" + groupnum + "&mobile=" + Functions.Encode(number);
                Myrequests = WebRequest.Create(Url);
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
                    MI = sr1.ReadToEnd().Trim();
                    return MI;
                }
            }
            catch (Exception exp)
            {
            }
            return MI;
        }
    }
}
