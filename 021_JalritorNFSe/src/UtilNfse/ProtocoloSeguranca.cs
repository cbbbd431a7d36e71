/*
 * Strips SSL3, TLS 1.0 and TLS 1.1 from the process-wide ServicePointManager setting, sets TLS 1.2
 * when no flag remains, and returns the resulting flags.
 */
using System.Net;

namespace Jalritor.NFS_e.UtilNfse
{
    internal static class ProtocoloSeguranca
    {
        internal static SecurityProtocolType DefineProtocoloSeguranca()
        {
            SecurityProtocolType protocolo = ServicePointManager.SecurityProtocol;
            // Enters only when Ssl3, Tls or Tls11 is set; otherwise the setting is left unchanged
            // and returned.
            if (!(!protocolo.HasFlag(SecurityProtocolType.Ssl3) && !protocolo.HasFlag(SecurityProtocolType.Tls)) || protocolo.HasFlag(SecurityProtocolType.Tls11))
            {
                protocolo &= ~(SecurityProtocolType.Ssl3 | SecurityProtocolType.Tls | SecurityProtocolType.Tls11);
                if (protocolo == 0) protocolo |= SecurityProtocolType.Tls12;
                ServicePointManager.SecurityProtocol = protocolo;
            }

            return protocolo;
        }
    }
}
