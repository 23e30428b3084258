/*
 * Holds the library's shared connection state and fills it in through GetAPI. GetAPI normalises
 * Domain, checks the given security code against a fixed value, then posts a fixed hash field to
 * getapi.php and reads the two API base addresses from the XML reply. Contacts and Senders read
 * PrivateAPI and the CodeRequired/IsMathch pair, so Domain must be set and GetAPI called before
 * them. CanContinue and Error tell the caller whether that setup worked.
 */
using System;
using System.Linq;
using System.Text;
using System.Net;
using System.IO;
using System.Net.Mail;
using System.Data;

namespace SMSManager
{
    public class Provider
    {
        /// <summary>
        ///رابط الموقع لجلب أدوات الاتصال
        /// </summary>
        public static string Domain { get; set; }
        /// <summary>
        /// Written only by GetAPI; while CodeRequired is true, the guarded methods in Contacts and
        /// Senders refuse to run until this is true.
        /// </summary>
        internal static bool IsMathch = false; //بالحماية check if is matche the sec or recheck if it is needed
        internal static bool CodeRequired = true;
        internal static string GeneralAPIURL { get; set; } //عنوان الواجهة النظام OPEN العامة
        internal static string PrivateAPI { get; set; }  //عنوان واجهة النظام الخاصة
        /// <summary>
        /// Reset to true at the start of each GetAPI call and cleared when the code check fails or
        /// both API addresses end up empty.
        /// </summary>
        public static bool CanContinue = true;
        /// <summary>
        /// Assigned only on failure, so a message from an earlier failed call remains after a later
        /// success.
        /// </summary>
        public static string Error { get; set; }

        public static void GetAPI(string Seccode)
        {
            CanContinue = true;

            string scheme = Domain.ToLower().StartsWith("https://") ? "https://" : "http://";
            Domain = Domain.ToLower().Replace(scheme, "");

            if (!Domain.ToLower().StartsWith("www."))
                Domain = "www." + Domain;

            if (!Domain.ToLower().StartsWith(scheme))
                Domain = scheme + Domain;

            // Only an exact match sets IsMathch, and it is stored before the network call, so it
            // stays set even if fetching the addresses fails.
            if (Seccode == "SECURITY_CODE_PLACEHOLDER")
                IsMathch = true;
            else
                IsMathch = false;

            if (CodeRequired && !IsMathch)
            {
                CanContinue = false;
                Error = "غير مصرح لك بالعملية";
                return;
            }
            try
            {
                string hashcode = "HASH_CODE_PLACEHOLDER";
                hashcode = "HASH_CODE_PLACEHOLDER";

                string WithReturnString = "";
                string requestFields = "";

                StringBuilder stringbuilder = new StringBuilder();
                stringbuilder.Append("hashcodeis=" + hashcode);

                requestFields = stringbuilder.ToString();

                StreamWriter RequestWriter = null;
                // The trailing slash lets the script name here and the folder names from the reply
                // be appended directly.
                if (!Domain.EndsWith("/"))
                    Domain = Domain + "/";
                string Url = Domain + "getapi.php?";
                WebRequest request = HttpWebRequest.Create(Url);
                WebProxy proxyobi = new WebProxy();

                if (proxy.UseProxy)
                {
                    if (proxy.ProxyServer != string.Empty && proxy.ProxyPort != string.Empty)
                    {
                        proxyobi = new WebProxy(proxy.ProxyServer, Convert.ToInt32(proxy.ProxyPort));
                    }
                    NetworkCredential nc = new NetworkCredential(proxy.ProxyUser, proxy.ProxyPassword);
                    proxyobi.Credentials = nc;
                    proxyobi.BypassProxyOnLocal = true;
                    request.Proxy = proxyobi;
                }

                request.Method = "POST";
                request.ContentLength = System.Text.Encoding.UTF8.GetByteCount(requestFields);
                request.ContentType = "application/x-www-form-urlencoded";

                try
                {
                    // Send the data.
                    RequestWriter = new StreamWriter(request.GetRequestStream());
                    RequestWriter.Write(requestFields);
                }
                catch (Exception ex)
                {
                }
                finally
                {
                    if (RequestWriter != null)
                        RequestWriter.Close();
                }

                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                StreamReader sr = null;
                sr = new StreamReader(response.GetResponseStream());
                WithReturnString = sr.ReadToEnd();
                sr.Close();
                // The reply is read as XML into a DataSet; the first row of the first table must
                // hold the general API folder in column 0 and the private one in column 1.
                StringReader stream = new StringReader(WithReturnString);

                DataSet ds = new DataSet();
                ds.ReadXml(stream);

                // Both become absolute as Domain + folder + '/', so other classes only append a
                // script name.
                GeneralAPIURL = Domain + ds.Tables[0].Rows[0].ItemArray[0].ToString() + "/";
                PrivateAPI = Domain + ds.Tables[0].Rows[0].ItemArray[1].ToString() + "/";
            }
            catch (Exception ex)
            {
                // Any failure, such as no reply, malformed XML or a missing table or column,
                // clears both addresses and records the exception message.
                GeneralAPIURL = "";
                PrivateAPI = "";
                Error = ex.Message;
            }
            if (GeneralAPIURL == "" && PrivateAPI == "")
                CanContinue = false;
        }
    }
}
