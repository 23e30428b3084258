/*
 * Static proxy settings that every request in Contacts, Provider and Senders reads before sending.
 */
namespace SMSManager
{
    public class proxy
    {
        public static bool UseProxy { get; set; }
        public static string ProxyServer { get; set; }
        public static string ProxyPort { get; set; }
        public static string ProxyUser { get; set; }
        public static string ProxyPassword { get; set; }
    }
}
