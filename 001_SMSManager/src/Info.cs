/*
 * Reports details of the machine the library runs on. GetWindows turns Environment.OSVersion into
 * a Windows release name, and IP returns the first IPv4 address found for the local host name,
 * prefixed with 'Local IP: '. Both methods are static, keep no state and can be called in any
 * order.
 */
using System;
using System.Security.Principal;
using System.Net;

namespace SMSManager
{
    public class Info
    {
        public static string GetWindows()
        {
            string platform = "";

            OperatingSystem osInfo = Environment.OSVersion;
            // Platform picks the family: Win32Windows is the 9x line, keyed on the minor version,
            // while Win32NT is keyed on the major version.
            switch (osInfo.Platform)
            {
                case PlatformID.Win32Windows:
                    switch (osInfo.Version.Minor)
                    {
                        case 0:
                            platform = "Windows 95";
                            break;
                        case 10:
                            if (osInfo.Version.Revision.ToString() == "2222A")
                                platform = "Windows 98 Second Edition";
                            else
                                platform = "Windows 98";
                            break;
                        case 90:
                            platform = "Windows Me";
                            break;
                    }
                    break;
                case PlatformID.Win32NT:
                    switch (osInfo.Version.Major)
                    {
                        case 3:
                            platform = "Windows NT 3.51";
                            break;
                        case 4:
                            platform = "Windows NT 4.0";
                            break;
                        case 5:
                            // Major 5 with minor 0 is Windows 2000; any other minor, such as 5.1
                            // or 5.2, is reported as Windows XP.
                            if (osInfo.Version.Minor == 0)
                                platform = "Windows 2000";
                            else
                                platform = "Windows XP";
                            break;
                        case 6:
                            // For major 6 the minor decides: 0 Vista, 1 Windows 7, 2 Windows 8,
                            // and any higher minor, such as 6.3, is reported as Windows 8.1.
                            if (osInfo.Version.Minor == 0)
                                platform = "Windows Vista";
                            else if (osInfo.Version.Minor == 1)
                                platform = "Windows 7";
                            else if (osInfo.Version.Minor == 2)
                                platform = "Windows 8";
                            else
                                platform = "Windows 8.1";
                            break;
                        case 7:
                            platform = "Windows 8";
                            break;
                        // A major outside 3 to 7, such as 10, leaves platform empty so the
                        // fallback below is used.
                        default:
                            break;
                    }
                    break;
            }
            // Any unmatched platform or version falls back to the runtime's own VersionString
            // instead of returning an empty name.
            if (platform == "")
                platform = osInfo.VersionString;
            return platform;
        }
        public static string IP()
        {
            try
            {
                // Array.Find returns null when the host has no IPv4 address; ToString then throws
                // and the catch returns an empty string, as it does for DNS failures.
                IPAddress[] localIPs = Dns.GetHostAddresses(Dns.GetHostName());
                return "Local IP: " + Array.Find(localIPs, a => a.AddressFamily == System.Net.Sockets.AddressFamily.InterNetwork).ToString();
            }
            catch (Exception)
            {
                return "";
            }
        }
    }
}
