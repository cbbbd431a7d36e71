using System.Net;

namespace Jalritor.NFS_e.UtilNfse
{
    internal static class ProtocoloSeguranca
    {
        internal static SecurityProtocolType DefineProtocoloSeguranca()
        {
            SecurityProtocolType temp = ServicePointManager.SecurityProtocol;
            // Acts only when Ssl3, Tls or Tls11 is enabled. Otherwise the current setting is
            // returned untouched.
            if (!(!temp.HasFlag(SecurityProtocolType.Ssl3) && !temp.HasFlag(SecurityProtocolType.Tls)) || temp.HasFlag(SecurityProtocolType.Tls11))
            {
                temp &= ~(SecurityProtocolType.Ssl3 | SecurityProtocolType.Tls | SecurityProtocolType.Tls11);
                // Example: Ssl3|Tls strips to 0, so Tls12 is forced. Tls|Tls12 keeps just Tls12.
                if (temp == 0) temp |= SecurityProtocolType.Tls12;
                ServicePointManager.SecurityProtocol = temp;
            }

            return temp;
        }
    }
}
