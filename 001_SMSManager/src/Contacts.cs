/*
 * Manages numbers in the remote contact groups by calling the service's private API, whose base
 * address Provider.GetAPI stores in Provider.PrivateAPI. Insert and Delete send GET requests with
 * the account credentials from the static User class in the query string. Add sends the same
 * addNumbers.php fields as a POST form body. Each method applies the static proxy settings when
 * proxy.UseProxy is set, reads the whole reply as text and hands it back, so the result format is
 * whatever the server produces for returnType. Failures come back as return values, not
 * exceptions.
 */
using System;
using System.Linq;
using System.Text;
using System.Net;
using System.IO;

namespace SMSManager
{
    /// <summary>
    /// دوال إدارة المجموعات العددية للنظام
    /// </summary>
    public class Contacts
    {
        #region Insert
        /// <summary>
        /// دالة إضافة مجموعة عددية جديدة مع أرقام أرقام ويمكن تغيير شكل الخرج من خلال متغير
        /// </summary>
        /// <param name="GroupID">رقم المجموعة</param>
        /// <param name="numbers">قائمة الأرقام المراد إضافتها مع الفصل بينهم بفاصلة "," فقط</param>
        /// <param name="returnType">نوع الخرج بين xml, string, json</param>
        /// <returns>دالة بنفس نوع قيمة الخرج بعد تنفيذ الأمر بنجاح</returns>
        /// <remarks>
        /// string WithReturnString = 
        ///              Contacts.Add("0", "966555555551,966555555552,966555555553", "string");
        /// string WithReturnXml    = 
        ///              Contacts.Add("0", "966555555551,966555555552,966555555553", "xml");
        /// string WithReturnJson   = 
        ///              Contacts.Add("0", "966555555551,966555555552,966555555553", "json");
        /// </remarks>
        public static string Insert(string GroupID, string numbers, string returnType, string name = "")
        {
            // Stays empty until the reply has been read, so the catch below returns an empty
            // string for any failure.
            string returned_result = "";
            string Message = "";

            // When a security code is required and Provider.GetAPI did not match it, the call
            // stops here with a fixed Arabic refusal text and never contacts the server.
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
                // Builds the GET query: user name, password and numbers go through
                // Functions.Encode, while GroupID and returnType are appended exactly as passed.
                string reqUriString = Provider.PrivateAPI + "addNumbers.php?username=" + Functions.Encode(User.UserName) + "&password=" + Functions.Encode(User.Password) +
                    "&gId=" + GroupID + "&return=" + returnType + "&numbers=" + Functions.Encode(numbers);

                // The name field is added only for a non-empty name, so the default parameter
                // sends no name at all.
                if (name != "")
                    reqUriString = reqUriString + "&name=" + Functions.Encode(name);

                WebRequest req = HttpWebRequest.Create(reqUriString);
                // If UseProxy is set but server or port is empty, this default WebProxy with no
                // address is still attached, carrying only the credentials.
                WebProxy proxyobi = new WebProxy();
                if (proxy.UseProxy)
                {
                    if (proxy.ProxyServer != string.Empty && proxy.ProxyPort != string.Empty)
                    {
                        // ProxyPort is text; Convert.ToInt32 throws on a non-numeric value, and
                        // the catch below turns that into an empty result.
                        proxyobi = new WebProxy(proxy.ProxyServer, Convert.ToInt32(proxy.ProxyPort));
                    }
                    NetworkCredential nc = new NetworkCredential(proxy.ProxyUser, proxy.ProxyPassword);
                    proxyobi.Credentials = nc;
                    proxyobi.BypassProxyOnLocal = true;
                    req.Proxy = proxyobi;
                }

                // GetResponse throws on network errors and on error HTTP status codes, so only a
                // successful reply is read here; surrounding whitespace is trimmed before
                // returning.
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
        /// دالة إضافة مجموعة عددية جديدة مع أرقام أرقام ويمكن تغيير شكل الخرج من خلال متغير
        /// </summary>
        /// <param name="GroupID">رقم المجموعة</param>
        /// <param name="numbers">قائمة الأرقام المراد إضافتها مع الفصل بينهم بفاصلة "," فقط</param>
        /// <param name="returnType">نوع الخرج بين xml, string, json</param>
        /// <returns>دالة بنفس نوع قيمة الخرج بعد تنفيذ الأمر بنجاح</returns>
        /// <remarks>
        /// string WithReturnString = 
        ///              Contacts.Add("0", "966555555551,966555555552,966555555553", "string");
        /// string WithReturnXml    = 
        ///              Contacts.Add("0", "966555555551,966555555552,966555555553", "xml");
        /// string WithReturnJson   = 
        ///              Contacts.Add("0", "966555555551,966555555552,966555555553", "json");
        /// </remarks>
        public static string Add(string GroupID, string numbers, string returnType, string name = "")
        {
            // Add does not perform the CodeRequired/IsMathch check that Insert and Delete make,
            // and it sends its fields in the request body instead of the query string.
            try
            {
                string returnString = "";
                string requestFields = "";

                StringBuilder stringbuilder = new StringBuilder();
                // The body always carries name, even when empty, and ends with nSeparator set to a
                // comma, matching the comma-separated numbers list.
                stringbuilder.Append(string.Format("{0}username={1}&password={2}&gId=", "", Functions.Encode(User.UserName), Functions.Encode(User.Password)));
                stringbuilder.Append(GroupID);
                stringbuilder.Append(string.Format("&numbers={0}", Functions.Encode(numbers)));
                stringbuilder.Append(string.Format("&name={0}", Functions.Encode(name)));
                stringbuilder.Append("&return=" + returnType);
                stringbuilder.Append("&nSeparator=,");

                requestFields = stringbuilder.ToString();

                StreamWriter RequestWriter = null;
                string Url = Provider.PrivateAPI + "addNumbers.php?";
                // The URL ends in '?' with nothing after it; every field travels in the form body
                // built above.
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
                // ContentLength counts UTF-8 bytes, which matches what StreamWriter writes by
                // default (UTF-8 without a byte order mark); a different count would make the
                // request fail.
                request.ContentLength = System.Text.Encoding.UTF8.GetByteCount(requestFields);
                request.ContentType = "application/x-www-form-urlencoded";

                // Write errors are ignored here; the writer is still closed, and a request that
                // could not be sent then fails at GetResponse, whose exception reaches the outer
                // catch.
                try
                {
                    RequestWriter = new StreamWriter(request.GetRequestStream());
                    RequestWriter.Write(requestFields);
                }
                catch (Exception ex)
                {
                }
                finally
                {
                    // Closing the writer closes the request stream, which has to happen before
                    // GetResponse is called.
                    if (RequestWriter != null)
                        RequestWriter.Close();
                }

                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                StreamReader sr = null;
                sr = new StreamReader(response.GetResponseStream());
                // Unlike Insert and Delete, the reply is returned without trimming.
                returnString = sr.ReadToEnd();
                sr.Close();

                return returnString;
            }
            catch (Exception Err)
            {
                // Any failure, such as a refused connection or an error status, yields an empty
                // string.
                return "";
            }
        }
        #endregion

        #region Delete
        /// <summary>
        /// دالة حذف رقم من النظام
        /// </summary>
        /// <param name="ID">المعرف الخاص برقم الجوال المراد حذفه</param>
        /// <returns>رسالة النجاج أو خطأ</returns>
        public static string Delete(string ID, string returnType = "string")
        {
            // Set only after the reply is read, so a failure returns an empty string.
            string returned_result = "";
            string Message;
            // Same refusal as Insert: a required but unmatched security code returns the Arabic
            // message without a request.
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
                // ID is appended unencoded; returnType defaults to 'string' when the caller leaves
                // it out.
                string reqUriString = Provider.PrivateAPI + "deleteNumber.php?username=" + Functions.Encode(User.UserName) + "&password=" + Functions.Encode(User.Password) +
                    "&id=" + ID + "&return=" + returnType;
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

                // The trimmed reply is returned as the server sent it, in the format named by
                // returnType.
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
        #endregion
    }
}
