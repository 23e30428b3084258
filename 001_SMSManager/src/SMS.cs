/*
 * Posts SMS requests as form-encoded bodies: Send and SendPrivate submit messages, and CountPoints
 * posts numbers and text to countSMSPoints.php. Each method builds the body from User's
 * credentials and its arguments, applies the shared proxy settings and writes the body with a
 * declared UTF-8 length. It then returns the raw, untrimmed reply, or an empty string when
 * anything throws. Only the credentials, message, sender and XML payload are percent-encoded;
 * other fields are appended as given.
 */
using System;
using System.Net;
using System.Text;
using System.IO;
using System.Net.Security;
namespace SMSManager
{
    public class SMS
    {
        /// <summary>
        /// Same percent-encoding as Functions.Encode, kept private to this class.
        /// </summary>
        private static string Encode(string value)
        {
            return value == null ? string.Empty : Uri.EscapeDataString(value);
        }

        /// <summary>
        /// Sends MsgText from SenderName to Numders through sendsms.php on the general API, with
        /// optional scheduling by msgDateTime, offset and zoneis. Numders, Rmduplicated, the
        /// schedule fields, FromWhere and versionDetails go in unencoded, so callers must pass them
        /// already URL-safe; a raw '&amp;' in any of them would start a new field.
        /// </summary>
        public static string Send(string FromWhere, string versionDetails, string Numders, string SenderName,
         string MsgText, string Rmduplicated, string msgDateTime = "", string offset = "", string zoneis = "")
        {
            try
            {
                string returnString = "";
                string parameters = null;
                StringBuilder stringbuilder = new StringBuilder();
                // The {0} slot is filled with an empty string, so the body starts directly with
                // username=.
                stringbuilder.Append(string.Format("{0}username={1}&password={2}&numbers=",
                    "", Encode(User.UserName), Encode(User.Password)));
                stringbuilder.Append(Numders);
                stringbuilder.Append(string.Format("&message={0}", Encode(MsgText)));
                stringbuilder.Append(string.Format("&sender={0}", Encode(SenderName)));
                stringbuilder.Append(string.Format("&Rmduplicated={0}", Rmduplicated));
                stringbuilder.Append(string.Format("&datetime={0}", msgDateTime));
                stringbuilder.Append(string.Format("&offset={0}", offset));
                stringbuilder.Append(string.Format("&zoneis={0}", zoneis));
                // The results of Info.IP() and Info.GetWindows() are also appended without
                // encoding.
                stringbuilder.Append(string.Format("&userip={0}", Info.IP()));
                stringbuilder.Append(string.Format("&os={0}", Info.GetWindows()));
                stringbuilder.Append(string.Format("&fromwhere={0}", FromWhere));
                stringbuilder.Append(string.Format("&browser={0}", versionDetails));
                stringbuilder.Append("&return=xml");
                parameters = stringbuilder.ToString();
                System.IO.StreamWriter myWriter = null;
                // All fields travel in the POST body; the URL carries no query.
                string Url = Provider.GeneralAPIURL + "sendsms.php?";
                HttpWebRequest objRequest = (HttpWebRequest)WebRequest.Create(Url);
                WebProxy myProxy = new WebProxy();

                if (proxy.UseProxy) {
                        
                        if (proxy.ProxyServer != string.Empty && proxy.ProxyPort != string.Empty)
                        {
                            myProxy = new WebProxy(proxy.ProxyServer, Convert.ToInt32(proxy.ProxyPort));
                        }
                        NetworkCredential myCreden = new NetworkCredential(proxy.ProxyUser, proxy.ProxyPassword);
                        myProxy.Credentials = myCreden;
                        myProxy.BypassProxyOnLocal = true;
                        objRequest.Proxy = myProxy;

                   
                }




                objRequest.Method = "POST";
                // ContentLength must equal the bytes actually written. StreamWriter's default
                // encoding is UTF-8 without a byte-order mark, so GetByteCount matches; for
                // example, an unencoded Arabic letter counts as 2 bytes here and is written as 2.
                objRequest.ContentLength = Encoding.UTF8.GetByteCount(parameters);
                objRequest.ContentType = "application/x-www-form-urlencoded";
                try
                {
                    // A failure opening or writing the request stream is swallowed. The finally
                    // block still closes the writer, which flushes its buffer and closes the
                    // request stream, and that must happen before GetResponse for the body to be
                    // complete.
                    myWriter = new System.IO.StreamWriter(objRequest.GetRequestStream());
                    myWriter.Write(parameters);
                }
                catch (Exception e)
                {
                }
                finally
                {
                    if (myWriter != null)
                        myWriter.Close();
                }
                // GetResponse throws for an error HTTP status, which the outer catch turns into an
                // empty string.
                HttpWebResponse objResponse = (HttpWebResponse)objRequest.GetResponse();
                System.IO.StreamReader sr = null;
                sr = new System.IO.StreamReader(objResponse.GetResponseStream());
                returnString = sr.ReadToEnd();
                sr.Close();
                // The reply is returned as read, without the Trim the Functions helpers apply.
                return (returnString);
            }
            catch (Exception exp)
            {
                return "";
            }
        }
        /// <summary>
        /// Posts the numbers and message to countSMSPoints.php on the private API. It follows
        /// Send's body rules but sends no sender, schedule or client fields, and returns the raw
        /// reply.
        /// </summary>
        public static string CountPoints(string Numders,
         string MsgText, string Rmduplicated)
        {
            try
            {
                string returnString = "";
                string parameters = null;
                StringBuilder stringbuilder = new StringBuilder();
                stringbuilder.Append(string.Format("{0}username={1}&password={2}&numbers=",
                    "", Encode(User.UserName), Encode(User.Password)));
                stringbuilder.Append(Numders);
                stringbuilder.Append(string.Format("&message={0}", Encode(MsgText)));
                stringbuilder.Append(string.Format("&Rmduplicated={0}", Rmduplicated));
                stringbuilder.Append("&return=xml");
                parameters = stringbuilder.ToString();
                System.IO.StreamWriter myWriter = null;
                string Url = Provider.PrivateAPI + "countSMSPoints.php?";
                HttpWebRequest objRequest = (HttpWebRequest)WebRequest.Create(Url);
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
                    objRequest.Proxy = myProxy;


                }
                objRequest.Method = "POST";
                objRequest.ContentLength = Encoding.UTF8.GetByteCount(parameters);
                objRequest.ContentType = "application/x-www-form-urlencoded";
                try
                {
                    myWriter = new System.IO.StreamWriter(objRequest.GetRequestStream());
                    myWriter.Write(parameters);
                }
                catch (Exception e)
                {
                }
                finally
                {
                    if (myWriter != null)
                        myWriter.Close();
                }
                HttpWebResponse objResponse = (HttpWebResponse)objRequest.GetResponse();
                System.IO.StreamReader sr = null;
                sr = new System.IO.StreamReader(objResponse.GetResponseStream());
                returnString = sr.ReadToEnd();
                sr.Close();
                return (returnString);
            }
            catch (Exception exp)
            {
                return "";
            }
        }
        /// <summary>
        /// Posts an XML payload built by the caller to sendsmsspi.php on the private API. XMLstring
        /// is the only argument that is percent-encoded; readfrom, the schedule fields, justcalc
        /// and senduntilendofcharge go in as given.
        /// </summary>
        public static string SendPrivate(string FromWhere,string versionDetails, string XMLstring, string readfrom, 
            string msgDateTime = "", string offset = "", string zoneis = "", 
            string justcalc = "", string senduntilendofcharge = "" )
        {
            try
            {
                string returnString = "";
                string parameters = null;
                StringBuilder stringbuilder = new StringBuilder();
                stringbuilder.Append(string.Format("{0}username={1}&password={2}",
                    "", Encode(User.UserName), Encode(User.Password)));
                stringbuilder.Append(string.Format("&xmlstring={0}", Encode(XMLstring)));
                stringbuilder.Append(string.Format("&readfrom={0}", readfrom));
                stringbuilder.Append(string.Format("&datetime={0}", msgDateTime));
                // The schedule fields go out as offsetzone and zonename here, not as Send's offset
                // and zoneis.
                stringbuilder.Append(string.Format("&offsetzone={0}", offset));
                stringbuilder.Append(string.Format("&zonename={0}", zoneis));
                stringbuilder.Append(string.Format("&justcalc={0}", justcalc));
                stringbuilder.Append(string.Format("&senduntilendofcharge={0}", senduntilendofcharge));
                stringbuilder.Append("&return=xml");

                stringbuilder.Append(string.Format("&userip={0}", Info.IP()));
                stringbuilder.Append(string.Format("&os={0}", Info.GetWindows()));
                stringbuilder.Append(string.Format("&fromwhere={0}", FromWhere));
                stringbuilder.Append(string.Format("&browser={0}", versionDetails));

                parameters = stringbuilder.ToString();
                System.IO.StreamWriter myWriter = null;
                string Url = Provider.PrivateAPI + "sendsmsspi.php?";
                HttpWebRequest objRequest = (HttpWebRequest)WebRequest.Create(Url);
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
                    objRequest.Proxy = myProxy;


                }
                objRequest.Method = "POST";
                objRequest.ContentLength = Encoding.UTF8.GetByteCount(parameters);
                // 60000 × 30 = 1,800,000 ms, a 30-minute limit on getting the request stream and
                // the response, in place of the 100-second default that Send and CountPoints keep.
                objRequest.Timeout = (60000 * 30);
                objRequest.ContentType = "application/x-www-form-urlencoded";
                try
                {
                    myWriter = new System.IO.StreamWriter(objRequest.GetRequestStream());
                    myWriter.Write(parameters);
                }
                catch (Exception e)
                {
                }
                finally
                {
                    if (myWriter != null)
                        myWriter.Close();
                }
                HttpWebResponse objResponse = (HttpWebResponse)objRequest.GetResponse();
                System.IO.StreamReader sr = null;

                sr = new System.IO.StreamReader(objResponse.GetResponseStream());
                returnString = sr.ReadToEnd();
                sr.Close();
                return (returnString);
            }
            catch (Exception exp)
            {
                // Any failure, a timeout included, gives an empty string.
                return "";
            }
        }
    }
}
