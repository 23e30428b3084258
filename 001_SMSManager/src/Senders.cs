/*
 * Lists and manages the account's sender names through the private API whose base Provider.GetAPI
 * set. GetSenders and GetActivated fetch the list as XML and map each data row to a Sender; the
 * other methods send one GET command and return the server's trimmed reply. Every method sends
 * User.UserName and User.Password and honours the static proxy settings. The list methods skip the
 * security-code check and return whatever rows were read before a failure, while the command
 * methods check it first.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.IO;
using System.Data;

namespace SMSManager
{
    public class Senders
    {
        /// <summary>
        /// Activated is 0, the default value, so a Sender whose state text matched none of the
        /// known values reports Activated.
        /// </summary>
        public enum SenderStatus
        {
            Activated = 0,
            DeActivated = 1,
            New = 2
        }

        /// <summary>
        /// returnType defaults to xml; the parsing below reads XML, so a reply in another format
        /// ends with an empty list.
        /// </summary>
        public static List<Sender> GetSenders(string returnType = "xml")
        {
            List<Sender> colSenders = new List<Sender>();
            try
            {
                // Only the credentials go through Functions.Encode; returnType and the fixed
                // maxperone=5000 are appended as they are.
                string reqUriStringSnd = Provider.PrivateAPI + "GetAllSenders.php?username=" + Functions.Encode(User.UserName) + "&password=" + Functions.Encode(User.Password) +
                    "&return=" + returnType + "&maxperone=5000";
                WebRequest reqSnd = HttpWebRequest.Create(reqUriStringSnd);
                // When UseProxy is false, Proxy is not set and the request keeps WebRequest's
                // default proxy.
                WebProxy proxyobi = new WebProxy();
                if (proxy.UseProxy)
                {
                    // A proxy address is used only when both server and port are filled in;
                    // otherwise only the credentials are attached.
                    if (proxy.ProxyServer != string.Empty && proxy.ProxyPort != string.Empty)
                    {
                        proxyobi = new WebProxy(proxy.ProxyServer, Convert.ToInt32(proxy.ProxyPort));
                    }
                    NetworkCredential nc = new NetworkCredential(proxy.ProxyUser, proxy.ProxyPassword);
                    proxyobi.Credentials = nc;
                    proxyobi.BypassProxyOnLocal = true;
                    reqSnd.Proxy = proxyobi;
                }

                using (StreamReader ris = new StreamReader(reqSnd.GetResponse().GetResponseStream()))
                {
                    // The trimmed reply text is wrapped in a StringReader because DataSet.ReadXml
                    // needs a reader, not a string.
                    string msg = ris.ReadToEnd().Trim();
                    StringReader stream = new StringReader(msg);
                    DataSet ds = new DataSet();
                    ds.ReadXml(stream);

                    // The reply may hold several tables; the one named SendSMS is skipped and
                    // every other table is treated as sender rows.
                    foreach (DataTable dt in ds.Tables)
                    {
                        if (dt.TableName == "SendSMS")
                            continue;

                        // A failure on one row abandons the rest of that table but keeps the rows
                        // already added and moves on to the next table.
                        try
                        {
                            foreach (DataRow row in dt.Rows)
                            {
                                // Columns are read by position: 1 is the numeric ID, 6 the name, 3
                                // the state, 4 the active state and 5 the default flag. A
                                // non-numeric ID makes int.Parse throw.
                                Sender Sndr = new Sender(int.Parse(row.ItemArray[1].ToString()),
                                    row.ItemArray[6].ToString(), row.ItemArray[3].ToString(),
                                    row.ItemArray[4].ToString(), row.ItemArray[5].ToString());
                                colSenders.Add(Sndr);
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
            }
            catch (Exception)
            {
            }

            // A failed request or parse returns the list as built so far, empty if nothing was
            // read; null is never returned.
            return colSenders;
        }

        /// <summary>
        /// Works like GetSenders except that SnderType=Yes is added; no status filtering happens
        /// here, so the list holds whatever rows the server returns for that query.
        /// </summary>
        public static List<Sender> GetActivated(string returnType = "xml")
        {
            List<Sender> colSenders = new List<Sender>();
            try
            {
                // Same query as GetSenders plus SnderType=Yes, again capped with maxperone=5000.
                string reqUriStringSnd = Provider.PrivateAPI + "GetAllSenders.php?username=" + Functions.Encode(User.UserName) + "&password=" + Functions.Encode(User.Password) +
                    "&return=" + returnType + "&SnderType=Yes&maxperone=5000";
                WebRequest reqSnd = HttpWebRequest.Create(reqUriStringSnd);
                WebProxy proxyobi = new WebProxy();
                // Proxy handling matches GetSenders: no proxy object is set unless UseProxy is
                // true.
                if (proxy.UseProxy)
                {
                    if (proxy.ProxyServer != string.Empty && proxy.ProxyPort != string.Empty)
                    {
                        proxyobi = new WebProxy(proxy.ProxyServer, Convert.ToInt32(proxy.ProxyPort));
                    }
                    NetworkCredential nc = new NetworkCredential(proxy.ProxyUser, proxy.ProxyPassword);
                    proxyobi.Credentials = nc;
                    proxyobi.BypassProxyOnLocal = true;
                    reqSnd.Proxy = proxyobi;
                }

                using (StreamReader ris = new StreamReader(reqSnd.GetResponse().GetResponseStream()))
                {
                    string msg = ris.ReadToEnd().Trim();
                    StringReader stream = new StringReader(msg);
                    DataSet ds = new DataSet();
                    ds.ReadXml(stream);

                    // Table handling matches GetSenders, including skipping the SendSMS table and
                    // the per-table catch.
                    foreach (DataTable dt in ds.Tables)
                    {
                        if (dt.TableName == "SendSMS")
                            continue;

                        try
                        {
                            foreach (DataRow row in dt.Rows)
                            {
                                // The same column positions as in GetSenders apply, so a change to
                                // the server's column order affects both methods.
                                Sender Sndr = new Sender(int.Parse(row.ItemArray[1].ToString()),
                                    row.ItemArray[6].ToString(), row.ItemArray[3].ToString(),
                                    row.ItemArray[4].ToString(), row.ItemArray[5].ToString());
                                colSenders.Add(Sndr);
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
            }
            catch (Exception)
            {
            }

            return colSenders;
        }

        /// <summary>
        /// دالة طلب معرف نصي جديد
        /// </summary>
        /// <param name="SenderName"> رمز النص </param>
        /// <param name="returnType">نوع الجواب المعاد</param>
        /// <returns>جواب من خلال النظام حول عملية إضافة أسم المرسل</returns>
        public static string AddSender(string SenderName, string returnType)
        {
            // Set only after a reply is read, so any failure in AddSender returns an empty string,
            // unlike the other command methods.
            string returned_result = "";
            string Message = "";
            // Refused with the Arabic text before any request when a code is required and did not
            // match.
            if (Provider.CodeRequired)
            {
                if (!Provider.IsMathch)
                {
                    Message = "غير مصرح لك بالعملية";
                    return Message;
                }
            }
            try
            {
                // SenderName goes through Functions.Encode; returnType is appended as given.
                string reqUriString = Provider.PrivateAPI + "addSender.php?username=" + Functions.Encode(User.UserName) + "&password=" + Functions.Encode(User.Password) +
                    "&Sendername=" + Functions.Encode(SenderName) + "&return=" + returnType;
                WebRequest req = HttpWebRequest.Create(reqUriString);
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
                    req.Proxy = proxyobi;
                }

                // The trimmed reply is returned in the format named by returnType.
                using (StreamReader sr = new StreamReader(req.GetResponse().GetResponseStream()))
                {
                    returned_result = sr.ReadToEnd().Trim();
                    return returned_result;
                }
            }
            catch (Exception ex)
            {
                return returned_result;
            }
        }

        /// <summary>
        /// دالة حذف النص من النظام
        /// </summary>
        /// <param name="SenderId">معرف النص</param>
        /// <returns>رسالة نجاح أو خطأ</returns>
        public static string DeleteSender(string SenderId)
        {
            // Unlike AddSender, a failure here returns the exception message instead of an empty
            // string.
            string result = "";
            try
            {
                // The guard sits inside the try here, but it only reads two flags, so the outcome
                // is the same as checking first.
                if (Provider.CodeRequired)
                {
                    if (!Provider.IsMathch)
                    {
                        result = "غير مصرح لك بالعملية";
                        return result;
                    }
                }
                // SenderId is appended as given and the reply format is fixed to string.
                string reqUriString = Provider.PrivateAPI + "deleteSender.php?username=" + Functions.Encode(User.UserName) + "&password=" + Functions.Encode(User.Password) +
                    "&SenderId=" + SenderId + "&return=string";
                WebRequest req = HttpWebRequest.Create(reqUriString);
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
                    req.Proxy = proxyobi;
                }

                // A successful reply is trimmed and returned as is; the server's own text reports
                // whether the delete worked.
                using (StreamReader sr = new StreamReader(req.GetResponse().GetResponseStream()))
                {
                    result = sr.ReadToEnd().Trim();
                    return result;
                }
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        /// <summary>
        /// دالة تقوم بتعين معرف نصي مفعل ليكون افتراضي
        /// </summary>
        /// <param name="SenderId">id معرف النص</param>
        /// <returns>رسالة نجاح أو خطأ</returns>
        public static string SetDefualtSender(string SenderId)
        {
            // Same flow as DeleteSender, aimed at setDefultSender.php, with failures also returned
            // as the exception message.
            string result = "";
            try
            {
                if (Provider.CodeRequired)
                {
                    if (!Provider.IsMathch)
                    {
                        result = "غير مصرح لك بالعملية";
                        return result;
                    }
                }
                // Only the script name differs from DeleteSender; the reply format is again fixed
                // to string.
                string reqUriString = Provider.PrivateAPI + "setDefultSender.php?username=" + Functions.Encode(User.UserName) + "&password=" + Functions.Encode(User.Password) +
                    "&SenderId=" + SenderId + "&return=string";
                WebRequest req = HttpWebRequest.Create(reqUriString);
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
                    req.Proxy = proxyobi;
                }

                // Whatever text the server returns is trimmed and passed back to the caller.
                using (StreamReader sr = new StreamReader(req.GetResponse().GetResponseStream()))
                {
                    result = sr.ReadToEnd().Trim();
                    return result;
                }
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        /// <summary>
        /// دالة إرسال كود التفعيل للمعرف لتفعيله
        /// </summary>
        /// <param name="SenderId">معرف النص المراد تفعيله</param>
        /// <param name="Activecode">كود تفعيل النص</param>
        /// <returns>رسالة نجاح أو خطأ</returns>
        public static string ActivateSender(string SenderId, string Activecode)
        {
            // Same flow as DeleteSender, sending the activation code for the given sender.
            string result = "";
            try
            {
                if (Provider.CodeRequired)
                {
                    if (!Provider.IsMathch)
                    {
                        result = "غير مصرح لك بالعملية";
                        return result;
                    }
                }
                // SenderId, sent as Snderid, and Activecode are both appended exactly as given,
                // without Functions.Encode.
                string reqUriString = Provider.PrivateAPI + "ActiveSendername.php?username=" + Functions.Encode(User.UserName) + "&password=" + Functions.Encode(User.Password) +
                    "&Snderid=" + SenderId + "&Activecode=" + Activecode + "&return=string";
                WebRequest req = HttpWebRequest.Create(reqUriString);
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
                    req.Proxy = proxyobi;
                }

                using (StreamReader sr = new StreamReader(req.GetResponse().GetResponseStream()))
                {
                    result = sr.ReadToEnd().Trim();
                    return result;
                }
            }
            catch (Exception ex)
            {
                // Failures return the exception text, e.g. a timeout or an error status raised by
                // GetResponse.
                return ex.Message;
            }
        }
    }
}
